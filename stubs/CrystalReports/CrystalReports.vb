' Stand-in for SAP Crystal Reports for Visual Studio (CrystalDecisions.CrystalReports.Engine and
' CrystalDecisions.Windows.Forms), which cannot be had on this machine. It holds only the members
' that renriZa's talderexMdiParent.talderexReportDisplay uses: a ReportDocument that loads a report
' file name and keeps its data source and printer name, and a viewer that is a plain control with
' a tool strip. No report is rendered: the viewer shows nothing of the report and PrintToPrinter
' prints nothing.

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class PrintOptions
        Public Property PrinterName As String = String.Empty
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Public ReadOnly Property FileName As String = String.Empty
        Public ReadOnly Property DataSource As Object
        Public ReadOnly Property PrintOptions As New PrintOptions
        Public ReadOnly Property IsLoaded As Boolean

        Public Sub Load(ByVal filename As String)
            If Not IO.File.Exists(filename) Then Throw New IO.FileNotFoundException("Report file not found.", filename)
            _FileName = filename
            _IsLoaded = True
        End Sub

        Public Sub SetDataSource(ByVal dataSource As Object)
            _DataSource = dataSource
        End Sub

        ''' <summary>Runs and prints nothing: no report renderer stands behind this stand-in.</summary>
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            If Not _IsLoaded Then Throw New InvalidOperationException("No report is loaded.")
        End Sub

        Public Sub Close()
            _IsLoaded = False
            _DataSource = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

End Namespace

Namespace CrystalDecisions.Windows.Forms

    Public Enum ToolPanelViewType
        None = 0
        GroupTree = 1
        ParameterPanel = 2
    End Enum

    Public Class CrystalReportViewer
        Inherits System.Windows.Forms.UserControl

        Private toolStrip As New System.Windows.Forms.ToolStrip

        Public Sub New()
            toolStrip.Name = "toolStrip"
            toolStrip.Dock = System.Windows.Forms.DockStyle.Top
            Controls.Add(toolStrip)
        End Sub

        Public Property ReportSource As Object
        Public Property DisplayStatusBar As Boolean = True
        Public Property ShowLogo As Boolean = True
        Public Property ShowExportButton As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowGroupTreeButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property ShowZoomButton As Boolean = True
        Public Property EnableDrillDown As Boolean = True
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowCopyButton As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree
    End Class

End Namespace
