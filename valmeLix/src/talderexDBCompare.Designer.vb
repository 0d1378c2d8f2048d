<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class talderexDBCompare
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
        Me.pnlMenu = New System.Windows.Forms.Panel()
        Me.lnklblGenerate_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblSave_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblReload_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblRefresh_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.lnklblCompare_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.pb2 = New System.Windows.Forms.ProgressBar()
        Me.pb1 = New System.Windows.Forms.ProgressBar()
        Me.lnklblExit_Font_7 = New System.Windows.Forms.LinkLabel()
        Me.pnlLog = New System.Windows.Forms.Panel()
        Me.tcTop = New System.Windows.Forms.TabControl()
        Me.tptCompare = New System.Windows.Forms.TabPage()
        Me.pnlCompare = New System.Windows.Forms.Panel()
        Me.dgvCompare = New System.Windows.Forms.DataGridView()
        Me.pnlLogTop = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDBClient = New System.Windows.Forms.TextBox()
        Me.txtDBCurrent = New System.Windows.Forms.TextBox()
        Me.tptSchemaTbl = New System.Windows.Forms.TabPage()
        Me.pnlColumn = New System.Windows.Forms.Panel()
        Me.dgvColumn = New System.Windows.Forms.DataGridView()
        Me.pnlSchemaTbl = New System.Windows.Forms.Panel()
        Me.dgvTable = New System.Windows.Forms.DataGridView()
        Me.dgvSchema = New System.Windows.Forms.DataGridView()
        Me.tptActionLog = New System.Windows.Forms.TabPage()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.tlpForm.SuspendLayout()
        Me.pnlMenu.SuspendLayout()
        Me.pnlLog.SuspendLayout()
        Me.tcTop.SuspendLayout()
        Me.tptCompare.SuspendLayout()
        Me.pnlCompare.SuspendLayout()
        CType(Me.dgvCompare, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLogTop.SuspendLayout()
        Me.tptSchemaTbl.SuspendLayout()
        Me.pnlColumn.SuspendLayout()
        CType(Me.dgvColumn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSchemaTbl.SuspendLayout()
        CType(Me.dgvTable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSchema, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tptActionLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpForm
        '
        Me.tlpForm.ColumnCount = 2
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 85.0!))
        Me.tlpForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlpForm.Controls.Add(Me.pnlMenu, 1, 0)
        Me.tlpForm.Controls.Add(Me.pnlLog, 0, 0)
        Me.tlpForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpForm.Location = New System.Drawing.Point(0, 0)
        Me.tlpForm.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpForm.Name = "tlpForm"
        Me.tlpForm.RowCount = 1
        Me.tlpForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpForm.Size = New System.Drawing.Size(1200, 650)
        Me.tlpForm.TabIndex = 3
        '
        'pnlMenu
        '
        Me.pnlMenu.BackColor = System.Drawing.SystemColors.Window
        Me.pnlMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMenu.Controls.Add(Me.lnklblGenerate_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblSave_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblReload_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblRefresh_Font_7)
        Me.pnlMenu.Controls.Add(Me.lnklblCompare_Font_7)
        Me.pnlMenu.Controls.Add(Me.pb2)
        Me.pnlMenu.Controls.Add(Me.pb1)
        Me.pnlMenu.Controls.Add(Me.lnklblExit_Font_7)
        Me.pnlMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMenu.Location = New System.Drawing.Point(1020, 0)
        Me.pnlMenu.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlMenu.Name = "pnlMenu"
        Me.pnlMenu.Size = New System.Drawing.Size(180, 650)
        Me.pnlMenu.TabIndex = 3
        '
        'lnklblGenerate_Font_7
        '
        Me.lnklblGenerate_Font_7.AutoSize = True
        Me.lnklblGenerate_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblGenerate_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblGenerate_Font_7.Location = New System.Drawing.Point(1, 126)
        Me.lnklblGenerate_Font_7.Name = "lnklblGenerate_Font_7"
        Me.lnklblGenerate_Font_7.Size = New System.Drawing.Size(98, 12)
        Me.lnklblGenerate_Font_7.TabIndex = 12
        Me.lnklblGenerate_Font_7.TabStop = True
        Me.lnklblGenerate_Font_7.Text = "Generate Script Insert"
        '
        'lnklblSave_Font_7
        '
        Me.lnklblSave_Font_7.AutoSize = True
        Me.lnklblSave_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblSave_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblSave_Font_7.Location = New System.Drawing.Point(1, 109)
        Me.lnklblSave_Font_7.Name = "lnklblSave_Font_7"
        Me.lnklblSave_Font_7.Size = New System.Drawing.Size(42, 12)
        Me.lnklblSave_Font_7.TabIndex = 11
        Me.lnklblSave_Font_7.TabStop = True
        Me.lnklblSave_Font_7.Text = "Save List"
        '
        'lnklblReload_Font_7
        '
        Me.lnklblReload_Font_7.AutoSize = True
        Me.lnklblReload_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblReload_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblReload_Font_7.Location = New System.Drawing.Point(1, 92)
        Me.lnklblReload_Font_7.Name = "lnklblReload_Font_7"
        Me.lnklblReload_Font_7.Size = New System.Drawing.Size(52, 12)
        Me.lnklblReload_Font_7.TabIndex = 10
        Me.lnklblReload_Font_7.TabStop = True
        Me.lnklblReload_Font_7.Text = "Reload List"
        '
        'lnklblRefresh_Font_7
        '
        Me.lnklblRefresh_Font_7.AutoSize = True
        Me.lnklblRefresh_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblRefresh_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblRefresh_Font_7.Location = New System.Drawing.Point(1, 75)
        Me.lnklblRefresh_Font_7.Name = "lnklblRefresh_Font_7"
        Me.lnklblRefresh_Font_7.Size = New System.Drawing.Size(54, 12)
        Me.lnklblRefresh_Font_7.TabIndex = 9
        Me.lnklblRefresh_Font_7.TabStop = True
        Me.lnklblRefresh_Font_7.Text = "Refresh List"
        '
        'lnklblCompare_Font_7
        '
        Me.lnklblCompare_Font_7.AutoSize = True
        Me.lnklblCompare_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblCompare_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblCompare_Font_7.Location = New System.Drawing.Point(1, 58)
        Me.lnklblCompare_Font_7.Name = "lnklblCompare_Font_7"
        Me.lnklblCompare_Font_7.Size = New System.Drawing.Size(88, 12)
        Me.lnklblCompare_Font_7.TabIndex = 8
        Me.lnklblCompare_Font_7.TabStop = True
        Me.lnklblCompare_Font_7.Text = "Compare Database"
        '
        'pb2
        '
        Me.pb2.Location = New System.Drawing.Point(2, 3)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(172, 15)
        Me.pb2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb2.TabIndex = 7
        '
        'pb1
        '
        Me.pb1.Location = New System.Drawing.Point(2, 22)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(172, 15)
        Me.pb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb1.TabIndex = 6
        '
        'lnklblExit_Font_7
        '
        Me.lnklblExit_Font_7.AutoSize = True
        Me.lnklblExit_Font_7.Font = New System.Drawing.Font("Segoe UI", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnklblExit_Font_7.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnklblExit_Font_7.Location = New System.Drawing.Point(1, 41)
        Me.lnklblExit_Font_7.Name = "lnklblExit_Font_7"
        Me.lnklblExit_Font_7.Size = New System.Drawing.Size(20, 12)
        Me.lnklblExit_Font_7.TabIndex = 6
        Me.lnklblExit_Font_7.TabStop = True
        Me.lnklblExit_Font_7.Text = "Exit"
        '
        'pnlLog
        '
        Me.pnlLog.Controls.Add(Me.tcTop)
        Me.pnlLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLog.Location = New System.Drawing.Point(0, 0)
        Me.pnlLog.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLog.Name = "pnlLog"
        Me.pnlLog.Size = New System.Drawing.Size(1020, 650)
        Me.pnlLog.TabIndex = 4
        '
        'tcTop
        '
        Me.tcTop.Controls.Add(Me.tptCompare)
        Me.tcTop.Controls.Add(Me.tptSchemaTbl)
        Me.tcTop.Controls.Add(Me.tptActionLog)
        Me.tcTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcTop.Location = New System.Drawing.Point(0, 0)
        Me.tcTop.Margin = New System.Windows.Forms.Padding(0)
        Me.tcTop.Name = "tcTop"
        Me.tcTop.SelectedIndex = 0
        Me.tcTop.Size = New System.Drawing.Size(1020, 650)
        Me.tcTop.TabIndex = 14
        '
        'tptCompare
        '
        Me.tptCompare.Controls.Add(Me.pnlCompare)
        Me.tptCompare.Controls.Add(Me.pnlLogTop)
        Me.tptCompare.Location = New System.Drawing.Point(4, 22)
        Me.tptCompare.Margin = New System.Windows.Forms.Padding(0)
        Me.tptCompare.Name = "tptCompare"
        Me.tptCompare.Padding = New System.Windows.Forms.Padding(3)
        Me.tptCompare.Size = New System.Drawing.Size(1012, 624)
        Me.tptCompare.TabIndex = 2
        Me.tptCompare.Text = "Compare"
        Me.tptCompare.UseVisualStyleBackColor = True
        '
        'pnlCompare
        '
        Me.pnlCompare.Controls.Add(Me.dgvCompare)
        Me.pnlCompare.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCompare.Location = New System.Drawing.Point(3, 49)
        Me.pnlCompare.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCompare.Name = "pnlCompare"
        Me.pnlCompare.Size = New System.Drawing.Size(1006, 518)
        Me.pnlCompare.TabIndex = 25
        '
        'dgvCompare
        '
        Me.dgvCompare.AllowUserToAddRows = False
        Me.dgvCompare.AllowUserToDeleteRows = False
        Me.dgvCompare.AllowUserToResizeRows = False
        Me.dgvCompare.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvCompare.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCompare.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvCompare.Location = New System.Drawing.Point(0, 0)
        Me.dgvCompare.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvCompare.Name = "dgvCompare"
        Me.dgvCompare.RowHeadersVisible = False
        Me.dgvCompare.RowHeadersWidth = 20
        Me.dgvCompare.Size = New System.Drawing.Size(1006, 518)
        Me.dgvCompare.TabIndex = 21
        '
        'pnlLogTop
        '
        Me.pnlLogTop.Controls.Add(Me.Label1)
        Me.pnlLogTop.Controls.Add(Me.Label2)
        Me.pnlLogTop.Controls.Add(Me.txtDBClient)
        Me.pnlLogTop.Controls.Add(Me.txtDBCurrent)
        Me.pnlLogTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLogTop.Location = New System.Drawing.Point(3, 3)
        Me.pnlLogTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlLogTop.Name = "pnlLogTop"
        Me.pnlLogTop.Size = New System.Drawing.Size(1006, 46)
        Me.pnlLogTop.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(537, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Client Database"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Current Database"
        '
        'txtDBClient
        '
        Me.txtDBClient.Location = New System.Drawing.Point(639, 7)
        Me.txtDBClient.Name = "txtDBClient"
        Me.txtDBClient.Size = New System.Drawing.Size(344, 20)
        Me.txtDBClient.TabIndex = 17
        '
        'txtDBCurrent
        '
        Me.txtDBCurrent.Location = New System.Drawing.Point(117, 7)
        Me.txtDBCurrent.Name = "txtDBCurrent"
        Me.txtDBCurrent.Size = New System.Drawing.Size(348, 20)
        Me.txtDBCurrent.TabIndex = 16
        '
        'tptSchemaTbl
        '
        Me.tptSchemaTbl.Controls.Add(Me.pnlColumn)
        Me.tptSchemaTbl.Controls.Add(Me.pnlSchemaTbl)
        Me.tptSchemaTbl.Location = New System.Drawing.Point(4, 22)
        Me.tptSchemaTbl.Margin = New System.Windows.Forms.Padding(0)
        Me.tptSchemaTbl.Name = "tptSchemaTbl"
        Me.tptSchemaTbl.Padding = New System.Windows.Forms.Padding(3)
        Me.tptSchemaTbl.Size = New System.Drawing.Size(1012, 624)
        Me.tptSchemaTbl.TabIndex = 0
        Me.tptSchemaTbl.Text = "Schema Tables"
        Me.tptSchemaTbl.UseVisualStyleBackColor = True
        '
        'pnlColumn
        '
        Me.pnlColumn.Controls.Add(Me.dgvColumn)
        Me.pnlColumn.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlColumn.Location = New System.Drawing.Point(3, 231)
        Me.pnlColumn.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlColumn.Name = "pnlColumn"
        Me.pnlColumn.Size = New System.Drawing.Size(1006, 265)
        Me.pnlColumn.TabIndex = 24
        '
        'dgvColumn
        '
        Me.dgvColumn.AllowUserToAddRows = False
        Me.dgvColumn.AllowUserToDeleteRows = False
        Me.dgvColumn.AllowUserToResizeRows = False
        Me.dgvColumn.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvColumn.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvColumn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvColumn.Location = New System.Drawing.Point(0, 0)
        Me.dgvColumn.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvColumn.Name = "dgvColumn"
        Me.dgvColumn.RowHeadersVisible = False
        Me.dgvColumn.RowHeadersWidth = 20
        Me.dgvColumn.Size = New System.Drawing.Size(1006, 265)
        Me.dgvColumn.TabIndex = 21
        '
        'pnlSchemaTbl
        '
        Me.pnlSchemaTbl.Controls.Add(Me.dgvTable)
        Me.pnlSchemaTbl.Controls.Add(Me.dgvSchema)
        Me.pnlSchemaTbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSchemaTbl.Location = New System.Drawing.Point(3, 3)
        Me.pnlSchemaTbl.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlSchemaTbl.Name = "pnlSchemaTbl"
        Me.pnlSchemaTbl.Size = New System.Drawing.Size(1006, 228)
        Me.pnlSchemaTbl.TabIndex = 23
        '
        'dgvTable
        '
        Me.dgvTable.AllowUserToAddRows = False
        Me.dgvTable.AllowUserToDeleteRows = False
        Me.dgvTable.AllowUserToResizeRows = False
        Me.dgvTable.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTable.Dock = System.Windows.Forms.DockStyle.Left
        Me.dgvTable.Location = New System.Drawing.Point(502, 0)
        Me.dgvTable.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvTable.Name = "dgvTable"
        Me.dgvTable.ReadOnly = True
        Me.dgvTable.RowHeadersVisible = False
        Me.dgvTable.RowHeadersWidth = 20
        Me.dgvTable.Size = New System.Drawing.Size(502, 228)
        Me.dgvTable.TabIndex = 15
        '
        'dgvSchema
        '
        Me.dgvSchema.AllowUserToAddRows = False
        Me.dgvSchema.AllowUserToDeleteRows = False
        Me.dgvSchema.AllowUserToResizeRows = False
        Me.dgvSchema.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchema.Dock = System.Windows.Forms.DockStyle.Left
        Me.dgvSchema.Location = New System.Drawing.Point(0, 0)
        Me.dgvSchema.Margin = New System.Windows.Forms.Padding(0)
        Me.dgvSchema.Name = "dgvSchema"
        Me.dgvSchema.ReadOnly = True
        Me.dgvSchema.RowHeadersVisible = False
        Me.dgvSchema.RowHeadersWidth = 20
        Me.dgvSchema.Size = New System.Drawing.Size(502, 228)
        Me.dgvSchema.TabIndex = 14
        '
        'tptActionLog
        '
        Me.tptActionLog.Controls.Add(Me.rtbLog)
        Me.tptActionLog.Location = New System.Drawing.Point(4, 22)
        Me.tptActionLog.Margin = New System.Windows.Forms.Padding(0)
        Me.tptActionLog.Name = "tptActionLog"
        Me.tptActionLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tptActionLog.Size = New System.Drawing.Size(1012, 624)
        Me.tptActionLog.TabIndex = 1
        Me.tptActionLog.Text = "Action Log"
        Me.tptActionLog.UseVisualStyleBackColor = True
        '
        'rtbLog
        '
        Me.rtbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbLog.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbLog.Location = New System.Drawing.Point(3, 3)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.Size = New System.Drawing.Size(1006, 618)
        Me.rtbLog.TabIndex = 2
        Me.rtbLog.Text = ""
        '
        'talderexDBCompare
        '
        Me.AccessibleDescription = "1"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1200, 650)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpForm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "talderexDBCompare"
        Me.ShowIcon = False
        Me.tlpForm.ResumeLayout(False)
        Me.pnlMenu.ResumeLayout(False)
        Me.pnlMenu.PerformLayout()
        Me.pnlLog.ResumeLayout(False)
        Me.tcTop.ResumeLayout(False)
        Me.tptCompare.ResumeLayout(False)
        Me.pnlCompare.ResumeLayout(False)
        CType(Me.dgvCompare, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLogTop.ResumeLayout(False)
        Me.pnlLogTop.PerformLayout()
        Me.tptSchemaTbl.ResumeLayout(False)
        Me.pnlColumn.ResumeLayout(False)
        CType(Me.dgvColumn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSchemaTbl.ResumeLayout(False)
        CType(Me.dgvTable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSchema, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tptActionLog.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpForm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlLog As System.Windows.Forms.Panel
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents dgvSchema As System.Windows.Forms.DataGridView
    Friend WithEvents dgvTable As System.Windows.Forms.DataGridView
    Friend WithEvents tcTop As System.Windows.Forms.TabControl
    Friend WithEvents tptSchemaTbl As System.Windows.Forms.TabPage
    Friend WithEvents tptActionLog As System.Windows.Forms.TabPage
    Friend WithEvents tptCompare As System.Windows.Forms.TabPage
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents pb2 As System.Windows.Forms.ProgressBar
    Friend WithEvents pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lnklblExit_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents dgvColumn As System.Windows.Forms.DataGridView
    Friend WithEvents pnlColumn As System.Windows.Forms.Panel
    Friend WithEvents pnlSchemaTbl As System.Windows.Forms.Panel
    Friend WithEvents pnlCompare As System.Windows.Forms.Panel
    Friend WithEvents dgvCompare As System.Windows.Forms.DataGridView
    Friend WithEvents pnlLogTop As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDBClient As System.Windows.Forms.TextBox
    Friend WithEvents txtDBCurrent As System.Windows.Forms.TextBox
    Friend WithEvents lnklblGenerate_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblSave_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblReload_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblRefresh_Font_7 As System.Windows.Forms.LinkLabel
    Friend WithEvents lnklblCompare_Font_7 As System.Windows.Forms.LinkLabel
End Class
