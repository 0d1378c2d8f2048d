<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class galreniaActivate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tlpForm = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.pnlGenerate = New System.Windows.Forms.Panel()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProdNo = New System.Windows.Forms.TextBox()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.pnlValidate = New System.Windows.Forms.Panel()
        Me.btnValidate = New System.Windows.Forms.Button()
        Me.pnlActivate = New System.Windows.Forms.Panel()
        Me.lblPId = New System.Windows.Forms.Label()
        Me.txtActivateProductId = New System.Windows.Forms.TextBox()
        Me.btnSubmit = New System.Windows.Forms.Button()
        Me.pnlHeading = New System.Windows.Forms.Panel()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.chkboxConnection = New System.Windows.Forms.CheckBox()
        Me.lnklblSystemName = New System.Windows.Forms.LinkLabel()
        Me.lnklblClose = New System.Windows.Forms.LinkLabel()
        Me.LLblActivateClient = New System.Windows.Forms.LinkLabel()
        Me.LLblValidate = New System.Windows.Forms.LinkLabel()
        Me.LLblActivateServer = New System.Windows.Forms.LinkLabel()
        Me.tlpForm.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlGenerate.SuspendLayout()
        Me.pnlValidate.SuspendLayout()
        Me.pnlActivate.SuspendLayout()
        Me.pnlHeading.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpForm
        '
        Me.tlpForm.ColumnCount = 3
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlpForm.Controls.Add(Me.pnlBase, 1, 0)
        Me.tlpForm.Controls.Add(Me.pnlRight, 2, 0)
        Me.tlpForm.Controls.Add(Me.pnlLeft, 0, 0)
        Me.tlpForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpForm.Location = New System.Drawing.Point(0, 0)
        Me.tlpForm.Name = "tlpForm"
        Me.tlpForm.RowCount = 1
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpForm.Size = New System.Drawing.Size(775, 665)
        Me.tlpForm.TabIndex = 0
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlGenerate)
        Me.pnlBase.Controls.Add(Me.pnlValidate)
        Me.pnlBase.Controls.Add(Me.pnlActivate)
        Me.pnlBase.Controls.Add(Me.pnlHeading)
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBase.Location = New System.Drawing.Point(196, 3)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(304, 659)
        Me.pnlBase.TabIndex = 1
        '
        'pnlGenerate
        '
        Me.pnlGenerate.Controls.Add(Me.txtKey)
        Me.pnlGenerate.Controls.Add(Me.Label1)
        Me.pnlGenerate.Controls.Add(Me.txtProdNo)
        Me.pnlGenerate.Controls.Add(Me.btnGenerate)
        Me.pnlGenerate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGenerate.Location = New System.Drawing.Point(0, 258)
        Me.pnlGenerate.Name = "pnlGenerate"
        Me.pnlGenerate.Size = New System.Drawing.Size(304, 163)
        Me.pnlGenerate.TabIndex = 20
        '
        'txtKey
        '
        Me.txtKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtKey.Location = New System.Drawing.Point(55, 122)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(198, 20)
        Me.txtKey.TabIndex = 14
        Me.txtKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(52, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Product ID"
        '
        'txtProdNo
        '
        Me.txtProdNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProdNo.Location = New System.Drawing.Point(55, 62)
        Me.txtProdNo.Name = "txtProdNo"
        Me.txtProdNo.Size = New System.Drawing.Size(198, 20)
        Me.txtProdNo.TabIndex = 11
        Me.txtProdNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnGenerate
        '
        Me.btnGenerate.Location = New System.Drawing.Point(55, 88)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(198, 28)
        Me.btnGenerate.TabIndex = 6
        Me.btnGenerate.Text = "Generate Key"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'pnlValidate
        '
        Me.pnlValidate.Controls.Add(Me.btnValidate)
        Me.pnlValidate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlValidate.Location = New System.Drawing.Point(0, 213)
        Me.pnlValidate.Name = "pnlValidate"
        Me.pnlValidate.Size = New System.Drawing.Size(304, 45)
        Me.pnlValidate.TabIndex = 19
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(55, 8)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(198, 28)
        Me.btnValidate.TabIndex = 7
        Me.btnValidate.Text = "Validate"
        Me.btnValidate.UseVisualStyleBackColor = True
        '
        'pnlActivate
        '
        Me.pnlActivate.Controls.Add(Me.lblPId)
        Me.pnlActivate.Controls.Add(Me.txtActivateProductId)
        Me.pnlActivate.Controls.Add(Me.btnSubmit)
        Me.pnlActivate.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlActivate.Location = New System.Drawing.Point(0, 50)
        Me.pnlActivate.Name = "pnlActivate"
        Me.pnlActivate.Size = New System.Drawing.Size(304, 163)
        Me.pnlActivate.TabIndex = 18
        '
        'lblPId
        '
        Me.lblPId.AutoSize = True
        Me.lblPId.Location = New System.Drawing.Point(52, 46)
        Me.lblPId.Name = "lblPId"
        Me.lblPId.Size = New System.Drawing.Size(58, 13)
        Me.lblPId.TabIndex = 13
        Me.lblPId.Text = "Product ID"
        '
        'txtActivateProductId
        '
        Me.txtActivateProductId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtActivateProductId.Location = New System.Drawing.Point(55, 62)
        Me.txtActivateProductId.Name = "txtActivateProductId"
        Me.txtActivateProductId.Size = New System.Drawing.Size(198, 20)
        Me.txtActivateProductId.TabIndex = 11
        Me.txtActivateProductId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnSubmit
        '
        Me.btnSubmit.Location = New System.Drawing.Point(55, 88)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(198, 28)
        Me.btnSubmit.TabIndex = 6
        Me.btnSubmit.Text = "Activate"
        Me.btnSubmit.UseVisualStyleBackColor = True
        '
        'pnlHeading
        '
        Me.pnlHeading.Controls.Add(Me.lblHeading)
        Me.pnlHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeading.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeading.Name = "pnlHeading"
        Me.pnlHeading.Size = New System.Drawing.Size(304, 50)
        Me.pnlHeading.TabIndex = 15
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(117, 17)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(70, 16)
        Me.lblHeading.TabIndex = 14
        Me.lblHeading.Text = "Product ID"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHeading.Visible = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.pnlMessage)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(506, 3)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(266, 659)
        Me.pnlRight.TabIndex = 2
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMessage.Location = New System.Drawing.Point(0, 0)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(266, 659)
        Me.pnlMessage.TabIndex = 0
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(69, 150)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(60, 13)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "lblMessage"
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.chkboxConnection)
        Me.pnlLeft.Controls.Add(Me.lnklblSystemName)
        Me.pnlLeft.Controls.Add(Me.lnklblClose)
        Me.pnlLeft.Controls.Add(Me.LLblActivateClient)
        Me.pnlLeft.Controls.Add(Me.LLblValidate)
        Me.pnlLeft.Controls.Add(Me.LLblActivateServer)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeft.Location = New System.Drawing.Point(3, 3)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(187, 659)
        Me.pnlLeft.TabIndex = 3
        '
        'chkboxConnection
        '
        Me.chkboxConnection.AutoSize = True
        Me.chkboxConnection.Location = New System.Drawing.Point(25, 145)
        Me.chkboxConnection.Name = "chkboxConnection"
        Me.chkboxConnection.Size = New System.Drawing.Size(92, 17)
        Me.chkboxConnection.TabIndex = 20
        Me.chkboxConnection.Text = "Disconnected"
        Me.chkboxConnection.UseVisualStyleBackColor = True
        Me.chkboxConnection.Visible = False
        '
        'lnklblSystemName
        '
        Me.lnklblSystemName.AutoSize = True
        Me.lnklblSystemName.Location = New System.Drawing.Point(25, 172)
        Me.lnklblSystemName.Name = "lnklblSystemName"
        Me.lnklblSystemName.Size = New System.Drawing.Size(128, 13)
        Me.lnklblSystemName.TabIndex = 21
        Me.lnklblSystemName.TabStop = True
        Me.lnklblSystemName.Text = "Display File System Name"
        '
        'lnklblClose
        '
        Me.lnklblClose.AutoSize = True
        Me.lnklblClose.Location = New System.Drawing.Point(25, 284)
        Me.lnklblClose.Name = "lnklblClose"
        Me.lnklblClose.Size = New System.Drawing.Size(73, 13)
        Me.lnklblClose.TabIndex = 3
        Me.lnklblClose.TabStop = True
        Me.lnklblClose.Text = "Close Initialize"
        '
        'LLblActivateClient
        '
        Me.LLblActivateClient.AutoSize = True
        Me.LLblActivateClient.Location = New System.Drawing.Point(25, 228)
        Me.LLblActivateClient.Name = "LLblActivateClient"
        Me.LLblActivateClient.Size = New System.Drawing.Size(84, 13)
        Me.LLblActivateClient.TabIndex = 2
        Me.LLblActivateClient.TabStop = True
        Me.LLblActivateClient.Text = "Configure  Client"
        '
        'LLblValidate
        '
        Me.LLblValidate.AutoSize = True
        Me.LLblValidate.Location = New System.Drawing.Point(25, 256)
        Me.LLblValidate.Name = "LLblValidate"
        Me.LLblValidate.Size = New System.Drawing.Size(93, 13)
        Me.LLblValidate.TabIndex = 1
        Me.LLblValidate.TabStop = True
        Me.LLblValidate.Text = "Validate INFOisais"
        '
        'LLblActivateServer
        '
        Me.LLblActivateServer.AutoSize = True
        Me.LLblActivateServer.Location = New System.Drawing.Point(25, 200)
        Me.LLblActivateServer.Name = "LLblActivateServer"
        Me.LLblActivateServer.Size = New System.Drawing.Size(140, 13)
        Me.LLblActivateServer.TabIndex = 0
        Me.LLblActivateServer.TabStop = True
        Me.LLblActivateServer.Text = "Configure  INFOisais  Server"
        '
        'galreniaActivate
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(775, 665)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "galreniaActivate"
        Me.ShowIcon = False
        Me.tlpForm.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        Me.pnlGenerate.ResumeLayout(False)
        Me.pnlGenerate.PerformLayout()
        Me.pnlValidate.ResumeLayout(False)
        Me.pnlActivate.ResumeLayout(False)
        Me.pnlActivate.PerformLayout()
        Me.pnlHeading.ResumeLayout(False)
        Me.pnlHeading.PerformLayout()
        Me.pnlRight.ResumeLayout(False)
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpForm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlActivate As System.Windows.Forms.Panel
    Friend WithEvents txtActivateProductId As System.Windows.Forms.TextBox
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents pnlHeading As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents LLblActivateServer As System.Windows.Forms.LinkLabel
    Friend WithEvents lblPId As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents LLblValidate As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlValidate As System.Windows.Forms.Panel
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents LLblActivateClient As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblClose As System.Windows.Forms.LinkLabel
    Friend WithEvents chkboxConnection As System.Windows.Forms.CheckBox
    Friend WithEvents lnklblSystemName As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlGenerate As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtProdNo As System.Windows.Forms.TextBox
    Friend WithEvents btnGenerate As System.Windows.Forms.Button
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
End Class
