' Windows form that lists activation records and shows per-product details, all fetched from web
' pages as delimited text. The constructor stores a caller-supplied string array and record
' object, and the first array entry becomes trnType. The refresh handler builds a six-column table
' from "#"-separated records of comma-separated fields. The two detail handlers query by the
' product number in txtPid and fill a Description/Value grid from "key=value" pairs. URLs come
' from dlistVersion lookups through talderexGV, pages are fetched through cPnl, and every handler
' sends exceptions to talderexErrorHandler.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient.MySqlConnection
Imports System.Management
Imports renriZa.renriZaVariables
Imports vallaDex.cPanelClass

Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by all three handlers to look up the folder and page parts of each request URL.
    ''' </summary>
    Dim talderexGV As New renriZa.renriZaVariables
    ''' <summary>
    ''' Performs every web fetch; the handlers only parse the string it returns.
    ''' </summary>
    Dim cPnl As New cPanelClass
    ''' <summary>
    ''' Starts as a one-element array holding an empty string, so index 0 is valid before the
    ''' constructor replaces it.
    ''' </summary>
    Dim mdiFrmCall As String() = {""}
    Dim trnType As String = String.Empty

#Region "take-oer"

    ''' <summary>
    ''' parString(0) must be a string array whose first entry becomes trnType, and parString(1) an
    ''' talderexRAFiles. Any other shape throws and goes to talderexErrorHandler.
    ''' </summary>
    Public Sub New(ParamArray parString() As Object)
        ' This call is required by the designer.
        Try
            ' parString(0) is converted to a string array on assignment; a value of another type
            ' throws here, and none of the later steps run.
            mdiFrmCall = parString(0)
            userSpec = DirectCast((parString(1)), renriZa.talderexRAFiles)
            trnType = mdiFrmCall(0)
            InitializeComponent()
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
#End Region

    Private Sub btnRefresh_Click(sender As System.Object, e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' A new table is bound on each click, so earlier rows are discarded rather than
            ' appended to.
            Dim listDT As New DataTable
            listDT.Columns.Add("colPId", GetType(String))
            listDT.Columns.Add("colCName", GetType(String))
            listDT.Columns.Add("colsysTNo", GetType(String))
            listDT.Columns.Add("colsysLNo", GetType(String))
            listDT.Columns.Add("colwarranty", GetType(String))
            listDT.Columns.Add("colenddate", GetType(String))

            dgvList.DataSource = listDT
            With dgvList
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                .AutoGenerateColumns = True
                ' Column lookups by name work because the grid generates its columns from the
                ' DataTable column names once bound.
                .Columns("colPId").DisplayIndex = 0
                .Columns("colPId").HeaderText = "ID"
                .Columns("colPId").Width = 100
                .Columns("colCName").DisplayIndex = 1
                .Columns("colCName").HeaderText = "Name"
                .Columns("colCName").Width = 270
                .Columns("colsysTNo").DisplayIndex = 2
                .Columns("colsysTNo").HeaderText = "TNo"
                .Columns("colsysTNo").Width = 80
                .Columns("colsysLNo").DisplayIndex = 3
                .Columns("colsysLNo").HeaderText = "LNo"
                .Columns("colsysLNo").Width = 80
                .Columns("colwarranty").DisplayIndex = 4
                .Columns("colwarranty").HeaderText = "Warranty"
                .Columns("colwarranty").Width = 125
                .Columns("colenddate").DisplayIndex = 5
                .Columns("colenddate").HeaderText = "End Date"
                .Columns("colenddate").Width = 125
            End With

            Dim targEt As String = ""
            ' The request URL is the ControlFolder value and the ActivateList value from the
            ' ControlPanel section, joined by a slash.
            targEt = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder")
            targEt = targEt & "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateList")
            Dim webResults As String = cPnl.isaisrunWebFile(targEt, "ISAISY20")

            ' Records are separated by "#"; a trailing "#" yields an empty last entry, which the
            ' length check skips.
            Dim joinArray() As String = webResults.Split("#")
            For ctr As Integer = 0 To joinArray.Length - 1
                If joinArray(ctr).Length > 0 Then
                    ' Each record needs at least six comma fields; "12,Acme,3,4,1yr,end" becomes
                    ' the row 12, Acme, 3, 4, 1yr, end. Extra fields are ignored, and fewer throw
                    ' IndexOutOfRange, which leaves the rows already added visible in the grid.
                    listDT.Rows.Add(joinArray(ctr).Split(",")(0), joinArray(ctr).Split(",")(1), joinArray(ctr).Split(",")(2), joinArray(ctr).Split(",")(3), joinArray(ctr).Split(",")(4), joinArray(ctr).Split(",")(5))
                End If
            Next

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub


    Private Sub btnActivateDetail_Click(sender As System.Object, e As System.EventArgs) Handles btnActivateDetail.Click
        Try
            ' Disabled first so that a missing product number, a failed request or a short reply
            ' leaves both buttons off.
            btnActivateUpdate.Enabled = False
            btnDeleteActivate.Enabled = False

            Dim detailDT As New DataTable
            detailDT.Columns.Add("Description", GetType(String))
            detailDT.Columns.Add("Value", GetType(String))

            dgvDetail.DataSource = detailDT

            With dgvDetail
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                .AutoGenerateColumns = True
                .Columns("Description").DisplayIndex = 0
                .Columns("Description").HeaderText = "Description"
                .Columns("Description").Width = 90
                .Columns("Value").DisplayIndex = 1
                .Columns("Value").HeaderText = "Value"
                .Columns("Value").Width = 220
            End With

            ' With an empty product number the grid stays bound to the empty table and no request
            ' is sent.
            If txtPid.Text.Length > 0 Then
                Dim targEt As String = ""
                targEt = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder")
                targEt = targEt & "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateDetail")
                targEt = targEt & "?"
                ' The product number is appended as the only query parameter, prodNo.
                targEt = targEt & "prodNo=" & txtPid.Text
                Dim webResults As String = cPnl.isaisrunWebFile(targEt, "ISAISY20")
                ' Only the first "#"-separated record is read, and its comma-separated entries are
                ' the pairs.
                Dim joinArray() As String = webResults.Split("#")(0).Split(",")
                For ctr As Integer = 0 To joinArray.Length - 1
                    If joinArray(ctr).Length > 0 Then
                        ' An entry like "Status=Active" becomes the row Status / Active; an entry
                        ' with no "=" throws, and text after a second "=" is dropped.
                        detailDT.Rows.Add(joinArray(ctr).Split("=")(0), joinArray(ctr).Split("=")(1))
                    End If
                Next
                ' Update and delete are enabled only when at least two pairs came back; otherwise
                ' they stay disabled.
                If detailDT.Rows.Count > 1 Then
                    btnActivateUpdate.Enabled = True
                    btnDeleteActivate.Enabled = True
                End If
            End If


        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same request and parsing as btnActivateDetail_Click but for the SystemDetail page,
    ''' and never re-enables update or delete, so both stay disabled after it runs.
    ''' </summary>
    Private Sub btnSystemDetail_Click(sender As System.Object, e As System.EventArgs) Handles btnSystemDetail.Click
        Try
            btnActivateUpdate.Enabled = False
            btnDeleteActivate.Enabled = False

            Dim detailDT As New DataTable
            detailDT.Columns.Add("Description", GetType(String))
            detailDT.Columns.Add("Value", GetType(String))
            dgvDetail.DataSource = detailDT

            With dgvDetail
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                .AutoGenerateColumns = True
                .Columns("Description").DisplayIndex = 0
                .Columns("Description").HeaderText = "Description"
                .Columns("Description").Width = 90
                .Columns("Value").DisplayIndex = 1
                .Columns("Value").HeaderText = "Value"
                .Columns("Value").Width = 220
            End With

            If txtPid.Text.Length > 0 Then
                Dim targEt As String = ""
                targEt = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder")
                ' Same ActivateFolder as the activation detail request, with the SystemDetail page
                ' name in place of ActivateDetail.
                targEt = targEt & "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "SystemDetail")
                targEt = targEt & "?"
                targEt = targEt & "prodNo=" & txtPid.Text
                Dim webResults As String = cPnl.isaisrunWebFile(targEt, "ISAISY20")
                Dim joinArray() As String = webResults.Split("#")(0).Split(",")
                For ctr As Integer = 0 To joinArray.Length - 1
                    If joinArray(ctr).Length > 0 Then
                        detailDT.Rows.Add(joinArray(ctr).Split("=")(0), joinArray(ctr).Split("=")(1))
                    End If
                Next
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
End Class
