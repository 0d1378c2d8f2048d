Partial Class settingsPanel
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(settingsPanel))
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ep1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.tlpForm = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlipnFileEdit = New System.Windows.Forms.Panel()
        Me.tsEdit = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.settingType = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsbCopyRow = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbsaved = New System.Windows.Forms.ToolStripButton()
        Me.tsbAddd = New System.Windows.Forms.ToolStripButton()
        Me.tsbDClear = New System.Windows.Forms.ToolStripButton()
        Me.tsbCoopy = New System.Windows.Forms.ToolStripButton()
        Me.tsbCopyd = New System.Windows.Forms.ToolStripButton()
        Me.tsbListAll = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveAllDetail = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGUID = New System.Windows.Forms.ToolStripButton()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageFile = New System.Windows.Forms.TabPage()
        Me.pnlGridBase = New System.Windows.Forms.Panel()
        Me.pnlSubGrid = New System.Windows.Forms.Panel()
        Me.dgvSubitem = New System.Windows.Forms.DataGridView()
        Me.pnlMasterGrid = New System.Windows.Forms.Panel()
        Me.dgvMaster = New System.Windows.Forms.DataGridView()
        Me.TabPageMenu = New System.Windows.Forms.TabPage()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSaveFiles = New System.Windows.Forms.Button()
        Me.menuTree = New System.Windows.Forms.TreeView()
        Me.TabPageImage = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSize = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnImage = New System.Windows.Forms.Button()
        Me.btnThumb = New System.Windows.Forms.Button()
        Me.pbThumb = New System.Windows.Forms.PictureBox()
        Me.pbImage = New System.Windows.Forms.PictureBox()
        Me.TabPageEncrypt = New System.Windows.Forms.TabPage()
        Me.pnlEncrypt = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.btnDecrypt = New System.Windows.Forms.Button()
        Me.btnEncrypt = New System.Windows.Forms.Button()
        Me.TabPageSetDefaults = New System.Windows.Forms.TabPage()
        Me.pnlDefaults = New System.Windows.Forms.Panel()
        Me.pnlDefGrid = New System.Windows.Forms.Panel()
        Me.dgvDefDetail = New System.Windows.Forms.DataGridView()
        Me.pnlDefOptions = New System.Windows.Forms.Panel()
        Me.btnDefUpdate = New System.Windows.Forms.Button()
        Me.btnDefSelect = New System.Windows.Forms.Button()
        Me.btnDefSet = New System.Windows.Forms.Button()
        Me.cmbDefGroup = New System.Windows.Forms.ComboBox()
        Me.btnDefClear = New System.Windows.Forms.Button()
        Me.PnlHead = New System.Windows.Forms.Panel()
        Me.btnFileUpdate = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbSaveXorB = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbSelectXorB = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbDefFile = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFileName_1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbSaveType = New System.Windows.Forms.ComboBox()
        Me.txtFileName_2 = New System.Windows.Forms.TextBox()
        Me.cmbFileType = New System.Windows.Forms.ComboBox()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.cmbEditType = New System.Windows.Forms.ComboBox()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpForm.SuspendLayout()
        Me.pnlipnFileEdit.SuspendLayout()
        Me.tsEdit.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageFile.SuspendLayout()
        Me.pnlGridBase.SuspendLayout()
        Me.pnlSubGrid.SuspendLayout()
        CType(Me.dgvSubitem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMasterGrid.SuspendLayout()
        CType(Me.dgvMaster, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageMenu.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.TabPageImage.SuspendLayout()
        CType(Me.pbThumb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageEncrypt.SuspendLayout()
        Me.pnlEncrypt.SuspendLayout()
        Me.TabPageSetDefaults.SuspendLayout()
        Me.pnlDefaults.SuspendLayout()
        Me.pnlDefGrid.SuspendLayout()
        CType(Me.dgvDefDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDefOptions.SuspendLayout()
        Me.PnlHead.SuspendLayout()
        Me.SuspendLayout()
        '
        'ep1
        '
        Me.ep1.ContainerControl = Me
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'tlpForm
        '
        Me.tlpForm.ColumnCount = 2
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.22421!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 9.775784!))
        Me.tlpForm.Controls.Add(Me.pnlipnFileEdit, 1, 0)
        Me.tlpForm.Controls.Add(Me.TabControl1, 0, 1)
        Me.tlpForm.Controls.Add(Me.PnlHead, 0, 0)
        Me.tlpForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpForm.Location = New System.Drawing.Point(0, 0)
        Me.tlpForm.Name = "tlpForm"
        Me.tlpForm.RowCount = 2
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.75188!))
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 79.24812!))
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpForm.Size = New System.Drawing.Size(1115, 665)
        Me.tlpForm.TabIndex = 270
        '
        'pnlipnFileEdit
        '
        Me.pnlipnFileEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlipnFileEdit.Controls.Add(Me.tsEdit)
        Me.pnlipnFileEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlipnFileEdit.Location = New System.Drawing.Point(1008, 3)
        Me.pnlipnFileEdit.Name = "pnlipnFileEdit"
        Me.tlpForm.SetRowSpan(Me.pnlipnFileEdit, 2)
        Me.pnlipnFileEdit.Size = New System.Drawing.Size(104, 659)
        Me.pnlipnFileEdit.TabIndex = 271
        '
        'tsEdit
        '
        Me.tsEdit.AutoSize = False
        Me.tsEdit.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.tsEdit.Dock = System.Windows.Forms.DockStyle.Right
        Me.tsEdit.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsEdit.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator5, Me.ToolStripLabel1, Me.settingType, Me.ToolStripSeparator2, Me.tsbSave, Me.tsbAdd, Me.tsbCopyRow, Me.ToolStripSeparator1, Me.tsbsaved, Me.tsbAddd, Me.tsbDClear, Me.tsbCoopy, Me.tsbCopyd, Me.tsbListAll, Me.tsbSaveAllDetail, Me.ToolStripSeparator3, Me.tsbGUID, Me.tsbExit})
        Me.tsEdit.Location = New System.Drawing.Point(2, 0)
        Me.tsEdit.Name = "tsEdit"
        Me.tsEdit.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsEdit.Size = New System.Drawing.Size(100, 657)
        Me.tsEdit.TabIndex = 215
        Me.tsEdit.Text = "ToolStrip1"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(98, 6)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(98, 15)
        Me.ToolStripLabel1.Text = "Settings Type"
        '
        'settingType
        '
        Me.settingType.AutoSize = False
        Me.settingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.settingType.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.settingType.Items.AddRange(New Object() {"Custom", "General", "Client", "Version", "Initialize", "infoplus", "DBupdate", "MenuList", "UserList", "CategoryList"})
        Me.settingType.Name = "settingType"
        Me.settingType.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(98, 6)
        '
        'tsbSave
        '
        Me.tsbSave.AutoSize = False
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tsbSave.Image = CType(resources.GetObject("tsbSave.Image"), System.Drawing.Image)
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(70, 20)
        Me.tsbSave.Text = "&Save Master"
        '
        'tsbAdd
        '
        Me.tsbAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAdd.Image = CType(resources.GetObject("tsbAdd.Image"), System.Drawing.Image)
        Me.tsbAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAdd.Name = "tsbAdd"
        Me.tsbAdd.Size = New System.Drawing.Size(98, 19)
        Me.tsbAdd.Text = "New &Row Master"
        '
        'tsbCopyRow
        '
        Me.tsbCopyRow.AutoSize = False
        Me.tsbCopyRow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCopyRow.Image = CType(resources.GetObject("tsbCopyRow.Image"), System.Drawing.Image)
        Me.tsbCopyRow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopyRow.Name = "tsbCopyRow"
        Me.tsbCopyRow.Size = New System.Drawing.Size(100, 19)
        Me.tsbCopyRow.Text = "Duplicate Ro&w"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(98, 6)
        '
        'tsbsaved
        '
        Me.tsbsaved.AutoSize = False
        Me.tsbsaved.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbsaved.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tsbsaved.Image = CType(resources.GetObject("tsbsaved.Image"), System.Drawing.Image)
        Me.tsbsaved.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbsaved.Name = "tsbsaved"
        Me.tsbsaved.Size = New System.Drawing.Size(70, 20)
        Me.tsbsaved.Text = "Save &Detail"
        '
        'tsbAddd
        '
        Me.tsbAddd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbAddd.Image = CType(resources.GetObject("tsbAddd.Image"), System.Drawing.Image)
        Me.tsbAddd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddd.Name = "tsbAddd"
        Me.tsbAddd.Size = New System.Drawing.Size(98, 19)
        Me.tsbAddd.Text = "&New Row Detail"
        '
        'tsbDClear
        '
        Me.tsbDClear.AutoSize = False
        Me.tsbDClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDClear.Image = CType(resources.GetObject("tsbDClear.Image"), System.Drawing.Image)
        Me.tsbDClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDClear.Name = "tsbDClear"
        Me.tsbDClear.Size = New System.Drawing.Size(100, 19)
        Me.tsbDClear.Text = "&Clear Detail"
        '
        'tsbCoopy
        '
        Me.tsbCoopy.AutoSize = False
        Me.tsbCoopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCoopy.Image = CType(resources.GetObject("tsbCoopy.Image"), System.Drawing.Image)
        Me.tsbCoopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCoopy.Name = "tsbCoopy"
        Me.tsbCoopy.Size = New System.Drawing.Size(100, 19)
        Me.tsbCoopy.Text = "Copy &Master"
        '
        'tsbCopyd
        '
        Me.tsbCopyd.AutoSize = False
        Me.tsbCopyd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbCopyd.Image = CType(resources.GetObject("tsbCopyd.Image"), System.Drawing.Image)
        Me.tsbCopyd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCopyd.Name = "tsbCopyd"
        Me.tsbCopyd.Size = New System.Drawing.Size(100, 20)
        Me.tsbCopyd.Text = "&Duplicate Row"
        '
        'tsbListAll
        '
        Me.tsbListAll.AutoSize = False
        Me.tsbListAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbListAll.Image = CType(resources.GetObject("tsbListAll.Image"), System.Drawing.Image)
        Me.tsbListAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbListAll.Name = "tsbListAll"
        Me.tsbListAll.Size = New System.Drawing.Size(100, 20)
        Me.tsbListAll.Text = "&List all detail"
        '
        'tsbSaveAllDetail
        '
        Me.tsbSaveAllDetail.AutoSize = False
        Me.tsbSaveAllDetail.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSaveAllDetail.Image = CType(resources.GetObject("tsbSaveAllDetail.Image"), System.Drawing.Image)
        Me.tsbSaveAllDetail.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveAllDetail.Name = "tsbSaveAllDetail"
        Me.tsbSaveAllDetail.Size = New System.Drawing.Size(100, 20)
        Me.tsbSaveAllDetail.Text = "Save &All Detail"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(98, 6)
        '
        'tsbGUID
        '
        Me.tsbGUID.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbGUID.Image = CType(resources.GetObject("tsbGUID.Image"), System.Drawing.Image)
        Me.tsbGUID.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbGUID.Name = "tsbGUID"
        Me.tsbGUID.Size = New System.Drawing.Size(98, 19)
        Me.tsbGUID.Text = "GUID"
        '
        'tsbExit
        '
        Me.tsbExit.AutoSize = False
        Me.tsbExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tsbExit.Image = CType(resources.GetObject("tsbExit.Image"), System.Drawing.Image)
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(70, 20)
        Me.tsbExit.Text = "E&xit"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageFile)
        Me.TabControl1.Controls.Add(Me.TabPageMenu)
        Me.TabControl1.Controls.Add(Me.TabPageImage)
        Me.TabControl1.Controls.Add(Me.TabPageEncrypt)
        Me.TabControl1.Controls.Add(Me.TabPageSetDefaults)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(3, 141)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(999, 521)
        Me.TabControl1.TabIndex = 270
        '
        'TabPageFile
        '
        Me.TabPageFile.Controls.Add(Me.pnlGridBase)
        Me.TabPageFile.Location = New System.Drawing.Point(4, 22)
        Me.TabPageFile.Name = "TabPageFile"
        Me.TabPageFile.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageFile.Size = New System.Drawing.Size(991, 495)
        Me.TabPageFile.TabIndex = 0
        Me.TabPageFile.Text = "File"
        Me.TabPageFile.UseVisualStyleBackColor = True
        '
        'pnlGridBase
        '
        Me.pnlGridBase.Controls.Add(Me.pnlSubGrid)
        Me.pnlGridBase.Controls.Add(Me.pnlMasterGrid)
        Me.pnlGridBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGridBase.Location = New System.Drawing.Point(3, 3)
        Me.pnlGridBase.Name = "pnlGridBase"
        Me.pnlGridBase.Size = New System.Drawing.Size(985, 489)
        Me.pnlGridBase.TabIndex = 0
        '
        'pnlSubGrid
        '
        Me.pnlSubGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSubGrid.Controls.Add(Me.dgvSubitem)
        Me.pnlSubGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSubGrid.Location = New System.Drawing.Point(0, 250)
        Me.pnlSubGrid.Name = "pnlSubGrid"
        Me.pnlSubGrid.Size = New System.Drawing.Size(985, 230)
        Me.pnlSubGrid.TabIndex = 270
        '
        'dgvSubitem
        '
        Me.dgvSubitem.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvSubitem.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvSubitem.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSubitem.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgvSubitem.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvSubitem.Location = New System.Drawing.Point(0, 0)
        Me.dgvSubitem.Name = "dgvSubitem"
        Me.dgvSubitem.AllowUserToAddRows = False
        Me.dgvSubitem.Size = New System.Drawing.Size(983, 230)
        Me.dgvSubitem.TabIndex = 215
        '
        'pnlMasterGrid
        '
        Me.pnlMasterGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMasterGrid.Controls.Add(Me.dgvMaster)
        Me.pnlMasterGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMasterGrid.Location = New System.Drawing.Point(0, 0)
        Me.pnlMasterGrid.Name = "pnlMasterGrid"
        Me.pnlMasterGrid.Size = New System.Drawing.Size(985, 250)
        Me.pnlMasterGrid.TabIndex = 269
        '
        'dgvMaster
        '
        Me.dgvMaster.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvMaster.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvMaster.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMaster.DefaultCellStyle = DataGridViewCellStyle7
        Me.dgvMaster.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvMaster.Location = New System.Drawing.Point(0, 0)
        Me.dgvMaster.Name = "dgvMaster"
        Me.dgvMaster.AllowUserToAddRows = False
        Me.dgvMaster.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMaster.Size = New System.Drawing.Size(983, 250)
        Me.dgvMaster.TabIndex = 93
        '
        'TabPageMenu
        '
        Me.TabPageMenu.Controls.Add(Me.pnlMenu)
        Me.TabPageMenu.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMenu.Name = "TabPageMenu"
        Me.TabPageMenu.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageMenu.Size = New System.Drawing.Size(991, 495)
        Me.TabPageMenu.TabIndex = 1
        Me.TabPageMenu.Text = "Menu"
        Me.TabPageMenu.UseVisualStyleBackColor = True
        '
        'pnlMenu
        '
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMenu.Controls.Add(Me.btnExit)
        Me.pnlMenu.Controls.Add(Me.btnSaveFiles)
        Me.pnlMenu.Controls.Add(Me.menuTree)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu.Location = New System.Drawing.Point(3, 3)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(985, 489)
        Me.pnlMenu.TabIndex = 218
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(752, 239)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(144, 30)
        Me.btnExit.TabIndex = 251
        Me.btnExit.Text = "&Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSaveFiles
        '
        Me.btnSaveFiles.Location = New System.Drawing.Point(752, 196)
        Me.btnSaveFiles.Name = "btnSaveFiles"
        Me.btnSaveFiles.Size = New System.Drawing.Size(144, 30)
        Me.btnSaveFiles.TabIndex = 250
        Me.btnSaveFiles.Text = "&Save To Selected Files"
        Me.btnSaveFiles.UseVisualStyleBackColor = True
        '
        'menuTree
        '
        Me.menuTree.BackColor = System.Drawing.SystemColors.Control
        Me.menuTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.menuTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.menuTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menuTree.FullRowSelect = True
        Me.menuTree.Location = New System.Drawing.Point(0, 0)
        Me.menuTree.Name = "menuTree"
        Me.menuTree.Size = New System.Drawing.Size(500, 487)
        Me.menuTree.TabIndex = 218
        '
        'TabPageImage
        '
        Me.TabPageImage.Controls.Add(Me.Label8)
        Me.TabPageImage.Controls.Add(Me.txtSize)
        Me.TabPageImage.Controls.Add(Me.Label7)
        Me.TabPageImage.Controls.Add(Me.Label6)
        Me.TabPageImage.Controls.Add(Me.btnImage)
        Me.TabPageImage.Controls.Add(Me.btnThumb)
        Me.TabPageImage.Controls.Add(Me.pbThumb)
        Me.TabPageImage.Controls.Add(Me.pbImage)
        Me.TabPageImage.Location = New System.Drawing.Point(4, 22)
        Me.TabPageImage.Name = "TabPageImage"
        Me.TabPageImage.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageImage.Size = New System.Drawing.Size(991, 495)
        Me.TabPageImage.TabIndex = 2
        Me.TabPageImage.Text = "Image"
        Me.TabPageImage.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label8.Location = New System.Drawing.Point(568, 133)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 24)
        Me.Label8.TabIndex = 286
        Me.Label8.Text = "Size"
        '
        'txtSize
        '
        Me.txtSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSize.Location = New System.Drawing.Point(568, 160)
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Size = New System.Drawing.Size(178, 38)
        Me.txtSize.TabIndex = 285
        Me.txtSize.Text = "60"
        Me.txtSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label7.Location = New System.Drawing.Point(322, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 24)
        Me.Label7.TabIndex = 284
        Me.Label7.Text = "Thumb"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.DarkBlue
        Me.Label6.Location = New System.Drawing.Point(46, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(62, 24)
        Me.Label6.TabIndex = 283
        Me.Label6.Text = "Image"
        '
        'btnImage
        '
        Me.btnImage.Location = New System.Drawing.Point(568, 50)
        Me.btnImage.Name = "btnImage"
        Me.btnImage.Size = New System.Drawing.Size(178, 46)
        Me.btnImage.TabIndex = 282
        Me.btnImage.Text = "Load Image"
        Me.btnImage.UseVisualStyleBackColor = True
        '
        'btnThumb
        '
        Me.btnThumb.Location = New System.Drawing.Point(568, 204)
        Me.btnThumb.Name = "btnThumb"
        Me.btnThumb.Size = New System.Drawing.Size(178, 46)
        Me.btnThumb.TabIndex = 281
        Me.btnThumb.Text = "Create Thumbnail"
        Me.btnThumb.UseVisualStyleBackColor = True
        '
        'pbThumb
        '
        Me.pbThumb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbThumb.Location = New System.Drawing.Point(322, 50)
        Me.pbThumb.Name = "pbThumb"
        Me.pbThumb.Size = New System.Drawing.Size(200, 200)
        Me.pbThumb.TabIndex = 1
        Me.pbThumb.TabStop = False
        '
        'pbImage
        '
        Me.pbImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbImage.Location = New System.Drawing.Point(46, 50)
        Me.pbImage.Name = "pbImage"
        Me.pbImage.Size = New System.Drawing.Size(200, 200)
        Me.pbImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbImage.TabIndex = 0
        Me.pbImage.TabStop = False
        '
        'TabPageEncrypt
        '
        Me.TabPageEncrypt.Controls.Add(Me.pnlEncrypt)
        Me.TabPageEncrypt.Location = New System.Drawing.Point(4, 22)
        Me.TabPageEncrypt.Name = "TabPageEncrypt"
        Me.TabPageEncrypt.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageEncrypt.Size = New System.Drawing.Size(991, 495)
        Me.TabPageEncrypt.TabIndex = 3
        Me.TabPageEncrypt.Text = "Encrypt"
        Me.TabPageEncrypt.UseVisualStyleBackColor = True
        '
        'pnlEncrypt
        '
        Me.pnlEncrypt.Controls.Add(Me.Label10)
        Me.pnlEncrypt.Controls.Add(Me.Label9)
        Me.pnlEncrypt.Controls.Add(Me.txtResult)
        Me.pnlEncrypt.Controls.Add(Me.txtText)
        Me.pnlEncrypt.Controls.Add(Me.btnDecrypt)
        Me.pnlEncrypt.Controls.Add(Me.btnEncrypt)
        Me.pnlEncrypt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlEncrypt.Location = New System.Drawing.Point(3, 3)
        Me.pnlEncrypt.Name = "pnlEncrypt"
        Me.pnlEncrypt.Size = New System.Drawing.Size(985, 489)
        Me.pnlEncrypt.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(37, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Result"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(28, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Text"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(88, 44)
        Me.txtResult.Name = "txtResult"
        Me.txtResult.Size = New System.Drawing.Size(506, 20)
        Me.txtResult.TabIndex = 3
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(88, 14)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(506, 20)
        Me.txtText.TabIndex = 2
        '
        'btnDecrypt
        '
        Me.btnDecrypt.Location = New System.Drawing.Point(600, 42)
        Me.btnDecrypt.Name = "btnDecrypt"
        Me.btnDecrypt.Size = New System.Drawing.Size(111, 25)
        Me.btnDecrypt.TabIndex = 1
        Me.btnDecrypt.Text = "Decrypt"
        Me.btnDecrypt.UseVisualStyleBackColor = True
        '
        'btnEncrypt
        '
        Me.btnEncrypt.Location = New System.Drawing.Point(600, 12)
        Me.btnEncrypt.Name = "btnEncrypt"
        Me.btnEncrypt.Size = New System.Drawing.Size(111, 25)
        Me.btnEncrypt.TabIndex = 0
        Me.btnEncrypt.Text = "Encrypt"
        Me.btnEncrypt.UseVisualStyleBackColor = True
        '
        'TabPageSetDefaults
        '
        Me.TabPageSetDefaults.Controls.Add(Me.pnlDefaults)
        Me.TabPageSetDefaults.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSetDefaults.Name = "TabPageSetDefaults"
        Me.TabPageSetDefaults.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSetDefaults.Size = New System.Drawing.Size(991, 495)
        Me.TabPageSetDefaults.TabIndex = 4
        Me.TabPageSetDefaults.Text = "Set Defaults"
        '
        'pnlDefaults
        '
        Me.pnlDefaults.Controls.Add(Me.pnlDefGrid)
        Me.pnlDefaults.Controls.Add(Me.pnlDefOptions)
        Me.pnlDefaults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDefaults.Location = New System.Drawing.Point(3, 3)
        Me.pnlDefaults.Name = "pnlDefaults"
        Me.pnlDefaults.Size = New System.Drawing.Size(985, 489)
        Me.pnlDefaults.TabIndex = 1
        '
        'pnlDefGrid
        '
        Me.pnlDefGrid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDefGrid.Controls.Add(Me.dgvDefDetail)
        Me.pnlDefGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDefGrid.Location = New System.Drawing.Point(0, 250)
        Me.pnlDefGrid.Name = "pnlDefGrid"
        Me.pnlDefGrid.Size = New System.Drawing.Size(985, 230)
        Me.pnlDefGrid.TabIndex = 270
        '
        'dgvDefDetail
        '
        Me.dgvDefDetail.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvDefDetail.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvDefDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDefDetail.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgvDefDetail.Dock = System.Windows.Forms.DockStyle.Top
        Me.dgvDefDetail.Location = New System.Drawing.Point(0, 0)
        Me.dgvDefDetail.Name = "dgvDefDetail"
        Me.dgvDefDetail.AllowUserToAddRows = False
        Me.dgvDefDetail.Size = New System.Drawing.Size(983, 230)
        Me.dgvDefDetail.TabIndex = 215
        '
        'pnlDefOptions
        '
        Me.pnlDefOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDefOptions.Controls.Add(Me.btnDefUpdate)
        Me.pnlDefOptions.Controls.Add(Me.btnDefSelect)
        Me.pnlDefOptions.Controls.Add(Me.btnDefSet)
        Me.pnlDefOptions.Controls.Add(Me.cmbDefGroup)
        Me.pnlDefOptions.Controls.Add(Me.btnDefClear)
        Me.pnlDefOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDefOptions.Location = New System.Drawing.Point(0, 0)
        Me.pnlDefOptions.Name = "pnlDefOptions"
        Me.pnlDefOptions.Size = New System.Drawing.Size(985, 250)
        Me.pnlDefOptions.TabIndex = 269
        '
        'btnDefUpdate
        '
        Me.btnDefUpdate.Location = New System.Drawing.Point(368, 44)
        Me.btnDefUpdate.Name = "btnDefUpdate"
        Me.btnDefUpdate.Size = New System.Drawing.Size(111, 25)
        Me.btnDefUpdate.TabIndex = 5
        Me.btnDefUpdate.Text = "Update"
        Me.btnDefUpdate.UseVisualStyleBackColor = True
        '
        'btnDefSelect
        '
        Me.btnDefSelect.Location = New System.Drawing.Point(17, 44)
        Me.btnDefSelect.Name = "btnDefSelect"
        Me.btnDefSelect.Size = New System.Drawing.Size(111, 25)
        Me.btnDefSelect.TabIndex = 4
        Me.btnDefSelect.Text = "Select"
        Me.btnDefSelect.UseVisualStyleBackColor = True
        '
        'btnDefSet
        '
        Me.btnDefSet.Location = New System.Drawing.Point(251, 44)
        Me.btnDefSet.Name = "btnDefSet"
        Me.btnDefSet.Size = New System.Drawing.Size(111, 25)
        Me.btnDefSet.TabIndex = 3
        Me.btnDefSet.Text = "Set Default"
        Me.btnDefSet.UseVisualStyleBackColor = True
        '
        'cmbDefGroup
        '
        Me.cmbDefGroup.FormattingEnabled = True
        Me.cmbDefGroup.Location = New System.Drawing.Point(17, 17)
        Me.cmbDefGroup.Name = "cmbDefGroup"
        Me.cmbDefGroup.Size = New System.Drawing.Size(462, 21)
        Me.cmbDefGroup.TabIndex = 2
        '
        'btnDefClear
        '
        Me.btnDefClear.Location = New System.Drawing.Point(134, 44)
        Me.btnDefClear.Name = "btnDefClear"
        Me.btnDefClear.Size = New System.Drawing.Size(111, 25)
        Me.btnDefClear.TabIndex = 1
        Me.btnDefClear.Text = "UnSelect"
        Me.btnDefClear.UseVisualStyleBackColor = True
        '
        'PnlHead
        '
        Me.PnlHead.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlHead.Controls.Add(Me.btnFileUpdate)
        Me.PnlHead.Controls.Add(Me.btnSelect)
        Me.PnlHead.Controls.Add(Me.Label5)
        Me.PnlHead.Controls.Add(Me.cmbSaveXorB)
        Me.PnlHead.Controls.Add(Me.Label4)
        Me.PnlHead.Controls.Add(Me.cmbSelectXorB)
        Me.PnlHead.Controls.Add(Me.Label3)
        Me.PnlHead.Controls.Add(Me.cmbDefFile)
        Me.PnlHead.Controls.Add(Me.Label2)
        Me.PnlHead.Controls.Add(Me.txtFileName_1)
        Me.PnlHead.Controls.Add(Me.Label1)
        Me.PnlHead.Controls.Add(Me.cmbSaveType)
        Me.PnlHead.Controls.Add(Me.txtFileName_2)
        Me.PnlHead.Controls.Add(Me.cmbFileType)
        Me.PnlHead.Controls.Add(Me.btnLoad)
        Me.PnlHead.Controls.Add(Me.cmbEditType)
        Me.PnlHead.Location = New System.Drawing.Point(3, 3)
        Me.PnlHead.Name = "PnlHead"
        Me.PnlHead.Size = New System.Drawing.Size(999, 126)
        Me.PnlHead.TabIndex = 272
        '
        'btnFileUpdate
        '
        Me.btnFileUpdate.Location = New System.Drawing.Point(794, 32)
        Me.btnFileUpdate.Name = "btnFileUpdate"
        Me.btnFileUpdate.Size = New System.Drawing.Size(197, 25)
        Me.btnFileUpdate.TabIndex = 281
        Me.btnFileUpdate.Text = "&Compare and Update Files"
        Me.btnFileUpdate.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(914, 63)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(77, 46)
        Me.btnSelect.TabIndex = 280
        Me.btnSelect.Text = "Select Custom File"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(551, 35)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 15)
        Me.Label5.TabIndex = 279
        Me.Label5.Text = "Save To Xml / Bin"
        '
        'cmbSaveXorB
        '
        Me.cmbSaveXorB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaveXorB.FormattingEnabled = True
        Me.cmbSaveXorB.Items.AddRange(New Object() {"XML", "TALDEREX"})
        Me.cmbSaveXorB.Location = New System.Drawing.Point(657, 35)
        Me.cmbSaveXorB.Name = "cmbSaveXorB"
        Me.cmbSaveXorB.Size = New System.Drawing.Size(131, 21)
        Me.cmbSaveXorB.TabIndex = 278
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(101, 35)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 15)
        Me.Label4.TabIndex = 277
        Me.Label4.Text = "Select From Xml / Bin"
        '
        'cmbSelectXorB
        '
        Me.cmbSelectXorB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectXorB.FormattingEnabled = True
        Me.cmbSelectXorB.Items.AddRange(New Object() {"XML", "TALDEREX"})
        Me.cmbSelectXorB.Location = New System.Drawing.Point(227, 35)
        Me.cmbSelectXorB.Name = "cmbSelectXorB"
        Me.cmbSelectXorB.Size = New System.Drawing.Size(131, 21)
        Me.cmbSelectXorB.TabIndex = 276
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(365, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 15)
        Me.Label3.TabIndex = 275
        Me.Label3.Text = "Select Default"
        '
        'cmbDefFile
        '
        Me.cmbDefFile.FormattingEnabled = True
        Me.cmbDefFile.Items.AddRange(New Object() {"UserUser", "UserSupervisor", "UserAdministrator", "CategoryUser", "CategorySupervisor", "CategoryAdministrator"})
        Me.cmbDefFile.Location = New System.Drawing.Point(364, 27)
        Me.cmbDefFile.Name = "cmbDefFile"
        Me.cmbDefFile.Size = New System.Drawing.Size(182, 21)
        Me.cmbDefFile.TabIndex = 274
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(551, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 15)
        Me.Label2.TabIndex = 273
        Me.Label2.Text = "Save To O / T"
        '
        'txtFileName_1
        '
        Me.txtFileName_1.Location = New System.Drawing.Point(10, 63)
        Me.txtFileName_1.Name = "txtFileName_1"
        Me.txtFileName_1.Size = New System.Drawing.Size(901, 20)
        Me.txtFileName_1.TabIndex = 267
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(101, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 15)
        Me.Label1.TabIndex = 272
        Me.Label1.Text = "Select From O /T"
        '
        'cmbSaveType
        '
        Me.cmbSaveType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSaveType.FormattingEnabled = True
        Me.cmbSaveType.Items.AddRange(New Object() {"Both O and T", "Selected Files"})
        Me.cmbSaveType.Location = New System.Drawing.Point(657, 5)
        Me.cmbSaveType.Name = "cmbSaveType"
        Me.cmbSaveType.Size = New System.Drawing.Size(131, 21)
        Me.cmbSaveType.TabIndex = 271
        '
        'txtFileName_2
        '
        Me.txtFileName_2.Location = New System.Drawing.Point(10, 89)
        Me.txtFileName_2.Name = "txtFileName_2"
        Me.txtFileName_2.Size = New System.Drawing.Size(901, 20)
        Me.txtFileName_2.TabIndex = 268
        '
        'cmbFileType
        '
        Me.cmbFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileType.FormattingEnabled = True
        Me.cmbFileType.Items.AddRange(New Object() {"Original", "Temporary"})
        Me.cmbFileType.Location = New System.Drawing.Point(228, 5)
        Me.cmbFileType.Name = "cmbFileType"
        Me.cmbFileType.Size = New System.Drawing.Size(131, 21)
        Me.cmbFileType.TabIndex = 270
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(794, 5)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(197, 23)
        Me.btnLoad.TabIndex = 269
        Me.btnLoad.Text = "&Load From Selected Files"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'cmbEditType
        '
        Me.cmbEditType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEditType.FormattingEnabled = True
        Me.cmbEditType.Items.AddRange(New Object() {"File Edit", "Menu Create", "Images Edit", "Set Defaults"})
        Me.cmbEditType.Location = New System.Drawing.Point(8, 21)
        Me.cmbEditType.Name = "cmbEditType"
        Me.cmbEditType.Size = New System.Drawing.Size(86, 21)
        Me.cmbEditType.TabIndex = 266
        '
        'settingsPanel
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1115, 665)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "settingsPanel"
        Me.ShowIcon = False
        Me.Text = "                     "
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpForm.ResumeLayout(False)
        Me.pnlipnFileEdit.ResumeLayout(False)
        Me.tsEdit.ResumeLayout(False)
        Me.tsEdit.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageFile.ResumeLayout(False)
        Me.pnlGridBase.ResumeLayout(False)
        Me.pnlSubGrid.ResumeLayout(False)
        CType(Me.dgvSubitem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMasterGrid.ResumeLayout(False)
        CType(Me.dgvMaster, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageMenu.ResumeLayout(False)
        Me.pnlMenu.ResumeLayout(False)
        Me.TabPageImage.ResumeLayout(False)
        Me.TabPageImage.PerformLayout()
        CType(Me.pbThumb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageEncrypt.ResumeLayout(False)
        Me.pnlEncrypt.ResumeLayout(False)
        Me.pnlEncrypt.PerformLayout()
        Me.TabPageSetDefaults.ResumeLayout(False)
        Me.pnlDefaults.ResumeLayout(False)
        Me.pnlDefGrid.ResumeLayout(False)
        CType(Me.dgvDefDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDefOptions.ResumeLayout(False)
        Me.PnlHead.ResumeLayout(False)
        Me.PnlHead.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
