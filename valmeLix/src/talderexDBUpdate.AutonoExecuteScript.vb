' Two link handlers on this form both start with a folder picker and do nothing if it is
' cancelled. The first passes the chosen folder, with one database name at a time, to
' scriptAutonoTrigger. It always does talderex and def, then shared module groups and
' edition-specific modules chosen by the "versionName" edition code, then "web" only if that
' schema exists on the server. The second lists the folder's .sql files in dgvTable with a
' checkbox column and shows the confirmation panel; it runs nothing itself. Both pass the clicked
' link's name prefix to tcSet first and send any exception to talderexErrorHandler.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub lnklblAutono_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblAutono_Font_7.LinkClicked
        Try
            Dim fLocation As Boolean = False
            ' Any result other than OK, such as Cancel, skips the whole body, so nothing is
            ' scripted and nothing is logged.
            fLocation = (FolderBrowserDialog1.ShowDialog() = DialogResult.OK)
            If fLocation = True Then
                ' Takes the text before the first underscore of the control name, so
                ' "lnklblAutono_Font_7" gives "lnklblAutono".
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
                tcSet(linkClickedStr)

                ' The talderex and def databases are scripted for every edition, before any
                ' edition-specific module.
                scriptAutonoTrigger(talderexGV.talderexDatabaseName("talderex", False, ""), FolderBrowserDialog1.SelectedPath)
                scriptAutonoTrigger(talderexGV.talderexDatabaseName("def", False, ""), FolderBrowserDialog1.SelectedPath)

                ' An edition code not listed here skips this group. For example "DN" and "CC" get
                ' none of acc, mjl or mst from this block, though "DN" gets mst in the last block.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("acc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("mjl", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("mst", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                ' This list is the first group's list without MC, ST, TL and TS. Those editions
                ' get acc, mjl and mst but not prd, pjl or trd.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("prd", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("pjl", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("trd", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Each edition matches one Case at most. "XX" takes every module named in the
                ' other cases; its mst comes from the first group. AM and SV share svc.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    Case "AM", "SV"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DC"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "DN"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("mst", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)
                    Case "XX"
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("clc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("cnt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("ctv", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("doc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("del", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("opt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("rst", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("srl", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("svc", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("tpt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("txt", False, ""), FolderBrowserDialog1.SelectedPath)
                        scriptAutonoTrigger(talderexGV.talderexDatabaseName("13616", False, ""), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Checks whether the web schema exists on the server. The name is escaped before
                ' it is put inside the quotes, and a Nothing name is turned into an empty string.
                Dim sqlQuery As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & MySqlHelper.EscapeString(If(talderexGV.talderexDatabaseName("web", False, ""), "")) & "'"
                Dim dT As DataTable = talderexDbsTool.GetListTable(sqlQuery, 1, False)
                ' A missing table or zero rows means no schema matched, so web is skipped without
                ' an error.
                If Not dT Is Nothing AndAlso dT.Rows.Count > 0 Then
                    scriptAutonoTrigger(talderexGV.talderexDatabaseName("web", False, ""), FolderBrowserDialog1.SelectedPath)
                End If

                ' This is reached only if every call above returned. An exception in any module
                ' stops the later modules and leaves out this message. Refresh paints the log at
                ' once.
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            ' Errors from this handler end here, so any modules already processed stay done.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub lnklblExecuteScript_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblExecuteScript_Font_7.LinkClicked
        Try
            Dim fLocation As Boolean = False
            fLocation = (FolderBrowserDialog1.ShowDialog() = DialogResult.OK)
            If fLocation = True Then
                ' The panel is hidden before the folder is read. It is shown again only if .sql
                ' files are found, so an empty folder leaves it hidden.
                pnlConfirmation.Visible = False
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
                tcSet(linkClickedStr)
                ' The log is cleared only after a folder has been chosen, so cancelling keeps the
                ' previous log.
                rtbLog.Text = ""

                ' Only the top folder is searched, and full paths are returned. With a
                ' three-letter extension pattern, Windows matching also accepts longer extensions
                ' that start with ".sql".
                Dim fileNames As String() = Directory.GetFiles(FolderBrowserDialog1.SelectedPath, "*.sql")

                ' With no files, the grid keeps its previous contents and the panel stays hidden.
                If fileNames.Length > 0 Then
                    Dim dT As DataTable = New DataTable()
                    With dT
                        .Clear()
                        .Columns.Clear()
                        .Columns.Add("fileName", GetType(String))
                    End With
                    For Each fileName As String In fileNames
                        dT.Rows.Add(fileName)
                    Next
                    With dgvTable
                        ' The source is reset before the new table is bound, so the grid rebuilds
                        ' its bound columns from the new table.
                        .DataSource = Nothing
                        If Not dT Is Nothing AndAlso dT.Rows.Count > 0 Then
                            .DataSource = dT
                            ' File names are display-only; only the checkbox column can be edited.
                            .Columns("fileName").ReadOnly = True

                            ' The checkbox column is unbound, so it survives a rebind. This check
                            ' stops a second copy being added on the next click.
                            If .Columns.Contains("chkBoxT") = False Then
                                Dim _
                                    loadChkBox As _
                                        New DataGridViewCheckBoxColumn
                                loadChkBox.HeaderText = "+"
                                loadChkBox.Name = "chkBoxT"
                                loadChkBox.FlatStyle = FlatStyle.Flat
                                .Columns.Add(loadChkBox)
                                .Columns("chkBoxT").SortMode = _
                                    DataGridViewColumnSortMode.NotSortable
                                ' DisplayIndex 0 puts the checkbox column left of fileName
                                ' whatever order the columns were added in.
                                .Columns("chkBoxT").DisplayIndex = 0
                                .Columns("chkBoxT").HeaderText = "+"
                            End If

                            ' The width is set on every load, whether the column is new or kept.
                            .Columns("chkBoxT").Width = 30
                        End If
                    End With

                    ' Showing the panel and focusing txtConfirm is the only outcome; running the
                    ' listed scripts is left to the confirmation step.
                    pnlConfirmation.Visible = True
                    txtConfirm.Select()
                    txtConfirm.Focus()
                End If
            End If
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
