<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashSupport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashSupport))
        Me.btnClose = New System.Windows.Forms.Button
        Me.lnklblPathSetup = New System.Windows.Forms.LinkLabel
        Me.pnlPathSetup = New System.Windows.Forms.Panel
        Me.txtUserKey = New System.Windows.Forms.TextBox
        Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.pnlLoginBase = New System.Windows.Forms.Panel
        Me.pnlKeyUpdate = New System.Windows.Forms.Panel
        Me.lblResult = New System.Windows.Forms.Label
        Me.btnSubmit = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtUpdateKey = New System.Windows.Forms.TextBox
        Me.txtProdNo = New System.Windows.Forms.TextBox
        Me.lblKeyUpdate = New System.Windows.Forms.Label
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlDescription = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.pnlLogo = New System.Windows.Forms.Panel
        Me.pnlPathSetup.SuspendLayout()
        Me.MainLayoutPanel.SuspendLayout()
        Me.pnlLoginBase.SuspendLayout()
        Me.pnlKeyUpdate.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(463, 0)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(33, 27)
        Me.btnClose.TabIndex = 140
        Me.btnClose.Text = "X"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'lnklblPathSetup
        '
        Me.lnklblPathSetup.AutoSize = True
        Me.lnklblPathSetup.Location = New System.Drawing.Point(191, 103)
        Me.lnklblPathSetup.Name = "lnklblPathSetup"
        Me.lnklblPathSetup.Size = New System.Drawing.Size(84, 13)
        Me.lnklblPathSetup.TabIndex = 3
        Me.lnklblPathSetup.TabStop = True
        Me.lnklblPathSetup.Text = "Application Path"
        '
        'pnlPathSetup
        '
        Me.pnlPathSetup.Controls.Add(Me.txtUserKey)
        Me.pnlPathSetup.Controls.Add(Me.lnklblPathSetup)
        Me.pnlPathSetup.Location = New System.Drawing.Point(3, 3)
        Me.pnlPathSetup.Name = "pnlPathSetup"
        Me.pnlPathSetup.Size = New System.Drawing.Size(30, 212)
        Me.pnlPathSetup.TabIndex = 141
        Me.pnlPathSetup.Visible = False
        '
        'txtUserKey
        '
        Me.txtUserKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUserKey.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserKey.Location = New System.Drawing.Point(142, 65)
        Me.txtUserKey.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUserKey.Name = "txtUserKey"
        Me.txtUserKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUserKey.Size = New System.Drawing.Size(183, 23)
        Me.txtUserKey.TabIndex = 4
        Me.txtUserKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MainLayoutPanel
        '
        Me.MainLayoutPanel.BackColor = System.Drawing.Color.White
        Me.MainLayoutPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.MainLayoutPanel.ColumnCount = 1
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayoutPanel.Controls.Add(Me.pnlLoginBase, 0, 0)
        Me.MainLayoutPanel.Controls.Add(Me.pnlBottom, 0, 1)
        Me.MainLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainLayoutPanel.Name = "MainLayoutPanel"
        Me.MainLayoutPanel.RowCount = 2
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 218.0!))
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainLayoutPanel.Size = New System.Drawing.Size(496, 303)
        Me.MainLayoutPanel.TabIndex = 4
        '
        'pnlLoginBase
        '
        Me.pnlLoginBase.BackColor = System.Drawing.Color.Transparent
        Me.pnlLoginBase.Controls.Add(Me.btnClose)
        Me.pnlLoginBase.Controls.Add(Me.pnlKeyUpdate)
        Me.pnlLoginBase.Controls.Add(Me.pnlPathSetup)
        Me.pnlLoginBase.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLoginBase.Location = New System.Drawing.Point(0, 0)
        Me.pnlLoginBase.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLoginBase.Name = "pnlLoginBase"
        Me.pnlLoginBase.Size = New System.Drawing.Size(496, 218)
        Me.pnlLoginBase.TabIndex = 134
        '
        'pnlKeyUpdate
        '
        Me.pnlKeyUpdate.Controls.Add(Me.lblResult)
        Me.pnlKeyUpdate.Controls.Add(Me.btnSubmit)
        Me.pnlKeyUpdate.Controls.Add(Me.Label7)
        Me.pnlKeyUpdate.Controls.Add(Me.Label9)
        Me.pnlKeyUpdate.Controls.Add(Me.txtUpdateKey)
        Me.pnlKeyUpdate.Controls.Add(Me.txtProdNo)
        Me.pnlKeyUpdate.Controls.Add(Me.lblKeyUpdate)
        Me.pnlKeyUpdate.Location = New System.Drawing.Point(39, 3)
        Me.pnlKeyUpdate.Name = "pnlKeyUpdate"
        Me.pnlKeyUpdate.Size = New System.Drawing.Size(460, 215)
        Me.pnlKeyUpdate.TabIndex = 142
        Me.pnlKeyUpdate.Visible = False
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(23, 161)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(451, 45)
        Me.lblResult.TabIndex = 361
        Me.lblResult.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSubmit
        '
        Me.btnSubmit.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSubmit.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSubmit.ForeColor = System.Drawing.Color.White
        Me.btnSubmit.Location = New System.Drawing.Point(327, 66)
        Me.btnSubmit.Name = "btnSubmit"
        Me.btnSubmit.Size = New System.Drawing.Size(127, 54)
        Me.btnSubmit.TabIndex = 2
        Me.btnSubmit.Text = "SUBMIT"
        Me.btnSubmit.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI Semibold", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(42, 97)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 15)
        Me.Label7.TabIndex = 357
        Me.Label7.Text = "Update Key"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Segoe UI Semibold", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(42, 66)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(68, 15)
        Me.Label9.TabIndex = 356
        Me.Label9.Text = "Product No"
        '
        'txtUpdateKey
        '
        Me.txtUpdateKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUpdateKey.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUpdateKey.Location = New System.Drawing.Point(123, 97)
        Me.txtUpdateKey.Margin = New System.Windows.Forms.Padding(4)
        Me.txtUpdateKey.Name = "txtUpdateKey"
        Me.txtUpdateKey.Size = New System.Drawing.Size(183, 23)
        Me.txtUpdateKey.TabIndex = 0
        Me.txtUpdateKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtProdNo
        '
        Me.txtProdNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtProdNo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtProdNo.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProdNo.Location = New System.Drawing.Point(123, 66)
        Me.txtProdNo.Margin = New System.Windows.Forms.Padding(4)
        Me.txtProdNo.Name = "txtProdNo"
        Me.txtProdNo.ReadOnly = True
        Me.txtProdNo.Size = New System.Drawing.Size(183, 23)
        Me.txtProdNo.TabIndex = 354
        Me.txtProdNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblKeyUpdate
        '
        Me.lblKeyUpdate.Location = New System.Drawing.Point(23, 13)
        Me.lblKeyUpdate.Name = "lblKeyUpdate"
        Me.lblKeyUpdate.Size = New System.Drawing.Size(451, 45)
        Me.lblKeyUpdate.TabIndex = 4
        Me.lblKeyUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pnlDescription)
        Me.pnlBottom.Controls.Add(Me.pnlLogo)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBottom.Location = New System.Drawing.Point(0, 218)
        Me.pnlBottom.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(496, 85)
        Me.pnlBottom.TabIndex = 135
        '
        'pnlDescription
        '
        Me.pnlDescription.BackColor = System.Drawing.Color.Transparent
        Me.pnlDescription.Controls.Add(Me.Label4)
        Me.pnlDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDescription.Location = New System.Drawing.Point(0, 42)
        Me.pnlDescription.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlDescription.Name = "pnlDescription"
        Me.pnlDescription.Size = New System.Drawing.Size(496, 27)
        Me.pnlDescription.TabIndex = 140
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(496, 27)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Version "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlLogo
        '
        Me.pnlLogo.BackColor = System.Drawing.Color.Transparent
        Me.pnlLogo.BackgroundImage = CType(resources.GetObject("pnlLogo.BackgroundImage"), System.Drawing.Image)
        Me.pnlLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLogo.Location = New System.Drawing.Point(0, 0)
        Me.pnlLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLogo.Name = "pnlLogo"
        Me.pnlLogo.Size = New System.Drawing.Size(496, 42)
        Me.pnlLogo.TabIndex = 139
        '
        'SplashSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(496, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.MainLayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.IsMdiContainer = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashSupport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlPathSetup.ResumeLayout(False)
        Me.pnlPathSetup.PerformLayout()
        Me.MainLayoutPanel.ResumeLayout(False)
        Me.pnlLoginBase.ResumeLayout(False)
        Me.pnlKeyUpdate.ResumeLayout(False)
        Me.pnlKeyUpdate.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lnklblPathSetup As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlPathSetup As System.Windows.Forms.Panel
    Friend WithEvents MainLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLoginBase As System.Windows.Forms.Panel
    Friend WithEvents pnlKeyUpdate As System.Windows.Forms.Panel
    Friend WithEvents lblKeyUpdate As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtUpdateKey As System.Windows.Forms.TextBox
    Friend WithEvents txtProdNo As System.Windows.Forms.TextBox
    Friend WithEvents btnSubmit As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlLogo As System.Windows.Forms.Panel
    Friend WithEvents txtUserKey As System.Windows.Forms.TextBox
End Class
