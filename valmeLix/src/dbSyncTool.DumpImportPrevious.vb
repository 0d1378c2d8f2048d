' Finds rows that exist in the local database but not in the remote one, table by table, and
' writes one SELECT statement per such row into a per-table .sql file in an upload folder. Rows
' are matched on the key columns named in the dlistDBupdate configuration. After all tables are
' scanned, every file in that folder is uploaded, and then dump_importPreviousMissing runs with
' the same table list. Progress goes to the "actlog" box through rtbWrite and to pb1, and any
' cancel, failed upload, failed import or exception ends the run with False.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports renriZa.talderexDatabaseTools
Imports vallaDex.cPanelClass

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when generation, every upload and the follow-up import all succeed. It
    ''' stops at the first failure, so earlier steps may already have written or uploaded files.
    ''' </summary>
    Public Function dump_importPreviousData(ByVal trackTblOf As DataTable) As Boolean
        Dim dlistDBupdate As List(Of renriZa.talderexRAFiles)
        Try
            Dim trackCount As Integer = 0
            Dim mySqlgetData As String = ""
            Dim localDbName As String = talderexGV.talderexDatabaseName("local", False, "")
            Dim remoteDbName As String = talderexGV.talderexDatabaseName("remote", False, "")


            Dim getPrevdbNam As String = ""
            Dim getcurDbNam As String = ""

            getPrevdbNam = talderexGV.talderexDatabaseName("remote", False, "")

            'Upload this file to ipndatasync

            Dim locationpath As String = String.Empty
            ' The folder is built from configuration lookups: the lower-cased ipnpath serverpath,
            ' then "ipdatasync/", then the IPSYNC clientUploadFolder, then "selectprevious/". The
            ' same folder is listed again for upload, so whatever is written here is what gets
            ' sent.
            locationpath &= talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            locationpath &= "ipdatasync/"
            locationpath &= talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            locationpath &= "selectprevious/"

            logString = "Generate Select Scripts - Started"
            rtbWrite(logString, True, True, "actlog")
            For Each dr As DataRow In trackTblOf.Rows

                ' Cancellation is checked once per table, before any work on it. Files already
                ' written stay on disk.
                If syncCancel() = True Then
                    Return False
                End If
                Select Case dr.Item("fldtblname").ToString.ToLower
                    ' The sync definition tables and the two 24h invoice-hold tables never get
                    ' scripts.
                    Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower
                        Continue For
                    Case "trd_24h_posinvoicehold_det".ToLower, _
                        "trd_24h_posinvoicehold_mst".ToLower
                        Continue For
                End Select

                ' The database for the generated SELECTs comes from the table-name prefix before
                ' the first underscore, e.g. "trd" for "trd_24h_posinvoicehold_det".
                getcurDbNam = talderexGV.talderexDatabaseName(dr.Item("fldtblname").ToString.Split("_")(0), True, "")
                Dim selectColumns As String = String.Empty


                Dim xtblColm As DataTable = schema_table(dr.Item("flddbname"), "columns", dr.Item("fldtblname"))

                ' Columns are taken in schema order and stop before cud_status, so any column
                ' after it is also left out of the select list.
                For Each row As DataRow In xtblColm.Rows
                    If row.Item(0).ToLower = "cud_status".ToLower Then
                        Exit For
                    End If
                    selectColumns &= "t1." & row.Item(0).ToLower & ","
                Next
                selectColumns = selectColumns.TrimEnd(",")
                Dim prikeys As String = String.Empty
                Dim prikeysIsnull As String = String.Empty

                ' Each entry's fldValue is comma-separated: part 0 is the column name, and part 3
                ' equal to "true" (any case) marks a key column used for matching.
                dlistDBupdate = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate, "=", "List", dr.Item("fldtblname").ToString.Split("_")(1), dr.Item("fldtblname"), "", "", "")
                For i1 As Integer = 0 To dlistDBupdate.Count - 1
                    Dim fldName As String() = dlistDBupdate(i1).fldValue.Split(",")
                    If fldName(3).ToLower = "True".ToLower Then
                        prikeys &= "t1." & fldName(0) & " = t2." & fldName(0) & " AND "
                        prikeysIsnull &= "t2." & fldName(0) & " IS NULL AND "
                    End If
                Next

                ' Removing five characters drops the trailing " AND ". With keys a and b, this
                ' gives "t1.a = t2.a AND t1.b = t2.b".
                If prikeys <> String.Empty Then prikeys = prikeys.Remove(prikeys.Length - 5, 5)
                If prikeysIsnull <> String.Empty Then prikeysIsnull = prikeysIsnull.Remove(prikeysIsnull.Length - 5, 5)

                ' The key IS NULL test on the right-hand table keeps only local rows that have no
                ' remote row with the same key.
                mySqlgetData = "SELECT " & selectColumns & " FROM `" & localDbName & "`.`" & dr.Item("fldtblname") & "` t1 " & _
                       "LEFT OUTER JOIN `" & remoteDbName & "`.`" & dr.Item("fldtblname") & "` t2 ON " & prikeys & " " & "WHERE " & _
                        prikeysIsnull

                Dim _TDataTable As DataTable = talderexDbsTool.GetListTable(mySqlgetData, 1, False)
                ' A table with no missing rows gets no file and no log entry.
                If _TDataTable.Rows.Count = 0 Then Continue For
                logString = dr.Item("fldtblname").ToString.Split("_")(1) & "-" & _TDataTable.Rows.Count & ", "
                rtbWrite(logString, False, False, "actlog")

                Dim filePath As String
                filePath = My.Computer.FileSystem.CombinePath(locationpath, dr.Item("fldtblname") & ".sql")

                ' FileMode.Create replaces any file already written for this table name.
                Dim sw As New StreamWriter(File.Open(filePath, FileMode.Create))
                Using (sw)
                    pb1.Maximum = _TDataTable.Rows.Count
                    pb1.Value = 0
                    Dim sQL As String
                    For Each drd As DataRow In _TDataTable.Rows
                        sQL = String.Empty
                        For i1 As Integer = 0 To dlistDBupdate.Count - 1
                            Dim fldName As String() = dlistDBupdate(i1).fldValue.Split(",")
                            If fldName(3).ToLower = "True".ToLower Then
                                ' Each key value is escaped with MySqlHelper.EscapeString and
                                ' wrapped in single quotes, so the WHERE clause matches exact key
                                ' values.
                                sQL &= fldName(0) & " = '" & MySqlHelper.EscapeString(CStr("" & drd.Item(fldName(0)))) & "' AND "
                            End If
                        Next
                        If sQL <> String.Empty Then sQL = sQL.Remove(sQL.Length - 5, 5)
                        ' Each output line is a statement plus "#" plus the table name, e.g.
                        ' "SELECT * FROM db.tbl WHERE id = '5';#tbl".
                        mySqlgetData = "SELECT * FROM " & getcurDbNam & "." & dr.Item("fldtblname") & " WHERE " & sQL & ";" & "#"
                        mySqlgetData = mySqlgetData & dr.Item("fldtblname")

                        sw.WriteLine(mySqlgetData)
                        pb1.Value += 1
                    Next
                    sw.Close()

                End Using

            Next

            logString = " "
            rtbWrite(logString, True, False, "actlog")
            logString = "Generate Select Scripts - Completed"
            rtbWrite(logString, True, True, "actlog")



            logString = "Upload Select Scripts - Started"
            rtbWrite(logString, True, True, "actlog")

            ' Every file in the folder is uploaded, including any left from earlier runs.
            Dim files As String() = Directory.GetFiles(locationpath)

            ' The bar starts at 1 with a maximum of count+1, so it reaches the maximum after the
            ' last file.
            pb1.Maximum = files.Count + 1
            pb1.Value = 1


            Dim toFolder As String = String.Empty
            toFolder &= "selectprevious/"

            For Each singlefile As String In files
                ' The first failed upload returns False, and the remaining files and the import
                ' step are skipped.
                logString = singlefile & " -  " & toFolder : rtbWrite(logString, False, True, "actlog")
                'IPSYNC = ipndatasync true
                If cPnl.isaisuploadWebFile(singlefile, toFolder, locationpath, "IPSYNC") = False Then
                    logString = " --> Failed" : rtbWrite(logString, True, False, "actlog")
                    Return False
                End If
                logString = " --> Done" : rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next

            logString = "Upload Select Scripts - Completed"
            rtbWrite(logString, True, True, "actlog")

            logString = "Import Previous Missing - Started"
            rtbWrite(logString, True, True, "actlog")


            ' Runs only after all uploads succeed.
            If dump_importPreviousMissing(trackTblOf) = False Then
                logString = "Import Previous Missing - Failed"
                rtbWrite(logString, True, True, "actlog")
                Return False
            End If
            logString = "Import Previous Missing - Completed"
            rtbWrite(logString, True, True, "actlog")

            Return True

        Catch ex As Exception
            ' The error is logged and passed to the shared handler. Any partial files and uploads
            ' are left as they are.
            rtbWrite(ex.Message, True, True, "actlog")
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function


End Class
