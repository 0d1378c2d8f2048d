<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class galreniaServiceCentre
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
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlMessage = New System.Windows.Forms.Panel()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.btnAddress = New System.Windows.Forms.Button()
        Me.txtUploadProductId = New System.Windows.Forms.TextBox()
        Me.txtPassWord = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlHeading = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnlUpload = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TLPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlBase = New System.Windows.Forms.Panel()
        Me.pnlAddress = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txteMailId = New System.Windows.Forms.TextBox()
        Me.txtContactNo3 = New System.Windows.Forms.TextBox()
        Me.txtContactNo2 = New System.Windows.Forms.TextBox()
        Me.txtContactNo1 = New System.Windows.Forms.TextBox()
        Me.txtIncharge = New System.Windows.Forms.TextBox()
        Me.txtCompAddress = New System.Windows.Forms.TextBox()
        Me.txtCompName = New System.Windows.Forms.TextBox()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.LLblUpload = New System.Windows.Forms.LinkLabel()
        Me.pnlRight.SuspendLayout()
        Me.pnlMessage.SuspendLayout()
        Me.pnlHeading.SuspendLayout()
        Me.pnlUpload.SuspendLayout()
        Me.TLPanel1.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlAddress.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(180, 93)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(101, 24)
        Me.btnUpdate.TabIndex = 12
        Me.btnUpdate.Text = "UpLoad"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.pnlMessage)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRight.Location = New System.Drawing.Point(667, 3)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(445, 659)
        Me.pnlRight.TabIndex = 2
        '
        'pnlMessage
        '
        Me.pnlMessage.Controls.Add(Me.lblMessage)
        Me.pnlMessage.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMessage.Location = New System.Drawing.Point(0, 0)
        Me.pnlMessage.Name = "pnlMessage"
        Me.pnlMessage.Size = New System.Drawing.Size(445, 608)
        Me.pnlMessage.TabIndex = 4
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(45, 117)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(60, 13)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "lblMessage"
        '
        'txtUserName
        '
        Me.txtUserName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserName.Location = New System.Drawing.Point(136, 15)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(205, 20)
        Me.txtUserName.TabIndex = 11
        Me.txtUserName.Text = "1003"
        Me.txtUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnAddress
        '
        Me.btnAddress.Location = New System.Drawing.Point(98, 279)
        Me.btnAddress.Name = "btnAddress"
        Me.btnAddress.Size = New System.Drawing.Size(205, 24)
        Me.btnAddress.TabIndex = 25
        Me.btnAddress.Text = "Submit"
        Me.btnAddress.UseVisualStyleBackColor = True
        '
        'txtUploadProductId
        '
        Me.txtUploadProductId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUploadProductId.Location = New System.Drawing.Point(136, 67)
        Me.txtUploadProductId.Name = "txtUploadProductId"
        Me.txtUploadProductId.Size = New System.Drawing.Size(205, 20)
        Me.txtUploadProductId.TabIndex = 10
        Me.txtUploadProductId.Text = "10000211913"
        Me.txtUploadProductId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPassWord
        '
        Me.txtPassWord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassWord.Location = New System.Drawing.Point(136, 41)
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.Size = New System.Drawing.Size(205, 20)
        Me.txtPassWord.TabIndex = 9
        Me.txtPassWord.Text = "PASSWORD_PLACEHOLDER"
        Me.txtPassWord.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(167, 237)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Emaii Id"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(167, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Contact No 3"
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Location = New System.Drawing.Point(167, 17)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(39, 13)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "Label8"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(167, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Contact no 2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(167, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Contact No 1"
        '
        'pnlHeading
        '
        Me.pnlHeading.Controls.Add(Me.lblHeading)
        Me.pnlHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeading.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeading.Name = "pnlHeading"
        Me.pnlHeading.Size = New System.Drawing.Size(400, 50)
        Me.pnlHeading.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Contact Person"
        '
        'pnlUpload
        '
        Me.pnlUpload.Controls.Add(Me.Label10)
        Me.pnlUpload.Controls.Add(Me.Label9)
        Me.pnlUpload.Controls.Add(Me.Label8)
        Me.pnlUpload.Controls.Add(Me.btnUpdate)
        Me.pnlUpload.Controls.Add(Me.txtUserName)
        Me.pnlUpload.Controls.Add(Me.txtUploadProductId)
        Me.pnlUpload.Controls.Add(Me.txtPassWord)
        Me.pnlUpload.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUpload.Location = New System.Drawing.Point(0, 50)
        Me.pnlUpload.Name = "pnlUpload"
        Me.pnlUpload.Size = New System.Drawing.Size(400, 129)
        Me.pnlUpload.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(48, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Client Product Id"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(48, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Password"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Window
        Me.Label8.Location = New System.Drawing.Point(48, 17)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "User Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(167, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Address"
        '
        'TLPanel1
        '
        Me.TLPanel1.ColumnCount = 3
        Me.TLPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 406.0!))
        Me.TLPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 451.0!))
        Me.TLPanel1.Controls.Add(Me.pnlBase, 1, 0)
        Me.TLPanel1.Controls.Add(Me.pnlRight, 2, 0)
        Me.TLPanel1.Controls.Add(Me.pnlLeft, 0, 0)
        Me.TLPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TLPanel1.Name = "TLPanel1"
        Me.TLPanel1.RowCount = 1
        Me.TLPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLPanel1.Size = New System.Drawing.Size(1115, 665)
        Me.TLPanel1.TabIndex = 1
        '
        'pnlBase
        '
        Me.pnlBase.Controls.Add(Me.pnlAddress)
        Me.pnlBase.Controls.Add(Me.pnlUpload)
        Me.pnlBase.Controls.Add(Me.pnlHeading)
        Me.pnlBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBase.Location = New System.Drawing.Point(261, 3)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.Size = New System.Drawing.Size(400, 659)
        Me.pnlBase.TabIndex = 1
        '
        'pnlAddress
        '
        Me.pnlAddress.Controls.Add(Me.btnAddress)
        Me.pnlAddress.Controls.Add(Me.Label7)
        Me.pnlAddress.Controls.Add(Me.Label6)
        Me.pnlAddress.Controls.Add(Me.Label5)
        Me.pnlAddress.Controls.Add(Me.Label4)
        Me.pnlAddress.Controls.Add(Me.Label3)
        Me.pnlAddress.Controls.Add(Me.Label2)
        Me.pnlAddress.Controls.Add(Me.Label1)
        Me.pnlAddress.Controls.Add(Me.txteMailId)
        Me.pnlAddress.Controls.Add(Me.txtContactNo3)
        Me.pnlAddress.Controls.Add(Me.txtContactNo2)
        Me.pnlAddress.Controls.Add(Me.txtContactNo1)
        Me.pnlAddress.Controls.Add(Me.txtIncharge)
        Me.pnlAddress.Controls.Add(Me.txtCompAddress)
        Me.pnlAddress.Controls.Add(Me.txtCompName)
        Me.pnlAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAddress.Location = New System.Drawing.Point(0, 179)
        Me.pnlAddress.Name = "pnlAddress"
        Me.pnlAddress.Size = New System.Drawing.Size(400, 323)
        Me.pnlAddress.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(167, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Company Name"
        '
        'txteMailId
        '
        Me.txteMailId.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txteMailId.Location = New System.Drawing.Point(3, 253)
        Me.txteMailId.Name = "txteMailId"
        Me.txteMailId.Size = New System.Drawing.Size(394, 20)
        Me.txteMailId.TabIndex = 17
        Me.txteMailId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtContactNo3
        '
        Me.txtContactNo3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContactNo3.Location = New System.Drawing.Point(3, 214)
        Me.txtContactNo3.Name = "txtContactNo3"
        Me.txtContactNo3.Size = New System.Drawing.Size(394, 20)
        Me.txtContactNo3.TabIndex = 16
        Me.txtContactNo3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtContactNo2
        '
        Me.txtContactNo2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContactNo2.Location = New System.Drawing.Point(3, 175)
        Me.txtContactNo2.Name = "txtContactNo2"
        Me.txtContactNo2.Size = New System.Drawing.Size(394, 20)
        Me.txtContactNo2.TabIndex = 15
        Me.txtContactNo2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtContactNo1
        '
        Me.txtContactNo1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContactNo1.Location = New System.Drawing.Point(3, 136)
        Me.txtContactNo1.Name = "txtContactNo1"
        Me.txtContactNo1.Size = New System.Drawing.Size(394, 20)
        Me.txtContactNo1.TabIndex = 14
        Me.txtContactNo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIncharge
        '
        Me.txtIncharge.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtIncharge.Location = New System.Drawing.Point(3, 97)
        Me.txtIncharge.Name = "txtIncharge"
        Me.txtIncharge.Size = New System.Drawing.Size(394, 20)
        Me.txtIncharge.TabIndex = 13
        Me.txtIncharge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCompAddress
        '
        Me.txtCompAddress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompAddress.Location = New System.Drawing.Point(3, 58)
        Me.txtCompAddress.Name = "txtCompAddress"
        Me.txtCompAddress.Size = New System.Drawing.Size(394, 20)
        Me.txtCompAddress.TabIndex = 12
        Me.txtCompAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtCompName
        '
        Me.txtCompName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCompName.Location = New System.Drawing.Point(3, 19)
        Me.txtCompName.Name = "txtCompName"
        Me.txtCompName.Size = New System.Drawing.Size(394, 20)
        Me.txtCompName.TabIndex = 11
        Me.txtCompName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.LLblUpload)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(3, 3)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(252, 659)
        Me.pnlLeft.TabIndex = 3
        '
        'LLblUpload
        '
        Me.LLblUpload.AutoSize = True
        Me.LLblUpload.Location = New System.Drawing.Point(52, 149)
        Me.LLblUpload.Name = "LLblUpload"
        Me.LLblUpload.Size = New System.Drawing.Size(118, 13)
        Me.LLblUpload.TabIndex = 0
        Me.LLblUpload.TabStop = True
        Me.LLblUpload.Text = "Upload Clients Updates"
        '
        'galreniaServiceCentre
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
        Me.Name = "galreniaServiceCentre"
        Me.ShowIcon = False
        Me.pnlRight.ResumeLayout(False)
        Me.pnlMessage.ResumeLayout(False)
        Me.pnlMessage.PerformLayout()
        Me.pnlHeading.ResumeLayout(False)
        Me.pnlHeading.PerformLayout()
        Me.pnlUpload.ResumeLayout(False)
        Me.pnlUpload.PerformLayout()
        Me.TLPanel1.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        Me.pnlAddress.ResumeLayout(False)
        Me.pnlAddress.PerformLayout()
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlLeft.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents btnAddress As System.Windows.Forms.Button
    Friend WithEvents txtUploadProductId As System.Windows.Forms.TextBox
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlHeading As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlUpload As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TLPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlBase As System.Windows.Forms.Panel
    Friend WithEvents pnlAddress As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txteMailId As System.Windows.Forms.TextBox
    Friend WithEvents txtContactNo3 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactNo2 As System.Windows.Forms.TextBox
    Friend WithEvents txtContactNo1 As System.Windows.Forms.TextBox
    Friend WithEvents txtIncharge As System.Windows.Forms.TextBox
    Friend WithEvents txtCompAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtCompName As System.Windows.Forms.TextBox
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents LLblUpload As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlMessage As System.Windows.Forms.Panel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
