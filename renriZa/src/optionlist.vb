' Designer-side part of a Windows Forms user control that declares its child controls and some
' working state. The control combines a toolstrip (caption and retain labels, a retain combo box,
' and set, reset and default buttons), a DataGridView, and several panels of labels, text boxes,
' date pickers and combo boxes. Dispose releases the designer's component container before handing
' off to the base class. The remaining fields hold two lists of talderexRAFiles, a date picker
' format, the active control, two grid cells, a flag and the VariableChanged event.
Imports MySql.Data.MySqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    'optionlist overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base dispose run even if releasing the components throws.
        Try
            ' disposing is False on the finalizer path, where managed objects must not be touched;
            ' components stays Nothing if nothing was ever added to it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class releases the window handle and the child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, so assigning a new instance moves the
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents dgvOptions As System.Windows.Forms.DataGridView
    Friend WithEvents tsbdefault As System.Windows.Forms.ToolStripButton
    Friend WithEvents tscbRetain As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbCaption As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pnlMasterCode As System.Windows.Forms.Panel
    Friend WithEvents pnlPeriod As System.Windows.Forms.Panel
    Friend WithEvents DateString As System.Windows.Forms.TextBox
    Friend WithEvents toDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents fromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlText As System.Windows.Forms.Panel
    Friend WithEvents mText As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tsbRetain As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlDate As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents pnlId As System.Windows.Forms.Panel
    Friend WithEvents mName As System.Windows.Forms.TextBox
    Friend WithEvents lblmcode As System.Windows.Forms.Label
    Friend WithEvents mcode As System.Windows.Forms.TextBox
    Friend WithEvents pnlCodeType As System.Windows.Forms.Panel
    Friend WithEvents bCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCodeType As System.Windows.Forms.Label
    Friend WithEvents cmbCodeType As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Both lists are Nothing until assigned, so they must be created before items are added.
    ''' </summary>
    Dim dlist As List(Of talderexRAFiles)
    Dim optionListOf As List(Of talderexRAFiles)
    Dim dtpFormat As System.Windows.Forms.DateTimePickerFormat 'check what date-time format to select

    ''' <summary>
    ''' Being typed as Object, the stored control needs a cast before control-specific members are
    ''' used.
    ''' </summary>
    Dim mActiveControl As Object 'find which control is bringing up the grid


    ''' <summary>
    ''' Both cell references start as Nothing.
    ''' </summary>
    Private CurrentcelWasEndEdit As DataGridViewCell
    Private OptionscelWasEndEdit As DataGridViewCell

    Dim mvarValue As Boolean

    ''' <summary>
    ''' RaiseEvent on this event does nothing when no handler is attached.
    ''' </summary>
    Public Event VariableChanged As VariableChangedEventHandler

End Class
