Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the colPId cell of the selected list row into five product-id boxes, so later actions
    ''' work on the row that was clicked last. txtPid feeds the ActivateDelete and SystemDelete
    ''' requests, and txtRegPId feeds the ActivateRegList request. The RowCount check skips the copy
    ''' when the list is empty.
    ''' </summary>
    Private Sub dgvList_Click(sender As Object, e As EventArgs) Handles dgvList.Click

        Try

            If dgvList.RowCount > 0 Then
                txtPid.Text = dgvList.CurrentRow.Cells.Item("colPId").Value
                txtCPid.Text = dgvList.CurrentRow.Cells.Item("colPId").Value
                txtRegPId.Text = dgvList.CurrentRow.Cells.Item("colPId").Value
                txtValPId.Text = dgvList.CurrentRow.Cells.Item("colPId").Value
                txtLogPId.Text = dgvList.CurrentRow.Cells.Item("colPId").Value
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the four-column user sheet in dgvDetail and fills it from the UserList reply. The
    ''' reply is split into records on "#" and into fields on ",". Fields in each record map by
    ''' position to name, password, permission and note.
    ''' </summary>
    Private Sub btnUserList_Click(sender As Object, e As EventArgs) Handles btnUserList.Click
        Try
            Dim dtab As New DataTable
            dtab.Columns.Add("AUserName", GetType(String))
            dtab.Columns.Add("AUserPassword", GetType(String))
            dtab.Columns.Add("AUserPermission", GetType(String))
            dtab.Columns.Add("AUserNote", GetType(String))
            dgvDetail.AllowUserToAddRows = False
            ' The table is bound before it is filled. Rows added to dtab further down still
            ' appear, because the grid follows the bound table.
            dgvDetail.DataSource = dtab
            With dgvDetail
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' The column lookups below use the names of the dtab columns, so a generated
                ' column must exist for each one. A name missing from dtab makes Columns(...)
                ' return Nothing, the property set throws, and the error handler runs before any
                ' data is fetched.
                .AutoGenerateColumns = True
                .Columns("AUserName").DisplayIndex = 0
                .Columns("AUserName").Width = 100
                .Columns("AUserPassword").DisplayIndex = 1
                .Columns("AUserPassword").Width = 100
                .Columns("AUserPermission").DisplayIndex = 2
                .Columns("AUserPermission").Width = 100
                .Columns("AUserNote").DisplayIndex = 3
                .Columns("AUserNote").Width = 250
            End With

            Dim controlPanelUrl As String = ""
            ' Every control-panel request in this class builds its address the same way: the
            ' ControlFolder value, a "/", then the value stored under the page's own key (here
            ' UserList).
            controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "UserList", "", "")
            ' The reply is plain text, expected as "#"-separated records of comma-separated
            ' fields.
            Dim talderexBack As String = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")
            Dim talderexAllData As String() = talderexBack.Split("#")
            For i As Integer = 0 To talderexAllData.Length - 1
                If talderexAllData(i).Length > 0 Then
                    ' Each non-empty record needs at least four fields, and any extra fields are
                    ' ignored. For example "u1,p1,admin,main#u2,p2,user,#" gives two rows, the
                    ' second with an empty note; the trailing "#" leaves an empty piece that the
                    ' Length check skips. A record with fewer than four fields throws, and the
                    ' rows added before it stay in the sheet.
                    dtab.Rows.Add(talderexAllData(i).Split(",")(0), talderexAllData(i).Split(",")(1), talderexAllData(i).Split(",")(2), talderexAllData(i).Split(",")(3))
                End If

            Next
            ' New users are typed into the list's new row, given once the list is filled (see
            ' TabCPFile_Selected).
            dgvDetail.AllowUserToAddRows = True

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Switching to any tab unbinds dgvDetail. After a switch, the update buttons only see rows
    ''' that were loaded or typed afterwards.
    ''' </summary>
    Private Sub TabCPFile_Selected(sender As Object, e As TabControlEventArgs) Handles TabCPFile.Selected
        Try
            dgvDetail.DataSource = Nothing
            ' Only the user list has a new row (Mono's bound grid enters a new row while a sheet is
            ' filled after binding, and loses a row of it).
            dgvDetail.AllowUserToAddRows = False
            dgvDetail.Refresh()
        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sends every keyed row of whatever sheet dgvDetail holds to the SystemUpdate page. Column 0
    ''' becomes the query key and column 1 the value. It only runs when txtConfirm holds "UPDATE"
    ''' after trimming.
    ''' </summary>
    Private Sub btnSystemUpdate_Click(sender As Object, e As EventArgs) Handles btnSystemUpdate.Click
        Try

            If txtConfirm.Text.Trim = "UPDATE" Then
                ' The confirmation is cleared before the request goes out, so each attempt needs
                ' it typed again, even if the request then fails.
                txtConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "SystemUpdate", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                For Each r As DataGridViewRow In dgvDetail.Rows
                    ' Trim turns a cell holding Nothing into an empty string, so rows with no key
                    ' are left out of the query.
                    If Trim(r.Cells(0).Value).Length > 0 Then
                        ' Keys and values are trimmed, then escaped with EscapeDataString, so
                        ' spaces and "&" cannot split a pair.
                        controlPanelUrl = controlPanelUrl & Uri.EscapeDataString(Trim(r.Cells(0).Value)) & "=" & Uri.EscapeDataString(Trim(r.Cells(1).Value)) & "&"
                    End If
                Next
                ' Drops the last character. With rows ("a b","1") and ("c","") the address ends
                ' "?a%20b=1&c=&" and becomes "?a%20b=1&c=". If no row had a key, the "?" is
                ' dropped instead.
                controlPanelUrl = controlPanelUrl.Remove(controlPanelUrl.Length - 1)
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                ' The server's reply is shown exactly as returned, whether it reports success or
                ' failure.
                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Same query building as the system update, sent to the ActivateUpdate page. It shares the
    ''' txtConfirm box and the "UPDATE" word.
    ''' </summary>
    Private Sub btnActivateUpdate_Click(sender As Object, e As EventArgs) Handles btnActivateUpdate.Click
        Try

            If txtConfirm.Text.Trim = "UPDATE" Then
                txtConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateUpdate", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                For Each r As DataGridViewRow In dgvDetail.Rows
                    If Trim(r.Cells(0).Value).Length > 0 Then
                        controlPanelUrl = controlPanelUrl & Uri.EscapeDataString(Trim(r.Cells(0).Value)) & "=" & Uri.EscapeDataString(Trim(r.Cells(1).Value)) & "&"
                    End If
                Next
                controlPanelUrl = controlPanelUrl.Remove(controlPanelUrl.Length - 1)
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Sends the four cells of the current dgvDetail row as named parameters to the UserUpdate
    ''' page. It is confirmed through txtUserConfirm, not txtConfirm.
    ''' </summary>
    Private Sub btnUserUpdate_Click(sender As Object, e As EventArgs) Handles btnUserUpdate.Click
        Try

            If txtUserConfirm.Text.Trim = "UPDATE" Then
                txtUserConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "UserUpdate", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                ' Cells(0) to Cells(3) are addressed by column index, not DisplayIndex. Generated
                ' columns keep the dtab order, so index 0 is the user name even if columns are
                ' moved on screen. With no current row, CurrentRow is Nothing and the error
                ' handler runs.
                controlPanelUrl = controlPanelUrl & "ausername=" & Uri.EscapeDataString(Trim(dgvDetail.CurrentRow.Cells(0).Value))
                controlPanelUrl = controlPanelUrl & "&auserpassword=" & Uri.EscapeDataString(Trim(dgvDetail.CurrentRow.Cells(1).Value))
                controlPanelUrl = controlPanelUrl & "&auserpermission=" & Uri.EscapeDataString(Trim(dgvDetail.CurrentRow.Cells(2).Value))
                controlPanelUrl = controlPanelUrl & "&ausernote=" & Uri.EscapeDataString(Trim(dgvDetail.CurrentRow.Cells(3).Value))
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Deletes the user in the current dgvDetail row. Only the trimmed and escaped name from column
    ''' 0 is sent, and txtUserConfirm must hold "DELETE".
    ''' </summary>
    Private Sub btnUserDelete_Click(sender As Object, e As EventArgs) Handles btnUserDelete.Click
        Try

            If txtUserConfirm.Text.Trim = "DELETE" Then
                txtUserConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "UserDelete", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                controlPanelUrl = controlPanelUrl & "ausername=" & Uri.EscapeDataString(Trim(dgvDetail.CurrentRow.Cells(0).Value))
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Sends the ActivateDelete request for the product id in txtPid. It needs "DELETE" in
    ''' txtConfirm, the same box the two update buttons check for "UPDATE".
    ''' </summary>
    Private Sub btnDeleteActivate_Click(sender As Object, e As EventArgs) Handles btnDeleteActivate.Click
        Try

            If txtConfirm.Text.Trim = "DELETE" Then
                txtConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateDelete", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                ' The product id is appended exactly as it stands in txtPid, normally copied there
                ' by dgvList_Click.
                controlPanelUrl = controlPanelUrl & "prodNo=" & txtPid.Text
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same request shape as btnDeleteActivate, sent to the SystemDelete page.
    ''' </summary>
    Private Sub btnDeleteSystem_Click(sender As Object, e As EventArgs) Handles btnDeleteSystem.Click
        Try

            If txtConfirm.Text.Trim = "DELETE" Then
                txtConfirm.Text = ""
                Dim controlPanelUrl As String = ""
                Dim ipnbackFile As String = ""
                controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "SystemDelete", "", "")
                controlPanelUrl = controlPanelUrl & "?"
                controlPanelUrl = controlPanelUrl & "prodNo=" & txtPid.Text
                ipnbackFile = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")

                MsgBox(ipnbackFile)

            Else
                MsgBox("Invalid Confirmation")
            End If

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills dgvRegList with the ActivateRegList records for the product id in txtRegPId. Each
    ''' record is laid out in nine comma-separated fields.
    ''' </summary>
    Private Sub btnRegList_Click(sender As Object, e As EventArgs) Handles btnRegList.Click
        Try

            Dim dtab As New DataTable
            dtab.Columns.Add("colUserName", GetType(String))
            dtab.Columns.Add("coluserDate", GetType(String))
            dtab.Columns.Add("colupdateDate", GetType(String))
            dtab.Columns.Add("ColSysFlag", GetType(String))
            dtab.Columns.Add("colCName", GetType(String))
            dtab.Columns.Add("colprodNo", GetType(String))
            dtab.Columns.Add("colprocId", GetType(String))
            dtab.Columns.Add("colsigId", GetType(String))
            dtab.Columns.Add("colbasId", GetType(String))

            ' dgvRegList gets a fresh table on every click, so earlier results are replaced rather
            ' than appended to.
            dgvRegList.DataSource = dtab

            With dgvRegList
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' Mono: a new DataSource drops the generated columns, remade only with this on (.NET keeps them).
                .AutoGenerateColumns = True
                .Columns("colUserName").DisplayIndex = 0
                .Columns("colUserName").HeaderText = "User"
                .Columns("colUserName").Width = 40
                .Columns("coluserDate").DisplayIndex = 1
                .Columns("coluserDate").HeaderText = "User Date"
                .Columns("coluserDate").Width = 130
                .Columns("colupdateDate").DisplayIndex = 2
                .Columns("colupdateDate").HeaderText = "Update Date"
                .Columns("colupdateDate").Width = 130
                .Columns("ColSysFlag").DisplayIndex = 3
                .Columns("ColSysFlag").HeaderText = "Flag"
                .Columns("ColSysFlag").Width = 60
                .Columns("colCName").DisplayIndex = 4
                .Columns("colCName").HeaderText = "Name"
                .Columns("colCName").Width = 150
                .Columns("colprodNo").DisplayIndex = 5
                .Columns("colprodNo").HeaderText = "prodNo"
                .Columns("colprodNo").Width = 120
                .Columns("colprocId").DisplayIndex = 6
                .Columns("colprocId").HeaderText = "procId"
                .Columns("colprocId").Width = 100
                .Columns("colsigId").DisplayIndex = 7
                .Columns("colsigId").HeaderText = "sigId"
                .Columns("colsigId").Width = 100
                .Columns("colbasId").DisplayIndex = 8
                .Columns("colbasId").HeaderText = "basId"
                .Columns("colbasId").Width = 100
            End With


            Dim controlPanelUrl As String = ""
            controlPanelUrl = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            controlPanelUrl = controlPanelUrl & "/" & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "ControlPanel", "ActivateRegList", "", "")
            ' The product id is trimmed here, unlike the delete requests, and is appended without
            ' escaping.
            controlPanelUrl = controlPanelUrl & "?" & "prodNo=" & txtRegPId.Text.Trim

            Dim talderexBack As String = cPnl.isaisrunWebFile(controlPanelUrl, "ISAISY20")
            Dim talderexAllData As String() = talderexBack.Split("#")
            For i As Integer = 0 To talderexAllData.Length - 1
                If talderexAllData(i).Length > 0 Then
                    ' Each non-empty record needs at least nine fields. A record with eight throws
                    ' on index 8, and the error handler runs with the earlier rows already shown.
                    dtab.Rows.Add(talderexAllData(i).Split(",")(0), talderexAllData(i).Split(",")(1), talderexAllData(i).Split(",")(2), talderexAllData(i).Split(",")(3), talderexAllData(i).Split(",")(4), talderexAllData(i).Split(",")(5), talderexAllData(i).Split(",")(6), talderexAllData(i).Split(",")(7), talderexAllData(i).Split(",")(8))
                End If

            Next

        Catch eex As Exception
            Call renriZa.renriZaVariables.talderexErrorHandler(eex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' The detail grid. Mono: entering the new row of a bound grid runs OnUserAddedRow, which
    ''' adds two items and keeps its new-row state, so a second record typed there is lost; here
    ''' the record before is committed and one item added, as .NET does on the first keystroke.
    ''' </summary>
    Friend Class DetailGrid
        Inherits DataGridView
        ''' <summary>
        ''' True only while the Mono branch is inside AddNew. The nested OnUserAddedRow call that
        ''' AddNew triggers then does nothing: it neither runs the base handler nor adds a second
        ''' item.
        ''' </summary>
        Private adding As Boolean

        ''' <summary>
        ''' Runs when the user enters the grid's new row. On .NET, or when the grid is unbound, it
        ''' keeps the base behaviour.
        ''' </summary>
        Protected Overrides Sub OnUserAddedRow(e As DataGridViewRowEventArgs)
            ' items is Nothing when no DataSource is set, or when the binding context does not
            ' give a CurrencyManager.
            Dim items As CurrencyManager = If(DataSource Is Nothing, Nothing, TryCast(BindingContext(DataSource, DataMember), CurrencyManager))
            ' Type.GetType("Mono.Runtime") returns a type only under Mono, so this test picks the
            ' runtime.
            If items Is Nothing OrElse Type.GetType("Mono.Runtime") Is Nothing Then
                MyBase.OnUserAddedRow(e)
            ElseIf Not adding Then
                ' AddNew moves the position to the new item, which comes back here.
                adding = True
                ' The order matters. EndCurrentEdit commits the record typed before, Refresh
                ' resyncs the grid with the list, and only then does AddNew add the single new
                ' item, so the earlier record is not dropped.
                items.EndCurrentEdit()
                items.Refresh()
                items.AddNew()
                adding = False
            End If
        End Sub
    End Class
End Class
