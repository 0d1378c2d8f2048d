Partial Class talderexSetup
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ep1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlSetup = New System.Windows.Forms.Panel()
        Me.pnlSave = New System.Windows.Forms.Panel()
        Me.lblSaveMessage = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.linklblAdvanced = New System.Windows.Forms.LinkLabel()
        Me.pnlUserprivilege = New System.Windows.Forms.Panel()
        Me.lblUserPrivilege = New System.Windows.Forms.Label()
        Me.rbUser = New System.Windows.Forms.RadioButton()
        Me.rbSuper = New System.Windows.Forms.RadioButton()
        Me.rbAdmin = New System.Windows.Forms.RadioButton()
        Me.pnlUserDetails = New System.Windows.Forms.Panel()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.lblOPW = New System.Windows.Forms.Label()
        Me.userOPW = New System.Windows.Forms.TextBox()
        Me.employeeName = New System.Windows.Forms.TextBox()
        Me.lblEmployee = New System.Windows.Forms.Label()
        Me.employeeID = New System.Windows.Forms.TextBox()
        Me.lblRPW = New System.Windows.Forms.Label()
        Me.userRPW = New System.Windows.Forms.TextBox()
        Me.lblPW = New System.Windows.Forms.Label()
        Me.userPW = New System.Windows.Forms.TextBox()
        Me.pnlID = New System.Windows.Forms.Panel()
        Me.userID = New System.Windows.Forms.TextBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.pnlMenuTree = New System.Windows.Forms.Panel()
        Me.menuTree = New System.Windows.Forms.TreeView()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.linklblExit = New System.Windows.Forms.LinkLabel()
        Me.lstUsers = New System.Windows.Forms.ListBox()
        Me.linklblUserlist = New System.Windows.Forms.LinkLabel()
        Me.linklblCancel = New System.Windows.Forms.LinkLabel()
        Me.linklblEdit = New System.Windows.Forms.LinkLabel()
        Me.linklblCreate = New System.Windows.Forms.LinkLabel()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlSetup.SuspendLayout()
        Me.pnlSave.SuspendLayout()
        Me.pnlUserprivilege.SuspendLayout()
        Me.pnlUserDetails.SuspendLayout()
        Me.pnlID.SuspendLayout()
        Me.pnlMenuTree.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ep1
        '
        Me.ep1.ContainerControl = Me
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 31.95564!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 68.04436!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 207.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlSetup, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlMenuTree, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlMenu, 2, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1200, 650)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'pnlSetup
        '
        Me.pnlSetup.BackColor = System.Drawing.SystemColors.Window
        Me.pnlSetup.Controls.Add(Me.pnlSave)
        Me.pnlSetup.Controls.Add(Me.pnlUserprivilege)
        Me.pnlSetup.Controls.Add(Me.pnlUserDetails)
        Me.pnlSetup.Controls.Add(Me.pnlID)
        Me.pnlSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSetup.Location = New System.Drawing.Point(3, 3)
        Me.pnlSetup.Name = "pnlSetup"
        Me.pnlSetup.Size = New System.Drawing.Size(311, 644)
        Me.pnlSetup.TabIndex = 4
        Me.pnlSetup.Visible = False
        '
        'pnlSave
        '
        Me.pnlSave.Controls.Add(Me.lblSaveMessage)
        Me.pnlSave.Controls.Add(Me.btnCancel)
        Me.pnlSave.Controls.Add(Me.btnSubmit)
        Me.pnlSave.Controls.Add(Me.linklblAdvanced)
        Me.pnlSave.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSave.Location = New System.Drawing.Point(0, 389)
        Me.pnlSave.Name = "pnlSave"
        Me.pnlSave.Size = New System.Drawing.Size(311, 103)
        Me.pnlSave.TabIndex = 16
        Me.pnlSave.Visible = False
        '
        'lblSaveMessage
        '
        Me.lblSaveMessage.AutoSize = True
        Me.lblSaveMessage.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaveMessage.ForeColor = System.Drawing.Color.Crimson
        Me.lblSaveMessage.Location = New System.Drawing.Point(7, 79)
        Me.lblSaveMessage.Name = "lblSaveMessage"
        Me.lblSaveMessage.Size = New System.Drawing.Size(35, 15)
        Me.lblSaveMessage.TabIndex = 5
        Me.lblSaveMessage.Text = "Label"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(171, 38)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 25)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Clear"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(40, 38)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(100, 25)
        Me.btnSubmit.TabIndex = 3
        Me.btnSubmit.Text = "Submit"
        Me.btnSubmit.UseVisualStyleBackColor = True
        '
        'linklblAdvanced
        '
        Me.linklblAdvanced.AutoSize = True
        Me.linklblAdvanced.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblAdvanced.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblAdvanced.Location = New System.Drawing.Point(7, 12)
        Me.linklblAdvanced.Name = "linklblAdvanced"
        Me.linklblAdvanced.Size = New System.Drawing.Size(107, 15)
        Me.linklblAdvanced.TabIndex = 1
        Me.linklblAdvanced.TabStop = True
        Me.linklblAdvanced.Text = "Advanced Features"
        Me.linklblAdvanced.Visible = False
        '
        'pnlUserprivilege
        '
        Me.pnlUserprivilege.Controls.Add(Me.lblUserPrivilege)
        Me.pnlUserprivilege.Controls.Add(Me.rbUser)
        Me.pnlUserprivilege.Controls.Add(Me.rbSuper)
        Me.pnlUserprivilege.Controls.Add(Me.rbAdmin)
        Me.pnlUserprivilege.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUserprivilege.Location = New System.Drawing.Point(0, 335)
        Me.pnlUserprivilege.Name = "pnlUserprivilege"
        Me.pnlUserprivilege.Size = New System.Drawing.Size(311, 54)
        Me.pnlUserprivilege.TabIndex = 15
        Me.pnlUserprivilege.Visible = False
        '
        'lblUserPrivilege
        '
        Me.lblUserPrivilege.AutoSize = True
        Me.lblUserPrivilege.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserPrivilege.Location = New System.Drawing.Point(4, 3)
        Me.lblUserPrivilege.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserPrivilege.Name = "lblUserPrivilege"
        Me.lblUserPrivilege.Size = New System.Drawing.Size(78, 15)
        Me.lblUserPrivilege.TabIndex = 0
        Me.lblUserPrivilege.Text = "User Privilege"
        Me.lblUserPrivilege.Visible = False
        '
        'rbUser
        '
        Me.rbUser.AutoSize = True
        Me.rbUser.Checked = True
        Me.rbUser.Location = New System.Drawing.Point(4, 27)
        Me.rbUser.Name = "rbUser"
        Me.rbUser.Size = New System.Drawing.Size(47, 17)
        Me.rbUser.TabIndex = 1
        Me.rbUser.TabStop = True
        Me.rbUser.Text = "User"
        Me.rbUser.UseVisualStyleBackColor = True
        '
        'rbSuper
        '
        Me.rbSuper.AutoSize = True
        Me.rbSuper.Location = New System.Drawing.Point(93, 27)
        Me.rbSuper.Name = "rbSuper"
        Me.rbSuper.Size = New System.Drawing.Size(75, 17)
        Me.rbSuper.TabIndex = 2
        Me.rbSuper.Text = "Supervisor"
        Me.rbSuper.UseVisualStyleBackColor = True
        '
        'rbAdmin
        '
        Me.rbAdmin.AutoSize = True
        Me.rbAdmin.Location = New System.Drawing.Point(201, 27)
        Me.rbAdmin.Name = "rbAdmin"
        Me.rbAdmin.Size = New System.Drawing.Size(85, 17)
        Me.rbAdmin.TabIndex = 3
        Me.rbAdmin.Text = "Administrator"
        Me.rbAdmin.UseVisualStyleBackColor = True
        '
        'pnlUserDetails
        '
        Me.pnlUserDetails.BackColor = System.Drawing.SystemColors.Window
        Me.pnlUserDetails.Controls.Add(Me.lblCategory)
        Me.pnlUserDetails.Controls.Add(Me.cmbCategory)
        Me.pnlUserDetails.Controls.Add(Me.lblOPW)
        Me.pnlUserDetails.Controls.Add(Me.userOPW)
        Me.pnlUserDetails.Controls.Add(Me.employeeName)
        Me.pnlUserDetails.Controls.Add(Me.lblEmployee)
        Me.pnlUserDetails.Controls.Add(Me.employeeID)
        Me.pnlUserDetails.Controls.Add(Me.lblRPW)
        Me.pnlUserDetails.Controls.Add(Me.userRPW)
        Me.pnlUserDetails.Controls.Add(Me.lblPW)
        Me.pnlUserDetails.Controls.Add(Me.userPW)
        Me.pnlUserDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUserDetails.Location = New System.Drawing.Point(0, 54)
        Me.pnlUserDetails.Name = "pnlUserDetails"
        Me.pnlUserDetails.Size = New System.Drawing.Size(311, 281)
        Me.pnlUserDetails.TabIndex = 14
        Me.pnlUserDetails.Visible = False
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCategory.Location = New System.Drawing.Point(7, 3)
        Me.lblCategory.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(55, 15)
        Me.lblCategory.TabIndex = 0
        Me.lblCategory.Text = "Category"
        Me.lblCategory.Visible = False
        '
        'cmbCategory
        '
        Me.cmbCategory.AllowDrop = True
        Me.cmbCategory.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbCategory.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbCategory.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Items.AddRange(New Object() {"Administrator", "Supervisor", "User"})
        Me.cmbCategory.Location = New System.Drawing.Point(10, 19)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(203, 25)
        Me.cmbCategory.TabIndex = 1
        Me.cmbCategory.Visible = False
        '
        'lblOPW
        '
        Me.lblOPW.AutoSize = True
        Me.lblOPW.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOPW.Location = New System.Drawing.Point(10, 220)
        Me.lblOPW.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOPW.Name = "lblOPW"
        Me.lblOPW.Size = New System.Drawing.Size(79, 15)
        Me.lblOPW.TabIndex = 9
        Me.lblOPW.Text = "Old Password"
        Me.lblOPW.Visible = False
        '
        'userOPW
        '
        Me.userOPW.BackColor = System.Drawing.SystemColors.Window
        Me.userOPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.userOPW.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userOPW.Location = New System.Drawing.Point(10, 239)
        Me.userOPW.Margin = New System.Windows.Forms.Padding(4)
        Me.userOPW.MaxLength = 10
        Me.userOPW.Name = "userOPW"
        Me.userOPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.userOPW.Size = New System.Drawing.Size(203, 25)
        Me.userOPW.TabIndex = 10
        Me.userOPW.Visible = False
        '
        'employeeName
        '
        Me.employeeName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.employeeName.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.employeeName.Location = New System.Drawing.Point(10, 191)
        Me.employeeName.Margin = New System.Windows.Forms.Padding(4)
        Me.employeeName.Name = "employeeName"
        Me.employeeName.Size = New System.Drawing.Size(231, 25)
        Me.employeeName.TabIndex = 8
        Me.employeeName.Visible = False
        '
        'lblEmployee
        '
        Me.lblEmployee.AutoSize = True
        Me.lblEmployee.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmployee.Location = New System.Drawing.Point(10, 143)
        Me.lblEmployee.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEmployee.Name = "lblEmployee"
        Me.lblEmployee.Size = New System.Drawing.Size(59, 15)
        Me.lblEmployee.TabIndex = 6
        Me.lblEmployee.Text = "Employee"
        Me.lblEmployee.Visible = False
        '
        'employeeID
        '
        Me.employeeID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.employeeID.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.employeeID.Location = New System.Drawing.Point(10, 162)
        Me.employeeID.Margin = New System.Windows.Forms.Padding(4)
        Me.employeeID.Name = "employeeID"
        Me.employeeID.Size = New System.Drawing.Size(125, 25)
        Me.employeeID.TabIndex = 7
        Me.employeeID.Visible = False
        '
        'lblRPW
        '
        Me.lblRPW.AutoSize = True
        Me.lblRPW.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRPW.Location = New System.Drawing.Point(10, 95)
        Me.lblRPW.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRPW.Name = "lblRPW"
        Me.lblRPW.Size = New System.Drawing.Size(115, 15)
        Me.lblRPW.TabIndex = 4
        Me.lblRPW.Text = "Reconfirm Password"
        Me.lblRPW.Visible = False
        '
        'userRPW
        '
        Me.userRPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.userRPW.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userRPW.Location = New System.Drawing.Point(10, 114)
        Me.userRPW.Margin = New System.Windows.Forms.Padding(4)
        Me.userRPW.MaxLength = 10
        Me.userRPW.Name = "userRPW"
        Me.userRPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.userRPW.Size = New System.Drawing.Size(203, 25)
        Me.userRPW.TabIndex = 5
        Me.userRPW.Visible = False
        '
        'lblPW
        '
        Me.lblPW.AutoSize = True
        Me.lblPW.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPW.Location = New System.Drawing.Point(10, 47)
        Me.lblPW.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPW.Name = "lblPW"
        Me.lblPW.Size = New System.Drawing.Size(57, 15)
        Me.lblPW.TabIndex = 2
        Me.lblPW.Text = "Password"
        Me.lblPW.Visible = False
        '
        'userPW
        '
        Me.userPW.BackColor = System.Drawing.SystemColors.Window
        Me.userPW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.userPW.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userPW.Location = New System.Drawing.Point(10, 66)
        Me.userPW.Margin = New System.Windows.Forms.Padding(4)
        Me.userPW.MaxLength = 10
        Me.userPW.Name = "userPW"
        Me.userPW.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.userPW.Size = New System.Drawing.Size(203, 25)
        Me.userPW.TabIndex = 3
        Me.userPW.Visible = False
        '
        'pnlID
        '
        Me.pnlID.Controls.Add(Me.userID)
        Me.pnlID.Controls.Add(Me.lblID)
        Me.pnlID.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlID.Location = New System.Drawing.Point(0, 0)
        Me.pnlID.Name = "pnlID"
        Me.pnlID.Size = New System.Drawing.Size(311, 54)
        Me.pnlID.TabIndex = 2
        '
        'userID
        '
        Me.userID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.userID.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userID.Location = New System.Drawing.Point(20, 24)
        Me.userID.Margin = New System.Windows.Forms.Padding(4)
        Me.userID.MaxLength = 10
        Me.userID.Name = "userID"
        Me.userID.Size = New System.Drawing.Size(203, 25)
        Me.userID.TabIndex = 0
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblID.Location = New System.Drawing.Point(20, 5)
        Me.lblID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(17, 15)
        Me.lblID.TabIndex = 0
        Me.lblID.Text = "Id"
        '
        'pnlMenuTree
        '
        Me.pnlMenuTree.Controls.Add(Me.menuTree)
        Me.pnlMenuTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenuTree.Location = New System.Drawing.Point(320, 3)
        Me.pnlMenuTree.Name = "pnlMenuTree"
        Me.pnlMenuTree.Size = New System.Drawing.Size(669, 644)
        Me.pnlMenuTree.TabIndex = 241
        '
        'menuTree
        '
        Me.menuTree.BackColor = System.Drawing.SystemColors.Window
        Me.menuTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.menuTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.menuTree.Font = New System.Drawing.Font("Century Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.menuTree.FullRowSelect = True
        Me.menuTree.Location = New System.Drawing.Point(0, 0)
        Me.menuTree.Name = "menuTree"
        Me.menuTree.ShowLines = False
        Me.menuTree.Size = New System.Drawing.Size(669, 644)
        Me.menuTree.TabIndex = 0
        '
        'pnlMenu
        '
        Me.pnlMenu.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMenu.Controls.Add(Me.linklblExit)
        Me.pnlMenu.Controls.Add(Me.lstUsers)
        Me.pnlMenu.Controls.Add(Me.linklblUserlist)
        Me.pnlMenu.Controls.Add(Me.linklblCancel)
        Me.pnlMenu.Controls.Add(Me.linklblEdit)
        Me.pnlMenu.Controls.Add(Me.linklblCreate)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu.Location = New System.Drawing.Point(995, 3)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(202, 644)
        Me.pnlMenu.TabIndex = 3
        '
        'linklblExit
        '
        Me.linklblExit.AutoSize = True
        Me.linklblExit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblExit.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblExit.Location = New System.Drawing.Point(10, 125)
        Me.linklblExit.Name = "linklblExit"
        Me.linklblExit.Size = New System.Drawing.Size(26, 15)
        Me.linklblExit.TabIndex = 6
        Me.linklblExit.TabStop = True
        Me.linklblExit.Text = "Exit"
        '
        'lstUsers
        '
        Me.lstUsers.FormattingEnabled = True
        Me.lstUsers.Location = New System.Drawing.Point(0, 150)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(200, 446)
        Me.lstUsers.TabIndex = 5
        Me.lstUsers.Visible = False
        '
        'linklblUserlist
        '
        Me.linklblUserlist.AutoSize = True
        Me.linklblUserlist.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblUserlist.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblUserlist.Location = New System.Drawing.Point(10, 100)
        Me.linklblUserlist.Name = "linklblUserlist"
        Me.linklblUserlist.Size = New System.Drawing.Size(28, 15)
        Me.linklblUserlist.TabIndex = 4
        Me.linklblUserlist.TabStop = True
        Me.linklblUserlist.Text = "List "
        '
        'linklblCancel
        '
        Me.linklblCancel.AutoSize = True
        Me.linklblCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblCancel.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblCancel.Location = New System.Drawing.Point(10, 75)
        Me.linklblCancel.Name = "linklblCancel"
        Me.linklblCancel.Size = New System.Drawing.Size(90, 15)
        Me.linklblCancel.TabIndex = 2
        Me.linklblCancel.TabStop = True
        Me.linklblCancel.Text = "Cancel Existing "
        '
        'linklblEdit
        '
        Me.linklblEdit.AutoSize = True
        Me.linklblEdit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblEdit.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblEdit.Location = New System.Drawing.Point(10, 50)
        Me.linklblEdit.Name = "linklblEdit"
        Me.linklblEdit.Size = New System.Drawing.Size(95, 15)
        Me.linklblEdit.TabIndex = 1
        Me.linklblEdit.TabStop = True
        Me.linklblEdit.Text = "Change Existing "
        '
        'linklblCreate
        '
        Me.linklblCreate.AutoSize = True
        Me.linklblCreate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblCreate.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblCreate.LinkColor = System.Drawing.Color.Blue
        Me.linklblCreate.Location = New System.Drawing.Point(10, 25)
        Me.linklblCreate.Name = "linklblCreate"
        Me.linklblCreate.Size = New System.Drawing.Size(71, 15)
        Me.linklblCreate.TabIndex = 0
        Me.linklblCreate.TabStop = True
        Me.linklblCreate.Text = "Create New "
        '
        'talderexSetup
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1200, 650)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "talderexSetup"
        Me.ShowIcon = False
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlSetup.ResumeLayout(False)
        Me.pnlSave.ResumeLayout(False)
        Me.pnlSave.PerformLayout()
        Me.pnlUserprivilege.ResumeLayout(False)
        Me.pnlUserprivilege.PerformLayout()
        Me.pnlUserDetails.ResumeLayout(False)
        Me.pnlUserDetails.PerformLayout()
        Me.pnlID.ResumeLayout(False)
        Me.pnlID.PerformLayout()
        Me.pnlMenuTree.ResumeLayout(False)
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
