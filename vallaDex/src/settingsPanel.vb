' Designer-generated part of a Windows Forms form that declares its controls and the state used
' for binding master and detail grids. Each control is a Friend WithEvents field, so event
' handlers can be wired with a Handles clause. The controls are split across tab pages for files,
' menus, images, encryption and defaults. Dispose releases the designer's component container
' before handing off to the base Form. The Declarations region adds two BindingManagerBase fields,
' a cell reference and a list, none of which are created here.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class settingsPanel
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws, so the window handle and child controls are always released.
        Try
            ' When disposing is False the call comes from finalization, and managed objects such
            ' as the container must not be touched. components stays Nothing until the designer
            ' adds a component that needs a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form disposes its child controls, so each WithEvents control field below
            ' needs no Dispose call of its own.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ErrorProvider shows an icon and message next to any control it is given an error for; the
    ''' message is cleared by setting an empty error string.
    ''' </summary>
    Friend WithEvents ep1 As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' OpenFileDialog is modal: ShowDialog must return OK before FileName holds a usable path.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' TableLayoutPanel places child controls in grid cells, so moving a control means changing its
    ''' row and column, not its Location.
    ''' </summary>
    Friend WithEvents tlpForm As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PnlHead As System.Windows.Forms.Panel
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbSaveXorB As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSelectXorB As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbDefFile As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFileName_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSaveType As System.Windows.Forms.ComboBox
    Friend WithEvents txtFileName_2 As System.Windows.Forms.TextBox
    Friend WithEvents cmbFileType As System.Windows.Forms.ComboBox
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents cmbEditType As System.Windows.Forms.ComboBox
    Friend WithEvents pnlipnFileEdit As System.Windows.Forms.Panel
    ''' <summary>
    ''' The ToolStrip groups the edit buttons declared below, with separators between them.
    ''' </summary>
    Friend WithEvents tsEdit As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' A ToolStripComboBox is hosted inside the tool strip rather than on the form, so its items
    ''' and SelectedIndexChanged work like a ComboBox's.
    ''' </summary>
    Friend WithEvents settingType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopyRow As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbsaved As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAddd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCoopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCopyd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbListAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSaveAllDetail As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' TabControl shows one TabPage at a time. Controls on hidden pages still exist and keep their
    ''' values.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageFile As System.Windows.Forms.TabPage
    Friend WithEvents pnlGridBase As System.Windows.Forms.Panel
    Friend WithEvents pnlSubGrid As System.Windows.Forms.Panel
    ''' <summary>
    ''' dgvSubitem and dgvMaster sit in separate panels inside pnlGridBase, so each grid can be
    ''' sized through its own panel.
    ''' </summary>
    Friend WithEvents dgvSubitem As System.Windows.Forms.DataGridView
    Friend WithEvents pnlMasterGrid As System.Windows.Forms.Panel
    Friend WithEvents dgvMaster As System.Windows.Forms.DataGridView
    Friend WithEvents TabPageMenu As System.Windows.Forms.TabPage
    Friend WithEvents pnlMenu As System.Windows.Forms.Panel
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSaveFiles As System.Windows.Forms.Button
    Friend WithEvents menuTree As System.Windows.Forms.TreeView
    Friend WithEvents btnFileUpdate As System.Windows.Forms.Button
    Friend WithEvents tsbGUID As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPageImage As System.Windows.Forms.TabPage
    Friend WithEvents pbThumb As System.Windows.Forms.PictureBox
    Friend WithEvents pbImage As System.Windows.Forms.PictureBox
    Friend WithEvents btnThumb As System.Windows.Forms.Button
    Friend WithEvents btnImage As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPageEncrypt As System.Windows.Forms.TabPage
    Friend WithEvents pnlEncrypt As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents btnDecrypt As System.Windows.Forms.Button
    Friend WithEvents btnEncrypt As System.Windows.Forms.Button
    Friend WithEvents TabPageSetDefaults As System.Windows.Forms.TabPage
    Friend WithEvents pnlDefaults As System.Windows.Forms.Panel
    Friend WithEvents pnlDefGrid As System.Windows.Forms.Panel
    Friend WithEvents dgvDefDetail As System.Windows.Forms.DataGridView
    Friend WithEvents pnlDefOptions As System.Windows.Forms.Panel
    Friend WithEvents btnDefClear As System.Windows.Forms.Button
    Friend WithEvents cmbDefGroup As System.Windows.Forms.ComboBox
    Friend WithEvents btnDefSet As System.Windows.Forms.Button
    Friend WithEvents btnDefSelect As System.Windows.Forms.Button
    Friend WithEvents btnDefUpdate As System.Windows.Forms.Button

#Region " Declarations "
    ''' <summary>
    ''' Holds one grid cell reference and starts as Nothing. It keeps the cell object alive for as
    ''' long as it is stored here.
    ''' </summary>
    Private celWasEndEdit As DataGridViewCell
    ''' <summary>
    ''' WithEvents on a BindingManagerBase allows handling CurrentChanged and PositionChanged. Dim
    ''' at class level makes the field Private, and it stays Nothing until assigned.
    ''' </summary>
    Dim WithEvents b_Detail As BindingManagerBase
    Dim WithEvents b_Master As BindingManagerBase
    ''' <summary>
    ''' The list is declared but not created, so it must be assigned a new List before Add or Count
    ''' is used.
    ''' </summary>
    Dim userMenuList As List(Of renriZa.talderexRAFiles)

#End Region
End Class
