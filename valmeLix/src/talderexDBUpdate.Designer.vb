Partial Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlpForm = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLog = New System.Windows.Forms.Panel()
        Me.tlpControls = New System.Windows.Forms.TableLayoutPanel()
        Me.tcTop = New System.Windows.Forms.TabControl()
        Me.tptErrorLog = New System.Windows.Forms.TabPage()
        Me.rtbErrorLog = New System.Windows.Forms.RichTextBox()
        Me.tptschmatbl = New System.Windows.Forms.TabPage()
        Me.dgvTable = New System.Windows.Forms.DataGridView()
        Me.dgvSchema = New System.Windows.Forms.DataGridView()
        Me.tptOther = New System.Windows.Forms.TabPage()
        Me.pnlLogTop = New System.Windows.Forms.Panel()
        Me.pnlClientIP = New System.Windows.Forms.Panel()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIPVersion = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIPVersion = New System.Windows.Forms.TextBox()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbSingleDBName = New System.Windows.Forms.TextBox()
        Me.tptUpdate = New System.Windows.Forms.TabPage()
        Me.pnlUpdate = New System.Windows.Forms.Panel()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.txtValue = New System.Windows.Forms.TextBox()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.cmbUpdate = New System.Windows.Forms.ComboBox()
        Me.tcBottom = New System.Windows.Forms.TabControl()
        Me.tpbLog = New System.Windows.Forms.TabPage()
        Me.pnlConfirmation = New System.Windows.Forms.Panel()
        Me.lnklblProceed = New System.Windows.Forms.LinkLabel()
        Me.lblPW = New System.Windows.Forms.Label()
        Me.txtConfirm = New System.Windows.Forms.TextBox()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.tpbOperations = New System.Windows.Forms.TabPage()
        Me.pnlLogDB = New System.Windows.Forms.Panel()
        Me.lnklblLogUpdateFields_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogResetFields_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogRefreshFields_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogBlockTrigger_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogDropTrigger_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.tbLogDBName = New System.Windows.Forms.TextBox()
        Me.lnklblLogSetDefaults_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.tbLogDelete = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbLogCloseDate = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbLogTimeStamp = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tbLogFlag = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lnklblLogCreateDb_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogGetDefaults_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogTrigger_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lblMessage_SubHead = New System.Windows.Forms.Label()
        Me.pnlWBControls = New System.Windows.Forms.Panel()
        Me.btnSelectFile_Highlight = New System.Windows.Forms.Button()
        Me.lblToPath = New System.Windows.Forms.Label()
        Me.btnSelectTo_Highlight = New System.Windows.Forms.Button()
        Me.grpboxOption = New System.Windows.Forms.GroupBox()
        Me.chkboxData = New System.Windows.Forms.CheckBox()
        Me.chkboxRoutines = New System.Windows.Forms.CheckBox()
        Me.chkboxEvents = New System.Windows.Forms.CheckBox()
        Me.chkboxTriggers = New System.Windows.Forms.CheckBox()
        Me.txtToPath = New System.Windows.Forms.TextBox()
        Me.btnBackUp_Highlight = New System.Windows.Forms.Button()
        Me.pnlWBActions = New System.Windows.Forms.Panel()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.rtbValue = New System.Windows.Forms.RichTextBox()
        Me.rtbQuery = New System.Windows.Forms.RichTextBox()
        Me.cmbAction = New System.Windows.Forms.ComboBox()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.txtTable = New System.Windows.Forms.TextBox()
        Me.txtSchema = New System.Windows.Forms.TextBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.tpbData = New System.Windows.Forms.TabPage()
        Me.dgvData = New System.Windows.Forms.DataGridView()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.pb2 = New System.Windows.Forms.ProgressBar()
        Me.lnklblExit_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblStructure_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblStructure1_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblBalance_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblSyncDefTbl_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblCreateSingleDb_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnkLblCreateSyncDbs_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblExportDatastoSingledb_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblResetDefaults_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblRemovePartition_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblDropTriggers_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblAutono_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblSno_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblAIRemove_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblVersion_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblSynckTracking_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblLogSettings_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblExecuteScript_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblBrTno_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblWB_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblDump_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblRestore_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblRefresh_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientHost1_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientHost2_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientPath_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientStatus_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientUpdate_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblClientInitialize_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblUpdateFilePath_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.tlpForm.SuspendLayout()
        Me.pnlLog.SuspendLayout()
        Me.tlpControls.SuspendLayout()
        Me.tcTop.SuspendLayout()
        Me.tptErrorLog.SuspendLayout()
        Me.tptschmatbl.SuspendLayout()
        CType(Me.dgvTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSchema, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tptOther.SuspendLayout()
        Me.pnlLogTop.SuspendLayout()
        Me.pnlClientIP.SuspendLayout()
        Me.tptUpdate.SuspendLayout()
        Me.pnlUpdate.SuspendLayout()
        Me.tcBottom.SuspendLayout()
        Me.tpbLog.SuspendLayout()
        Me.pnlConfirmation.SuspendLayout()
        Me.tpbOperations.SuspendLayout()
        Me.pnlLogDB.SuspendLayout()
        Me.pnlWBControls.SuspendLayout()
        Me.grpboxOption.SuspendLayout()
        Me.pnlWBActions.SuspendLayout()
        Me.tpbData.SuspendLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpForm
        '
        Me.tlpForm.ColumnCount = 2
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpForm.Controls.Add(Me.pnlLog, 0, 0)
        Me.tlpForm.Controls.Add(Me.pnlMenu, 1, 0)
        Me.tlpForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpForm.Location = New System.Drawing.Point(0, 0)
        Me.tlpForm.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpForm.Name = "tlpForm"
        Me.tlpForm.RowCount = 2
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpForm.Size = New System.Drawing.Size(840, 620)
        Me.tlpForm.TabIndex = 3
        '
        'pnlLog
        '
        Me.pnlLog.Controls.Add(Me.tlpControls)
        Me.pnlLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLog.Location = New System.Drawing.Point(0, 0)
        Me.pnlLog.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLog.Name = "pnlLog"
        Me.pnlLog.Size = New System.Drawing.Size(672, 600)
        Me.pnlLog.TabIndex = 4
        '
        'tlpControls
        '
        Me.tlpControls.ColumnCount = 1
        Me.tlpControls.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpControls.Controls.Add(Me.tcTop, 0, 0)
        Me.tlpControls.Controls.Add(Me.tcBottom, 0, 1)
        Me.tlpControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpControls.Location = New System.Drawing.Point(0, 0)
        Me.tlpControls.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpControls.Name = "tlpControls"
        Me.tlpControls.RowCount = 3
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpControls.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpControls.Size = New System.Drawing.Size(672, 600)
        Me.tlpControls.TabIndex = 16
        '
        'tcTop
        '
        Me.tcTop.Controls.Add(Me.tptErrorLog)
        Me.tcTop.Controls.Add(Me.tptschmatbl)
        Me.tcTop.Controls.Add(Me.tptOther)
        Me.tcTop.Controls.Add(Me.tptUpdate)
        Me.tcTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcTop.Location = New System.Drawing.Point(0, 0)
        Me.tcTop.Margin = New System.Windows.Forms.Padding(0)
        Me.tcTop.Name = "tcTop"
        Me.tcTop.SelectedIndex = 0
        Me.tcTop.Size = New System.Drawing.Size(672, 290)
        Me.tcTop.TabIndex = 14
        Me.tcTop.Visible = False
        '
        'tptErrorLog
        '
        Me.tptErrorLog.Controls.Add(Me.rtbErrorLog)
        Me.tptErrorLog.Location = New System.Drawing.Point(4, 22)
        Me.tptErrorLog.Margin = New System.Windows.Forms.Padding(0)
        Me.tptErrorLog.Name = "tptErrorLog"
        Me.tptErrorLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tptErrorLog.Size = New System.Drawing.Size(664, 264)
        Me.tptErrorLog.TabIndex = 1
        Me.tptErrorLog.Text = "Error Log"
        Me.tptErrorLog.UseVisualStyleBackColor = True
        '
        'rtbErrorLog
        '
        Me.rtbErrorLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbErrorLog.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbErrorLog.Location = New System.Drawing.Point(3, 3)
        Me.rtbErrorLog.Name = "rtbErrorLog"
        Me.rtbErrorLog.Size = New System.Drawing.Size(658, 258)
        Me.rtbErrorLog.TabIndex = 2
        Me.rtbErrorLog.Text = ""
        '
        'tptschmatbl
        '
        Me.tptschmatbl.Controls.Add(Me.dgvTable)
        Me.tptschmatbl.Controls.Add(Me.dgvSchema)
        Me.tptschmatbl.Location = New System.Drawing.Point(4, 22)
        Me.tptschmatbl.Margin = New System.Windows.Forms.Padding(0)
        Me.tptschmatbl.Name = "tptschmatbl"
        Me.tptschmatbl.Padding = New System.Windows.Forms.Padding(3)
        Me.tptschmatbl.Size = New System.Drawing.Size(664, 264)
        Me.tptschmatbl.TabIndex = 0
        Me.tptschmatbl.Text = "Schema Tables"
        Me.tptschmatbl.UseVisualStyleBackColor = True
        '
        'dgvTable
        '
        Me.dgvTable.AllowUserToAddRows = False
        Me.dgvTable.AllowUserToDeleteRows = False
        Me.dgvTable.AllowUserToResizeRows = False
        Me.dgvTable.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTable.Dock = System.Windows.Forms.DockStyle.Left
        Me.dgvTable.Location = New System.Drawing.Point(253, 3)
        Me.dgvTable.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvTable.Name = "dgvTable"
        Me.dgvTable.RowHeadersVisible = False
        Me.dgvTable.RowHeadersWidth = 20
        Me.dgvTable.Size = New System.Drawing.Size(405, 258)
        Me.dgvTable.TabIndex = 15
        '
        'dgvSchema
        '
        Me.dgvSchema.AllowUserToAddRows = False
        Me.dgvSchema.AllowUserToDeleteRows = False
        Me.dgvSchema.AllowUserToResizeRows = False
        Me.dgvSchema.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchema.Dock = System.Windows.Forms.DockStyle.Left
        Me.dgvSchema.Location = New System.Drawing.Point(3, 3)
        Me.dgvSchema.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvSchema.Name = "dgvSchema"
        Me.dgvSchema.RowHeadersVisible = False
        Me.dgvSchema.RowHeadersWidth = 20
        Me.dgvSchema.Size = New System.Drawing.Size(250, 258)
        Me.dgvSchema.TabIndex = 14
        '
        'tptOther
        '
        Me.tptOther.Controls.Add(Me.pnlLogTop)
        Me.tptOther.Location = New System.Drawing.Point(4, 22)
        Me.tptOther.Margin = New System.Windows.Forms.Padding(0)
        Me.tptOther.Name = "tptOther"
        Me.tptOther.Padding = New System.Windows.Forms.Padding(3)
        Me.tptOther.Size = New System.Drawing.Size(664, 264)
        Me.tptOther.TabIndex = 2
        Me.tptOther.Text = "Other"
        Me.tptOther.UseVisualStyleBackColor = True
        '
        'pnlLogTop
        '
        Me.pnlLogTop.Controls.Add(Me.pnlClientIP)
        Me.pnlLogTop.Controls.Add(Me.Label2)
        Me.pnlLogTop.Controls.Add(Me.tbSingleDBName)
        Me.pnlLogTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLogTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlLogTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLogTop.Name = "pnlLogTop"
        Me.pnlLogTop.Size = New System.Drawing.Size(658, 258)
        Me.pnlLogTop.TabIndex = 17
        '
        'pnlClientIP
        '
        Me.pnlClientIP.Controls.Add(Me.txtVersion)
        Me.pnlClientIP.Controls.Add(Me.Label1)
        Me.pnlClientIP.Controls.Add(Me.lblIPVersion)
        Me.pnlClientIP.Controls.Add(Me.txtCompany)
        Me.pnlClientIP.Controls.Add(Me.Label6)
        Me.pnlClientIP.Controls.Add(Me.Label3)
        Me.pnlClientIP.Controls.Add(Me.txtIPVersion)
        Me.pnlClientIP.Controls.Add(Me.txtClient)
        Me.pnlClientIP.Controls.Add(Me.lblClient)
        Me.pnlClientIP.Controls.Add(Me.Label4)
        Me.pnlClientIP.Controls.Add(Me.lblCompany)
        Me.pnlClientIP.Controls.Add(Me.lblVersion)
        Me.pnlClientIP.Location = New System.Drawing.Point(8, 32)
        Me.pnlClientIP.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClientIP.Name = "pnlClientIP"
        Me.pnlClientIP.Size = New System.Drawing.Size(247, 124)
        Me.pnlClientIP.TabIndex = 29
        '
        'txtVersion
        '
        Me.txtVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVersion.Location = New System.Drawing.Point(77, 4)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(92, 26)
        Me.txtVersion.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Version"
        '
        'lblIPVersion
        '
        Me.lblIPVersion.AutoSize = True
        Me.lblIPVersion.Location = New System.Drawing.Point(174, 88)
        Me.lblIPVersion.Name = "lblIPVersion"
        Me.lblIPVersion.Size = New System.Drawing.Size(55, 13)
        Me.lblIPVersion.TabIndex = 25
        Me.lblIPVersion.Text = "IP Version"
        '
        'txtCompany
        '
        Me.txtCompany.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompany.Location = New System.Drawing.Point(77, 32)
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(92, 26)
        Me.txtCompany.TabIndex = 16
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "IP Version"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Company ID"
        '
        'txtIPVersion
        '
        Me.txtIPVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIPVersion.Location = New System.Drawing.Point(77, 88)
        Me.txtIPVersion.Name = "txtIPVersion"
        Me.txtIPVersion.Size = New System.Drawing.Size(92, 26)
        Me.txtIPVersion.TabIndex = 23
        '
        'txtClient
        '
        Me.txtClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClient.Location = New System.Drawing.Point(77, 60)
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Size = New System.Drawing.Size(92, 26)
        Me.txtClient.TabIndex = 18
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.Location = New System.Drawing.Point(174, 60)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(47, 13)
        Me.lblClient.TabIndex = 22
        Me.lblClient.Text = "Client ID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Client ID"
        '
        'lblCompany
        '
        Me.lblCompany.AutoSize = True
        Me.lblCompany.Location = New System.Drawing.Point(174, 32)
        Me.lblCompany.Name = "lblCompany"
        Me.lblCompany.Size = New System.Drawing.Size(65, 13)
        Me.lblCompany.TabIndex = 21
        Me.lblCompany.Text = "Company ID"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(174, 4)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(42, 13)
        Me.lblVersion.TabIndex = 20
        Me.lblVersion.Text = "Version"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Single DBS Name"
        '
        'tbSingleDBName
        '
        Me.tbSingleDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbSingleDBName.Location = New System.Drawing.Point(103, 3)
        Me.tbSingleDBName.Name = "tbSingleDBName"
        Me.tbSingleDBName.Size = New System.Drawing.Size(552, 26)
        Me.tbSingleDBName.TabIndex = 12
        '
        'tptUpdate
        '
        Me.tptUpdate.Controls.Add(Me.pnlUpdate)
        Me.tptUpdate.Location = New System.Drawing.Point(4, 22)
        Me.tptUpdate.Name = "tptUpdate"
        Me.tptUpdate.Padding = New System.Windows.Forms.Padding(3)
        Me.tptUpdate.Size = New System.Drawing.Size(664, 264)
        Me.tptUpdate.TabIndex = 3
        Me.tptUpdate.Text = "Update"
        Me.tptUpdate.UseVisualStyleBackColor = True
        '
        'pnlUpdate
        '
        Me.pnlUpdate.Controls.Add(Me.lblValue)
        Me.pnlUpdate.Controls.Add(Me.txtValue)
        Me.pnlUpdate.Controls.Add(Me.btnUpdate)
        Me.pnlUpdate.Controls.Add(Me.cmbUpdate)
        Me.pnlUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUpdate.Location = New System.Drawing.Point(3, 3)
        Me.pnlUpdate.Name = "pnlUpdate"
        Me.pnlUpdate.Size = New System.Drawing.Size(658, 258)
        Me.pnlUpdate.TabIndex = 0
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(9, 74)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(63, 13)
        Me.lblValue.TabIndex = 22
        Me.lblValue.Text = "Label Value"
        Me.lblValue.Visible = False
        '
        'txtValue
        '
        Me.txtValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValue.Location = New System.Drawing.Point(9, 90)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(488, 26)
        Me.txtValue.TabIndex = 21
        Me.txtValue.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(9, 8)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(217, 26)
        Me.btnUpdate.TabIndex = 20
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'cmbUpdate
        '
        Me.cmbUpdate.FormattingEnabled = True
        Me.cmbUpdate.Location = New System.Drawing.Point(9, 40)
        Me.cmbUpdate.Name = "cmbUpdate"
        Me.cmbUpdate.Size = New System.Drawing.Size(488, 21)
        Me.cmbUpdate.TabIndex = 0
        '
        'tcBottom
        '
        Me.tcBottom.Controls.Add(Me.tpbLog)
        Me.tcBottom.Controls.Add(Me.tpbOperations)
        Me.tcBottom.Controls.Add(Me.tpbData)
        Me.tcBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcBottom.Location = New System.Drawing.Point(3, 293)
        Me.tcBottom.Name = "tcBottom"
        Me.tcBottom.SelectedIndex = 0
        Me.tcBottom.Size = New System.Drawing.Size(666, 284)
        Me.tcBottom.TabIndex = 15
        Me.tcBottom.Visible = False
        '
        'tpbLog
        '
        Me.tpbLog.Controls.Add(Me.pnlConfirmation)
        Me.tpbLog.Controls.Add(Me.rtbLog)
        Me.tpbLog.Location = New System.Drawing.Point(4, 22)
        Me.tpbLog.Margin = New System.Windows.Forms.Padding(0)
        Me.tpbLog.Name = "tpbLog"
        Me.tpbLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tpbLog.Size = New System.Drawing.Size(658, 258)
        Me.tpbLog.TabIndex = 0
        Me.tpbLog.Text = "Log"
        Me.tpbLog.UseVisualStyleBackColor = True
        '
        'pnlConfirmation
        '
        Me.pnlConfirmation.Controls.Add(Me.lnklblProceed)
        Me.pnlConfirmation.Controls.Add(Me.lblPW)
        Me.pnlConfirmation.Controls.Add(Me.txtConfirm)
        Me.pnlConfirmation.Location = New System.Drawing.Point(122, 98)
        Me.pnlConfirmation.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlConfirmation.Name = "pnlConfirmation"
        Me.pnlConfirmation.Size = New System.Drawing.Size(404, 72)
        Me.pnlConfirmation.TabIndex = 4
        Me.pnlConfirmation.Visible = False
        '
        'lnklblProceed
        '
        Me.lnklblProceed.AutoSize = True
        Me.lnklblProceed.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblProceed.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblProceed.LinkColor = System.Drawing.Color.Blue
        Me.lnklblProceed.Location = New System.Drawing.Point(307, 23)
        Me.lnklblProceed.Name = "lnklblProceed"
        Me.lnklblProceed.Size = New System.Drawing.Size(58, 15)
        Me.lnklblProceed.TabIndex = 6
        Me.lnklblProceed.TabStop = True
        Me.lnklblProceed.Text = "PROCEED"
        '
        'lblPW
        '
        Me.lblPW.AutoSize = True
        Me.lblPW.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPW.Location = New System.Drawing.Point(47, 23)
        Me.lblPW.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPW.Name = "lblPW"
        Me.lblPW.Size = New System.Drawing.Size(102, 15)
        Me.lblPW.TabIndex = 4
        Me.lblPW.Text = "Confirmation Text"
        '
        'txtConfirm
        '
        Me.txtConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtConfirm.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirm.Location = New System.Drawing.Point(157, 18)
        Me.txtConfirm.Margin = New System.Windows.Forms.Padding(4)
        Me.txtConfirm.MaxLength = 10
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.Size = New System.Drawing.Size(127, 25)
        Me.txtConfirm.TabIndex = 5
        Me.txtConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'rtbLog
        '
        Me.rtbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbLog.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbLog.Location = New System.Drawing.Point(3, 3)
        Me.rtbLog.Margin = New System.Windows.Forms.Padding(0)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.Size = New System.Drawing.Size(652, 252)
        Me.rtbLog.TabIndex = 3
        Me.rtbLog.Text = ""
        '
        'tpbOperations
        '
        Me.tpbOperations.Controls.Add(Me.pnlLogDB)
        Me.tpbOperations.Controls.Add(Me.lblMessage_SubHead)
        Me.tpbOperations.Controls.Add(Me.pnlWBControls)
        Me.tpbOperations.Controls.Add(Me.pnlWBActions)
        Me.tpbOperations.Location = New System.Drawing.Point(4, 22)
        Me.tpbOperations.Margin = New System.Windows.Forms.Padding(0)
        Me.tpbOperations.Name = "tpbOperations"
        Me.tpbOperations.Padding = New System.Windows.Forms.Padding(3)
        Me.tpbOperations.Size = New System.Drawing.Size(658, 258)
        Me.tpbOperations.TabIndex = 1
        Me.tpbOperations.Text = "Operations"
        Me.tpbOperations.UseVisualStyleBackColor = True
        '
        'pnlLogDB
        '
        Me.pnlLogDB.Controls.Add(Me.lnklblLogUpdateFields_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogResetFields_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogRefreshFields_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogBlockTrigger_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogDropTrigger_Font_7)
        Me.pnlLogDB.Controls.Add(Me.Label10)
        Me.pnlLogDB.Controls.Add(Me.tbLogDBName)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogSetDefaults_Font_7)
        Me.pnlLogDB.Controls.Add(Me.tbLogDelete)
        Me.pnlLogDB.Controls.Add(Me.Label9)
        Me.pnlLogDB.Controls.Add(Me.tbLogCloseDate)
        Me.pnlLogDB.Controls.Add(Me.Label8)
        Me.pnlLogDB.Controls.Add(Me.tbLogTimeStamp)
        Me.pnlLogDB.Controls.Add(Me.Label7)
        Me.pnlLogDB.Controls.Add(Me.tbLogFlag)
        Me.pnlLogDB.Controls.Add(Me.Label5)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogCreateDb_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogGetDefaults_Font_7)
        Me.pnlLogDB.Controls.Add(Me.lnklblLogTrigger_Font_7)
        Me.pnlLogDB.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLogDB.Location = New System.Drawing.Point(3, 318)
        Me.pnlLogDB.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLogDB.Name = "pnlLogDB"
        Me.pnlLogDB.Size = New System.Drawing.Size(652, 149)
        Me.pnlLogDB.TabIndex = 28
        Me.pnlLogDB.Visible = False
        '
        'lnklblLogUpdateFields_Font_7
        '
        Me.lnklblLogUpdateFields_Font_7.AutoSize = True
        Me.lnklblLogUpdateFields_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogUpdateFields_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogUpdateFields_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogUpdateFields_Font_7.Location = New System.Drawing.Point(226, 115)
        Me.lnklblLogUpdateFields_Font_7.Name = "lnklblLogUpdateFields_Font_7"
        Me.lnklblLogUpdateFields_Font_7.Size = New System.Drawing.Size(85, 12)
        Me.lnklblLogUpdateFields_Font_7.TabIndex = 43
        Me.lnklblLogUpdateFields_Font_7.TabStop = True
        Me.lnklblLogUpdateFields_Font_7.Text = "Update Link Fields"
        '
        'lnklblLogResetFields_Font_7
        '
        Me.lnklblLogResetFields_Font_7.AutoSize = True
        Me.lnklblLogResetFields_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogResetFields_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogResetFields_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogResetFields_Font_7.Location = New System.Drawing.Point(226, 66)
        Me.lnklblLogResetFields_Font_7.Name = "lnklblLogResetFields_Font_7"
        Me.lnklblLogResetFields_Font_7.Size = New System.Drawing.Size(76, 12)
        Me.lnklblLogResetFields_Font_7.TabIndex = 42
        Me.lnklblLogResetFields_Font_7.TabStop = True
        Me.lnklblLogResetFields_Font_7.Text = "Reset Link Fields"
        '
        'lnklblLogRefreshFields_Font_7
        '
        Me.lnklblLogRefreshFields_Font_7.AutoSize = True
        Me.lnklblLogRefreshFields_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogRefreshFields_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogRefreshFields_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogRefreshFields_Font_7.Location = New System.Drawing.Point(226, 98)
        Me.lnklblLogRefreshFields_Font_7.Name = "lnklblLogRefreshFields_Font_7"
        Me.lnklblLogRefreshFields_Font_7.Size = New System.Drawing.Size(85, 12)
        Me.lnklblLogRefreshFields_Font_7.TabIndex = 41
        Me.lnklblLogRefreshFields_Font_7.TabStop = True
        Me.lnklblLogRefreshFields_Font_7.Text = "Refresh Link Fields"
        '
        'lnklblLogBlockTrigger_Font_7
        '
        Me.lnklblLogBlockTrigger_Font_7.AutoSize = True
        Me.lnklblLogBlockTrigger_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogBlockTrigger_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogBlockTrigger_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogBlockTrigger_Font_7.Location = New System.Drawing.Point(380, 48)
        Me.lnklblLogBlockTrigger_Font_7.Name = "lnklblLogBlockTrigger_Font_7"
        Me.lnklblLogBlockTrigger_Font_7.Size = New System.Drawing.Size(130, 12)
        Me.lnklblLogBlockTrigger_Font_7.TabIndex = 40
        Me.lnklblLogBlockTrigger_Font_7.TabStop = True
        Me.lnklblLogBlockTrigger_Font_7.Text = "Generate Script Trigger Block"
        '
        'lnklblLogDropTrigger_Font_7
        '
        Me.lnklblLogDropTrigger_Font_7.AutoSize = True
        Me.lnklblLogDropTrigger_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogDropTrigger_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogDropTrigger_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogDropTrigger_Font_7.Location = New System.Drawing.Point(380, 65)
        Me.lnklblLogDropTrigger_Font_7.Name = "lnklblLogDropTrigger_Font_7"
        Me.lnklblLogDropTrigger_Font_7.Size = New System.Drawing.Size(148, 12)
        Me.lnklblLogDropTrigger_Font_7.TabIndex = 39
        Me.lnklblLogDropTrigger_Font_7.TabStop = True
        Me.lnklblLogDropTrigger_Font_7.Text = "Generate Script Drop Trigger Log"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(9, 5)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Log DBS"
        '
        'tbLogDBName
        '
        Me.tbLogDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLogDBName.Location = New System.Drawing.Point(74, 5)
        Me.tbLogDBName.Name = "tbLogDBName"
        Me.tbLogDBName.Size = New System.Drawing.Size(300, 22)
        Me.tbLogDBName.TabIndex = 37
        '
        'lnklblLogSetDefaults_Font_7
        '
        Me.lnklblLogSetDefaults_Font_7.AutoSize = True
        Me.lnklblLogSetDefaults_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogSetDefaults_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogSetDefaults_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogSetDefaults_Font_7.Location = New System.Drawing.Point(226, 49)
        Me.lnklblLogSetDefaults_Font_7.Name = "lnklblLogSetDefaults_Font_7"
        Me.lnklblLogSetDefaults_Font_7.Size = New System.Drawing.Size(76, 12)
        Me.lnklblLogSetDefaults_Font_7.TabIndex = 36
        Me.lnklblLogSetDefaults_Font_7.TabStop = True
        Me.lnklblLogSetDefaults_Font_7.Text = "Set Log Defaults"
        '
        'tbLogDelete
        '
        Me.tbLogDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLogDelete.Location = New System.Drawing.Point(74, 109)
        Me.tbLogDelete.Name = "tbLogDelete"
        Me.tbLogDelete.Size = New System.Drawing.Size(138, 22)
        Me.tbLogDelete.TabIndex = 34
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 13)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Delete"
        '
        'tbLogCloseDate
        '
        Me.tbLogCloseDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLogCloseDate.Location = New System.Drawing.Point(74, 83)
        Me.tbLogCloseDate.Name = "tbLogCloseDate"
        Me.tbLogCloseDate.Size = New System.Drawing.Size(138, 22)
        Me.tbLogCloseDate.TabIndex = 32
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "Close Date"
        '
        'tbLogTimeStamp
        '
        Me.tbLogTimeStamp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLogTimeStamp.Location = New System.Drawing.Point(74, 57)
        Me.tbLogTimeStamp.Name = "tbLogTimeStamp"
        Me.tbLogTimeStamp.Size = New System.Drawing.Size(138, 22)
        Me.tbLogTimeStamp.TabIndex = 30
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Time Stamp"
        '
        'tbLogFlag
        '
        Me.tbLogFlag.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLogFlag.Location = New System.Drawing.Point(74, 31)
        Me.tbLogFlag.Name = "tbLogFlag"
        Me.tbLogFlag.Size = New System.Drawing.Size(138, 22)
        Me.tbLogFlag.TabIndex = 28
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 31)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Flag"
        '
        'lnklblLogCreateDb_Font_7
        '
        Me.lnklblLogCreateDb_Font_7.AutoSize = True
        Me.lnklblLogCreateDb_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogCreateDb_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogCreateDb_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogCreateDb_Font_7.Location = New System.Drawing.Point(380, 8)
        Me.lnklblLogCreateDb_Font_7.Name = "lnklblLogCreateDb_Font_7"
        Me.lnklblLogCreateDb_Font_7.Size = New System.Drawing.Size(95, 12)
        Me.lnklblLogCreateDb_Font_7.TabIndex = 26
        Me.lnklblLogCreateDb_Font_7.TabStop = True
        Me.lnklblLogCreateDb_Font_7.Text = "Create Log Database"
        '
        'lnklblLogGetDefaults_Font_7
        '
        Me.lnklblLogGetDefaults_Font_7.AutoSize = True
        Me.lnklblLogGetDefaults_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogGetDefaults_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogGetDefaults_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogGetDefaults_Font_7.Location = New System.Drawing.Point(226, 32)
        Me.lnklblLogGetDefaults_Font_7.Name = "lnklblLogGetDefaults_Font_7"
        Me.lnklblLogGetDefaults_Font_7.Size = New System.Drawing.Size(78, 12)
        Me.lnklblLogGetDefaults_Font_7.TabIndex = 27
        Me.lnklblLogGetDefaults_Font_7.TabStop = True
        Me.lnklblLogGetDefaults_Font_7.Text = "Get Log Defaults"
        '
        'lnklblLogTrigger_Font_7
        '
        Me.lnklblLogTrigger_Font_7.AutoSize = True
        Me.lnklblLogTrigger_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogTrigger_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogTrigger_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogTrigger_Font_7.Location = New System.Drawing.Point(380, 31)
        Me.lnklblLogTrigger_Font_7.Name = "lnklblLogTrigger_Font_7"
        Me.lnklblLogTrigger_Font_7.Size = New System.Drawing.Size(123, 12)
        Me.lnklblLogTrigger_Font_7.TabIndex = 28
        Me.lnklblLogTrigger_Font_7.TabStop = True
        Me.lnklblLogTrigger_Font_7.Text = "Generate Script Trigger Log"
        '
        'lblMessage_SubHead
        '
        Me.lblMessage_SubHead.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMessage_SubHead.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage_SubHead.Location = New System.Drawing.Point(3, 294)
        Me.lblMessage_SubHead.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMessage_SubHead.Name = "lblMessage_SubHead"
        Me.lblMessage_SubHead.Size = New System.Drawing.Size(652, 24)
        Me.lblMessage_SubHead.TabIndex = 29
        Me.lblMessage_SubHead.Text = " "
        Me.lblMessage_SubHead.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlWBControls
        '
        Me.pnlWBControls.Controls.Add(Me.btnSelectFile_Highlight)
        Me.pnlWBControls.Controls.Add(Me.lblToPath)
        Me.pnlWBControls.Controls.Add(Me.btnSelectTo_Highlight)
        Me.pnlWBControls.Controls.Add(Me.grpboxOption)
        Me.pnlWBControls.Controls.Add(Me.txtToPath)
        Me.pnlWBControls.Controls.Add(Me.btnBackUp_Highlight)
        Me.pnlWBControls.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWBControls.Location = New System.Drawing.Point(3, 209)
        Me.pnlWBControls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlWBControls.Name = "pnlWBControls"
        Me.pnlWBControls.Size = New System.Drawing.Size(652, 85)
        Me.pnlWBControls.TabIndex = 27
        '
        'btnSelectFile_Highlight
        '
        Me.btnSelectFile_Highlight.Location = New System.Drawing.Point(378, 17)
        Me.btnSelectFile_Highlight.Name = "btnSelectFile_Highlight"
        Me.btnSelectFile_Highlight.Size = New System.Drawing.Size(31, 26)
        Me.btnSelectFile_Highlight.TabIndex = 27
        Me.btnSelectFile_Highlight.Text = "..."
        Me.btnSelectFile_Highlight.UseVisualStyleBackColor = True
        Me.btnSelectFile_Highlight.Visible = False
        '
        'lblToPath
        '
        Me.lblToPath.AutoSize = True
        Me.lblToPath.Location = New System.Drawing.Point(3, 2)
        Me.lblToPath.Name = "lblToPath"
        Me.lblToPath.Size = New System.Drawing.Size(118, 13)
        Me.lblToPath.TabIndex = 17
        Me.lblToPath.Text = "Select Destination Path"
        '
        'btnSelectTo_Highlight
        '
        Me.btnSelectTo_Highlight.Location = New System.Drawing.Point(341, 18)
        Me.btnSelectTo_Highlight.Name = "btnSelectTo_Highlight"
        Me.btnSelectTo_Highlight.Size = New System.Drawing.Size(31, 26)
        Me.btnSelectTo_Highlight.TabIndex = 18
        Me.btnSelectTo_Highlight.Text = "..."
        Me.btnSelectTo_Highlight.UseVisualStyleBackColor = True
        '
        'grpboxOption
        '
        Me.grpboxOption.Controls.Add(Me.chkboxData)
        Me.grpboxOption.Controls.Add(Me.chkboxRoutines)
        Me.grpboxOption.Controls.Add(Me.chkboxEvents)
        Me.grpboxOption.Controls.Add(Me.chkboxTriggers)
        Me.grpboxOption.Location = New System.Drawing.Point(6, 47)
        Me.grpboxOption.Margin = New System.Windows.Forms.Padding(0)
        Me.grpboxOption.Name = "grpboxOption"
        Me.grpboxOption.Padding = New System.Windows.Forms.Padding(0)
        Me.grpboxOption.Size = New System.Drawing.Size(327, 26)
        Me.grpboxOption.TabIndex = 26
        Me.grpboxOption.TabStop = False
        '
        'chkboxData
        '
        Me.chkboxData.AutoSize = True
        Me.chkboxData.Checked = True
        Me.chkboxData.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkboxData.Location = New System.Drawing.Point(264, 7)
        Me.chkboxData.Margin = New System.Windows.Forms.Padding(0)
        Me.chkboxData.Name = "chkboxData"
        Me.chkboxData.Size = New System.Drawing.Size(49, 17)
        Me.chkboxData.TabIndex = 23
        Me.chkboxData.Text = "Data"
        Me.chkboxData.UseVisualStyleBackColor = True
        '
        'chkboxRoutines
        '
        Me.chkboxRoutines.AutoSize = True
        Me.chkboxRoutines.Checked = True
        Me.chkboxRoutines.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkboxRoutines.Location = New System.Drawing.Point(0, 7)
        Me.chkboxRoutines.Margin = New System.Windows.Forms.Padding(0)
        Me.chkboxRoutines.Name = "chkboxRoutines"
        Me.chkboxRoutines.Size = New System.Drawing.Size(68, 17)
        Me.chkboxRoutines.TabIndex = 20
        Me.chkboxRoutines.Text = "Routines"
        Me.chkboxRoutines.UseVisualStyleBackColor = True
        '
        'chkboxEvents
        '
        Me.chkboxEvents.AutoSize = True
        Me.chkboxEvents.Checked = True
        Me.chkboxEvents.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkboxEvents.Location = New System.Drawing.Point(93, 7)
        Me.chkboxEvents.Margin = New System.Windows.Forms.Padding(0)
        Me.chkboxEvents.Name = "chkboxEvents"
        Me.chkboxEvents.Size = New System.Drawing.Size(59, 17)
        Me.chkboxEvents.TabIndex = 21
        Me.chkboxEvents.Text = "Events"
        Me.chkboxEvents.UseVisualStyleBackColor = True
        '
        'chkboxTriggers
        '
        Me.chkboxTriggers.AutoSize = True
        Me.chkboxTriggers.Checked = True
        Me.chkboxTriggers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkboxTriggers.Location = New System.Drawing.Point(177, 7)
        Me.chkboxTriggers.Margin = New System.Windows.Forms.Padding(0)
        Me.chkboxTriggers.Name = "chkboxTriggers"
        Me.chkboxTriggers.Size = New System.Drawing.Size(64, 17)
        Me.chkboxTriggers.TabIndex = 22
        Me.chkboxTriggers.Text = "Triggers"
        Me.chkboxTriggers.UseVisualStyleBackColor = True
        '
        'txtToPath
        '
        Me.txtToPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtToPath.Location = New System.Drawing.Point(3, 18)
        Me.txtToPath.Name = "txtToPath"
        Me.txtToPath.Size = New System.Drawing.Size(332, 26)
        Me.txtToPath.TabIndex = 16
        '
        'btnBackUp_Highlight
        '
        Me.btnBackUp_Highlight.Location = New System.Drawing.Point(341, 47)
        Me.btnBackUp_Highlight.Name = "btnBackUp_Highlight"
        Me.btnBackUp_Highlight.Size = New System.Drawing.Size(68, 26)
        Me.btnBackUp_Highlight.TabIndex = 19
        Me.btnBackUp_Highlight.Text = "BackUp"
        Me.btnBackUp_Highlight.UseVisualStyleBackColor = True
        '
        'pnlWBActions
        '
        Me.pnlWBActions.Controls.Add(Me.btnGenerate)
        Me.pnlWBActions.Controls.Add(Me.rtbValue)
        Me.pnlWBActions.Controls.Add(Me.rtbQuery)
        Me.pnlWBActions.Controls.Add(Me.cmbAction)
        Me.pnlWBActions.Controls.Add(Me.btnClear)
        Me.pnlWBActions.Controls.Add(Me.txtTable)
        Me.pnlWBActions.Controls.Add(Me.txtSchema)
        Me.pnlWBActions.Controls.Add(Me.btnGo)
        Me.pnlWBActions.Controls.Add(Me.cmbType)
        Me.pnlWBActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWBActions.Location = New System.Drawing.Point(3, 3)
        Me.pnlWBActions.Name = "pnlWBActions"
        Me.pnlWBActions.Size = New System.Drawing.Size(652, 206)
        Me.pnlWBActions.TabIndex = 28
        '
        'btnGenerate
        '
        Me.btnGenerate.Location = New System.Drawing.Point(415, 26)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(74, 21)
        Me.btnGenerate.TabIndex = 27
        Me.btnGenerate.Text = "Generate"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'rtbValue
        '
        Me.rtbValue.BackColor = System.Drawing.Color.Azure
        Me.rtbValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbValue.CausesValidation = False
        Me.rtbValue.Location = New System.Drawing.Point(415, 53)
        Me.rtbValue.Name = "rtbValue"
        Me.rtbValue.Size = New System.Drawing.Size(212, 142)
        Me.rtbValue.TabIndex = 26
        Me.rtbValue.Text = ""
        '
        'rtbQuery
        '
        Me.rtbQuery.BackColor = System.Drawing.Color.Ivory
        Me.rtbQuery.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.rtbQuery.CausesValidation = False
        Me.rtbQuery.Location = New System.Drawing.Point(3, 53)
        Me.rtbQuery.Name = "rtbQuery"
        Me.rtbQuery.Size = New System.Drawing.Size(406, 142)
        Me.rtbQuery.TabIndex = 25
        Me.rtbQuery.Text = ""
        '
        'cmbAction
        '
        Me.cmbAction.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbAction.FormattingEnabled = True
        Me.cmbAction.Items.AddRange(New Object() {"SELECT", "INSERT", "UPDATE", "DELETE", "TRUNCATE", "DROPTABLE", "DROPSCHEMA", "DEFAULTMASTERS", "INITIALIZEMASTERS", "GENERATEBARCODE", "NEWCOMPANY", "BRANCHCONTROLACCOUNTS"})
        Me.cmbAction.Location = New System.Drawing.Point(113, 26)
        Me.cmbAction.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbAction.Name = "cmbAction"
        Me.cmbAction.Size = New System.Drawing.Size(289, 21)
        Me.cmbAction.TabIndex = 24
        Me.cmbAction.Visible = False
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(565, 26)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(74, 21)
        Me.btnClear.TabIndex = 23
        Me.btnClear.Text = "CLEAR"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'txtTable
        '
        Me.txtTable.BackColor = System.Drawing.SystemColors.Window
        Me.txtTable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtTable.Location = New System.Drawing.Point(317, 3)
        Me.txtTable.Name = "txtTable"
        Me.txtTable.ReadOnly = True
        Me.txtTable.Size = New System.Drawing.Size(311, 20)
        Me.txtTable.TabIndex = 22
        '
        'txtSchema
        '
        Me.txtSchema.BackColor = System.Drawing.SystemColors.Window
        Me.txtSchema.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSchema.Location = New System.Drawing.Point(3, 3)
        Me.txtSchema.Name = "txtSchema"
        Me.txtSchema.ReadOnly = True
        Me.txtSchema.Size = New System.Drawing.Size(311, 20)
        Me.txtSchema.TabIndex = 21
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(490, 26)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(74, 21)
        Me.btnGo.TabIndex = 20
        Me.btnGo.Text = "GO"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'cmbType
        '
        Me.cmbType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Items.AddRange(New Object() {"IND", "PRT", "QRY", "RTN", "STR", "TRG", "DAT"})
        Me.cmbType.Location = New System.Drawing.Point(2, 26)
        Me.cmbType.Margin = New System.Windows.Forms.Padding(0)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(94, 21)
        Me.cmbType.TabIndex = 0
        '
        'tpbData
        '
        Me.tpbData.Controls.Add(Me.dgvData)
        Me.tpbData.Location = New System.Drawing.Point(4, 22)
        Me.tpbData.Margin = New System.Windows.Forms.Padding(0)
        Me.tpbData.Name = "tpbData"
        Me.tpbData.Padding = New System.Windows.Forms.Padding(3)
        Me.tpbData.Size = New System.Drawing.Size(658, 258)
        Me.tpbData.TabIndex = 3
        Me.tpbData.Text = "Data Display"
        Me.tpbData.UseVisualStyleBackColor = True
        '
        'dgvData
        '
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        Me.dgvData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvData.Location = New System.Drawing.Point(3, 3)
        Me.dgvData.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.RowHeadersWidth = 20
        Me.dgvData.Size = New System.Drawing.Size(652, 252)
        Me.dgvData.TabIndex = 29
        '
        'pnlMenu
        '
        Me.pnlMenu.AutoScroll = True
        Me.pnlMenu.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMenu.Controls.Add(Me.pb1)
        Me.pnlMenu.Controls.Add(Me.pb2)
        Me.pnlMenu.Controls.Add(Me.lnklblExit_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblStructure_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblStructure1_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblBalance_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblSyncDefTbl_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblCreateSingleDb_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnkLblCreateSyncDbs_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblExportDatastoSingledb_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblResetDefaults_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblRemovePartition_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblDropTriggers_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblAutono_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblSno_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblAIRemove_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblVersion_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblSynckTracking_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblLogSettings_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblExecuteScript_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblBrTno_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblWB_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblDump_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblRestore_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblRefresh_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientHost1_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientHost2_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientPath_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientStatus_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientUpdate_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblClientInitialize_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblUpdateFilePath_Font_7)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu.Location = New System.Drawing.Point(672, 0)
        Me.pnlMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(168, 600)
        Me.pnlMenu.TabIndex = 3
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(3, 19)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(160, 13)
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 6
        '
        'pb2
        '
        Me.pb2.Location = New System.Drawing.Point(3, 3)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(160, 13)
        Me.pb2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb2.TabIndex = 7
        '
        'lnklblExit_Font_7
        '
        Me.lnklblExit_Font_7.AutoSize = True
        Me.lnklblExit_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblExit_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblExit_Font_7.Location = New System.Drawing.Point(0, 35)
        Me.lnklblExit_Font_7.Name = "lnklblExit_Font_7"
        Me.lnklblExit_Font_7.Size = New System.Drawing.Size(20, 12)
        Me.lnklblExit_Font_7.TabIndex = 6
        Me.lnklblExit_Font_7.TabStop = True
        Me.lnklblExit_Font_7.Text = "Exit"
        '
        'lnklblStructure_Font_7
        '
        Me.lnklblStructure_Font_7.AutoSize = True
        Me.lnklblStructure_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblStructure_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblStructure_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblStructure_Font_7.Location = New System.Drawing.Point(0, 53)
        Me.lnklblStructure_Font_7.Name = "lnklblStructure_Font_7"
        Me.lnklblStructure_Font_7.Size = New System.Drawing.Size(86, 12)
        Me.lnklblStructure_Font_7.TabIndex = 0
        Me.lnklblStructure_Font_7.TabStop = True
        Me.lnklblStructure_Font_7.Text = "Update Database I"
        '
        'lnklblStructure1_Font_7
        '
        Me.lnklblStructure1_Font_7.AutoSize = True
        Me.lnklblStructure1_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblStructure1_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblStructure1_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblStructure1_Font_7.Location = New System.Drawing.Point(0, 69)
        Me.lnklblStructure1_Font_7.Name = "lnklblStructure1_Font_7"
        Me.lnklblStructure1_Font_7.Size = New System.Drawing.Size(89, 12)
        Me.lnklblStructure1_Font_7.TabIndex = 36
        Me.lnklblStructure1_Font_7.TabStop = True
        Me.lnklblStructure1_Font_7.Text = "Update Database II"
        '
        'lnklblBalance_Font_7
        '
        Me.lnklblBalance_Font_7.AutoSize = True
        Me.lnklblBalance_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblBalance_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblBalance_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblBalance_Font_7.Location = New System.Drawing.Point(0, 86)
        Me.lnklblBalance_Font_7.Name = "lnklblBalance_Font_7"
        Me.lnklblBalance_Font_7.Size = New System.Drawing.Size(65, 12)
        Me.lnklblBalance_Font_7.TabIndex = 26
        Me.lnklblBalance_Font_7.TabStop = True
        Me.lnklblBalance_Font_7.Text = "Verify Balance"
        '
        'lnklblSyncDefTbl_Font_7
        '
        Me.lnklblSyncDefTbl_Font_7.AutoSize = True
        Me.lnklblSyncDefTbl_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblSyncDefTbl_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblSyncDefTbl_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblSyncDefTbl_Font_7.Location = New System.Drawing.Point(0, 104)
        Me.lnklblSyncDefTbl_Font_7.Name = "lnklblSyncDefTbl_Font_7"
        Me.lnklblSyncDefTbl_Font_7.Size = New System.Drawing.Size(119, 12)
        Me.lnklblSyncDefTbl_Font_7.TabIndex = 11
        Me.lnklblSyncDefTbl_Font_7.TabStop = True
        Me.lnklblSyncDefTbl_Font_7.Text = "Create Sync Default Tables"
        '
        'lnklblCreateSingleDb_Font_7
        '
        Me.lnklblCreateSingleDb_Font_7.AutoSize = True
        Me.lnklblCreateSingleDb_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblCreateSingleDb_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblCreateSingleDb_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblCreateSingleDb_Font_7.Location = New System.Drawing.Point(0, 122)
        Me.lnklblCreateSingleDb_Font_7.Name = "lnklblCreateSingleDb_Font_7"
        Me.lnklblCreateSingleDb_Font_7.Size = New System.Drawing.Size(104, 12)
        Me.lnklblCreateSingleDb_Font_7.TabIndex = 8
        Me.lnklblCreateSingleDb_Font_7.TabStop = True
        Me.lnklblCreateSingleDb_Font_7.Text = "Create Single Database"
        '
        'lnkLblCreateSyncDbs_Font_7
        '
        Me.lnkLblCreateSyncDbs_Font_7.AutoSize = True
        Me.lnkLblCreateSyncDbs_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkLblCreateSyncDbs_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkLblCreateSyncDbs_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnkLblCreateSyncDbs_Font_7.Location = New System.Drawing.Point(0, 140)
        Me.lnkLblCreateSyncDbs_Font_7.Name = "lnkLblCreateSyncDbs_Font_7"
        Me.lnkLblCreateSyncDbs_Font_7.Size = New System.Drawing.Size(103, 12)
        Me.lnkLblCreateSyncDbs_Font_7.TabIndex = 9
        Me.lnkLblCreateSyncDbs_Font_7.TabStop = True
        Me.lnkLblCreateSyncDbs_Font_7.Text = "Create Sync Databases"
        '
        'lnklblExportDatastoSingledb_Font_7
        '
        Me.lnklblExportDatastoSingledb_Font_7.AutoSize = True
        Me.lnklblExportDatastoSingledb_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblExportDatastoSingledb_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblExportDatastoSingledb_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblExportDatastoSingledb_Font_7.Location = New System.Drawing.Point(0, 158)
        Me.lnklblExportDatastoSingledb_Font_7.Name = "lnklblExportDatastoSingledb_Font_7"
        Me.lnklblExportDatastoSingledb_Font_7.Size = New System.Drawing.Size(140, 12)
        Me.lnklblExportDatastoSingledb_Font_7.TabIndex = 12
        Me.lnklblExportDatastoSingledb_Font_7.TabStop = True
        Me.lnklblExportDatastoSingledb_Font_7.Text = "Export Data to Single Database"
        '
        'lnklblResetDefaults_Font_7
        '
        Me.lnklblResetDefaults_Font_7.AutoSize = True
        Me.lnklblResetDefaults_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblResetDefaults_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblResetDefaults_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblResetDefaults_Font_7.Location = New System.Drawing.Point(0, 176)
        Me.lnklblResetDefaults_Font_7.Name = "lnklblResetDefaults_Font_7"
        Me.lnklblResetDefaults_Font_7.Size = New System.Drawing.Size(90, 12)
        Me.lnklblResetDefaults_Font_7.TabIndex = 13
        Me.lnklblResetDefaults_Font_7.TabStop = True
        Me.lnklblResetDefaults_Font_7.Text = "Reset Sync Defaults"
        '
        'lnklblRemovePartition_Font_7
        '
        Me.lnklblRemovePartition_Font_7.AutoSize = True
        Me.lnklblRemovePartition_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblRemovePartition_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblRemovePartition_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblRemovePartition_Font_7.Location = New System.Drawing.Point(0, 194)
        Me.lnklblRemovePartition_Font_7.Name = "lnklblRemovePartition_Font_7"
        Me.lnklblRemovePartition_Font_7.Size = New System.Drawing.Size(149, 12)
        Me.lnklblRemovePartition_Font_7.TabIndex = 19
        Me.lnklblRemovePartition_Font_7.TabStop = True
        Me.lnklblRemovePartition_Font_7.Text = "Generate Script Partition Remove"
        '
        'lnklblDropTriggers_Font_7
        '
        Me.lnklblDropTriggers_Font_7.AutoSize = True
        Me.lnklblDropTriggers_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblDropTriggers_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblDropTriggers_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblDropTriggers_Font_7.Location = New System.Drawing.Point(0, 212)
        Me.lnklblDropTriggers_Font_7.Name = "lnklblDropTriggers_Font_7"
        Me.lnklblDropTriggers_Font_7.Size = New System.Drawing.Size(128, 12)
        Me.lnklblDropTriggers_Font_7.TabIndex = 16
        Me.lnklblDropTriggers_Font_7.TabStop = True
        Me.lnklblDropTriggers_Font_7.Text = "Generate Script Trigger Drop"
        '
        'lnklblAutono_Font_7
        '
        Me.lnklblAutono_Font_7.AutoSize = True
        Me.lnklblAutono_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblAutono_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblAutono_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblAutono_Font_7.Location = New System.Drawing.Point(0, 230)
        Me.lnklblAutono_Font_7.Name = "lnklblAutono_Font_7"
        Me.lnklblAutono_Font_7.Size = New System.Drawing.Size(139, 12)
        Me.lnklblAutono_Font_7.TabIndex = 14
        Me.lnklblAutono_Font_7.TabStop = True
        Me.lnklblAutono_Font_7.Text = "Generate Script Trigger Autono"
        '
        'lnklblSno_Font_7
        '
        Me.lnklblSno_Font_7.AutoSize = True
        Me.lnklblSno_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblSno_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblSno_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblSno_Font_7.Location = New System.Drawing.Point(0, 248)
        Me.lnklblSno_Font_7.Name = "lnklblSno_Font_7"
        Me.lnklblSno_Font_7.Size = New System.Drawing.Size(123, 12)
        Me.lnklblSno_Font_7.TabIndex = 17
        Me.lnklblSno_Font_7.TabStop = True
        Me.lnklblSno_Font_7.Text = "Generate Script Trigger Sno"
        '
        'lnklblAIRemove_Font_7
        '
        Me.lnklblAIRemove_Font_7.AutoSize = True
        Me.lnklblAIRemove_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblAIRemove_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblAIRemove_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblAIRemove_Font_7.Location = New System.Drawing.Point(0, 285)
        Me.lnklblAIRemove_Font_7.Name = "lnklblAIRemove_Font_7"
        Me.lnklblAIRemove_Font_7.Size = New System.Drawing.Size(122, 12)
        Me.lnklblAIRemove_Font_7.TabIndex = 20
        Me.lnklblAIRemove_Font_7.TabStop = True
        Me.lnklblAIRemove_Font_7.Text = "Generate Script Remove AI"
        '
        'lnklblVersion_Font_7
        '
        Me.lnklblVersion_Font_7.AutoSize = True
        Me.lnklblVersion_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblVersion_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblVersion_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblVersion_Font_7.Location = New System.Drawing.Point(0, 303)
        Me.lnklblVersion_Font_7.Name = "lnklblVersion_Font_7"
        Me.lnklblVersion_Font_7.Size = New System.Drawing.Size(137, 12)
        Me.lnklblVersion_Font_7.TabIndex = 18
        Me.lnklblVersion_Font_7.TabStop = True
        Me.lnklblVersion_Font_7.Text = "Generate Script Trigger Version"
        Me.lnklblVersion_Font_7.Visible = False
        '
        'lnklblSynckTracking_Font_7
        '
        Me.lnklblSynckTracking_Font_7.AutoSize = True
        Me.lnklblSynckTracking_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblSynckTracking_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblSynckTracking_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblSynckTracking_Font_7.Location = New System.Drawing.Point(0, 321)
        Me.lnklblSynckTracking_Font_7.Name = "lnklblSynckTracking_Font_7"
        Me.lnklblSynckTracking_Font_7.Size = New System.Drawing.Size(166, 12)
        Me.lnklblSynckTracking_Font_7.TabIndex = 7
        Me.lnklblSynckTracking_Font_7.TabStop = True
        Me.lnklblSynckTracking_Font_7.Text = "Generate Script Trigger Sync Tracking"
        '
        'lnklblLogSettings_Font_7
        '
        Me.lnklblLogSettings_Font_7.AutoSize = True
        Me.lnklblLogSettings_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblLogSettings_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblLogSettings_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblLogSettings_Font_7.Location = New System.Drawing.Point(0, 339)
        Me.lnklblLogSettings_Font_7.Name = "lnklblLogSettings_Font_7"
        Me.lnklblLogSettings_Font_7.Size = New System.Drawing.Size(96, 12)
        Me.lnklblLogSettings_Font_7.TabIndex = 27
        Me.lnklblLogSettings_Font_7.TabStop = True
        Me.lnklblLogSettings_Font_7.Text = "BackUp Log Settings"
        '
        'lnklblExecuteScript_Font_7
        '
        Me.lnklblExecuteScript_Font_7.AutoSize = True
        Me.lnklblExecuteScript_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblExecuteScript_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblExecuteScript_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblExecuteScript_Font_7.Location = New System.Drawing.Point(0, 356)
        Me.lnklblExecuteScript_Font_7.Name = "lnklblExecuteScript_Font_7"
        Me.lnklblExecuteScript_Font_7.Size = New System.Drawing.Size(136, 12)
        Me.lnklblExecuteScript_Font_7.TabIndex = 15
        Me.lnklblExecuteScript_Font_7.TabStop = True
        Me.lnklblExecuteScript_Font_7.Text = "Select Script Folder to Execute"
        '
        'lnklblBrTno_Font_7
        '
        Me.lnklblBrTno_Font_7.AutoSize = True
        Me.lnklblBrTno_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblBrTno_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblBrTno_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblBrTno_Font_7.Location = New System.Drawing.Point(0, 266)
        Me.lnklblBrTno_Font_7.Name = "lnklblBrTno_Font_7"
        Me.lnklblBrTno_Font_7.Size = New System.Drawing.Size(131, 12)
        Me.lnklblBrTno_Font_7.TabIndex = 23
        Me.lnklblBrTno_Font_7.TabStop = True
        Me.lnklblBrTno_Font_7.Text = "Generate Script Trigger BrTno"
        '
        'lnklblWB_Font_7
        '
        Me.lnklblWB_Font_7.AutoSize = True
        Me.lnklblWB_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblWB_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblWB_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblWB_Font_7.Location = New System.Drawing.Point(0, 392)
        Me.lnklblWB_Font_7.Name = "lnklblWB_Font_7"
        Me.lnklblWB_Font_7.Size = New System.Drawing.Size(76, 12)
        Me.lnklblWB_Font_7.TabIndex = 24
        Me.lnklblWB_Font_7.TabStop = True
        Me.lnklblWB_Font_7.Text = "Data Operations"
        '
        'lnklblDump_Font_7
        '
        Me.lnklblDump_Font_7.AutoSize = True
        Me.lnklblDump_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblDump_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblDump_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblDump_Font_7.Location = New System.Drawing.Point(0, 410)
        Me.lnklblDump_Font_7.Name = "lnklblDump_Font_7"
        Me.lnklblDump_Font_7.Size = New System.Drawing.Size(66, 12)
        Me.lnklblDump_Font_7.TabIndex = 21
        Me.lnklblDump_Font_7.TabStop = True
        Me.lnklblDump_Font_7.Text = "Client DB Files"
        '
        'lnklblRestore_Font_7
        '
        Me.lnklblRestore_Font_7.AutoSize = True
        Me.lnklblRestore_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblRestore_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblRestore_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblRestore_Font_7.Location = New System.Drawing.Point(0, 428)
        Me.lnklblRestore_Font_7.Name = "lnklblRestore_Font_7"
        Me.lnklblRestore_Font_7.Size = New System.Drawing.Size(78, 12)
        Me.lnklblRestore_Font_7.TabIndex = 22
        Me.lnklblRestore_Font_7.TabStop = True
        Me.lnklblRestore_Font_7.Text = "Restore Data WB"
        '
        'lnklblRefresh_Font_7
        '
        Me.lnklblRefresh_Font_7.AutoSize = True
        Me.lnklblRefresh_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblRefresh_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblRefresh_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblRefresh_Font_7.Location = New System.Drawing.Point(126, 35)
        Me.lnklblRefresh_Font_7.Name = "lnklblRefresh_Font_7"
        Me.lnklblRefresh_Font_7.Size = New System.Drawing.Size(37, 12)
        Me.lnklblRefresh_Font_7.TabIndex = 25
        Me.lnklblRefresh_Font_7.TabStop = True
        Me.lnklblRefresh_Font_7.Text = "Refresh"
        '
        'lnklblClientHost1_Font_7
        '
        Me.lnklblClientHost1_Font_7.AutoSize = True
        Me.lnklblClientHost1_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientHost1_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientHost1_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientHost1_Font_7.Location = New System.Drawing.Point(0, 446)
        Me.lnklblClientHost1_Font_7.Name = "lnklblClientHost1_Font_7"
        Me.lnklblClientHost1_Font_7.Size = New System.Drawing.Size(97, 12)
        Me.lnklblClientHost1_Font_7.TabIndex = 29
        Me.lnklblClientHost1_Font_7.TabStop = True
        Me.lnklblClientHost1_Font_7.Text = "Client Host Settings 1"
        '
        'lnklblClientHost2_Font_7
        '
        Me.lnklblClientHost2_Font_7.AutoSize = True
        Me.lnklblClientHost2_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientHost2_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientHost2_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientHost2_Font_7.Location = New System.Drawing.Point(0, 464)
        Me.lnklblClientHost2_Font_7.Name = "lnklblClientHost2_Font_7"
        Me.lnklblClientHost2_Font_7.Size = New System.Drawing.Size(97, 12)
        Me.lnklblClientHost2_Font_7.TabIndex = 33
        Me.lnklblClientHost2_Font_7.TabStop = True
        Me.lnklblClientHost2_Font_7.Text = "Client Host Settings 2"
        '
        'lnklblClientPath_Font_7
        '
        Me.lnklblClientPath_Font_7.AutoSize = True
        Me.lnklblClientPath_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientPath_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientPath_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientPath_Font_7.Location = New System.Drawing.Point(0, 482)
        Me.lnklblClientPath_Font_7.Name = "lnklblClientPath_Font_7"
        Me.lnklblClientPath_Font_7.Size = New System.Drawing.Size(89, 12)
        Me.lnklblClientPath_Font_7.TabIndex = 30
        Me.lnklblClientPath_Font_7.TabStop = True
        Me.lnklblClientPath_Font_7.Text = "Client Path Settings"
        '
        'lnklblClientStatus_Font_7
        '
        Me.lnklblClientStatus_Font_7.AutoSize = True
        Me.lnklblClientStatus_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientStatus_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientStatus_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientStatus_Font_7.Location = New System.Drawing.Point(0, 500)
        Me.lnklblClientStatus_Font_7.Name = "lnklblClientStatus_Font_7"
        Me.lnklblClientStatus_Font_7.Size = New System.Drawing.Size(58, 12)
        Me.lnklblClientStatus_Font_7.TabIndex = 32
        Me.lnklblClientStatus_Font_7.TabStop = True
        Me.lnklblClientStatus_Font_7.Text = "Client Status"
        '
        'lnklblClientUpdate_Font_7
        '
        Me.lnklblClientUpdate_Font_7.AutoSize = True
        Me.lnklblClientUpdate_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientUpdate_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientUpdate_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientUpdate_Font_7.Location = New System.Drawing.Point(0, 518)
        Me.lnklblClientUpdate_Font_7.Name = "lnklblClientUpdate_Font_7"
        Me.lnklblClientUpdate_Font_7.Size = New System.Drawing.Size(64, 12)
        Me.lnklblClientUpdate_Font_7.TabIndex = 31
        Me.lnklblClientUpdate_Font_7.TabStop = True
        Me.lnklblClientUpdate_Font_7.Text = "Client Update"
        '
        'lnklblClientInitialize_Font_7
        '
        Me.lnklblClientInitialize_Font_7.AutoSize = True
        Me.lnklblClientInitialize_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblClientInitialize_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblClientInitialize_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblClientInitialize_Font_7.Location = New System.Drawing.Point(0, 536)
        Me.lnklblClientInitialize_Font_7.Name = "lnklblClientInitialize_Font_7"
        Me.lnklblClientInitialize_Font_7.Size = New System.Drawing.Size(67, 12)
        Me.lnklblClientInitialize_Font_7.TabIndex = 34
        Me.lnklblClientInitialize_Font_7.TabStop = True
        Me.lnklblClientInitialize_Font_7.Text = "Client Initialize"
        '
        'lnklblUpdateFilePath_Font_7
        '
        Me.lnklblUpdateFilePath_Font_7.AutoSize = True
        Me.lnklblUpdateFilePath_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblUpdateFilePath_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblUpdateFilePath_Font_7.LinkColor = System.Drawing.Color.Blue
        Me.lnklblUpdateFilePath_Font_7.Location = New System.Drawing.Point(0, 554)
        Me.lnklblUpdateFilePath_Font_7.Name = "lnklblUpdateFilePath_Font_7"
        Me.lnklblUpdateFilePath_Font_7.Size = New System.Drawing.Size(77, 12)
        Me.lnklblUpdateFilePath_Font_7.TabIndex = 35
        Me.lnklblUpdateFilePath_Font_7.TabStop = True
        Me.lnklblUpdateFilePath_Font_7.Text = "Update File Path"
        '
        'talderexDBUpdate
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(840, 620)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "talderexDBUpdate"
        Me.ShowIcon = False
        Me.tlpForm.ResumeLayout(False)
        Me.pnlLog.ResumeLayout(False)
        Me.tlpControls.ResumeLayout(False)
        Me.tcTop.ResumeLayout(False)
        Me.tptErrorLog.ResumeLayout(False)
        Me.tptschmatbl.ResumeLayout(False)
        CType(Me.dgvTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSchema, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tptOther.ResumeLayout(False)
        Me.pnlLogTop.ResumeLayout(False)
        Me.pnlLogTop.PerformLayout()
        Me.pnlClientIP.ResumeLayout(False)
        Me.pnlClientIP.PerformLayout()
        Me.tptUpdate.ResumeLayout(False)
        Me.pnlUpdate.ResumeLayout(False)
        Me.pnlUpdate.PerformLayout()
        Me.tcBottom.ResumeLayout(False)
        Me.tpbLog.ResumeLayout(False)
        Me.pnlConfirmation.ResumeLayout(False)
        Me.pnlConfirmation.PerformLayout()
        Me.tpbOperations.ResumeLayout(False)
        Me.pnlLogDB.ResumeLayout(False)
        Me.pnlLogDB.PerformLayout()
        Me.pnlWBControls.ResumeLayout(False)
        Me.pnlWBControls.PerformLayout()
        Me.grpboxOption.ResumeLayout(False)
        Me.grpboxOption.PerformLayout()
        Me.pnlWBActions.ResumeLayout(False)
        Me.pnlWBActions.PerformLayout()
        Me.tpbData.ResumeLayout(False)
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
