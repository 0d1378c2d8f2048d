' Gathers the names of the databases that belong to the running edition and passes them to
' CreateSingleDatabase, to be exported under the single target name typed into tbSingleDBName. The
' list always starts with the "def" database. Three Select Case blocks on the versionName entry of
' galreniaDictionary then append further names in a fixed order: shared groups first, then names
' specific to the edition. Progress goes to rtbLog and pb1, and any exception goes to
' talderexErrorHandler.
Imports System.IO.File
Imports MySql.Data.MySqlClient
Imports renriZa.talderexTypeConversions
Imports renriZa.renriZaVariables
Imports vallaDex.cPanel
Imports valmeLix.GlobalSubroutines
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub LinklblExportDatastoSingledb_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblExportDatastoSingledb_Font_7.LinkClicked

        Try
            ' The sender's name is cut at its first underscore, so
            ' "lnklblExportDatastoSingledb_Font_7" yields "lnklblExportDatastoSingledb". That
            ' value is stored in linkClickedStr and passed to tcSet.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)
            ' An empty target name is logged and ends the handler before the progress bar is reset
            ' or any name is collected.
            If tbSingleDBName.TextLength <= 0 Then
                rtbWrite("Enter Database Name", True, True, "rtbLog")
                Exit Sub
            End If

            rtbWrite("Data Export to " & tbSingleDBName.Text, False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            ' The empty literal has UBound -1, so the first ReDim Preserve below makes index 0.
            ' Each later one grows the array by one and keeps earlier entries.
            Dim dblist() As String = {}
            ' The bar runs from 0 to 1 and is set to 1 only after CreateSingleDatabase returns. If
            ' an exception occurs, it stays at 0.
            pb1.Value = 0
            pb1.Maximum = 1
            ReDim Preserve dblist(UBound(dblist) + 1)
            ' The "def" name is added for every edition, even one that matches no Case below.
            dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("def", False, "")

            ' Only the listed codes add acc, mst and mjl. Any other code skips this block.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("acc", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("mst", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("mjl", False, "")
            End Select

            ' This list is the previous one without ST, TL and TS. Those three editions get acc,
            ' mst and mjl but not prd and trd.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")

                Case "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("prd", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("trd", False, "")

            End Select
            ' Select Case runs only the first matching branch, so each code adds at most one
            ' branch's names. For example, "SV" gives def, acc, mst, mjl, prd, trd and svc, which
            ' is seven names. "AM" gives just def and svc.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "SV"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("svc", False, "")
                Case "CC"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("clc", False, "")
                Case "DC"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("doc", False, "")
                Case "DN"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("del", False, "")
                Case "MC"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("ctv", False, "")
                Case "OP"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("opt", False, "")
                Case "RT"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("rst", False, "")
                Case "SR"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("srl", False, "")
                Case "TL"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("cnt", False, "")
                Case "TT"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("tpt", False, "")
                Case "TX"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("txt", False, "")
                Case "ZB"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    ' For "ZB" the full list is def, acc, mst, mjl, prd, trd, then the "13616"
                    ' name, which is seven entries.
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("13616", False, "")
                ' "XX" matches every earlier block and then adds all eleven edition-specific
                ' names, for eighteen entries in all.
                Case "XX"
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("clc", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("cnt", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("ctv", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("doc", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("del", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("opt", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("rst", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("srl", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("svc", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("tpt", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("txt", False, "")
                    ReDim Preserve dblist(UBound(dblist) + 1)
                    dblist(UBound(dblist)) = talderexGV.talderexDatabaseName("13616", False, "")
            End Select
            ' The collected names go in the order they were appended, together with three True
            ' flags whose effect is decided inside CreateSingleDatabase.
            CreateSingleDatabase(tbSingleDBName.Text, dblist, True, True, True)
            ' "Completed!" is logged only when CreateSingleDatabase returns without throwing.
            ' Otherwise the Catch below runs instead.
            rtbWrite("Completed!", True, True, "rtbLog")
            pb1.Value = 1
        Catch ex As Exception
            ' Errors from any step, including the dictionary lookup and the export itself, end up
            ' here. No further log line is written.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub lnklblResetDefaults_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblResetDefaults_Font_7.LinkClicked
        Try


        Catch ex As Exception
            ' Any exception raised in this handler goes to the same talderexErrorHandler as the
            ' export handler above.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub


End Class
