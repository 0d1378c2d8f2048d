Partial Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TLPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlDetailGrid = New System.Windows.Forms.Panel()
        Me.dgvDetail = New DetailGrid()
        Me.pnlCPFile = New System.Windows.Forms.Panel()
        Me.TabCPFile = New System.Windows.Forms.TabControl()
        Me.tabPActivate = New System.Windows.Forms.TabPage()
        Me.pnlPageActivate = New System.Windows.Forms.Panel()
        Me.dgvSysCno = New System.Windows.Forms.DataGridView()
        Me.lblSysCno = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnDeleteSystem = New System.Windows.Forms.Button()
        Me.btnGenerateSystem = New System.Windows.Forms.Button()
        Me.btnSystemUpdate = New System.Windows.Forms.Button()
        Me.btnSystemDetail = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtClientName = New System.Windows.Forms.TextBox()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtConfirm = New System.Windows.Forms.TextBox()
        Me.btnDeleteActivate = New System.Windows.Forms.Button()
        Me.btnActivateUpdate = New System.Windows.Forms.Button()
        Me.btnActivateDetail = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPid = New System.Windows.Forms.TextBox()
        Me.TabPClient = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtUserConfirm = New System.Windows.Forms.TextBox()
        Me.btnUserDelete = New System.Windows.Forms.Button()
        Me.btnUserUpdate = New System.Windows.Forms.Button()
        Me.btnUserList = New System.Windows.Forms.Button()
        Me.tabPActivateCount = New System.Windows.Forms.TabPage()
        Me.pnlACBase = New System.Windows.Forms.Panel()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.dgvACList = New System.Windows.Forms.DataGridView()
        Me.pnlHead = New System.Windows.Forms.Panel()
        Me.btnACDetail = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCPid = New System.Windows.Forms.TextBox()
        Me.btnACRefresh = New System.Windows.Forms.Button()
        Me.tabPRegisterList = New System.Windows.Forms.TabPage()
        Me.pnlRegisterBase = New System.Windows.Forms.Panel()
        Me.pnlRegList = New System.Windows.Forms.Panel()
        Me.dgvRegList = New System.Windows.Forms.DataGridView()
        Me.pnlRegHead = New System.Windows.Forms.Panel()
        Me.btnRegDetail = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtRegPId = New System.Windows.Forms.TextBox()
        Me.btnRegList = New System.Windows.Forms.Button()
        Me.tabPValidate = New System.Windows.Forms.TabPage()
        Me.pnlValidateBase = New System.Windows.Forms.Panel()
        Me.pnlValidateGrid = New System.Windows.Forms.Panel()
        Me.dgvValidate = New System.Windows.Forms.DataGridView()
        Me.pnlValidateHead = New System.Windows.Forms.Panel()
        Me.btnValidateFlag = New System.Windows.Forms.Button()
        Me.btnValidateDetail = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtValPId = New System.Windows.Forms.TextBox()
        Me.btnValidateList = New System.Windows.Forms.Button()
        Me.tabPPSBSearch = New System.Windows.Forms.TabPage()
        Me.pnlPSBSearch = New System.Windows.Forms.Panel()
        Me.pnlPSBSGrid = New System.Windows.Forms.Panel()
        Me.dgvPSBList = New System.Windows.Forms.DataGridView()
        Me.plPSBSHead = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbACount = New System.Windows.Forms.RadioButton()
        Me.rbRegister = New System.Windows.Forms.RadioButton()
        Me.rbActivate = New System.Windows.Forms.RadioButton()
        Me.txtBasId = New System.Windows.Forms.TextBox()
        Me.txtSigId = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtProcId = New System.Windows.Forms.TextBox()
        Me.btnPSBSearch = New System.Windows.Forms.Button()
        Me.tabFlags = New System.Windows.Forms.TabPage()
        Me.spContFlags = New System.Windows.Forms.SplitContainer()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnFlagCreate = New System.Windows.Forms.Button()
        Me.btnFlagShow = New System.Windows.Forms.Button()
        Me.btnFlagUpdate = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtFlagConfirm = New System.Windows.Forms.TextBox()
        Me.dgvFlag = New System.Windows.Forms.DataGridView()
        Me.tabLog = New System.Windows.Forms.TabPage()
        Me.spContLog = New System.Windows.Forms.SplitContainer()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnLogShow = New System.Windows.Forms.Button()
        Me.txtLogPId = New System.Windows.Forms.TextBox()
        Me.dgvLog = New System.Windows.Forms.DataGridView()
        Me.tabContract = New System.Windows.Forms.TabPage()
        Me.spContContract = New System.Windows.Forms.SplitContainer()
        Me.btnContractFetch = New System.Windows.Forms.Button()
        Me.dgvContract = New System.Windows.Forms.DataGridView()
        Me.pnlPid = New System.Windows.Forms.Panel()
        Me.pnlPidList = New System.Windows.Forms.Panel()
        Me.dgvList = New System.Windows.Forms.DataGridView()
        Me.pnlPidOptions = New System.Windows.Forms.Panel()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnContractPush = New System.Windows.Forms.Button()
        Me.TLPanel1.SuspendLayout()
        Me.pnlDetailGrid.SuspendLayout()
        CType(Me.dgvDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCPFile.SuspendLayout()
        Me.TabCPFile.SuspendLayout()
        Me.tabPActivate.SuspendLayout()
        Me.pnlPageActivate.SuspendLayout()
        CType(Me.dgvSysCno, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPClient.SuspendLayout()
        Me.tabPActivateCount.SuspendLayout()
        Me.pnlACBase.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.dgvACList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHead.SuspendLayout()
        Me.tabPRegisterList.SuspendLayout()
        Me.pnlRegisterBase.SuspendLayout()
        Me.pnlRegList.SuspendLayout()
        CType(Me.dgvRegList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRegHead.SuspendLayout()
        Me.tabPValidate.SuspendLayout()
        Me.pnlValidateBase.SuspendLayout()
        Me.pnlValidateGrid.SuspendLayout()
        CType(Me.dgvValidate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlValidateHead.SuspendLayout()
        Me.tabPPSBSearch.SuspendLayout()
        Me.pnlPSBSearch.SuspendLayout()
        Me.pnlPSBSGrid.SuspendLayout()
        CType(Me.dgvPSBList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plPSBSHead.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tabFlags.SuspendLayout()
        CType(Me.spContFlags, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spContFlags.Panel1.SuspendLayout()
        Me.spContFlags.Panel2.SuspendLayout()
        Me.spContFlags.SuspendLayout()
        CType(Me.dgvFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabLog.SuspendLayout()
        CType(Me.spContLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spContLog.Panel1.SuspendLayout()
        Me.spContLog.Panel2.SuspendLayout()
        Me.spContLog.SuspendLayout()
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabContract.SuspendLayout()
        CType(Me.spContContract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spContContract.Panel1.SuspendLayout()
        Me.spContContract.Panel2.SuspendLayout()
        Me.spContContract.SuspendLayout()
        CType(Me.dgvContract, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPid.SuspendLayout()
        Me.pnlPidList.SuspendLayout()
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPidOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLPanel1
        '
        Me.TLPanel1.ColumnCount = 2
        Me.TLPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TLPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TLPanel1.Controls.Add(Me.pnlDetailGrid, 1, 1)
        Me.TLPanel1.Controls.Add(Me.pnlCPFile, 0, 0)
        Me.TLPanel1.Controls.Add(Me.pnlPid, 0, 1)
        Me.TLPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TLPanel1.Name = "TLPanel1"
        Me.TLPanel1.RowCount = 2
        Me.TLPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 419.0!))
        Me.TLPanel1.Size = New System.Drawing.Size(1115, 665)
        Me.TLPanel1.TabIndex = 0
        '
        'pnlDetailGrid
        '
        Me.pnlDetailGrid.Controls.Add(Me.dgvDetail)
        Me.pnlDetailGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDetailGrid.Location = New System.Drawing.Point(783, 249)
        Me.pnlDetailGrid.Name = "pnlDetailGrid"
        Me.pnlDetailGrid.Size = New System.Drawing.Size(329, 413)
        Me.pnlDetailGrid.TabIndex = 3
        '
        'dgvDetail
        '
        Me.dgvDetail.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvDetail.Location = New System.Drawing.Point(0, 0)
        Me.dgvDetail.Name = "dgvDetail"
        Me.dgvDetail.AllowUserToAddRows = False
        Me.dgvDetail.Size = New System.Drawing.Size(329, 413)
        Me.dgvDetail.TabIndex = 2
        '
        'pnlCPFile
        '
        Me.TLPanel1.SetColumnSpan(Me.pnlCPFile, 2)
        Me.pnlCPFile.Controls.Add(Me.TabCPFile)
        Me.pnlCPFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCPFile.Location = New System.Drawing.Point(3, 3)
        Me.pnlCPFile.Name = "pnlCPFile"
        Me.pnlCPFile.Size = New System.Drawing.Size(1109, 240)
        Me.pnlCPFile.TabIndex = 1
        '
        'TabCPFile
        '
        Me.TabCPFile.Controls.Add(Me.tabPActivate)
        Me.TabCPFile.Controls.Add(Me.TabPClient)
        Me.TabCPFile.Controls.Add(Me.tabPActivateCount)
        Me.TabCPFile.Controls.Add(Me.tabPRegisterList)
        Me.TabCPFile.Controls.Add(Me.tabPValidate)
        Me.TabCPFile.Controls.Add(Me.tabPPSBSearch)
        Me.TabCPFile.Controls.Add(Me.tabFlags)
        Me.TabCPFile.Controls.Add(Me.tabLog)
        Me.TabCPFile.Controls.Add(Me.tabContract)
        Me.TabCPFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCPFile.Location = New System.Drawing.Point(0, 0)
        Me.TabCPFile.Name = "TabCPFile"
        Me.TabCPFile.SelectedIndex = 0
        Me.TabCPFile.Size = New System.Drawing.Size(1109, 240)
        Me.TabCPFile.TabIndex = 2
        '
        'tabPActivate
        '
        Me.tabPActivate.Controls.Add(Me.pnlPageActivate)
        Me.tabPActivate.Location = New System.Drawing.Point(4, 22)
        Me.tabPActivate.Name = "tabPActivate"
        Me.tabPActivate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPActivate.Size = New System.Drawing.Size(1101, 214)
        Me.tabPActivate.TabIndex = 0
        Me.tabPActivate.Text = "Activate"
        Me.tabPActivate.UseVisualStyleBackColor = True
        '
        'pnlPageActivate
        '
        Me.pnlPageActivate.Controls.Add(Me.dgvSysCno)
        Me.pnlPageActivate.Controls.Add(Me.lblSysCno)
        Me.pnlPageActivate.Controls.Add(Me.Button5)
        Me.pnlPageActivate.Controls.Add(Me.Button4)
        Me.pnlPageActivate.Controls.Add(Me.Button2)
        Me.pnlPageActivate.Controls.Add(Me.Button1)
        Me.pnlPageActivate.Controls.Add(Me.btnDeleteSystem)
        Me.pnlPageActivate.Controls.Add(Me.btnGenerateSystem)
        Me.pnlPageActivate.Controls.Add(Me.btnSystemUpdate)
        Me.pnlPageActivate.Controls.Add(Me.btnSystemDetail)
        Me.pnlPageActivate.Controls.Add(Me.Label7)
        Me.pnlPageActivate.Controls.Add(Me.txtClientName)
        Me.pnlPageActivate.Controls.Add(Me.btnGenerate)
        Me.pnlPageActivate.Controls.Add(Me.Label5)
        Me.pnlPageActivate.Controls.Add(Me.Label4)
        Me.pnlPageActivate.Controls.Add(Me.txtConfirm)
        Me.pnlPageActivate.Controls.Add(Me.btnDeleteActivate)
        Me.pnlPageActivate.Controls.Add(Me.btnActivateUpdate)
        Me.pnlPageActivate.Controls.Add(Me.btnActivateDetail)
        Me.pnlPageActivate.Controls.Add(Me.Label1)
        Me.pnlPageActivate.Controls.Add(Me.txtPid)
        Me.pnlPageActivate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPageActivate.Location = New System.Drawing.Point(3, 3)
        Me.pnlPageActivate.Name = "pnlPageActivate"
        Me.pnlPageActivate.Size = New System.Drawing.Size(1095, 208)
        Me.pnlPageActivate.TabIndex = 0
        '
        'dgvSysCno
        '
        Me.dgvSysCno.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvSysCno.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSysCno.Location = New System.Drawing.Point(758, 3)
        Me.dgvSysCno.Name = "dgvSysCno"
        Me.dgvSysCno.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvSysCno.Size = New System.Drawing.Size(334, 162)
        Me.dgvSysCno.TabIndex = 29
        '
        'lblSysCno
        '
        Me.lblSysCno.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSysCno.Location = New System.Drawing.Point(844, 4)
        Me.lblSysCno.Name = "lblSysCno"
        Me.lblSysCno.Size = New System.Drawing.Size(248, 194)
        Me.lblSysCno.TabIndex = 28
        Me.lblSysCno.Text = "Text"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(368, 66)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(115, 23)
        Me.Button5.TabIndex = 27
        Me.Button5.Text = "Upload Web"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(248, 66)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(115, 23)
        Me.Button4.TabIndex = 26
        Me.Button4.Text = "Upload Localhost"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(124, 66)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(115, 23)
        Me.Button2.TabIndex = 24
        Me.Button2.Text = "Download Web"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(3, 66)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 23)
        Me.Button1.TabIndex = 23
        Me.Button1.Text = "Download Localhost"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnDeleteSystem
        '
        Me.btnDeleteSystem.Location = New System.Drawing.Point(622, 62)
        Me.btnDeleteSystem.Name = "btnDeleteSystem"
        Me.btnDeleteSystem.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteSystem.TabIndex = 22
        Me.btnDeleteSystem.Text = "Delete  System Detail"
        Me.btnDeleteSystem.UseVisualStyleBackColor = True
        '
        'btnGenerateSystem
        '
        Me.btnGenerateSystem.Location = New System.Drawing.Point(622, 4)
        Me.btnGenerateSystem.Name = "btnGenerateSystem"
        Me.btnGenerateSystem.Size = New System.Drawing.Size(130, 23)
        Me.btnGenerateSystem.TabIndex = 21
        Me.btnGenerateSystem.Text = "Create System Detail"
        Me.btnGenerateSystem.UseVisualStyleBackColor = True
        '
        'btnSystemUpdate
        '
        Me.btnSystemUpdate.Location = New System.Drawing.Point(622, 33)
        Me.btnSystemUpdate.Name = "btnSystemUpdate"
        Me.btnSystemUpdate.Size = New System.Drawing.Size(130, 23)
        Me.btnSystemUpdate.TabIndex = 20
        Me.btnSystemUpdate.Text = "Update System Detail"
        Me.btnSystemUpdate.UseVisualStyleBackColor = True
        '
        'btnSystemDetail
        '
        Me.btnSystemDetail.Location = New System.Drawing.Point(622, 91)
        Me.btnSystemDetail.Name = "btnSystemDetail"
        Me.btnSystemDetail.Size = New System.Drawing.Size(130, 23)
        Me.btnSystemDetail.TabIndex = 19
        Me.btnSystemDetail.Text = "Display System Detail"
        Me.btnSystemDetail.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(355, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(62, 13)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Clent Name"
        '
        'txtClientName
        '
        Me.txtClientName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtClientName.Location = New System.Drawing.Point(358, 28)
        Me.txtClientName.Name = "txtClientName"
        Me.txtClientName.Size = New System.Drawing.Size(125, 20)
        Me.txtClientName.TabIndex = 17
        Me.txtClientName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnGenerate
        '
        Me.btnGenerate.Location = New System.Drawing.Point(488, 4)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(130, 23)
        Me.btnGenerate.TabIndex = 15
        Me.btnGenerate.Text = "Create Activate Detail"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Confirmation Text"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "UPDATE/DELETE"
        '
        'txtConfirm
        '
        Me.txtConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtConfirm.Location = New System.Drawing.Point(124, 29)
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.Size = New System.Drawing.Size(215, 20)
        Me.txtConfirm.TabIndex = 11
        Me.txtConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnDeleteActivate
        '
        Me.btnDeleteActivate.Location = New System.Drawing.Point(488, 62)
        Me.btnDeleteActivate.Name = "btnDeleteActivate"
        Me.btnDeleteActivate.Size = New System.Drawing.Size(130, 23)
        Me.btnDeleteActivate.TabIndex = 10
        Me.btnDeleteActivate.Text = "Delete  Activate Detail"
        Me.btnDeleteActivate.UseVisualStyleBackColor = True
        '
        'btnActivateUpdate
        '
        Me.btnActivateUpdate.Location = New System.Drawing.Point(488, 33)
        Me.btnActivateUpdate.Name = "btnActivateUpdate"
        Me.btnActivateUpdate.Size = New System.Drawing.Size(130, 23)
        Me.btnActivateUpdate.TabIndex = 9
        Me.btnActivateUpdate.Text = "Update Activate Detail"
        Me.btnActivateUpdate.UseVisualStyleBackColor = True
        '
        'btnActivateDetail
        '
        Me.btnActivateDetail.Location = New System.Drawing.Point(488, 91)
        Me.btnActivateDetail.Name = "btnActivateDetail"
        Me.btnActivateDetail.Size = New System.Drawing.Size(130, 23)
        Me.btnActivateDetail.TabIndex = 8
        Me.btnActivateDetail.Text = "Display Activate Detail"
        Me.btnActivateDetail.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Product Id"
        '
        'txtPid
        '
        Me.txtPid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPid.Location = New System.Drawing.Point(124, 3)
        Me.txtPid.Name = "txtPid"
        Me.txtPid.Size = New System.Drawing.Size(215, 20)
        Me.txtPid.TabIndex = 4
        Me.txtPid.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TabPClient
        '
        Me.TabPClient.Controls.Add(Me.Label8)
        Me.TabPClient.Controls.Add(Me.Label9)
        Me.TabPClient.Controls.Add(Me.txtUserConfirm)
        Me.TabPClient.Controls.Add(Me.btnUserDelete)
        Me.TabPClient.Controls.Add(Me.btnUserUpdate)
        Me.TabPClient.Controls.Add(Me.btnUserList)
        Me.TabPClient.Location = New System.Drawing.Point(4, 22)
        Me.TabPClient.Name = "TabPClient"
        Me.TabPClient.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPClient.Size = New System.Drawing.Size(1101, 214)
        Me.TabPClient.TabIndex = 1
        Me.TabPClient.Text = "Activate User"
        Me.TabPClient.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(56, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Confirmation Text"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(47, 80)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(98, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "UPDATE/DELETE"
        '
        'txtUserConfirm
        '
        Me.txtUserConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserConfirm.Location = New System.Drawing.Point(16, 57)
        Me.txtUserConfirm.Name = "txtUserConfirm"
        Me.txtUserConfirm.Size = New System.Drawing.Size(172, 20)
        Me.txtUserConfirm.TabIndex = 14
        Me.txtUserConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnUserDelete
        '
        Me.btnUserDelete.Location = New System.Drawing.Point(209, 83)
        Me.btnUserDelete.Name = "btnUserDelete"
        Me.btnUserDelete.Size = New System.Drawing.Size(182, 22)
        Me.btnUserDelete.TabIndex = 12
        Me.btnUserDelete.Text = "Delete Selected User"
        Me.btnUserDelete.UseVisualStyleBackColor = True
        '
        'btnUserUpdate
        '
        Me.btnUserUpdate.Location = New System.Drawing.Point(209, 55)
        Me.btnUserUpdate.Name = "btnUserUpdate"
        Me.btnUserUpdate.Size = New System.Drawing.Size(182, 22)
        Me.btnUserUpdate.TabIndex = 11
        Me.btnUserUpdate.Text = "Update Selected User"
        Me.btnUserUpdate.UseVisualStyleBackColor = True
        '
        'btnUserList
        '
        Me.btnUserList.Location = New System.Drawing.Point(209, 27)
        Me.btnUserList.Name = "btnUserList"
        Me.btnUserList.Size = New System.Drawing.Size(182, 22)
        Me.btnUserList.TabIndex = 10
        Me.btnUserList.Text = "List Users"
        Me.btnUserList.UseVisualStyleBackColor = True
        '
        'tabPActivateCount
        '
        Me.tabPActivateCount.Controls.Add(Me.pnlACBase)
        Me.tabPActivateCount.Location = New System.Drawing.Point(4, 22)
        Me.tabPActivateCount.Name = "tabPActivateCount"
        Me.tabPActivateCount.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPActivateCount.Size = New System.Drawing.Size(1101, 214)
        Me.tabPActivateCount.TabIndex = 2
        Me.tabPActivateCount.Text = "ActivateCountList"
        Me.tabPActivateCount.UseVisualStyleBackColor = True
        '
        'pnlACBase
        '
        Me.pnlACBase.Controls.Add(Me.pnlGrid)
        Me.pnlACBase.Controls.Add(Me.pnlHead)
        Me.pnlACBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlACBase.Location = New System.Drawing.Point(3, 3)
        Me.pnlACBase.Name = "pnlACBase"
        Me.pnlACBase.Size = New System.Drawing.Size(1095, 208)
        Me.pnlACBase.TabIndex = 0
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.dgvACList)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlGrid.Location = New System.Drawing.Point(0, 28)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(1095, 180)
        Me.pnlGrid.TabIndex = 1
        '
        'dgvACList
        '
        Me.dgvACList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvACList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvACList.Location = New System.Drawing.Point(0, 0)
        Me.dgvACList.Name = "dgvACList"
        Me.dgvACList.AllowUserToAddRows = False
        Me.dgvACList.Size = New System.Drawing.Size(1095, 180)
        Me.dgvACList.TabIndex = 3
        '
        'pnlHead
        '
        Me.pnlHead.Controls.Add(Me.btnACDetail)
        Me.pnlHead.Controls.Add(Me.Label2)
        Me.pnlHead.Controls.Add(Me.txtCPid)
        Me.pnlHead.Controls.Add(Me.btnACRefresh)
        Me.pnlHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlHead.Name = "pnlHead"
        Me.pnlHead.Size = New System.Drawing.Size(1095, 28)
        Me.pnlHead.TabIndex = 0
        '
        'btnACDetail
        '
        Me.btnACDetail.Location = New System.Drawing.Point(447, 1)
        Me.btnACDetail.Name = "btnACDetail"
        Me.btnACDetail.Size = New System.Drawing.Size(300, 23)
        Me.btnACDetail.TabIndex = 9
        Me.btnACDetail.Text = "Display Detail of selected row"
        Me.btnACDetail.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Product Id"
        '
        'txtCPid
        '
        Me.txtCPid.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCPid.Location = New System.Drawing.Point(101, 5)
        Me.txtCPid.Name = "txtCPid"
        Me.txtCPid.Size = New System.Drawing.Size(177, 20)
        Me.txtCPid.TabIndex = 6
        Me.txtCPid.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnACRefresh
        '
        Me.btnACRefresh.Location = New System.Drawing.Point(296, 4)
        Me.btnACRefresh.Name = "btnACRefresh"
        Me.btnACRefresh.Size = New System.Drawing.Size(145, 20)
        Me.btnACRefresh.TabIndex = 1
        Me.btnACRefresh.Text = "Refresh List"
        Me.btnACRefresh.UseVisualStyleBackColor = True
        '
        'tabPRegisterList
        '
        Me.tabPRegisterList.Controls.Add(Me.pnlRegisterBase)
        Me.tabPRegisterList.Location = New System.Drawing.Point(4, 22)
        Me.tabPRegisterList.Name = "tabPRegisterList"
        Me.tabPRegisterList.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPRegisterList.Size = New System.Drawing.Size(1101, 214)
        Me.tabPRegisterList.TabIndex = 3
        Me.tabPRegisterList.Text = "ActivateRegisterList"
        Me.tabPRegisterList.UseVisualStyleBackColor = True
        '
        'pnlRegisterBase
        '
        Me.pnlRegisterBase.Controls.Add(Me.pnlRegList)
        Me.pnlRegisterBase.Controls.Add(Me.pnlRegHead)
        Me.pnlRegisterBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRegisterBase.Location = New System.Drawing.Point(3, 3)
        Me.pnlRegisterBase.Name = "pnlRegisterBase"
        Me.pnlRegisterBase.Size = New System.Drawing.Size(1095, 208)
        Me.pnlRegisterBase.TabIndex = 0
        '
        'pnlRegList
        '
        Me.pnlRegList.Controls.Add(Me.dgvRegList)
        Me.pnlRegList.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRegList.Location = New System.Drawing.Point(0, 36)
        Me.pnlRegList.Name = "pnlRegList"
        Me.pnlRegList.Size = New System.Drawing.Size(1095, 172)
        Me.pnlRegList.TabIndex = 1
        '
        'dgvRegList
        '
        Me.dgvRegList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvRegList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvRegList.Location = New System.Drawing.Point(0, 0)
        Me.dgvRegList.Name = "dgvRegList"
        Me.dgvRegList.AllowUserToAddRows = False
        Me.dgvRegList.Size = New System.Drawing.Size(1095, 172)
        Me.dgvRegList.TabIndex = 12
        '
        'pnlRegHead
        '
        Me.pnlRegHead.Controls.Add(Me.btnRegDetail)
        Me.pnlRegHead.Controls.Add(Me.Label3)
        Me.pnlRegHead.Controls.Add(Me.txtRegPId)
        Me.pnlRegHead.Controls.Add(Me.btnRegList)
        Me.pnlRegHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRegHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlRegHead.Name = "pnlRegHead"
        Me.pnlRegHead.Size = New System.Drawing.Size(1095, 36)
        Me.pnlRegHead.TabIndex = 0
        '
        'btnRegDetail
        '
        Me.btnRegDetail.Location = New System.Drawing.Point(447, 5)
        Me.btnRegDetail.Name = "btnRegDetail"
        Me.btnRegDetail.Size = New System.Drawing.Size(331, 23)
        Me.btnRegDetail.TabIndex = 14
        Me.btnRegDetail.Text = "Display Detail of selected row"
        Me.btnRegDetail.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Product Id"
        '
        'txtRegPId
        '
        Me.txtRegPId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRegPId.Location = New System.Drawing.Point(86, 8)
        Me.txtRegPId.Name = "txtRegPId"
        Me.txtRegPId.Size = New System.Drawing.Size(177, 20)
        Me.txtRegPId.TabIndex = 12
        Me.txtRegPId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnRegList
        '
        Me.btnRegList.Location = New System.Drawing.Point(296, 8)
        Me.btnRegList.Name = "btnRegList"
        Me.btnRegList.Size = New System.Drawing.Size(145, 20)
        Me.btnRegList.TabIndex = 10
        Me.btnRegList.Text = "Refresh List"
        Me.btnRegList.UseVisualStyleBackColor = True
        '
        'tabPValidate
        '
        Me.tabPValidate.Controls.Add(Me.pnlValidateBase)
        Me.tabPValidate.Location = New System.Drawing.Point(4, 22)
        Me.tabPValidate.Name = "tabPValidate"
        Me.tabPValidate.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPValidate.Size = New System.Drawing.Size(1101, 214)
        Me.tabPValidate.TabIndex = 4
        Me.tabPValidate.Text = "Validate"
        Me.tabPValidate.UseVisualStyleBackColor = True
        '
        'pnlValidateBase
        '
        Me.pnlValidateBase.Controls.Add(Me.pnlValidateGrid)
        Me.pnlValidateBase.Controls.Add(Me.pnlValidateHead)
        Me.pnlValidateBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlValidateBase.Location = New System.Drawing.Point(3, 3)
        Me.pnlValidateBase.Name = "pnlValidateBase"
        Me.pnlValidateBase.Size = New System.Drawing.Size(1095, 208)
        Me.pnlValidateBase.TabIndex = 1
        '
        'pnlValidateGrid
        '
        Me.pnlValidateGrid.Controls.Add(Me.dgvValidate)
        Me.pnlValidateGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlValidateGrid.Location = New System.Drawing.Point(0, 36)
        Me.pnlValidateGrid.Name = "pnlValidateGrid"
        Me.pnlValidateGrid.Size = New System.Drawing.Size(1095, 172)
        Me.pnlValidateGrid.TabIndex = 1
        '
        'dgvValidate
        '
        Me.dgvValidate.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValidate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvValidate.Location = New System.Drawing.Point(0, 0)
        Me.dgvValidate.Name = "dgvValidate"
        Me.dgvValidate.AllowUserToAddRows = False
        Me.dgvValidate.Size = New System.Drawing.Size(1095, 172)
        Me.dgvValidate.TabIndex = 12
        '
        'pnlValidateHead
        '
        Me.pnlValidateHead.Controls.Add(Me.btnValidateFlag)
        Me.pnlValidateHead.Controls.Add(Me.btnValidateDetail)
        Me.pnlValidateHead.Controls.Add(Me.Label10)
        Me.pnlValidateHead.Controls.Add(Me.txtValPId)
        Me.pnlValidateHead.Controls.Add(Me.btnValidateList)
        Me.pnlValidateHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlValidateHead.Location = New System.Drawing.Point(0, 0)
        Me.pnlValidateHead.Name = "pnlValidateHead"
        Me.pnlValidateHead.Size = New System.Drawing.Size(1095, 36)
        Me.pnlValidateHead.TabIndex = 0
        '
        'btnValidateFlag
        '
        Me.btnValidateFlag.Location = New System.Drawing.Point(492, 6)
        Me.btnValidateFlag.Name = "btnValidateFlag"
        Me.btnValidateFlag.Size = New System.Drawing.Size(223, 23)
        Me.btnValidateFlag.TabIndex = 15
        Me.btnValidateFlag.Text = "Generate Validate Flag"
        Me.btnValidateFlag.UseVisualStyleBackColor = True
        '
        'btnValidateDetail
        '
        Me.btnValidateDetail.Location = New System.Drawing.Point(263, 5)
        Me.btnValidateDetail.Name = "btnValidateDetail"
        Me.btnValidateDetail.Size = New System.Drawing.Size(223, 23)
        Me.btnValidateDetail.TabIndex = 14
        Me.btnValidateDetail.Text = "Display Detail of selected row"
        Me.btnValidateDetail.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Product No / ""NewId"""
        '
        'txtValPId
        '
        Me.txtValPId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValPId.Location = New System.Drawing.Point(6, 13)
        Me.txtValPId.Name = "txtValPId"
        Me.txtValPId.Size = New System.Drawing.Size(155, 20)
        Me.txtValPId.TabIndex = 12
        Me.txtValPId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnValidateList
        '
        Me.btnValidateList.Location = New System.Drawing.Point(177, 6)
        Me.btnValidateList.Name = "btnValidateList"
        Me.btnValidateList.Size = New System.Drawing.Size(80, 20)
        Me.btnValidateList.TabIndex = 10
        Me.btnValidateList.Text = "Refresh List"
        Me.btnValidateList.UseVisualStyleBackColor = True
        '
        'tabPPSBSearch
        '
        Me.tabPPSBSearch.Controls.Add(Me.pnlPSBSearch)
        Me.tabPPSBSearch.Location = New System.Drawing.Point(4, 22)
        Me.tabPPSBSearch.Name = "tabPPSBSearch"
        Me.tabPPSBSearch.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPPSBSearch.Size = New System.Drawing.Size(1101, 214)
        Me.tabPPSBSearch.TabIndex = 5
        Me.tabPPSBSearch.Text = "PSBSearch"
        Me.tabPPSBSearch.UseVisualStyleBackColor = True
        '
        'pnlPSBSearch
        '
        Me.pnlPSBSearch.Controls.Add(Me.pnlPSBSGrid)
        Me.pnlPSBSearch.Controls.Add(Me.plPSBSHead)
        Me.pnlPSBSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPSBSearch.Location = New System.Drawing.Point(3, 3)
        Me.pnlPSBSearch.Name = "pnlPSBSearch"
        Me.pnlPSBSearch.Size = New System.Drawing.Size(1095, 208)
        Me.pnlPSBSearch.TabIndex = 0
        '
        'pnlPSBSGrid
        '
        Me.pnlPSBSGrid.Controls.Add(Me.dgvPSBList)
        Me.pnlPSBSGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlPSBSGrid.Location = New System.Drawing.Point(0, 36)
        Me.pnlPSBSGrid.Name = "pnlPSBSGrid"
        Me.pnlPSBSGrid.Size = New System.Drawing.Size(1095, 172)
        Me.pnlPSBSGrid.TabIndex = 2
        '
        'dgvPSBList
        '
        Me.dgvPSBList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPSBList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPSBList.Location = New System.Drawing.Point(0, 0)
        Me.dgvPSBList.Name = "dgvPSBList"
        Me.dgvPSBList.AllowUserToAddRows = False
        Me.dgvPSBList.Size = New System.Drawing.Size(1095, 172)
        Me.dgvPSBList.TabIndex = 12
        '
        'plPSBSHead
        '
        Me.plPSBSHead.Controls.Add(Me.Label12)
        Me.plPSBSHead.Controls.Add(Me.Label11)
        Me.plPSBSHead.Controls.Add(Me.GroupBox1)
        Me.plPSBSHead.Controls.Add(Me.txtBasId)
        Me.plPSBSHead.Controls.Add(Me.txtSigId)
        Me.plPSBSHead.Controls.Add(Me.Label14)
        Me.plPSBSHead.Controls.Add(Me.txtProcId)
        Me.plPSBSHead.Controls.Add(Me.btnPSBSearch)
        Me.plPSBSHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.plPSBSHead.Location = New System.Drawing.Point(0, 0)
        Me.plPSBSHead.Name = "plPSBSHead"
        Me.plPSBSHead.Size = New System.Drawing.Size(1095, 36)
        Me.plPSBSHead.TabIndex = 1
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(371, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 13)
        Me.Label12.TabIndex = 19
        Me.Label12.Text = "Bas Id"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(187, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(34, 13)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Sig Id"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbACount)
        Me.GroupBox1.Controls.Add(Me.rbRegister)
        Me.GroupBox1.Controls.Add(Me.rbActivate)
        Me.GroupBox1.Location = New System.Drawing.Point(567, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 32)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'rbACount
        '
        Me.rbACount.AutoSize = True
        Me.rbACount.Location = New System.Drawing.Point(171, 10)
        Me.rbACount.Name = "rbACount"
        Me.rbACount.Size = New System.Drawing.Size(95, 17)
        Me.rbACount.TabIndex = 2
        Me.rbACount.TabStop = True
        Me.rbACount.Text = "Activate Count"
        Me.rbACount.UseVisualStyleBackColor = True
        '
        'rbRegister
        '
        Me.rbRegister.AutoSize = True
        Me.rbRegister.Location = New System.Drawing.Point(89, 10)
        Me.rbRegister.Name = "rbRegister"
        Me.rbRegister.Size = New System.Drawing.Size(64, 17)
        Me.rbRegister.TabIndex = 1
        Me.rbRegister.TabStop = True
        Me.rbRegister.Text = "Register"
        Me.rbRegister.UseVisualStyleBackColor = True
        '
        'rbActivate
        '
        Me.rbActivate.AutoSize = True
        Me.rbActivate.Location = New System.Drawing.Point(6, 10)
        Me.rbActivate.Name = "rbActivate"
        Me.rbActivate.Size = New System.Drawing.Size(64, 17)
        Me.rbActivate.TabIndex = 0
        Me.rbActivate.TabStop = True
        Me.rbActivate.Text = "Activate"
        Me.rbActivate.UseVisualStyleBackColor = True
        '
        'txtBasId
        '
        Me.txtBasId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBasId.Location = New System.Drawing.Point(374, 13)
        Me.txtBasId.Name = "txtBasId"
        Me.txtBasId.Size = New System.Drawing.Size(178, 20)
        Me.txtBasId.TabIndex = 16
        Me.txtBasId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtSigId
        '
        Me.txtSigId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSigId.Location = New System.Drawing.Point(190, 13)
        Me.txtSigId.Name = "txtSigId"
        Me.txtSigId.Size = New System.Drawing.Size(178, 20)
        Me.txtSigId.TabIndex = 15
        Me.txtSigId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(38, 13)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "ProcId"
        '
        'txtProcId
        '
        Me.txtProcId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProcId.Location = New System.Drawing.Point(6, 13)
        Me.txtProcId.Name = "txtProcId"
        Me.txtProcId.Size = New System.Drawing.Size(178, 20)
        Me.txtProcId.TabIndex = 12
        Me.txtProcId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnPSBSearch
        '
        Me.btnPSBSearch.Location = New System.Drawing.Point(845, 7)
        Me.btnPSBSearch.Name = "btnPSBSearch"
        Me.btnPSBSearch.Size = New System.Drawing.Size(80, 20)
        Me.btnPSBSearch.TabIndex = 10
        Me.btnPSBSearch.Text = "Refresh List"
        Me.btnPSBSearch.UseVisualStyleBackColor = True
        '
        'tabFlags
        '
        Me.tabFlags.Controls.Add(Me.spContFlags)
        Me.tabFlags.Location = New System.Drawing.Point(4, 22)
        Me.tabFlags.Margin = New System.Windows.Forms.Padding(0)
        Me.tabFlags.Name = "tabFlags"
        Me.tabFlags.Size = New System.Drawing.Size(1101, 214)
        Me.tabFlags.TabIndex = 6
        Me.tabFlags.Text = "Flags"
        Me.tabFlags.UseVisualStyleBackColor = True
        '
        'spContFlags
        '
        Me.spContFlags.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spContFlags.Location = New System.Drawing.Point(0, 0)
        Me.spContFlags.Margin = New System.Windows.Forms.Padding(0)
        Me.spContFlags.Name = "spContFlags"
        '
        'spContFlags.Panel1
        '
        Me.spContFlags.Panel1.Controls.Add(Me.Label13)
        Me.spContFlags.Panel1.Controls.Add(Me.btnFlagCreate)
        Me.spContFlags.Panel1.Controls.Add(Me.btnFlagShow)
        Me.spContFlags.Panel1.Controls.Add(Me.btnFlagUpdate)
        Me.spContFlags.Panel1.Controls.Add(Me.Label15)
        Me.spContFlags.Panel1.Controls.Add(Me.txtFlagConfirm)
        Me.spContFlags.Panel1MinSize = 40
        '
        'spContFlags.Panel2
        '
        Me.spContFlags.Panel2.Controls.Add(Me.dgvFlag)
        Me.spContFlags.Size = New System.Drawing.Size(1101, 214)
        Me.spContFlags.SplitterDistance = 400
        Me.spContFlags.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(92, 17)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 13)
        Me.Label13.TabIndex = 22
        Me.Label13.Text = "Confirmation Text"
        '
        'btnFlagCreate
        '
        Me.btnFlagCreate.Location = New System.Drawing.Point(243, 32)
        Me.btnFlagCreate.Name = "btnFlagCreate"
        Me.btnFlagCreate.Size = New System.Drawing.Size(107, 22)
        Me.btnFlagCreate.TabIndex = 23
        Me.btnFlagCreate.Text = "Create"
        Me.btnFlagCreate.UseVisualStyleBackColor = True
        '
        'btnFlagShow
        '
        Me.btnFlagShow.Location = New System.Drawing.Point(243, 8)
        Me.btnFlagShow.Name = "btnFlagShow"
        Me.btnFlagShow.Size = New System.Drawing.Size(107, 22)
        Me.btnFlagShow.TabIndex = 17
        Me.btnFlagShow.Text = "Show"
        Me.btnFlagShow.UseVisualStyleBackColor = True
        '
        'btnFlagUpdate
        '
        Me.btnFlagUpdate.Location = New System.Drawing.Point(243, 56)
        Me.btnFlagUpdate.Name = "btnFlagUpdate"
        Me.btnFlagUpdate.Size = New System.Drawing.Size(107, 22)
        Me.btnFlagUpdate.TabIndex = 18
        Me.btnFlagUpdate.Text = "Update"
        Me.btnFlagUpdate.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(111, 56)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(51, 13)
        Me.Label15.TabIndex = 21
        Me.Label15.Text = "UPDATE"
        '
        'txtFlagConfirm
        '
        Me.txtFlagConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFlagConfirm.Location = New System.Drawing.Point(50, 33)
        Me.txtFlagConfirm.Name = "txtFlagConfirm"
        Me.txtFlagConfirm.Size = New System.Drawing.Size(172, 20)
        Me.txtFlagConfirm.TabIndex = 20
        Me.txtFlagConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dgvFlag
        '
        Me.dgvFlag.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFlag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFlag.Location = New System.Drawing.Point(0, 0)
        Me.dgvFlag.Name = "dgvFlag"
        Me.dgvFlag.AllowUserToAddRows = False
        Me.dgvFlag.Size = New System.Drawing.Size(697, 214)
        Me.dgvFlag.TabIndex = 3
        '
        'tabLog
        '
        Me.tabLog.Controls.Add(Me.spContLog)
        Me.tabLog.Location = New System.Drawing.Point(4, 22)
        Me.tabLog.Name = "tabLog"
        Me.tabLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tabLog.Size = New System.Drawing.Size(1101, 214)
        Me.tabLog.TabIndex = 7
        Me.tabLog.Text = "Log"
        Me.tabLog.UseVisualStyleBackColor = True
        '
        'spContLog
        '
        Me.spContLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spContLog.Location = New System.Drawing.Point(3, 3)
        Me.spContLog.Margin = New System.Windows.Forms.Padding(0)
        Me.spContLog.Name = "spContLog"
        Me.spContLog.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spContLog.Panel1
        '
        Me.spContLog.Panel1.Controls.Add(Me.Label16)
        Me.spContLog.Panel1.Controls.Add(Me.btnLogShow)
        Me.spContLog.Panel1.Controls.Add(Me.txtLogPId)
        Me.spContLog.Panel1MinSize = 10
        '
        'spContLog.Panel2
        '
        Me.spContLog.Panel2.Controls.Add(Me.dgvLog)
        Me.spContLog.Size = New System.Drawing.Size(1095, 208)
        Me.spContLog.SplitterDistance = 42
        Me.spContLog.TabIndex = 35
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(11, 14)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 13)
        Me.Label16.TabIndex = 32
        Me.Label16.Text = "Product Id"
        '
        'btnLogShow
        '
        Me.btnLogShow.Location = New System.Drawing.Point(271, 9)
        Me.btnLogShow.Name = "btnLogShow"
        Me.btnLogShow.Size = New System.Drawing.Size(115, 23)
        Me.btnLogShow.TabIndex = 30
        Me.btnLogShow.Text = "Display Log"
        Me.btnLogShow.UseVisualStyleBackColor = True
        '
        'txtLogPId
        '
        Me.txtLogPId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLogPId.Location = New System.Drawing.Point(88, 10)
        Me.txtLogPId.Name = "txtLogPId"
        Me.txtLogPId.Size = New System.Drawing.Size(177, 20)
        Me.txtLogPId.TabIndex = 31
        Me.txtLogPId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'dgvLog
        '
        Me.dgvLog.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLog.Location = New System.Drawing.Point(0, 0)
        Me.dgvLog.Name = "dgvLog"
        Me.dgvLog.AllowUserToAddRows = False
        Me.dgvLog.Size = New System.Drawing.Size(1095, 162)
        Me.dgvLog.TabIndex = 33
        '
        'tabContract
        '
        Me.tabContract.Controls.Add(Me.spContContract)
        Me.tabContract.Location = New System.Drawing.Point(4, 22)
        Me.tabContract.Name = "tabContract"
        Me.tabContract.Padding = New System.Windows.Forms.Padding(3)
        Me.tabContract.Size = New System.Drawing.Size(1101, 214)
        Me.tabContract.TabIndex = 8
        Me.tabContract.Text = "Contract"
        Me.tabContract.UseVisualStyleBackColor = True
        '
        'spContContract
        '
        Me.spContContract.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spContContract.Location = New System.Drawing.Point(3, 3)
        Me.spContContract.Margin = New System.Windows.Forms.Padding(0)
        Me.spContContract.Name = "spContContract"
        Me.spContContract.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spContContract.Panel1
        '
        Me.spContContract.Panel1.Controls.Add(Me.btnContractPush)
        Me.spContContract.Panel1.Controls.Add(Me.btnContractFetch)
        Me.spContContract.Panel1MinSize = 10
        '
        'spContContract.Panel2
        '
        Me.spContContract.Panel2.Controls.Add(Me.dgvContract)
        Me.spContContract.Size = New System.Drawing.Size(1095, 208)
        Me.spContContract.SplitterDistance = 42
        Me.spContContract.TabIndex = 36
        '
        'btnContractFetch
        '
        Me.btnContractFetch.Location = New System.Drawing.Point(10, 9)
        Me.btnContractFetch.Name = "btnContractFetch"
        Me.btnContractFetch.Size = New System.Drawing.Size(115, 23)
        Me.btnContractFetch.TabIndex = 30
        Me.btnContractFetch.Text = "Fetch Duplicates"
        Me.btnContractFetch.UseVisualStyleBackColor = True
        '
        'dgvContract
        '
        Me.dgvContract.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvContract.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvContract.Location = New System.Drawing.Point(0, 0)
        Me.dgvContract.Name = "dgvContract"
        Me.dgvContract.Size = New System.Drawing.Size(1095, 162)
        Me.dgvContract.TabIndex = 33
        '
        'pnlPid
        '
        Me.pnlPid.Controls.Add(Me.pnlPidList)
        Me.pnlPid.Controls.Add(Me.pnlPidOptions)
        Me.pnlPid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPid.Location = New System.Drawing.Point(3, 249)
        Me.pnlPid.Name = "pnlPid"
        Me.pnlPid.Size = New System.Drawing.Size(774, 413)
        Me.pnlPid.TabIndex = 2
        '
        'pnlPidList
        '
        Me.pnlPidList.Controls.Add(Me.dgvList)
        Me.pnlPidList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPidList.Location = New System.Drawing.Point(0, 35)
        Me.pnlPidList.Name = "pnlPidList"
        Me.pnlPidList.Size = New System.Drawing.Size(774, 378)
        Me.pnlPidList.TabIndex = 2
        '
        'dgvList
        '
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvList.Location = New System.Drawing.Point(0, 0)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.AllowUserToAddRows = False
        Me.dgvList.Size = New System.Drawing.Size(774, 378)
        Me.dgvList.TabIndex = 1
        '
        'pnlPidOptions
        '
        Me.pnlPidOptions.Controls.Add(Me.txtSearch)
        Me.pnlPidOptions.Controls.Add(Me.btnRefresh)
        Me.pnlPidOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPidOptions.Location = New System.Drawing.Point(0, 0)
        Me.pnlPidOptions.Name = "pnlPidOptions"
        Me.pnlPidOptions.Size = New System.Drawing.Size(774, 35)
        Me.pnlPidOptions.TabIndex = 1
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearch.Location = New System.Drawing.Point(365, 7)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(215, 20)
        Me.txtSearch.TabIndex = 12
        Me.txtSearch.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(7, 7)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(118, 20)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh List"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnContractPush
        '
        Me.btnContractPush.Location = New System.Drawing.Point(144, 9)
        Me.btnContractPush.Name = "btnContractPush"
        Me.btnContractPush.Size = New System.Drawing.Size(115, 23)
        Me.btnContractPush.TabIndex = 31
        Me.btnContractPush.Text = "Push Contract"
        Me.btnContractPush.UseVisualStyleBackColor = True
        '
        'galreniaFileManager
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1115, 665)
        Me.ControlBox = False
        Me.Controls.Add(Me.TLPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "galreniaFileManager"
        Me.ShowIcon = False
        Me.TLPanel1.ResumeLayout(False)
        Me.pnlDetailGrid.ResumeLayout(False)
        CType(Me.dgvDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCPFile.ResumeLayout(False)
        Me.TabCPFile.ResumeLayout(False)
        Me.tabPActivate.ResumeLayout(False)
        Me.pnlPageActivate.ResumeLayout(False)
        Me.pnlPageActivate.PerformLayout()
        CType(Me.dgvSysCno, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPClient.ResumeLayout(False)
        Me.TabPClient.PerformLayout()
        Me.tabPActivateCount.ResumeLayout(False)
        Me.pnlACBase.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        CType(Me.dgvACList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHead.ResumeLayout(False)
        Me.pnlHead.PerformLayout()
        Me.tabPRegisterList.ResumeLayout(False)
        Me.pnlRegisterBase.ResumeLayout(False)
        Me.pnlRegList.ResumeLayout(False)
        CType(Me.dgvRegList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRegHead.ResumeLayout(False)
        Me.pnlRegHead.PerformLayout()
        Me.tabPValidate.ResumeLayout(False)
        Me.pnlValidateBase.ResumeLayout(False)
        Me.pnlValidateGrid.ResumeLayout(False)
        CType(Me.dgvValidate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlValidateHead.ResumeLayout(False)
        Me.pnlValidateHead.PerformLayout()
        Me.tabPPSBSearch.ResumeLayout(False)
        Me.pnlPSBSearch.ResumeLayout(False)
        Me.pnlPSBSGrid.ResumeLayout(False)
        CType(Me.dgvPSBList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plPSBSHead.ResumeLayout(False)
        Me.plPSBSHead.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tabFlags.ResumeLayout(False)
        Me.spContFlags.Panel1.ResumeLayout(False)
        Me.spContFlags.Panel1.PerformLayout()
        Me.spContFlags.Panel2.ResumeLayout(False)
        CType(Me.spContFlags, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spContFlags.ResumeLayout(False)
        CType(Me.dgvFlag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabLog.ResumeLayout(False)
        Me.spContLog.Panel1.ResumeLayout(False)
        Me.spContLog.Panel1.PerformLayout()
        Me.spContLog.Panel2.ResumeLayout(False)
        CType(Me.spContLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spContLog.ResumeLayout(False)
        CType(Me.dgvLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabContract.ResumeLayout(False)
        Me.spContContract.Panel1.ResumeLayout(False)
        Me.spContContract.Panel2.ResumeLayout(False)
        CType(Me.spContContract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spContContract.ResumeLayout(False)
        CType(Me.dgvContract, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPid.ResumeLayout(False)
        Me.pnlPidList.ResumeLayout(False)
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPidOptions.ResumeLayout(False)
        Me.pnlPidOptions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
