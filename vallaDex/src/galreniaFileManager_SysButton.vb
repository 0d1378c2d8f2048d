' These handlers and one shared list routine fill the form's DataGridViews, mostly from server
' responses. Each builds a new DataTable of string columns, binds it to a grid and styles the
' generated columns by name. Most then build a request string from a base folder value and a page
' value read with talderexGV.talderexListObject, add query parameters from text boxes or the
' selected list row, and split the text from cPnl.isaisrunWebFile into rows. The two detail
' handlers read colupdateDate from the current row of dgvACList or dgvRegList, so that list must
' be loaded and a row selected first. Every exception is passed to
' renriZaVariables.talderexErrorHandler.
Imports renriZa
Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists the records for the product id in txtCPid in dgvACList, one grid row per '#'-separated
    ''' record of the response.
    ''' </summary>
    Private Sub btnACRefresh_Click(sender As Object, e As EventArgs) Handles btnACRefresh.Click
        Try
            ' A new table is made on each click, so earlier results are replaced rather than
            ' appended to.
            Dim dt As DataTable
            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("colUserName", GetType(String))
            ' Column order here must match the field order of each server record, because the loop
            ' below adds rows by position.
            dt.Columns.Add("coluserDate", GetType(String))
            dt.Columns.Add("colupdateDate", GetType(String))
            dt.Columns.Add("colsysTno", GetType(String))
            dt.Columns.Add("colsysCno", GetType(String))
            dt.Columns.Add("colsysLno", GetType(String))
            dt.Columns.Add("ColSysFlag", GetType(String))
            dt.Columns.Add("colclientId", GetType(String))
            dt.Columns.Add("colCName", GetType(String))
            dt.Columns.Add("ColsystemPath", GetType(String))
            dt.Columns.Add("colsystemName", GetType(String))
            dt.Columns.Add("colsystemType", GetType(String))
            ' The grid is bound before it is styled because binding creates grid columns named
            ' after the DataTable columns. The Columns("...") lookups below depend on those names.
            dgvACList.DataSource = dt

            With dgvACList
                ' Striped rows: GhostWhite for normal rows and White for alternating ones.
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' Mono: a new DataSource drops the generated columns, remade only with this on (.NET keeps them).
                .AutoGenerateColumns = True
                ' Each name passed to Columns must match a Columns.Add name exactly. An unknown
                ' name returns Nothing, and setting a property on it throws into the Catch before
                ' any request is sent.
                .Columns("colUserName").DisplayIndex = 0
                .Columns("colUserName").HeaderText = "User"
                .Columns("colUserName").Width = 40
                .Columns("coluserDate").DisplayIndex = 1
                .Columns("coluserDate").HeaderText = "User Date"
                .Columns("coluserDate").Width = 130
                .Columns("colupdateDate").DisplayIndex = 2
                .Columns("colupdateDate").HeaderText = "Update Date"
                .Columns("colupdateDate").Width = 130
                .Columns("colsysTno").DisplayIndex = 3
                .Columns("colsysTno").HeaderText = "Tno"
                .Columns("colsysTno").Width = 30
                .Columns("colsysCno").DisplayIndex = 4
                .Columns("colsysCno").HeaderText = "CNo"
                .Columns("colsysCno").Width = 30
                .Columns("colsysLno").DisplayIndex = 5
                .Columns("colsysLno").HeaderText = "LNo"
                .Columns("colsysLno").Width = 30
                .Columns("ColSysFlag").DisplayIndex = 6
                .Columns("ColSysFlag").HeaderText = "Flag"
                .Columns("ColSysFlag").Width = 60
                .Columns("colclientId").DisplayIndex = 7
                .Columns("colclientId").HeaderText = "Client Id"
                .Columns("colclientId").Width = 60
                .Columns("colCName").DisplayIndex = 8
                .Columns("colCName").HeaderText = "Name"
                .Columns("colCName").Width = 100
                .Columns("ColsystemPath").DisplayIndex = 9
                .Columns("ColsystemPath").HeaderText = "systemPath"
                .Columns("ColsystemPath").Width = 100
                .Columns("colsystemName").DisplayIndex = 10
                .Columns("colsystemName").HeaderText = "systemName"
                .Columns("colsystemName").Width = 90
                .Columns("colsystemType").DisplayIndex = 11
                .Columns("colsystemType").HeaderText = "systemType"
                .Columns("colsystemType").Width = 90
            End With

            Dim statusStr As String
            statusStr = ""

            ' The base folder value comes first, then '/' and the page name, then '?prodNo=' and
            ' the trimmed product id. Example: folder F, page P and product id 123 give
            ' F/P?prodNo=123.
            statusStr = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            'For remote clientArea, it will use the required DirectoryName instead 
            'the CP own directory. The value will be like from GALRENIA(A) or GALRENIA(B)..
            statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateCountList", "", "")
            statusStr += "?"
            ' The id is only trimmed and is otherwise appended exactly as typed.
            statusStr += "prodNo=" & txtCPid.Text.Trim

            Dim responseData As String
            ' The whole response comes back as one string, which is parsed below.
            responseData = cPnl.isaisrunWebFile(statusStr, "ISAISY20")

            'Split the data and insert into the dataTable each row
            Dim strArray() As String = responseData.Split("#")
            For i = 0 To strArray.Length - 1
                If strArray(i).Length > 0 Then
                    ' Each record needs at least twelve comma fields, and fields past index 11 are
                    ' ignored. A record with fewer fields throws IndexOutOfRangeException into the
                    ' Catch. Rows added before it stay visible because the table is already bound.
                    dt.Rows.Add( _
                               strArray(i).Split(",")(0), _
                               strArray(i).Split(",")(1), _
                               strArray(i).Split(",")(2), _
                               strArray(i).Split(",")(3), _
                               strArray(i).Split(",")(4), _
                               strArray(i).Split(",")(5), _
                               strArray(i).Split(",")(6), _
                               strArray(i).Split(",")(7), _
                               strArray(i).Split(",")(8), _
                               strArray(i).Split(",")(9), _
                               strArray(i).Split(",")(10), _
                               strArray(i).Split(",")(11) _
                               )
                End If
            Next

        Catch ex As Exception
            ' Failures in the column lookups, the request or the parsing are reported here and do
            ' not propagate out of the click handler.
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Shows one record of the list as Description/Value pairs in dgvDetail, chosen by the
    ''' updateDate of the row selected in dgvACList.
    ''' </summary>
    Private Sub btnACDetail_Click(sender As Object, e As EventArgs) Handles btnACDetail.Click

        Try
            Dim dt As DataTable
            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Value", GetType(String))
            dgvDetail.DataSource = dt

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


            Dim _updateDate As String
            Dim statusStr As String
            ' CurrentRow is Nothing when dgvACList has no rows, for example before Refresh is
            ' clicked. The exception then goes to the Catch, and dgvDetail stays bound to the
            ' empty table.
            _updateDate = dgvACList.CurrentRow.Cells("colupdateDate").Value.ToString.Trim

            statusStr = ""
            statusStr = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            'For remote clientArea, it will use the required DirectoryName instead 
            'the CP own directory. The value will be like from GALRENIA(A) or GALRENIA(B)..
            statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateCountDetailupdateDate", "", "")
            statusStr += "?"
            ' The date is sent exactly as the cell shows it, trimmed.
            statusStr += "updateDate=" & _updateDate

            Dim responseData1 As String
            responseData1 = cPnl.isaisrunWebFile(statusStr, "ISAISY20")

            'Split the data and insert into the dataTable each row
            Dim strArray() As String = responseData1.Split("#")(0).Split(",")
            For i = 0 To strArray.Length - 1
                If strArray(i).Length > 0 Then
                    dt.Rows.Add( _
                               strArray(i).Split("=")(0), _
                               strArray(i).Split("=")(1) _
                               )
                End If
            Next

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Works like the activate detail, but takes updateDate from the current row of dgvRegList and
    ''' uses the ActivateRegDetailupdateDate page.
    ''' </summary>
    Private Sub btnRegDetail_Click(sender As Object, e As EventArgs) Handles btnRegDetail.Click
        Try
            Dim dt As DataTable
            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Value", GetType(String))
            dgvDetail.DataSource = dt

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


            Dim _updateDate As String
            Dim statusStr As String
            ' This needs a current row in dgvRegList that has a colupdateDate column. Otherwise
            ' the exception is handled by the Catch and the detail grid stays empty.
            _updateDate = dgvRegList.CurrentRow.Cells("colupdateDate").Value.ToString.Trim

            statusStr = ""
            statusStr = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            'For remote clientArea, it will use the required DirectoryName instead 
            'the CP own directory. The value will be like from GALRENIA(A) or GALRENIA(B)..
            statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateRegDetailupdateDate", "", "")
            statusStr += "?"
            statusStr += "updateDate=" & _updateDate

            Dim responseData1 As String
            responseData1 = cPnl.isaisrunWebFile(statusStr, "ISAISY20")

            'Split the data and insert into the dataTable each row
            Dim strArray() As String = responseData1.Split("#")(0).Split(",")
            For i = 0 To strArray.Length - 1
                If strArray(i).Length > 0 Then
                    dt.Rows.Add( _
                               strArray(i).Split("=")(0), _
                               strArray(i).Split("=")(1) _
                               )
                End If
            Next

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills dgvDetail locally, with no server call, as a blank sheet of eight fields. Only prodNo
    ''' is filled, from txtPid.
    ''' </summary>
    Private Sub btnGenerateSystem_Click(sender As Object, e As EventArgs) Handles btnGenerateSystem.Click
        Try
            Dim dt As DataTable
            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Value", GetType(String))
            dgvDetail.DataSource = dt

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


            ' If txtPid is empty, the grid stays bound to an empty table, which clears earlier
            ' details. Length counts spaces, so a box holding only spaces still passes.
            If txtPid.Text.Length > 0 Then

                dt.Rows.Add("prodNo", txtPid.Text)
                dt.Rows.Add("ammyyId", "")
                dt.Rows.Add("anydeskId", "")
                dt.Rows.Add("systemIP", "")
                dt.Rows.Add("contrAmt", "")
                dt.Rows.Add("contrDate", "")
                dt.Rows.Add("receipt", "")
                dt.Rows.Add("remark", "")
            End If

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Builds a template sheet for a new client in dgvDetail from txtClientName, without contacting
    ''' the server.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Try
            Dim dt As DataTable
            Dim _clientId As String
            Dim _prodNo As String

            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("Value", GetType(String))
            dgvDetail.DataSource = dt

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

            If txtClientName.Text.Length > 0 Then
                ' The product number is the client name followed by the current time as HHmmss.
                ' Example: ABC at 14:05:09 gives ABC140509, so two clicks within the same second
                ' give the same value.
                _prodNo = txtClientName.Text & TimeOfDay.ToString("HHmmss")
                ' The client id joins the name and fixed parts with ';'. Example: ABC gives
                ' ABC;01;01;TR.
                _clientId = txtClientName.Text & ";" & "01" & ";" & "01" & ";" & "TR"

                ' Fixed id values are entered unchanged into the Value column.
                dt.Rows.Add("procId", "DIP")
                dt.Rows.Add("basId", "DIB")
                dt.Rows.Add("sigId", "DIS")
                dt.Rows.Add("tempId", "DIT")
                dt.Rows.Add("regId", "DIR")


                ' The sysCNo text is stored as a single Value cell. Its '|' characters are not
                ' split here.
                dt.Rows.Add("sysCNo", "-450|Y|60|50|0000|N|N")
                dt.Rows.Add("sysLNo", "X")
                dt.Rows.Add("sysTNo", "0003")
                dt.Rows.Add("sysFlag", "ActivateNew")
                dt.Rows.Add("prodNo", _prodNo)
                dt.Rows.Add("clientName", "New Client")
                dt.Rows.Add("clientId", _clientId)
                ' updateDate is filled with a literal here, not a real date.
                dt.Rows.Add("updateDate", "X")
                dt.Rows.Add("systemPath", "PATH")
                dt.Rows.Add("systemName", "NAME")
                dt.Rows.Add("systemType", "X")
                ' A new sheet is stored with Update, even after a detail search that found nothing.
                btnActivateUpdate.Enabled = True
            End If

        Catch ex As Exception
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Loads dgvPSBList with one of three lists chosen by listType, filtered by the procId, sigId
    ''' and basId text boxes.
    ''' </summary>
    Private Sub PSBList(listType As String)
        Try
            Dim dt As DataTable
            dt = New DataTable

            'Add data column to datatable
            dt.Columns.Add("colprocId", GetType(String))
            dt.Columns.Add("colsigId", GetType(String))
            dt.Columns.Add("colbasId", GetType(String))
            dt.Columns.Add("coltempId", GetType(String))
            dt.Columns.Add("colregId", GetType(String))

            dt.Columns.Add("colprodNo", GetType(String))
            dt.Columns.Add("colClientName", GetType(String))
            dt.Columns.Add("colupdateDate", GetType(String))

            ' The grid is bound before styling so that the Columns lookups below can find the
            ' generated columns by name.
            dgvPSBList.DataSource = dt

            With dgvPSBList
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' Mono: a new DataSource drops the generated columns, remade only with this on (.NET keeps them).
                .AutoGenerateColumns = True
                .Columns("colprocId").DisplayIndex = 0
                .Columns("colprocId").HeaderText = "procId"
                .Columns("colprocId").Width = 120
                .Columns("colsigId").DisplayIndex = 1
                .Columns("colsigId").HeaderText = "sigId"
                .Columns("colsigId").Width = 90
                .Columns("colbasId").DisplayIndex = 2
                .Columns("colbasId").HeaderText = "basId"
                .Columns("colbasId").Width = 90
                .Columns("coltempId").DisplayIndex = 3
                .Columns("coltempId").HeaderText = "tempId"
                .Columns("coltempId").Width = 90
                .Columns("colregId").DisplayIndex = 4
                .Columns("colregId").HeaderText = "regId"
                .Columns("colregId").Width = 90

                .Columns("colprodNo").DisplayIndex = 5
                .Columns("colprodNo").HeaderText = "Product Id"
                .Columns("colprodNo").Width = 100
                .Columns("colClientName").DisplayIndex = 6
                .Columns("colClientName").HeaderText = "ClientName"
                .Columns("colClientName").Width = 100
                .Columns("colupdateDate").DisplayIndex = 7
                .Columns("colupdateDate").HeaderText = "updateDate"
                .Columns("colupdateDate").Width = 100
            End With

            Dim statusStr As String
            statusStr = ""
            statusStr = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            ' listType is compared without regard to case. Any other value matches no Case, so '?'
            ' follows the base folder directly and the request goes to the folder itself.
            Select Case listType.ToLower
                Case "activate"
                    statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateDetailPSB", "", "")
                Case "count"
                    statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateCountListPSB", "", "")
                Case "register"
                    statusStr += "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateRegListPSB", "", "")
            End Select

            statusStr += "?"
            ' Example: P1, S1 and B1 in the boxes give '?procId=P1&sigId=S1&basId=B1'. Empty boxes
            ' still send the parameter names, with no value.
            statusStr += "procId=" & txtProcId.Text.Trim
            statusStr += "&sigId=" & txtSigId.Text.Trim
            statusStr += "&basId=" & txtBasId.Text.Trim

            Dim responseData As String
            responseData = cPnl.isaisrunWebFile(statusStr, "ISAISY20")

            'Split the data and insert into the dataTable each row
            Dim strArray() As String = responseData.Split("#")
            ' Only the first element is compared with 'No Record'. When it matches, no rows are
            ' added and the grid shows the empty table.
            If strArray(0) <> "No Record" Then
                For i = 0 To strArray.Length - 1
                    If strArray(i).Length > 0 Then
                        ' Each record needs eight fields, taken in DataTable column order: procId,
                        ' sigId, basId, tempId, regId, prodNo, ClientName, updateDate. Fewer
                        ' fields throw into the Catch.
                        dt.Rows.Add( _
                                   strArray(i).Split(",")(0), _
                                   strArray(i).Split(",")(1), _
                                   strArray(i).Split(",")(2), _
                                   strArray(i).Split(",")(3), _
                                   strArray(i).Split(",")(4), _
                                   strArray(i).Split(",")(5), _
                                   strArray(i).Split(",")(6), _
                                   strArray(i).Split(",")(7) _
                                   )
                    End If

                Next

            End If

        Catch ex As Exception
            ' Rows parsed before a failing record remain in dgvPSBList, because the table was
            ' bound before parsing began.
            Call renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

End Class
