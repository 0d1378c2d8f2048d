' Two link handlers on a WinForms form pass database names to CreateSingleDatabase and log
' progress to the "rtbLog" box through rtbWrite. Each one first stores the clicked link's name
' prefix in linkClickedStr and passes it to tcSet. Each then checks that tbSingleDBName is not
' empty. The single handler passes the typed name as the first argument with a list built from
' versionName. The sync handler does the reverse: it makes six calls, each with a named database
' as the first argument and the typed name alone in the list. Any exception stops the handler and
' goes to talderexErrorHandler.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one list of database names in the order "def", then the shared groups, then the
    ''' version-specific names. It then makes a single CreateSingleDatabase call with the flags
    ''' True, True, False.
    ''' </summary>
    Private Sub lnklblCreateSingleDb_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblCreateSingleDb_Font_7.LinkClicked
        Try

            ' Keeps the part before the first underscore, so "lnklblCreateSingleDb_Font_7" gives
            ' "lnklblCreateSingleDb".
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)

            ' Only a zero-length box is rejected, so a name of spaces alone still goes on to the
            ' create call.
            If tbSingleDBName.TextLength <= 0 Then
                rtbWrite("Enter Database Name", True, True, "rtbLog")
                Exit Sub
            Else
                rtbWrite(tbSingleDBName.Text, False, True, "rtbLog")
                rtbWrite("..........", False, True, "rtbLog")
            End If

            ' A bound of -1 makes an empty array (UBound = -1), so each "ReDim Preserve ... UBound
            ' + 1" that follows grows it by exactly one slot and keeps the earlier names in order.
            Dim createDBnameArray(-1) As String
            Dim vrsnName As String
            ' The maximum stays 1 however many names are collected, because there is only one
            ' create call to count.
            pb1.Value = 0
            pb1.Maximum = 1
            ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
            ' "def" is added for every version and is always element 0, so even an unlisted
            ' version passes a one-element list.
            createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("def", False, "")


            ' Each of the three Select blocks adds names on its own, so a version can match in
            ' several of them. For example, "TL" gets def, acc, mst, mjl and cnt, which is 5
            ' names.
            vrsnName = renriZa.renriZaVariables.galreniaDictionary("versionName")
            Select Case vrsnName
                Case "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("acc", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("mst", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("mjl", False, "")
            End Select


            vrsnName = renriZa.renriZaVariables.galreniaDictionary("versionName")
            Select Case vrsnName
                ' The list is shorter than the one above: "ST", "TL" and "TS" get acc, mst and mjl
                ' but not prd and trd.
                Case "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("prd", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("trd", False, "")
            End Select


            vrsnName = renriZa.renriZaVariables.galreniaDictionary("versionName")
            Select Case vrsnName
                ' "SV" also matched both groups above, so it ends with def, acc, mst, mjl, prd,
                ' trd and svc, which is 7 names. "AM" matches only here and gets def and svc.
                Case "AM", "SV"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("svc", False, "")
                Case "CC"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("clc", False, "")
                Case "DC"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("doc", False, "")
                Case "DN"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("del", False, "")
                Case "MC"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("ctv", False, "")
                Case "OP"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("opt", False, "")
                Case "RT"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("rst", False, "")
                Case "SR"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("srl", False, "")
                Case "TL"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("cnt", False, "")
                Case "TT"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("tpt", False, "")
                Case "TX"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("txt", False, "")
                Case "ZB"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    ' The code passes "13616" to talderexDatabaseName just as it passes the short
                    ' keys.
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("13616", False, "")
                ' "XX" collects every version-specific name below, after the six it already gained
                ' from the two shared groups. "clc" is added here as it is for "CC".
                Case "XX"
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("clc", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("cnt", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("ctv", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("doc", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("del", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("opt", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("rst", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("srl", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("svc", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("tpt", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("txt", False, "")
                    ReDim Preserve createDBnameArray(UBound(createDBnameArray) + 1)
                    createDBnameArray(UBound(createDBnameArray)) = talderexGV.talderexDatabaseName("13616", False, "")
            End Select

            ' The typed name is the first argument and the collected names are the second. A
            ' failure here skips "Created!" and leaves pb1 at 0.
            CreateSingleDatabase(tbSingleDBName.Text, createDBnameArray, True, True, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 1

        Catch ex As Exception
            ' Exceptions from any step after the try begins, including reading versionName, end up
            ' here. The empty Finally adds no cleanup.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Makes six separate CreateSingleDatabase calls, each with the flags False, False, False. Each
    ''' call's first argument comes from talderexDatabaseName, and each passes only the typed name
    ''' in the list.
    ''' </summary>
    Private Sub lnkLblCreateSyncDbs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLblCreateSyncDbs_Font_7.LinkClicked
        Try

            ' This uses the same prefix rule as the single handler, giving "lnkLblCreateSyncDbs".
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)

            ' Unlike the single handler, this one does not echo the typed name to the log when the
            ' check passes.
            If tbSingleDBName.TextLength <= 0 Then
                rtbWrite("Enter Database Name", True, True, "rtbLog")
                Exit Sub
            End If


            ' The one-element array holds only the typed name and is reused unchanged for all six
            ' calls.
            Dim createDBnameArray(0) As String
            createDBnameArray(0) = tbSingleDBName.Text
            pb1.Value = 0
            ' There is one step for each of the six calls below, so pb1.Value counts the calls
            ' that have finished.
            pb1.Maximum = 6
            ' Each step gets its name from talderexDatabaseName twice, once for the log line and
            ' once for the call, with the same arguments both times.
            rtbWrite(talderexGV.talderexDatabaseName("local", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            ' If this or any later call throws, the remaining steps are skipped. pb1 then shows
            ' how many finished, and the earlier calls are not undone.
            CreateSingleDatabase(talderexGV.talderexDatabaseName("local", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 1

            ' The order is local, remote, rsync, lsync, lsyncdel, then rsyncdel. Keep the pb1
            ' values in step if you reorder them.
            rtbWrite(talderexGV.talderexDatabaseName("remote", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            CreateSingleDatabase(talderexGV.talderexDatabaseName("remote", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 2

            rtbWrite(talderexGV.talderexDatabaseName("rsync", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            CreateSingleDatabase(talderexGV.talderexDatabaseName("rsync", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 3

            rtbWrite(talderexGV.talderexDatabaseName("lsync", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            CreateSingleDatabase(talderexGV.talderexDatabaseName("lsync", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 4

            ' The two "del" steps come after both sync steps. They follow the same three-line
            ' log-and-create pattern.
            rtbWrite(talderexGV.talderexDatabaseName("lsyncdel", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            CreateSingleDatabase(talderexGV.talderexDatabaseName("lsyncdel", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 5

            rtbWrite(talderexGV.talderexDatabaseName("rsyncdel", False, ""), False, True, "rtbLog")
            rtbWrite("..........", False, True, "rtbLog")
            CreateSingleDatabase(talderexGV.talderexDatabaseName("rsyncdel", False, ""), createDBnameArray, False, False, False)
            rtbWrite("Created!", True, True, "rtbLog")
            pb1.Value = 6

            ' This line is only reached once all six calls have returned without an exception.
            rtbWrite("Completed!", True, True, "rtbLog")

        Catch ex As Exception
            ' A failure partway through logs no "Created!" for that step and no "Completed!". The
            ' exception goes to the shared handler.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


End Class
