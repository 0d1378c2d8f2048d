' Two link handlers each ask for a folder and then run one routine per database against that
' folder path. The version link calls scriptTransactionTrigger and the remove-partition link calls
' scriptRemovePartition. Both pick their databases the same way from the "versionName" entry of
' galreniaDictionary: the "def" database, then two overlapping groups, then version-specific
' databases, and last the "web" database if its schema exists on the server. Each stores the
' clicked link's name prefix in linkClickedStr for tcSet before doing any work, and ends by
' writing "Completed!" to the log.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Deprecated Subn"

    ''' <summary>
    ''' Nothing runs unless the folder dialog returns OK. Cancelling leaves linkClickedStr, tcSet
    ''' and the log untouched. The same SelectedPath is passed to every scriptTransactionTrigger
    ''' call in this click.
    ''' </summary>
    Private Sub lnklblVersion_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblVersion_Font_7.LinkClicked
        ' One Try wraps the whole sequence. An exception from any database call skips all later
        ' calls and the "Completed!" message. Databases handled before the failure are not
        ' revisited by this handler.
        Try
            'Command Prompt Ver 5.5 Required.
            If Me.FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'LINK 8 ARE CATEGORIES OF SCRIPT BEHAVIOUR!!!
                Me.linkClickedStr = (CType(sender, LinkLabel).Name).Split("_"c)(0)
                ' The prefix is the sender's name up to the first underscore. For example,
                ' "lnklblVersion_Font_7" splits into "lnklblVersion", "Font" and "7", and element
                ' 0 gives "lnklblVersion". tcSet receives it before any database call.
                Me.tcSet(Me.linkClickedStr)

                '(X) APPLY TO ALL GALRENIA VERSION.
                'APPLY DATA DEFINITION.
                scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("def"), Me.FolderBrowserDialog1.SelectedPath)

                'APPLY WITH ACCFIN.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    ' Sixteen version codes get the acc, mjl and mst databases. CC, DC and DN are
                    ' absent here, so they reach only "def" and their own case below. A version
                    ' code matching no list at all gets just "def", plus "web" if that schema
                    ' exists.
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"

                        ' Within this case the calls always run in the order acc, mjl, mst.
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("acc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("mjl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("mst"), Me.FolderBrowserDialog1.SelectedPath)
                End Select

                ' A second, independent Select reads the same dictionary entry, so one version can
                ' match both lists.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    ' This list is the previous one without MC, ST, TL and TS. For example, "TL"
                    ' gets acc, mjl and mst here but not prd, pjl or trd, and later gets "cnt".
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"

                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("prd"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("pjl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("trd"), Me.FolderBrowserDialog1.SelectedPath)
                End Select

                '(Y)
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")

                    ' Only one case of this Select runs. "AM" and "SV" share "svc". MF, PT, ST, TR
                    ' and TS have no case here and get no extra database from this block.
                    Case "AM", "SV"

                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("svc"), Me.FolderBrowserDialog1.SelectedPath)

                    ' CC, DC and DN reach only this block and "def", since neither list above
                    ' includes them.
                    Case "CC"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("clc"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "DC"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("doc"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "DN"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("del"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "MC"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("ctv"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "OP"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("opt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "RT"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("rst"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "SR"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("srl"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TL"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("cnt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TT"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("tpt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TX"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("txt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "ZB"
                        ' "13616" is a database key looked up in talderexDatabaseName, not a number.
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("13616"), Me.FolderBrowserDialog1.SelectedPath)

                    ' "XX" runs all twelve keys used by the other cases. Its order differs from
                    ' the case order above. Counting "def", the six from the two group blocks and
                    ' these twelve, "XX" reaches 19 databases, or 20 when the "web" schema exists.
                    Case "XX"
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("clc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("cnt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("ctv"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("doc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("del"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("opt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("rst"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("srl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("svc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("tpt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("txt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("13616"), Me.FolderBrowserDialog1.SelectedPath)

                End Select


                '(Z)
                '1) VENDOR PORTAL.
                Dim strSQL As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA " & _
                                       "WHERE SCHEMA_NAME = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Me.talderexGV.talderexDatabaseName("web")) & "'"
                ' The schema lookup returns a row only when a schema named by the "web" entry
                ' exists. The name is passed through MySqlHelper.EscapeString before being placed
                ' inside the quoted literal.
                Dim dtSchema As DataTable = Me.talderexDbsTool.GetListTable(strSQL)

                ' Both checks must pass before "web" is processed. A Nothing table or zero rows
                ' skips "web" silently, and the handler still reports completion.
                If Not dtSchema Is Nothing Then

                    If dtSchema.Rows.Count > 0 Then

                        scriptTransactionTrigger(Me.talderexGV.talderexDatabaseName("web"), Me.FolderBrowserDialog1.SelectedPath)

                    End If

                End If

                ' This line is reached only after the dialog returned OK and every call above
                ' finished without throwing. Refresh repaints the log box immediately, so the
                ' message appears even while the UI thread is still busy.
                Me.rtbWrite("Completed!")
                Me.rtbLog.Refresh()

            End If

        Catch ex As Exception
            ' Errors go to the shared talderexErrorHandler instead of propagating out of the
            ' event, so the form stays open and no completion message is written.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' This handler mirrors the version handler step for step: same dialog gate, same tcSet call,
    ''' same version lists and order. Only scriptRemovePartition differs. When a version code or
    ''' database key is added to one handler, the other must change too, or the two links will cover
    ''' different databases.
    ''' </summary>
    Private Sub lnklblRemovePartition_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblRemovePartition_Font_7.LinkClicked
        Try
            'Command Prompt Ver 5.5 Required.
            'Ver5.6 Connect !
            If Me.FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                'LINK 8 ARE CATEGORIES OF SCRIPT BEHAVIOUR!!!
                Me.linkClickedStr = (CType(sender, LinkLabel).Name).Split("_"c)(0)
                ' For this link the prefix passed to tcSet is "lnklblRemovePartition", taken from
                ' "lnklblRemovePartition_Font_7".
                Me.tcSet(Me.linkClickedStr)

                '(X)
                scriptRemovePartition(Me.talderexGV.talderexDatabaseName("def"), Me.FolderBrowserDialog1.SelectedPath)

                ' This uses the same sixteen-code list as the version handler, so both links
                ' process acc, mjl and mst for the same versions.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"

                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("acc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("mjl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("mst"), Me.FolderBrowserDialog1.SelectedPath)
                End Select

                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                    ' This is again the first list minus MC, ST, TL and TS, matching the version
                    ' handler's second block.
                    Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"

                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("prd"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("pjl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("trd"), Me.FolderBrowserDialog1.SelectedPath)
                End Select

                '(Y)
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")

                    ' As in the version handler, exactly one case runs, and versions without a
                    ' case get nothing from this block.
                    Case "AM", "SV"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("svc"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "CC"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("clc"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "DC"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("doc"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "DN"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("del"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "MC"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("ctv"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "OP"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("opt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "RT"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("rst"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "SR"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("srl"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TL"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("cnt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TT"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("tpt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "TX"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("txt"), Me.FolderBrowserDialog1.SelectedPath)

                    Case "ZB"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("13616"), Me.FolderBrowserDialog1.SelectedPath)

                    ' "XX" removes partitions from all twelve version-specific databases, in the
                    ' same order the version handler uses for "XX".
                    Case "XX"
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("clc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("cnt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("ctv"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("doc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("del"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("opt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("rst"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("srl"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("svc"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("tpt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("txt"), Me.FolderBrowserDialog1.SelectedPath)
                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("13616"), Me.FolderBrowserDialog1.SelectedPath)

                End Select

                '(Z)
                '1) VENDOR PORTAL.
                Dim strSQL As String = "SELECT SCHEMA_NAME FROM information_schema.SCHEMATA " & _
                                       "WHERE SCHEMA_NAME = '" & MySql.Data.MySqlClient.MySqlHelper.EscapeString(Me.talderexGV.talderexDatabaseName("web")) & "'"
                ' The same existence check as the version handler gates "web", with the name
                ' escaped before it is embedded in the query.
                Dim dtSchema As DataTable = Me.talderexDbsTool.GetListTable(strSQL)

                If Not dtSchema Is Nothing Then

                    If dtSchema.Rows.Count > 0 Then

                        scriptRemovePartition(Me.talderexGV.talderexDatabaseName("web"), Me.FolderBrowserDialog1.SelectedPath)

                    End If

                End If

                ' "Completed!" is written only when every scriptRemovePartition call returned
                ' without throwing.
                Me.rtbWrite("Completed!")
                Me.rtbLog.Refresh()

            End If

        Catch ex As Exception
            ' A failure at any database stops the remaining removals and is reported through the
            ' shared handler, with no completion message.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


#End Region


End Class
