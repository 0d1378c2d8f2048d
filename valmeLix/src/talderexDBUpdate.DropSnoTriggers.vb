' Two link handlers on the update form ask for an output folder, then walk a fixed list of
' databases for the current edition, passing each database name and the folder to a per-database
' scripting routine. One handler writes drop-trigger scripts. The other writes sno trigger
' scripts, plus refno trigger scripts for some editions. Both handlers resolve names through
' talderexGV.talderexDatabaseName and choose databases from galreniaDictionary's "versionName"
' entry. They add web only after an information_schema lookup finds it, and log "Completed!" to
' rtbLog at the end. An exception from any step goes to talderexErrorHandler, which ends the walk
' at that database.
Imports System.Security.Cryptography
Imports MySql.Data.MySqlClient
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes drop-trigger scripts into the chosen folder. It does this for def and talderex, for the
    ''' databases of the current edition, and for web when that schema exists. Cancelling the folder
    ''' dialog does nothing.
    ''' </summary>
    Private Sub lnklblDropTriggers_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblDropTriggers_Font_7.LinkClicked
        ' An exception from any single database call jumps straight to talderexErrorHandler, so
        ' databases later in the order are not scripted and "Completed!" is not logged.
        Try
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The sender's control name is cut at the first underscore, so
                ' lnklblDropTriggers_Font_7 yields lnklblDropTriggers; that prefix is stored in
                ' linkClickedStr and handed to tcSet before any scripting starts.
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)
                tcSet(linkClickedStr)
                ' Every script goes into the same SelectedPath folder, one call per database, in
                ' the order written here.
                scriptDropTriggers(talderexGV.talderexDatabaseName("def"), FolderBrowserDialog1.SelectedPath)
                scriptDropTriggers(talderexGV.talderexDatabaseName("talderex"), FolderBrowserDialog1.SelectedPath)

                ' Three separate Select Case blocks test the same edition code; an edition can
                ' match in several blocks, but each block runs at most one Case. Example: "MC"
                ' matches the first block (acc, mjl, mst), misses the second, and gets ctv from
                ' the third. Editions CC, DC and DN skip the first two blocks entirely.
                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("acc"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("mjl"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("mst"), FolderBrowserDialog1.SelectedPath)
                End Select
                ' This list is the first one minus MC, ST, TL and TS, so those four editions get
                ' acc, mjl and mst but not prd, pjl or trd.
                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("prd"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("pjl"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("trd"), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Per-edition extra databases. XX takes every extra database listed for the other
                ' editions; an edition code with no Case here adds nothing.
                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "SV"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                    Case "DC"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                    Case "DN"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                    Case "XX"
                        scriptDropTriggers(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                        scriptDropTriggers(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                End Select

                ' The web database is scripted only if a schema with that name exists. A Nothing
                ' name is replaced with an empty string by If(..., ""), and the name is escaped
                ' with MySqlHelper.EscapeString before it is placed inside the quoted literal.
                Dim tempStr As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & MySqlHelper.EscapeString(If(talderexGV.talderexDatabaseName("web"), "")) & "'"
                Dim tempTable As DataTable = talderexDbsTool.GetListTable(tempStr, 1, False)
                ' A Nothing table and a table with zero rows both count as the schema being
                ' absent, and web is skipped without any log entry.
                If tempTable IsNot Nothing AndAlso tempTable.Rows.Count > 0 Then
                    scriptDropTriggers(talderexGV.talderexDatabaseName("web"), FolderBrowserDialog1.SelectedPath)
                End If

                ' Reached only when every call above returned without throwing; Refresh repaints
                ' rtbLog at once so the message shows before the handler returns.
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes sno trigger scripts into the chosen folder for the current edition's databases, with
    ''' refno trigger scripts for doc under DC and for del under XX; cancelling the folder dialog
    ''' does nothing.
    ''' </summary>
    Private Sub lnklblSno_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblSno_Font_7.LinkClicked
        Try
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Same prefix extraction as the drop handler: lnklblSno_Font_7 becomes lnklblSno
                ' before tcSet is called.
                linkClickedStr = CType(sender, LinkLabel).Name.Split("_"c)(0)
                tcSet(linkClickedStr)

                ' Only def is scripted here, while the drop action also scripts talderex.
                scriptSnoTrigger(talderexGV.talderexDatabaseName("def"), FolderBrowserDialog1.SelectedPath)

                ' The edition lists in these first two blocks match the drop handler's exactly, so
                ' both actions cover the same acc, mjl, mst, prd, pjl and trd databases per
                ' edition.
                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("acc"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("mjl"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("mst"), FolderBrowserDialog1.SelectedPath)
                End Select
                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("prd"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("pjl"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("trd"), FolderBrowserDialog1.SelectedPath)
                End Select

                Select Case galreniaDictionary.Item("versionName")
                    Case "AM", "SV"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                    Case "CC"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                    ' DC writes both script kinds for doc into the same folder, sno first, then
                    ' refno.
                    Case "DC"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                        scriptRefnoTrigger(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                    ' DN is outside the first block's list, so mst is scripted here instead; DN
                    ' therefore gets mst and del but not acc or mjl.
                    Case "DN"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("mst"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                    Case "MC"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                    Case "OP"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                    Case "RT"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                    Case "SR"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                    Case "TL"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                    Case "TT"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                    Case "TX"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                    Case "ZB"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                    ' For XX, del goes through scriptRefnoTrigger rather than scriptSnoTrigger,
                    ' and doc gets only the sno script, unlike the single-edition DC and DN cases.
                    Case "XX"
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("clc"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("cnt"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("doc"), FolderBrowserDialog1.SelectedPath)
                        scriptRefnoTrigger(talderexGV.talderexDatabaseName("del"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("ctv"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("opt"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("rst"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("srl"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("svc"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("tpt"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("txt"), FolderBrowserDialog1.SelectedPath)
                        scriptSnoTrigger(talderexGV.talderexDatabaseName("13616"), FolderBrowserDialog1.SelectedPath)
                End Select

                ' Same existence check as in the drop handler; web gets a sno script only when
                ' information_schema returns a row for its name.
                Dim tempStr As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & MySqlHelper.EscapeString(If(talderexGV.talderexDatabaseName("web"), "")) & "'"
                Dim tempTable As DataTable = talderexDbsTool.GetListTable(tempStr, 1, False)
                If tempTable IsNot Nothing AndAlso tempTable.Rows.Count > 0 Then
                    scriptSnoTrigger(talderexGV.talderexDatabaseName("web"), FolderBrowserDialog1.SelectedPath)
                End If


                ' Logged once after all sno and refno scripts; an earlier exception skips it and
                ' goes to talderexErrorHandler instead.
                rtbWrite("Completed!", True, True, "rtbLog")
                rtbLog.Refresh()
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

End Class
