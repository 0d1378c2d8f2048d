Partial Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(talderexMdiParent))
        Me.ep1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tsbDateTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslCancel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsbPg = New System.Windows.Forms.ToolStripProgressBar()
        Me.pgText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsbStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlSideBase = New System.Windows.Forms.Panel()
        Me.pnlExpandMenuSide = New System.Windows.Forms.Panel()
        Me.pnlRequire = New System.Windows.Forms.Panel()
        Me.pnlRelated = New System.Windows.Forms.Panel()
        Me.pnlTools = New System.Windows.Forms.Panel()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnExpandMenuSide = New System.Windows.Forms.Button()
        Me.btnSlide = New System.Windows.Forms.Button()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.pnlipLogo = New System.Windows.Forms.Panel()
        Me.pnlDescription = New System.Windows.Forms.Panel()
        Me.lnklblselrelix = New System.Windows.Forms.LinkLabel()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.pnlHome = New System.Windows.Forms.Panel()
        Me.pnlExpandGroupMenu = New System.Windows.Forms.Panel()
        Me.pnlFeatures = New System.Windows.Forms.Panel()
        Me.pnlFinancial = New System.Windows.Forms.Panel()
        Me.pnlDocuments_List = New System.Windows.Forms.Panel()
        Me.pnlDocuments = New System.Windows.Forms.Panel()
        Me.pnlTransactions_List = New System.Windows.Forms.Panel()
        Me.pnlTransactions = New System.Windows.Forms.Panel()
        Me.pnlMasters_List = New System.Windows.Forms.Panel()
        Me.pnlMasters = New System.Windows.Forms.Panel()
        Me.pnlRecent = New System.Windows.Forms.Panel()
        Me.pnlFavourite = New System.Windows.Forms.Panel()
        Me.btnExpandGroupMenu = New System.Windows.Forms.Button()
        Me.pnlSeperator3 = New System.Windows.Forms.Panel()
        Me.pnlClient = New System.Windows.Forms.Panel()
        Me.pnlClientLogo = New System.Windows.Forms.Panel()
        Me.pnlClientDetails = New System.Windows.Forms.Panel()
        Me.lblClientDetails = New System.Windows.Forms.Label()
        Me.lblClientCompany = New System.Windows.Forms.Label()
        Me.pnlSeperate2 = New System.Windows.Forms.Panel()
        Me.pnlMainMenuBase = New System.Windows.Forms.Panel()
        Me.pnlExpandMainMenu = New System.Windows.Forms.Panel()
        Me.btnExpandMainMenu = New System.Windows.Forms.Button()
        Me.pnlSeperate1 = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllButToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseThisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlLoading = New System.Windows.Forms.Panel()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.ToolTipMdi = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabForms = New renriZa.TabControlEx()
        Me.tabHome = New System.Windows.Forms.TabPage()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlSideBase.SuspendLayout()
        Me.pnlExpandMenuSide.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.pnlipLogo.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.pnlHome.SuspendLayout()
        Me.pnlExpandGroupMenu.SuspendLayout()
        Me.pnlClient.SuspendLayout()
        Me.pnlClientDetails.SuspendLayout()
        Me.pnlMainMenuBase.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.pnlLoading.SuspendLayout()
        Me.TabForms.SuspendLayout()
        Me.SuspendLayout()
        '
        'ep1
        '
        Me.ep1.ContainerControl = Me
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDateTime, Me.tslCancel, Me.tsbPg, Me.pgText, Me.tsbStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 708)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1028, 22)
        Me.StatusStrip1.TabIndex = 125
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tsbDateTime
        '
        Me.tsbDateTime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbDateTime.Name = "tsbDateTime"
        Me.tsbDateTime.Size = New System.Drawing.Size(97, 17)
        Me.tsbDateTime.Text = "CurrentDateTime"
        '
        'tslCancel
        '
        Me.tslCancel.AutoSize = False
        Me.tslCancel.BorderStyle = System.Windows.Forms.Border3DStyle.RaisedInner
        Me.tslCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslCancel.Name = "tslCancel"
        Me.tslCancel.Size = New System.Drawing.Size(100, 17)
        Me.tslCancel.Text = "Cancel"
        '
        'tsbPg
        '
        Me.tsbPg.AutoSize = False
        Me.tsbPg.Name = "tsbPg"
        Me.tsbPg.Size = New System.Drawing.Size(200, 16)
        Me.tsbPg.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'pgText
        '
        Me.pgText.AutoSize = False
        Me.pgText.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.pgText.Name = "pgText"
        Me.pgText.Size = New System.Drawing.Size(100, 17)
        Me.pgText.Text = "0 %"
        '
        'tsbStatus
        '
        Me.tsbStatus.AutoSize = False
        Me.tsbStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbStatus.Name = "tsbStatus"
        Me.tsbStatus.Size = New System.Drawing.Size(200, 17)
        '
        'pnlSideBase
        '
        Me.pnlSideBase.Controls.Add(Me.pnlExpandMenuSide)
        Me.pnlSideBase.Controls.Add(Me.txtSearch)
        Me.pnlSideBase.Controls.Add(Me.btnExpandMenuSide)
        Me.pnlSideBase.Controls.Add(Me.btnSlide)
        Me.pnlSideBase.Controls.Add(Me.pnlInfo)
        Me.pnlSideBase.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSideBase.Location = New System.Drawing.Point(0, 0)
        Me.pnlSideBase.Name = "pnlSideBase"
        Me.pnlSideBase.Size = New System.Drawing.Size(150, 708)
        Me.pnlSideBase.TabIndex = 157
        '
        'pnlExpandMenuSide
        '
        Me.pnlExpandMenuSide.AutoScroll = True
        Me.pnlExpandMenuSide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExpandMenuSide.Controls.Add(Me.pnlRequire)
        Me.pnlExpandMenuSide.Controls.Add(Me.pnlRelated)
        Me.pnlExpandMenuSide.Controls.Add(Me.pnlTools)
        Me.pnlExpandMenuSide.Controls.Add(Me.pnlSearch)
        Me.pnlExpandMenuSide.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlExpandMenuSide.Location = New System.Drawing.Point(0, 196)
        Me.pnlExpandMenuSide.Name = "pnlExpandMenuSide"
        Me.pnlExpandMenuSide.Size = New System.Drawing.Size(150, 512)
        Me.pnlExpandMenuSide.TabIndex = 158
        '
        'pnlRequire
        '
        Me.pnlRequire.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlRequire.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRequire.Location = New System.Drawing.Point(0, 444)
        Me.pnlRequire.Name = "pnlRequire"
        Me.pnlRequire.Size = New System.Drawing.Size(131, 172)
        Me.pnlRequire.TabIndex = 55
        '
        'pnlRelated
        '
        Me.pnlRelated.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.pnlRelated.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRelated.Location = New System.Drawing.Point(0, 267)
        Me.pnlRelated.Name = "pnlRelated"
        Me.pnlRelated.Size = New System.Drawing.Size(131, 177)
        Me.pnlRelated.TabIndex = 54
        '
        'pnlTools
        '
        Me.pnlTools.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTools.Location = New System.Drawing.Point(0, 140)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(131, 127)
        Me.pnlTools.TabIndex = 53
        '
        'pnlSearch
        '
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearch.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(131, 140)
        Me.pnlSearch.TabIndex = 52
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtSearch.Location = New System.Drawing.Point(0, 176)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(150, 20)
        Me.txtSearch.TabIndex = 157
        Me.txtSearch.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnExpandMenuSide
        '
        Me.btnExpandMenuSide.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExpandMenuSide.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpandMenuSide.Location = New System.Drawing.Point(0, 148)
        Me.btnExpandMenuSide.Name = "btnExpandMenuSide"
        Me.btnExpandMenuSide.Size = New System.Drawing.Size(150, 28)
        Me.btnExpandMenuSide.TabIndex = 153
        Me.btnExpandMenuSide.Text = "Collapse All"
        Me.btnExpandMenuSide.UseVisualStyleBackColor = True
        '
        'btnSlide
        '
        Me.btnSlide.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnSlide.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSlide.Location = New System.Drawing.Point(0, 120)
        Me.btnSlide.Name = "btnSlide"
        Me.btnSlide.Size = New System.Drawing.Size(150, 28)
        Me.btnSlide.TabIndex = 173
        Me.btnSlide.Text = "<<"
        Me.btnSlide.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSlide.UseVisualStyleBackColor = True
        '
        'pnlInfo
        '
        Me.pnlInfo.Controls.Add(Me.pnlipLogo)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(150, 120)
        Me.pnlInfo.TabIndex = 149
        '
        'pnlipLogo
        '
        Me.pnlipLogo.BackgroundImage = CType(resources.GetObject("pnlipLogo.BackgroundImage"), System.Drawing.Image)
        Me.pnlipLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlipLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlipLogo.Controls.Add(Me.pnlDescription)
        Me.pnlipLogo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlipLogo.Location = New System.Drawing.Point(0, 0)
        Me.pnlipLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlipLogo.Name = "pnlipLogo"
        Me.pnlipLogo.Size = New System.Drawing.Size(150, 120)
        Me.pnlipLogo.TabIndex = 1
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.Transparent
        Me.pnlDescription.Controls.Add(Me.lnklblselrelix)
        Me.pnlDescription.Controls.Add(Me.lblDescription)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDescription.Location = New System.Drawing.Point(0, 83)
        Me.pnlDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(148, 35)
        Me.pnlDescription.TabIndex = 142
        '
        'lnklblselrelix
        '
        Me.lnklblselrelix.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lnklblselrelix.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblselrelix.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblselrelix.LinkColor = System.Drawing.Color.DarkBlue
        Me.lnklblselrelix.Location = New System.Drawing.Point(0, 15)
        Me.lnklblselrelix.Name = "lnklblselrelix"
        Me.lnklblselrelix.Size = New System.Drawing.Size(148, 20)
        Me.lnklblselrelix.TabIndex = 2
        Me.lnklblselrelix.TabStop = True
        Me.lnklblselrelix.Text = "vendor-site.example"
        Me.lnklblselrelix.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblDescription.Font = New System.Drawing.Font("Segoe UI", 7.0!)
        Me.lblDescription.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(148, 12)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "Business Management System"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AutoSize = False
        Me.MenuStrip1.BackColor = System.Drawing.Color.SteelBlue
        Me.MenuStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.MenuStrip1.Location = New System.Drawing.Point(150, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(878, 35)
        Me.MenuStrip1.TabIndex = 167
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'pnlHome
        '
        Me.pnlHome.Controls.Add(Me.pnlExpandGroupMenu)
        Me.pnlHome.Controls.Add(Me.btnExpandGroupMenu)
        Me.pnlHome.Controls.Add(Me.pnlSeperator3)
        Me.pnlHome.Controls.Add(Me.pnlClient)
        Me.pnlHome.Controls.Add(Me.pnlSeperate2)
        Me.pnlHome.Controls.Add(Me.pnlMainMenuBase)
        Me.pnlHome.Controls.Add(Me.pnlSeperate1)
        Me.pnlHome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHome.Location = New System.Drawing.Point(150, 56)
        Me.pnlHome.Name = "pnlHome"
        Me.pnlHome.Size = New System.Drawing.Size(878, 652)
        Me.pnlHome.TabIndex = 169
        Me.pnlHome.Visible = False
        '
        'pnlExpandGroupMenu
        '
        Me.pnlExpandGroupMenu.AutoScroll = True
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlFeatures)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlFinancial)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlDocuments_List)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlDocuments)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlTransactions_List)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlTransactions)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlMasters_List)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlMasters)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlRecent)
        Me.pnlExpandGroupMenu.Controls.Add(Me.pnlFavourite)
        Me.pnlExpandGroupMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExpandGroupMenu.Location = New System.Drawing.Point(10, 117)
        Me.pnlExpandGroupMenu.Name = "pnlExpandGroupMenu"
        Me.pnlExpandGroupMenu.Size = New System.Drawing.Size(490, 535)
        Me.pnlExpandGroupMenu.TabIndex = 222
        '
        'pnlFeatures
        '
        Me.pnlFeatures.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFeatures.Location = New System.Drawing.Point(0, 371)
        Me.pnlFeatures.Name = "pnlFeatures"
        Me.pnlFeatures.Size = New System.Drawing.Size(490, 35)
        Me.pnlFeatures.TabIndex = 218
        '
        'pnlFinancial
        '
        Me.pnlFinancial.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFinancial.Location = New System.Drawing.Point(0, 336)
        Me.pnlFinancial.Name = "pnlFinancial"
        Me.pnlFinancial.Size = New System.Drawing.Size(490, 35)
        Me.pnlFinancial.TabIndex = 217
        '
        'pnlDocuments_List
        '
        Me.pnlDocuments_List.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDocuments_List.Location = New System.Drawing.Point(0, 301)
        Me.pnlDocuments_List.Name = "pnlDocuments_List"
        Me.pnlDocuments_List.Size = New System.Drawing.Size(490, 35)
        Me.pnlDocuments_List.TabIndex = 216
        '
        'pnlDocuments
        '
        Me.pnlDocuments.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDocuments.Location = New System.Drawing.Point(0, 266)
        Me.pnlDocuments.Name = "pnlDocuments"
        Me.pnlDocuments.Size = New System.Drawing.Size(490, 35)
        Me.pnlDocuments.TabIndex = 215
        '
        'pnlTransactions_List
        '
        Me.pnlTransactions_List.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTransactions_List.Location = New System.Drawing.Point(0, 231)
        Me.pnlTransactions_List.Name = "pnlTransactions_List"
        Me.pnlTransactions_List.Size = New System.Drawing.Size(490, 35)
        Me.pnlTransactions_List.TabIndex = 214
        '
        'pnlTransactions
        '
        Me.pnlTransactions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTransactions.Location = New System.Drawing.Point(0, 196)
        Me.pnlTransactions.Name = "pnlTransactions"
        Me.pnlTransactions.Size = New System.Drawing.Size(490, 35)
        Me.pnlTransactions.TabIndex = 213
        '
        'pnlMasters_List
        '
        Me.pnlMasters_List.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMasters_List.Location = New System.Drawing.Point(0, 161)
        Me.pnlMasters_List.Name = "pnlMasters_List"
        Me.pnlMasters_List.Size = New System.Drawing.Size(490, 35)
        Me.pnlMasters_List.TabIndex = 212
        '
        'pnlMasters
        '
        Me.pnlMasters.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMasters.Location = New System.Drawing.Point(0, 126)
        Me.pnlMasters.Name = "pnlMasters"
        Me.pnlMasters.Size = New System.Drawing.Size(490, 35)
        Me.pnlMasters.TabIndex = 211
        '
        'pnlRecent
        '
        Me.pnlRecent.BackColor = System.Drawing.Color.White
        Me.pnlRecent.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRecent.Location = New System.Drawing.Point(0, 91)
        Me.pnlRecent.Name = "pnlRecent"
        Me.pnlRecent.Size = New System.Drawing.Size(490, 35)
        Me.pnlRecent.TabIndex = 210
        '
        'pnlFavourite
        '
        Me.pnlFavourite.BackColor = System.Drawing.Color.White
        Me.pnlFavourite.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFavourite.Location = New System.Drawing.Point(0, 0)
        Me.pnlFavourite.Name = "pnlFavourite"
        Me.pnlFavourite.Size = New System.Drawing.Size(490, 91)
        Me.pnlFavourite.TabIndex = 205
        '
        'btnExpandGroupMenu
        '
        Me.btnExpandGroupMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExpandGroupMenu.Font = New System.Drawing.Font("Candara", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpandGroupMenu.Location = New System.Drawing.Point(10, 92)
        Me.btnExpandGroupMenu.Name = "btnExpandGroupMenu"
        Me.btnExpandGroupMenu.Size = New System.Drawing.Size(490, 25)
        Me.btnExpandGroupMenu.TabIndex = 221
        Me.btnExpandGroupMenu.Text = "Expand All"
        Me.btnExpandGroupMenu.UseVisualStyleBackColor = True
        '
        'pnlSeperator3
        '
        Me.pnlSeperator3.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSeperator3.Location = New System.Drawing.Point(10, 82)
        Me.pnlSeperator3.Name = "pnlSeperator3"
        Me.pnlSeperator3.Size = New System.Drawing.Size(490, 10)
        Me.pnlSeperator3.TabIndex = 219
        '
        'pnlClient
        '
        Me.pnlClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlClient.Controls.Add(Me.pnlClientLogo)
        Me.pnlClient.Controls.Add(Me.pnlClientDetails)
        Me.pnlClient.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClient.Location = New System.Drawing.Point(10, 0)
        Me.pnlClient.Name = "pnlClient"
        Me.pnlClient.Size = New System.Drawing.Size(490, 82)
        Me.pnlClient.TabIndex = 218
        '
        'pnlClientLogo
        '
        Me.pnlClientLogo.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlClientLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlClientLogo.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlClientLogo.Location = New System.Drawing.Point(391, 0)
        Me.pnlClientLogo.Name = "pnlClientLogo"
        Me.pnlClientLogo.Size = New System.Drawing.Size(97, 80)
        Me.pnlClientLogo.TabIndex = 3
        '
        'pnlClientDetails
        '
        Me.pnlClientDetails.Controls.Add(Me.lblClientDetails)
        Me.pnlClientDetails.Controls.Add(Me.lblClientCompany)
        Me.pnlClientDetails.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlClientDetails.Location = New System.Drawing.Point(0, 0)
        Me.pnlClientDetails.Name = "pnlClientDetails"
        Me.pnlClientDetails.Size = New System.Drawing.Size(627, 80)
        Me.pnlClientDetails.TabIndex = 2
        '
        'lblClientDetails
        '
        Me.lblClientDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblClientDetails.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientDetails.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblClientDetails.Location = New System.Drawing.Point(0, 35)
        Me.lblClientDetails.Name = "lblClientDetails"
        Me.lblClientDetails.Size = New System.Drawing.Size(627, 45)
        Me.lblClientDetails.TabIndex = 1
        Me.lblClientDetails.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblClientCompany
        '
        Me.lblClientCompany.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblClientCompany.Font = New System.Drawing.Font("Arial Rounded MT Bold", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClientCompany.ForeColor = System.Drawing.Color.Crimson
        Me.lblClientCompany.Location = New System.Drawing.Point(0, 0)
        Me.lblClientCompany.Name = "lblClientCompany"
        Me.lblClientCompany.Size = New System.Drawing.Size(627, 35)
        Me.lblClientCompany.TabIndex = 0
        Me.lblClientCompany.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlSeperate2
        '
        Me.pnlSeperate2.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSeperate2.Location = New System.Drawing.Point(500, 0)
        Me.pnlSeperate2.Name = "pnlSeperate2"
        Me.pnlSeperate2.Size = New System.Drawing.Size(10, 652)
        Me.pnlSeperate2.TabIndex = 217
        '
        'pnlMainMenuBase
        '
        Me.pnlMainMenuBase.Controls.Add(Me.pnlExpandMainMenu)
        Me.pnlMainMenuBase.Controls.Add(Me.btnExpandMainMenu)
        Me.pnlMainMenuBase.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlMainMenuBase.Location = New System.Drawing.Point(510, 0)
        Me.pnlMainMenuBase.Name = "pnlMainMenuBase"
        Me.pnlMainMenuBase.Size = New System.Drawing.Size(368, 652)
        Me.pnlMainMenuBase.TabIndex = 197
        '
        'pnlExpandMainMenu
        '
        Me.pnlExpandMainMenu.AutoScroll = True
        Me.pnlExpandMainMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExpandMainMenu.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlExpandMainMenu.Location = New System.Drawing.Point(0, 25)
        Me.pnlExpandMainMenu.Name = "pnlExpandMainMenu"
        Me.pnlExpandMainMenu.Size = New System.Drawing.Size(368, 627)
        Me.pnlExpandMainMenu.TabIndex = 2
        '
        'btnExpandMainMenu
        '
        Me.btnExpandMainMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnExpandMainMenu.Font = New System.Drawing.Font("Segoe UI Semibold", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExpandMainMenu.Location = New System.Drawing.Point(0, 0)
        Me.btnExpandMainMenu.Name = "btnExpandMainMenu"
        Me.btnExpandMainMenu.Size = New System.Drawing.Size(368, 25)
        Me.btnExpandMainMenu.TabIndex = 1
        Me.btnExpandMainMenu.Text = "Expand All"
        Me.btnExpandMainMenu.UseVisualStyleBackColor = True
        '
        'pnlSeperate1
        '
        Me.pnlSeperate1.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSeperate1.Location = New System.Drawing.Point(0, 0)
        Me.pnlSeperate1.Name = "pnlSeperate1"
        Me.pnlSeperate1.Size = New System.Drawing.Size(10, 652)
        Me.pnlSeperate1.TabIndex = 164
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseAllToolStripMenuItem, Me.CloseAllButToolStripMenuItem, Me.CloseThisToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(166, 70)
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.CloseAllToolStripMenuItem.Text = "Close All"
        '
        'CloseAllButToolStripMenuItem
        '
        Me.CloseAllButToolStripMenuItem.Name = "CloseAllButToolStripMenuItem"
        Me.CloseAllButToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.CloseAllButToolStripMenuItem.Text = "Close All But This"
        '
        'CloseThisToolStripMenuItem
        '
        Me.CloseThisToolStripMenuItem.Name = "CloseThisToolStripMenuItem"
        Me.CloseThisToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.CloseThisToolStripMenuItem.Text = "Close This"
        '
        'pnlLoading
        '
        Me.pnlLoading.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.pnlLoading.Controls.Add(Me.lblLoading)
        Me.pnlLoading.Location = New System.Drawing.Point(0, 0)
        Me.pnlLoading.Name = "pnlLoading"
        Me.pnlLoading.Size = New System.Drawing.Size(1280, 769)
        Me.pnlLoading.TabIndex = 171
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLoading.ForeColor = System.Drawing.Color.White
        Me.lblLoading.Location = New System.Drawing.Point(592, 359)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(96, 21)
        Me.lblLoading.TabIndex = 5
        Me.lblLoading.Text = "Loading......"
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabForms
        '
        Me.TabForms.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TabForms.Controls.Add(Me.tabHome)
        Me.TabForms.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabForms.Location = New System.Drawing.Point(150, 35)
        Me.TabForms.Name = "TabForms"
        Me.TabForms.SelectedIndex = 0
        Me.TabForms.Size = New System.Drawing.Size(878, 21)
        Me.TabForms.TabIndex = 168
        '
        'tabHome
        '
        Me.tabHome.Location = New System.Drawing.Point(4, 22)
        Me.tabHome.Name = "tabHome"
        Me.tabHome.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHome.Size = New System.Drawing.Size(870, 0)
        Me.tabHome.TabIndex = 0
        Me.tabHome.Text = "Home Page     "
        Me.tabHome.UseVisualStyleBackColor = True
        '
        'talderexMdiParent
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1028, 730)
        Me.Controls.Add(Me.pnlHome)
        Me.Controls.Add(Me.TabForms)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pnlSideBase)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pnlLoading)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "talderexMdiParent"
        Me.Text = "RalviRia"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlSideBase.ResumeLayout(False)
        Me.pnlSideBase.PerformLayout()
        Me.pnlExpandMenuSide.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlipLogo.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.pnlHome.ResumeLayout(False)
        Me.pnlExpandGroupMenu.ResumeLayout(False)
        Me.pnlClient.ResumeLayout(False)
        Me.pnlClientDetails.ResumeLayout(False)
        Me.pnlMainMenuBase.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.pnlLoading.ResumeLayout(False)
        Me.pnlLoading.PerformLayout()
        Me.TabForms.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
