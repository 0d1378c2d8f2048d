Partial Class optionlist
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(optionlist))
        Me.dgvCurrent = New System.Windows.Forms.DataGridView()
        Me.toolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbCaption = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbRetain = New System.Windows.Forms.ToolStripLabel()
        Me.tscbRetain = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbdefault = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbReset = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.dgvOptions = New System.Windows.Forms.DataGridView()
        Me.pnlMasterCode = New System.Windows.Forms.Panel()
        Me.pnlId = New System.Windows.Forms.Panel()
        Me.mName = New System.Windows.Forms.TextBox()
        Me.lblmcode = New System.Windows.Forms.Label()
        Me.mcode = New System.Windows.Forms.TextBox()
        Me.pnlCodeType = New System.Windows.Forms.Panel()
        Me.bCode = New System.Windows.Forms.TextBox()
        Me.lblCodeType = New System.Windows.Forms.Label()
        Me.cmbCodeType = New System.Windows.Forms.ComboBox()
        Me.pnlPeriod = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbPeriod = New System.Windows.Forms.ComboBox()
        Me.toDate = New System.Windows.Forms.DateTimePicker()
        Me.fromDate = New System.Windows.Forms.DateTimePicker()
        Me.DateString = New System.Windows.Forms.TextBox()
        Me.pnlText = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.mText = New System.Windows.Forms.TextBox()
        Me.pnlDate = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        CType(Me.dgvCurrent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolStrip1.SuspendLayout()
        CType(Me.dgvOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMasterCode.SuspendLayout()
        Me.pnlId.SuspendLayout()
        Me.pnlCodeType.SuspendLayout()
        Me.pnlPeriod.SuspendLayout()
        Me.pnlText.SuspendLayout()
        Me.pnlDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvCurrent
        '
        Me.dgvCurrent.AllowUserToAddRows = False
        Me.dgvCurrent.AllowUserToDeleteRows = False
        Me.dgvCurrent.AllowUserToOrderColumns = True
        Me.dgvCurrent.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvCurrent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCurrent.Location = New System.Drawing.Point(9, 28)
        Me.dgvCurrent.Name = "dgvCurrent"
        Me.dgvCurrent.ReadOnly = True
        Me.dgvCurrent.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCurrent.Size = New System.Drawing.Size(44, 44)
        Me.dgvCurrent.StandardTab = True
        Me.dgvCurrent.TabIndex = 79
        '
        'toolStrip1
        '
        Me.toolStrip1.AutoSize = False
        Me.toolStrip1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCaption, Me.ToolStripSeparator5, Me.tsbRetain, Me.tscbRetain, Me.ToolStripSeparator2, Me.tsbSet, Me.ToolStripSeparator1, Me.tsbdefault, Me.ToolStripSeparator3, Me.tsbReset, Me.ToolStripSeparator4, Me.tsbExit})
        Me.toolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.toolStrip1.Name = "toolStrip1"
        Me.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.[System]
        Me.toolStrip1.Size = New System.Drawing.Size(523, 25)
        Me.toolStrip1.Stretch = True
        Me.toolStrip1.TabIndex = 81
        Me.toolStrip1.Text = "toolStrip1"
        '
        'tsbCaption
        '
        Me.tsbCaption.AutoSize = False
        Me.tsbCaption.Name = "tsbCaption"
        Me.tsbCaption.Size = New System.Drawing.Size(90, 22)
        Me.tsbCaption.Text = "Ralviria"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tsbRetain
        '
        Me.tsbRetain.Name = "tsbRetain"
        Me.tsbRetain.Size = New System.Drawing.Size(31, 22)
        Me.tsbRetain.Text = "Save"
        '
        'tscbRetain
        '
        Me.tscbRetain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscbRetain.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.tscbRetain.Items.AddRange(New Object() {"Yes", "No"})
        Me.tscbRetain.Name = "tscbRetain"
        Me.tscbRetain.Size = New System.Drawing.Size(75, 25)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSet
        '
        Me.tsbSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbSet.Image = CType(resources.GetObject("tsbSet.Image"), System.Drawing.Image)
        Me.tsbSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSet.Name = "tsbSet"
        Me.tsbSet.Size = New System.Drawing.Size(82, 22)
        Me.tsbSet.Text = "Set as Default"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbdefault
        '
        Me.tsbdefault.AutoSize = False
        Me.tsbdefault.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbdefault.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbdefault.Image = CType(resources.GetObject("tsbdefault.Image"), System.Drawing.Image)
        Me.tsbdefault.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbdefault.Name = "tsbdefault"
        Me.tsbdefault.Size = New System.Drawing.Size(80, 19)
        Me.tsbdefault.Text = "&Load Defaults"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbReset
        '
        Me.tsbReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbReset.Image = CType(resources.GetObject("tsbReset.Image"), System.Drawing.Image)
        Me.tsbReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbReset.Name = "tsbReset"
        Me.tsbReset.Size = New System.Drawing.Size(85, 22)
        Me.tsbReset.Text = "Reset Defaults"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbExit
        '
        Me.tsbExit.AutoSize = False
        Me.tsbExit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbExit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsbExit.Image = CType(resources.GetObject("tsbExit.Image"), System.Drawing.Image)
        Me.tsbExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbExit.Name = "tsbExit"
        Me.tsbExit.Size = New System.Drawing.Size(50, 22)
        Me.tsbExit.Text = "E&xit"
        '
        'dgvOptions
        '
        Me.dgvOptions.AllowUserToAddRows = False
        Me.dgvOptions.AllowUserToDeleteRows = False
        Me.dgvOptions.AllowUserToOrderColumns = True
        Me.dgvOptions.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvOptions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOptions.Location = New System.Drawing.Point(53, 28)
        Me.dgvOptions.Name = "dgvOptions"
        Me.dgvOptions.ReadOnly = True
        Me.dgvOptions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOptions.Size = New System.Drawing.Size(44, 44)
        Me.dgvOptions.StandardTab = True
        Me.dgvOptions.TabIndex = 82
        '
        'pnlMasterCode
        '
        Me.pnlMasterCode.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMasterCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMasterCode.Controls.Add(Me.pnlId)
        Me.pnlMasterCode.Controls.Add(Me.pnlCodeType)
        Me.pnlMasterCode.Location = New System.Drawing.Point(185, 28)
        Me.pnlMasterCode.Name = "pnlMasterCode"
        Me.pnlMasterCode.Size = New System.Drawing.Size(44, 44)
        Me.pnlMasterCode.TabIndex = 83
        Me.pnlMasterCode.Visible = False
        '
        'pnlId
        '
        Me.pnlId.Controls.Add(Me.mName)
        Me.pnlId.Controls.Add(Me.lblmcode)
        Me.pnlId.Controls.Add(Me.mcode)
        Me.pnlId.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlId.Location = New System.Drawing.Point(0, 26)
        Me.pnlId.Name = "pnlId"
        Me.pnlId.Size = New System.Drawing.Size(42, 59)
        Me.pnlId.TabIndex = 268
        '
        'mName
        '
        Me.mName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mName.Enabled = False
        Me.mName.Location = New System.Drawing.Point(73, 32)
        Me.mName.Margin = New System.Windows.Forms.Padding(4)
        Me.mName.Name = "mName"
        Me.mName.Size = New System.Drawing.Size(455, 20)
        Me.mName.TabIndex = 195
        '
        'lblmcode
        '
        Me.lblmcode.AutoSize = True
        Me.lblmcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmcode.ForeColor = System.Drawing.Color.Red
        Me.lblmcode.Location = New System.Drawing.Point(0, 1)
        Me.lblmcode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblmcode.Name = "lblmcode"
        Me.lblmcode.Size = New System.Drawing.Size(56, 16)
        Me.lblmcode.TabIndex = 194
        Me.lblmcode.Text = "Account"
        '
        'mcode
        '
        Me.mcode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mcode.Location = New System.Drawing.Point(73, 4)
        Me.mcode.Margin = New System.Windows.Forms.Padding(4)
        Me.mcode.Name = "mcode"
        Me.mcode.Size = New System.Drawing.Size(142, 20)
        Me.mcode.TabIndex = 193
        '
        'pnlCodeType
        '
        Me.pnlCodeType.Controls.Add(Me.bCode)
        Me.pnlCodeType.Controls.Add(Me.lblCodeType)
        Me.pnlCodeType.Controls.Add(Me.cmbCodeType)
        Me.pnlCodeType.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCodeType.Location = New System.Drawing.Point(0, 0)
        Me.pnlCodeType.Name = "pnlCodeType"
        Me.pnlCodeType.Size = New System.Drawing.Size(42, 26)
        Me.pnlCodeType.TabIndex = 267
        '
        'bCode
        '
        Me.bCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.bCode.Location = New System.Drawing.Point(238, 3)
        Me.bCode.Margin = New System.Windows.Forms.Padding(4)
        Me.bCode.Name = "bCode"
        Me.bCode.Size = New System.Drawing.Size(142, 20)
        Me.bCode.TabIndex = 269
        Me.bCode.Visible = False
        '
        'lblCodeType
        '
        Me.lblCodeType.AutoSize = True
        Me.lblCodeType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeType.ForeColor = System.Drawing.Color.Red
        Me.lblCodeType.Location = New System.Drawing.Point(0, 3)
        Me.lblCodeType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCodeType.Name = "lblCodeType"
        Me.lblCodeType.Size = New System.Drawing.Size(71, 16)
        Me.lblCodeType.TabIndex = 268
        Me.lblCodeType.Text = "F3 IDType"
        Me.lblCodeType.Visible = False
        '
        'cmbCodeType
        '
        Me.cmbCodeType.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCodeType.FormattingEnabled = True
        Me.cmbCodeType.IntegralHeight = False
        Me.cmbCodeType.Items.AddRange(New Object() {"PID", "UID"})
        Me.cmbCodeType.Location = New System.Drawing.Point(73, 3)
        Me.cmbCodeType.Name = "cmbCodeType"
        Me.cmbCodeType.Size = New System.Drawing.Size(142, 21)
        Me.cmbCodeType.TabIndex = 267
        Me.cmbCodeType.Visible = False
        '
        'pnlPeriod
        '
        Me.pnlPeriod.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPeriod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPeriod.Controls.Add(Me.Label1)
        Me.pnlPeriod.Controls.Add(Me.Label4)
        Me.pnlPeriod.Controls.Add(Me.Label3)
        Me.pnlPeriod.Controls.Add(Me.Label2)
        Me.pnlPeriod.Controls.Add(Me.cmbPeriod)
        Me.pnlPeriod.Controls.Add(Me.toDate)
        Me.pnlPeriod.Controls.Add(Me.fromDate)
        Me.pnlPeriod.Controls.Add(Me.DateString)
        Me.pnlPeriod.Location = New System.Drawing.Point(9, 102)
        Me.pnlPeriod.Name = "pnlPeriod"
        Me.pnlPeriod.Size = New System.Drawing.Size(511, 466)
        Me.pnlPeriod.TabIndex = 85
        Me.pnlPeriod.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(359, 24)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 16)
        Me.Label1.TabIndex = 201
        Me.Label1.Text = "To"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Red
        Me.Label4.Location = New System.Drawing.Point(395, 0)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 16)
        Me.Label4.TabIndex = 200
        Me.Label4.Text = "End"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(203, 0)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 16)
        Me.Label3.TabIndex = 199
        Me.Label3.Text = "Start"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(14, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 16)
        Me.Label2.TabIndex = 198
        Me.Label2.Text = "F11  Select Date"
        '
        'cmbPeriod
        '
        Me.cmbPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbPeriod.FormattingEnabled = True
        Me.cmbPeriod.Items.AddRange(New Object() {"Default", "Today", "Week", "Month", "Year", "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December", "Custom"})
        Me.cmbPeriod.Location = New System.Drawing.Point(17, 19)
        Me.cmbPeriod.Name = "cmbPeriod"
        Me.cmbPeriod.Size = New System.Drawing.Size(175, 24)
        Me.cmbPeriod.TabIndex = 196
        '
        'toDate
        '
        Me.toDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.toDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.toDate.Location = New System.Drawing.Point(398, 19)
        Me.toDate.Name = "toDate"
        Me.toDate.Size = New System.Drawing.Size(140, 22)
        Me.toDate.TabIndex = 195
        '
        'fromDate
        '
        Me.fromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.fromDate.Location = New System.Drawing.Point(206, 19)
        Me.fromDate.Name = "fromDate"
        Me.fromDate.Size = New System.Drawing.Size(140, 22)
        Me.fromDate.TabIndex = 194
        '
        'DateString
        '
        Me.DateString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DateString.Enabled = False
        Me.DateString.Location = New System.Drawing.Point(17, 46)
        Me.DateString.Margin = New System.Windows.Forms.Padding(4)
        Me.DateString.Name = "DateString"
        Me.DateString.Size = New System.Drawing.Size(521, 20)
        Me.DateString.TabIndex = 192
        '
        'pnlText
        '
        Me.pnlText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlText.Controls.Add(Me.Label6)
        Me.pnlText.Controls.Add(Me.mText)
        Me.pnlText.Location = New System.Drawing.Point(141, 28)
        Me.pnlText.Name = "pnlText"
        Me.pnlText.Size = New System.Drawing.Size(44, 44)
        Me.pnlText.TabIndex = 86
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(-4, 14)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 16)
        Me.Label6.TabIndex = 192
        Me.Label6.Text = " Text Value"
        '
        'mText
        '
        Me.mText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.mText.Location = New System.Drawing.Point(72, 4)
        Me.mText.Margin = New System.Windows.Forms.Padding(4)
        Me.mText.MaxLength = 150
        Me.mText.Multiline = True
        Me.mText.Name = "mText"
        Me.mText.Size = New System.Drawing.Size(492, 36)
        Me.mText.TabIndex = 186
        '
        'pnlDate
        '
        Me.pnlDate.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDate.Controls.Add(Me.Label9)
        Me.pnlDate.Controls.Add(Me.dtpDate)
        Me.pnlDate.Controls.Add(Me.TextBox1)
        Me.pnlDate.Location = New System.Drawing.Point(229, 28)
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Size = New System.Drawing.Size(45, 44)
        Me.pnlDate.TabIndex = 87
        Me.pnlDate.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(17, 0)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 16)
        Me.Label9.TabIndex = 199
        Me.Label9.Text = "Date"
        '
        'dtpDate
        '
        Me.dtpDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDate.Location = New System.Drawing.Point(17, 19)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(140, 22)
        Me.dtpDate.TabIndex = 194
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(17, 46)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(521, 20)
        Me.TextBox1.TabIndex = 192
        '
        'optionlist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.pnlPeriod)
        Me.Controls.Add(Me.pnlMasterCode)
        Me.Controls.Add(Me.pnlDate)
        Me.Controls.Add(Me.pnlText)
        Me.Controls.Add(Me.dgvOptions)
        Me.Controls.Add(Me.toolStrip1)
        Me.Controls.Add(Me.dgvCurrent)
        Me.Name = "optionlist"
        Me.Size = New System.Drawing.Size(523, 474)
        CType(Me.dgvCurrent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolStrip1.ResumeLayout(False)
        Me.toolStrip1.PerformLayout()
        CType(Me.dgvOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMasterCode.ResumeLayout(False)
        Me.pnlId.ResumeLayout(False)
        Me.pnlId.PerformLayout()
        Me.pnlCodeType.ResumeLayout(False)
        Me.pnlCodeType.PerformLayout()
        Me.pnlPeriod.ResumeLayout(False)
        Me.pnlPeriod.PerformLayout()
        Me.pnlText.ResumeLayout(False)
        Me.pnlText.PerformLayout()
        Me.pnlDate.ResumeLayout(False)
        Me.pnlDate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
