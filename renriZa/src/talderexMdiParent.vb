Imports MySql.Data.MySqlClient
Imports System.Data.DataRowExtensions
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer adds no non-visual components. Managed
            ' parts are released only on an explicit Dispose, never from the finalizer path.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container disposes, in one call, each component that was added to
                ' it.
                components.Dispose()
            End If
        Finally
            ' Base cleanup runs in Finally, so the form still releases its handle even if
            ' disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these controls are declared WithEvents, Handles clauses in any partial file of this
    ''' class can bind to their events. Friend lets other code in the same assembly reach them,
    ''' while the status strip fields in the tabbed display file are Public and reachable from
    ''' anywhere.
    ''' </summary>
    Friend WithEvents pnlSideBase As System.Windows.Forms.Panel
    Friend WithEvents pnlHome As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperate1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Forms opened from the menu are shown as tabs in this control.
    ''' </summary>
    Friend WithEvents TabForms As renriZa.TabControlEx
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tabHome As System.Windows.Forms.TabPage
    Friend WithEvents pnlMainMenuBase As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperator3 As System.Windows.Forms.Panel
    Friend WithEvents pnlClient As System.Windows.Forms.Panel
    Friend WithEvents pnlSeperate2 As System.Windows.Forms.Panel
    Friend WithEvents btnExpandMenuSide As System.Windows.Forms.Button
    Friend WithEvents pnlExpandMainMenu As System.Windows.Forms.Panel
    Friend WithEvents btnExpandMainMenu As System.Windows.Forms.Button
    Friend WithEvents pnlExpandGroupMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlFavourite As System.Windows.Forms.Panel
    Friend WithEvents btnExpandGroupMenu As System.Windows.Forms.Button
    Friend WithEvents pnlExpandMenuSide As System.Windows.Forms.Panel
    Friend WithEvents pnlRequire As System.Windows.Forms.Panel
    Friend WithEvents pnlRelated As System.Windows.Forms.Panel
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CloseAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseAllButToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseThisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlRecent As System.Windows.Forms.Panel
    Friend WithEvents pnlDocuments As System.Windows.Forms.Panel
    Friend WithEvents pnlTransactions_List As System.Windows.Forms.Panel
    Friend WithEvents pnlTransactions As System.Windows.Forms.Panel
    Friend WithEvents pnlMasters_List As System.Windows.Forms.Panel
    Friend WithEvents pnlMasters As System.Windows.Forms.Panel
    Friend WithEvents pnlFinancial As System.Windows.Forms.Panel
    Friend WithEvents pnlDocuments_List As System.Windows.Forms.Panel
    Friend WithEvents pnlClientLogo As System.Windows.Forms.Panel
    Friend WithEvents pnlClientDetails As System.Windows.Forms.Panel
    Friend WithEvents lblClientDetails As System.Windows.Forms.Label
    Friend WithEvents lblClientCompany As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.Panel
    Friend WithEvents pnlipLogo As System.Windows.Forms.Panel
    Friend WithEvents pnlDescription As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents pnlFeatures As System.Windows.Forms.Panel
    Friend WithEvents pnlLoading As System.Windows.Forms.Panel
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents lnklblselrelix As System.Windows.Forms.LinkLabel
    Friend WithEvents btnSlide As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level makes these fields Private, so only this class's partial files can see
    ''' them. Each one stays Nothing until some code assigns it, so the string does not start out
    ''' empty.
    ''' </summary>
    Dim userSpec As talderexRAFiles
    Dim menuFile As String
    Dim menuSpec As talderexRAFiles

    ''' <summary>
    ''' Reports are displayed through this viewer.
    ''' </summary>
    Dim crViewer As CrystalDecisions.Windows.Forms.CrystalReportViewer
    ''' <summary>
    ''' Neither report field is declared WithEvents, so any handler for their events has to be
    ''' attached with AddHandler, not with a Handles clause.
    ''' </summary>
    Dim myReport As ReportDocument

End Class
