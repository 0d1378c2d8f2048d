Imports System.IO
Imports vallaDex

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched; components stays Nothing if InitializeComponent never ran.
            If disposing AndAlso components IsNot Nothing Then
                ' This also disposes ep1, because InitializeComponent created it inside this
                ' container.
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is still disposed even when disposing the
            ' components throws.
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
        Me.components = New System.ComponentModel.Container()
        Me.ep1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.lnklblResetStatus = New System.Windows.Forms.LinkLabel()
        Me.lnklblEnableCounter = New System.Windows.Forms.LinkLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtConfirm = New System.Windows.Forms.TextBox()
        Me.pb2 = New System.Windows.Forms.ProgressBar()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lnklblDisableCounter = New System.Windows.Forms.LinkLabel()
        Me.lnllblSyncStatus = New System.Windows.Forms.LinkLabel()
        Me.linklblExit = New System.Windows.Forms.LinkLabel()
        Me.linklblSyncData = New System.Windows.Forms.LinkLabel()
        Me.pnlLog = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.actlog = New System.Windows.Forms.RichTextBox()
        Me.pnlSyncSettings = New System.Windows.Forms.Panel()
        Me.lnklblDisableUpdate = New System.Windows.Forms.LinkLabel()
        Me.clbTerminals = New System.Windows.Forms.CheckedListBox()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.pnlLog.SuspendLayout()
        Me.pnlSyncSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'ep1
        '
        Me.ep1.ContainerControl = Me
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pnlMenu, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlLog, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1200, 650)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'pnlMenu
        '
        Me.pnlMenu.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMenu.Controls.Add(Me.lnklblResetStatus)
        Me.pnlMenu.Controls.Add(Me.lnklblEnableCounter)
        Me.pnlMenu.Controls.Add(Me.Label1)
        Me.pnlMenu.Controls.Add(Me.txtConfirm)
        Me.pnlMenu.Controls.Add(Me.pb2)
        Me.pnlMenu.Controls.Add(Me.pb1)
        Me.pnlMenu.Controls.Add(Me.lnklblDisableCounter)
        Me.pnlMenu.Controls.Add(Me.lnllblSyncStatus)
        Me.pnlMenu.Controls.Add(Me.linklblExit)
        Me.pnlMenu.Controls.Add(Me.linklblSyncData)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu.Location = New System.Drawing.Point(963, 3)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(234, 644)
        Me.pnlMenu.TabIndex = 3
        '
        'lnklblResetStatus
        '
        Me.lnklblResetStatus.AutoSize = True
        Me.lnklblResetStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblResetStatus.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblResetStatus.LinkColor = System.Drawing.Color.Blue
        Me.lnklblResetStatus.Location = New System.Drawing.Point(11, 274)
        Me.lnklblResetStatus.Name = "lnklblResetStatus"
        Me.lnklblResetStatus.Size = New System.Drawing.Size(98, 15)
        Me.lnklblResetStatus.TabIndex = 15
        Me.lnklblResetStatus.TabStop = True
        Me.lnklblResetStatus.Text = "Reset Sync Status"
        '
        'lnklblEnableCounter
        '
        Me.lnklblEnableCounter.AutoSize = True
        Me.lnklblEnableCounter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblEnableCounter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblEnableCounter.LinkColor = System.Drawing.Color.Blue
        Me.lnklblEnableCounter.Location = New System.Drawing.Point(11, 249)
        Me.lnklblEnableCounter.Name = "lnklblEnableCounter"
        Me.lnklblEnableCounter.Size = New System.Drawing.Size(90, 15)
        Me.lnklblEnableCounter.TabIndex = 14
        Me.lnklblEnableCounter.TabStop = True
        Me.lnklblEnableCounter.Text = "Enable Terminal"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(68, 68)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 15)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Confirmation Text"
        '
        'txtConfirm
        '
        Me.txtConfirm.BackColor = System.Drawing.SystemColors.Window
        Me.txtConfirm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtConfirm.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirm.Location = New System.Drawing.Point(18, 87)
        Me.txtConfirm.Margin = New System.Windows.Forms.Padding(4)
        Me.txtConfirm.MaxLength = 10
        Me.txtConfirm.Name = "txtConfirm"
        Me.txtConfirm.Size = New System.Drawing.Size(203, 25)
        Me.txtConfirm.TabIndex = 12
        Me.txtConfirm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'pb2
        '
        Me.pb2.Location = New System.Drawing.Point(14, 33)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(210, 19)
        Me.pb2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb2.TabIndex = 10
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(14, 8)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(210, 19)
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 9
        '
        'lnklblDisableCounter
        '
        Me.lnklblDisableCounter.AutoSize = True
        Me.lnklblDisableCounter.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblDisableCounter.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblDisableCounter.LinkColor = System.Drawing.Color.Blue
        Me.lnklblDisableCounter.Location = New System.Drawing.Point(11, 224)
        Me.lnklblDisableCounter.Name = "lnklblDisableCounter"
        Me.lnklblDisableCounter.Size = New System.Drawing.Size(98, 15)
        Me.lnklblDisableCounter.TabIndex = 8
        Me.lnklblDisableCounter.TabStop = True
        Me.lnklblDisableCounter.Text = "Disable Terminals"
        '
        'lnllblSyncStatus
        '
        Me.lnllblSyncStatus.AutoSize = True
        Me.lnllblSyncStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnllblSyncStatus.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnllblSyncStatus.LinkColor = System.Drawing.Color.Blue
        Me.lnllblSyncStatus.Location = New System.Drawing.Point(11, 199)
        Me.lnllblSyncStatus.Name = "lnllblSyncStatus"
        Me.lnllblSyncStatus.Size = New System.Drawing.Size(103, 15)
        Me.lnllblSyncStatus.TabIndex = 7
        Me.lnllblSyncStatus.TabStop = True
        Me.lnllblSyncStatus.Text = "Check Sync Status"
        '
        'linklblExit
        '
        Me.linklblExit.AutoSize = True
        Me.linklblExit.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblExit.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblExit.Location = New System.Drawing.Point(11, 149)
        Me.linklblExit.Name = "linklblExit"
        Me.linklblExit.Size = New System.Drawing.Size(26, 15)
        Me.linklblExit.TabIndex = 6
        Me.linklblExit.TabStop = True
        Me.linklblExit.Text = "Exit"
        '
        'linklblSyncData
        '
        Me.linklblSyncData.AutoSize = True
        Me.linklblSyncData.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.linklblSyncData.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.linklblSyncData.LinkColor = System.Drawing.Color.Blue
        Me.linklblSyncData.Location = New System.Drawing.Point(11, 174)
        Me.linklblSyncData.Name = "linklblSyncData"
        Me.linklblSyncData.Size = New System.Drawing.Size(71, 15)
        Me.linklblSyncData.TabIndex = 0
        Me.linklblSyncData.TabStop = True
        Me.linklblSyncData.Text = "Synchronise"
        '
        'pnlLog
        '
        Me.pnlLog.Controls.Add(Me.Button1)
        Me.pnlLog.Controls.Add(Me.btnCancel)
        Me.pnlLog.Controls.Add(Me.actlog)
        Me.pnlLog.Controls.Add(Me.pnlSyncSettings)
        Me.pnlLog.Controls.Add(Me.rtbLog)
        Me.pnlLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLog.Location = New System.Drawing.Point(3, 3)
        Me.pnlLog.Name = "pnlLog"
        Me.pnlLog.Size = New System.Drawing.Size(954, 644)
        Me.pnlLog.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(828, 40)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(113, 25)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "Simulate"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(828, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(113, 25)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel Sync"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'actlog
        '
        Me.actlog.Location = New System.Drawing.Point(647, 38)
        Me.actlog.Name = "actlog"
        Me.actlog.Size = New System.Drawing.Size(46, 45)
        Me.actlog.TabIndex = 9
        Me.actlog.Text = ""
        Me.actlog.Visible = False
        '
        'pnlSyncSettings
        '
        Me.pnlSyncSettings.Controls.Add(Me.lnklblDisableUpdate)
        Me.pnlSyncSettings.Controls.Add(Me.clbTerminals)
        Me.pnlSyncSettings.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSyncSettings.Location = New System.Drawing.Point(0, 0)
        Me.pnlSyncSettings.Name = "pnlSyncSettings"
        Me.pnlSyncSettings.Size = New System.Drawing.Size(369, 370)
        Me.pnlSyncSettings.TabIndex = 8
        Me.pnlSyncSettings.Visible = False
        '
        'lnklblDisableUpdate
        '
        Me.lnklblDisableUpdate.AutoSize = True
        Me.lnklblDisableUpdate.Enabled = False
        Me.lnklblDisableUpdate.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.lnklblDisableUpdate.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblDisableUpdate.LinkColor = System.Drawing.Color.Blue
        Me.lnklblDisableUpdate.Location = New System.Drawing.Point(13, 184)
        Me.lnklblDisableUpdate.Name = "lnklblDisableUpdate"
        Me.lnklblDisableUpdate.Size = New System.Drawing.Size(204, 15)
        Me.lnklblDisableUpdate.TabIndex = 7
        Me.lnklblDisableUpdate.TabStop = True
        Me.lnklblDisableUpdate.Text = "Confirm to Disable Selected Counters"
        '
        'clbTerminals
        '
        Me.clbTerminals.Font = New System.Drawing.Font("Segoe UI Semibold", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.clbTerminals.FormattingEnabled = True
        Me.clbTerminals.Location = New System.Drawing.Point(15, 28)
        Me.clbTerminals.Name = "clbTerminals"
        Me.clbTerminals.Size = New System.Drawing.Size(202, 154)
        Me.clbTerminals.TabIndex = 0
        '
        'rtbLog
        '
        Me.rtbLog.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.rtbLog.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbLog.Location = New System.Drawing.Point(0, 370)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.Size = New System.Drawing.Size(954, 274)
        Me.rtbLog.TabIndex = 3
        Me.rtbLog.Text = ""
        '
        'dbSyncTool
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
        Me.Name = "dbSyncTool"
        Me.ShowIcon = False
        CType(Me.ep1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.pnlLog.ResumeLayout(False)
        Me.pnlSyncSettings.ResumeLayout(False)
        Me.pnlSyncSettings.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Created inside components, so Dispose releases it; because ContainerControl is this form, an
    ''' error set on any child control shows its icon within this form.
    ''' </summary>
    Friend WithEvents ep1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Splits the 1200 px client width 80/20 into 960 px and 240 px columns; the 3 px control
    ''' margin on each side gives pnlLog 954 px at x 3 and pnlMenu 234 px at x 963.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents linklblExit As System.Windows.Forms.LinkLabel
    Friend WithEvents linklblSyncData As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlLog As System.Windows.Forms.Panel
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents lnllblSyncStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblDisableCounter As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Starts hidden and docked left, filling the 370 px that rtbLog (docked bottom, 274 of 644 px)
    ''' leaves above it.
    ''' </summary>
    Friend WithEvents pnlSyncSettings As System.Windows.Forms.Panel
    Friend WithEvents clbTerminals As System.Windows.Forms.CheckedListBox
    ''' <summary>
    ''' Starts disabled, so a click does nothing until other code sets Enabled to True.
    ''' </summary>
    Friend WithEvents lnklblDisableUpdate As System.Windows.Forms.LinkLabel
    Friend WithEvents pb2 As System.Windows.Forms.ProgressBar
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' MaxLength caps typed input at 10 characters.
    ''' </summary>
    Friend WithEvents txtConfirm As System.Windows.Forms.TextBox
    Friend WithEvents lnklblEnableCounter As System.Windows.Forms.LinkLabel
    Friend WithEvents actlog As System.Windows.Forms.RichTextBox
    Friend WithEvents lnklblResetStatus As System.Windows.Forms.LinkLabel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level makes this Private; Dispose above does not close this writer, so whatever
    ''' code opens it must also close it.
    ''' </summary>
    Dim OutputStream As StreamWriter
    Private userSpec As renriZa.talderexRAFiles
End Class
