Imports renriZa.renriZaVariables
Imports renriZa.talderexRAData
Imports System.Data.SqlClient
Imports System.IO
Imports System.Environment
Imports MySql.Data.MySqlClient
Imports renriZa.isaConnection
Imports renriZa.invTransDBPrefix
Imports MySqlBackup
Imports vallaDex.vallaDex
Imports renriZa
Imports System.Drawing.Printing
Imports renriZa.talderexRAFiles

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The upload runs in order: build export files with upload_prepareData, run every file in the
    ''' export folder, then call syncDeletedRecords. It returns False on cancel, on a failed step or
    ''' on an exception. Otherwise it returns True, including when the folder is empty.
    ''' </summary>
    Public Function upload_localRecords(update_flagOf As String, trackTblOf As DataTable) As Boolean
        Dim prepareData As Boolean
        Dim getFiles() As String
        Dim msgStr As String
        Dim dt_local As New DataTable
        Try

            'prepare upload SQL data
            logString = "Prepare Upload Data SQL"
            rtbWrite(logString, False, True, "actlog")
            ' Cancellation is checked only here, before preparation. Once the scripts start
            ' running, nothing checks it again.
            If syncCancel() = True Then
                Return False
            End If
            ' Preparation must finish before the folder is listed, because the next step runs
            ' whatever files are in the folder at that moment.
            prepareData = upload_prepareData(update_flagOf, trackTblOf)
            If prepareData = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return False
            Else
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
            End If


            msgStr = String.Empty
            ' This must build the same path as ExportFile in upload_prepareData, or the files that
            ' get run are not the ones just written.
            msgStr = msgStr & talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            msgStr = msgStr & "ipdatasync/"
            msgStr = msgStr & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            msgStr = msgStr & "dumpexportrsync/"

            ' GetFiles lists every file in the folder. A file left from an earlier run, for a
            ' table that had no rows this time, is run again along with the new ones.
            getFiles = Directory.GetFiles(msgStr)
            ' With no files, the method returns True without calling syncDeletedRecords.
            If getFiles.Length = 0 Then
                Return True
            End If

            'Insert New record to DB
            logString = "Insert Records to DB - Started"
            rtbWrite(logString, True, True, "actlog")
            Dim t As Integer = 0
            pb1.Maximum = getFiles.Length
            pb1.Value = 0
            For Each file As String In getFiles
                logString = file
                rtbWrite(logString, False, True, "actlog")
                ' Each file runs as a script split on ";". Only an exception from this call stops
                ' the loop and makes the method return False.
                t = talderexDbsTool.talderexExecuteSQLScript(file, True, ";")
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
                pb1.Value += 1
            Next
            logString = "Insert Records to DB - Completed"
            rtbWrite(logString, True, True, "actlog")


            'sync deleted records
            logString = "Update Changes ( D )(Remote)"
            rtbWrite(logString, False, True, "actlog")
            ' Deleted records are synced only after all the insert files have run, with True as
            ' the second argument.
            If syncDeletedRecords(update_flagOf, True) = False Then
                logString = " --> Failed"
                rtbWrite(logString, True, False, "actlog")
                rtbWrite(logString, True, False, "rtbLog")
                Return False
            Else
                logString = " --> Done"
                rtbWrite(logString, True, False, "actlog")
            End If

            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False
        Finally

        End Try
    End Function
    ''' <summary>
    ''' For each tracked table, this writes one .sql file of INSERT … ON DUPLICATE KEY UPDATE
    ''' statements, built from every row of that table in the "local" schema. It returns False on
    ''' cancel or on a logged exception, and True otherwise.
    ''' </summary>
    Public Function upload_prepareData(update_flagOf As String, trackTblOf As DataTable) As Boolean
        Dim dt_source_local As New DataTable
        Dim firstFile, ExportFile, dynSql As String
        Dim dynwhere, datafields As String
        Dim getFiles As String
        dynwhere = ""
        getFiles = ""
        firstFile = ""
        ExportFile = String.Empty
        Try
            ExportFile = ExportFile & talderexGV.talderexListObject(mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            ExportFile = ExportFile & "ipdatasync/"
            ExportFile = ExportFile & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "IPSYNC", "clientUploadFolder", "", "") & "/"
            ExportFile = ExportFile & "dumpexportrsync/"

            'Prepare File for Export
            logString = "Prepare Files to Export"
            rtbWrite(logString, False, True, "actlog")

            ' Cancellation is checked once per table, before its rows are read.
            For Each row_Item As DataRow In trackTblOf.Rows
                If syncCancel() = True Then
                    Return False
                End If
                Select Case row_Item.Item("fldtblname").ToString.ToLower
                    ' These four tables are skipped, and no export file is written for them.
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                        Continue For
                    Case "def_0001_sync_tables".ToLower, _
                        "def_0002_sync_defaults".ToLower
                        Continue For
                End Select

                'create result to dt
                firstFile = talderexGV.talderexDatabaseName("local", False, "")
                getFiles = talderexGV.talderexDatabaseName(row_Item.Item("fldtblname").Split("_")(0), True, "")
                ' There is no cutoff in this query. It reads the whole local table, which
                ' CreateLocalTables fills with only the rows changed after update_flagOf.
                dynSql = "select * from " & firstFile & "." & row_Item.Item("fldtblname") & ""
                dt_source_local = talderexDbsTool.GetListTable(dynSql, 1, False)
                If dt_source_local Is Nothing OrElse dt_source_local.Rows.Count = 0 Then
                    Continue For
                End If
                datafields = String.Empty
                dynSql = ""
                firstFile = ""
                pb1.Maximum = dt_source_local.Rows.Count
                pb1.Value = 0
                ' The log shows the second "_" segment and the row count. A name with no
                ' underscore throws here, and the method returns False.
                logString = row_Item.Item("fldtblname").ToString.Split("_")(1) & "-" & dt_source_local.Rows.Count & ", "
                rtbWrite(logString, False, False, "actlog")

                'create sql file
                Dim sqlFilePath As String = My.Computer.FileSystem.CombinePath(ExportFile, row_Item.Item("fldtblname") & ".sql")
                ' FileMode.Create empties any earlier file for this table before writing.
                Dim sqlWriter As New IO.StreamWriter(File.Open(sqlFilePath, FileMode.Create))
                Using sqlWriter
                    For Each row As DataRow In dt_source_local.Rows
                        datafields = String.Empty
                        dynwhere = ""
                        firstFile = "insert into `" & getFiles & "`.`" & row_Item.Item("fldtblname") & "` ("
                        ' Only three columns are left out here. Unlike the import file, cud_status
                        ' is kept in both the column list and the value list.
                        For Each col As DataColumn In dt_source_local.Columns
                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, _
                                    "mautono".ToLower, _
                                    "dautono".ToLower
                                    Continue For
                            End Select
                            firstFile = firstFile & col.ColumnName & ","
                        Next
                        firstFile = firstFile.TrimEnd(",") & ") values ("

                        ' Key columns come from dlistDBupdate. When field 3 of fldValue is "true"
                        ' (any case), field 0 is a key column. An entry with fewer than four
                        ' fields throws.
                        Dim pk_list As List(Of talderexRAFiles) = talderexGV.talderexListObject(dlistDBupdate, "=", "List", row_Item.Item("fldtblname").ToString.Split("_")(1), row_Item.Item("fldtblname"), "", "", "")
                        Dim datalist() As String = {}
                        Dim datavalue() As String
                        Dim flagNEW As String

                        flagNEW = ""
                        For i As Integer = 0 To pk_list.Count - 1
                            datavalue = pk_list(i).fldValue.Split(",")
                            If datavalue(3).ToLower = "True".ToLower Then
                                ReDim Preserve datalist(UBound(datalist) + 1)
                                datalist(UBound(datalist)) = datavalue(0)
                                flagNEW = flagNEW & datavalue(0) & " = '" & row(datavalue(0)) & "' AND "
                            End If
                        Next
                        If Not flagNEW = String.Empty Then
                            flagNEW = flagNEW.Remove(flagNEW.Length - 5, 5)
                        End If

                        'To avoid Default Value
                        ReDim Preserve datalist(UBound(datalist) + 1)
                        datalist(UBound(datalist)) = "mautono".ToLower
                        ReDim Preserve datalist(UBound(datalist) + 1)
                        datalist(UBound(datalist)) = "dautono".ToLower
                        ReDim Preserve datalist(UBound(datalist) + 1)
                        datalist(UBound(datalist)) = "ListSno".ToLower
                        Dim fldCurrentExist As Boolean = False
                        ' This loop skips the same three names as the column list, so each value
                        ' lines up with its column.
                        For Each col As DataColumn In dt_source_local.Columns
                            datafields = ""
                            fldCurrentExist = False
                            For getCurrcol As Integer = 0 To datalist.Count - 1
                                If col.ColumnName.ToLower = datalist(getCurrcol).ToLower Then
                                    fldCurrentExist = True
                                    Exit For
                                End If
                            Next
                            Select Case col.ColumnName.ToLower
                                Case "ListSno".ToLower, _
                                    "mautono".ToLower, _
                                    "dautono".ToLower
                                    Continue For
                            End Select
                            ' Values are formatted by type: DateTime and TimeSpan through
                            ' scriptDateTimeValue, strings escaped with a backslash before \ , ' "
                            ' : and quoted. Every other type is quoted as its text. A DBNull
                            ' string becomes '' and any other DBNull becomes '0', both written
                            ' back into the row.
                            Select Case col.DataType.Name.ToLower
                                Case "datetime".ToLower
                                    datafields = scriptDateTimeValue(row.Item(col.ColumnName))
                                Case "timespan".ToLower
                                    datafields = scriptDateTimeValue(row.Item(col.ColumnName))
                                Case "String".ToLower
                                    'data cleaning
                                    If row.Item(col.ColumnName) Is DBNull.Value Then
                                        row.Item(col.ColumnName) = ""
                                    End If
                                    Dim dataStr As String = row.Item(col.ColumnName).Replace("\", "\\").Replace(",", "\,").Replace("'", "\'").Replace(Chr(34), "\" & Chr(34)).Replace(":", "\:")
                                    datafields = "'" & dataStr & "'"
                                Case Else
                                    If row.Item(col.ColumnName) Is DBNull.Value Then
                                        row.Item(col.ColumnName) = 0
                                    End If
                                    datafields = "'" & row.Item(col.ColumnName) & "'"
                            End Select

                            ' Only non-key columns go into the update clause. For example, with
                            ' key id and a row id=5, name=x, qty=2, the line is: insert into
                            ' `db`.`t` (id,name,qty) values ('5','x','2') ON DUPLICATE KEY UPDATE
                            ' name = 'x', qty = '2';
                            If fldCurrentExist = False Then
                                dynwhere = dynwhere & col.ColumnName & " = " & datafields & ", "
                            End If
                            firstFile = firstFile & datafields & ","
                        Next
                        ' Trimming both characters removes the trailing ", " left after the last
                        ' pair.
                        dynwhere = dynwhere.TrimEnd(","c, " "c)
                        firstFile = firstFile.TrimEnd(",") & ") ON DUPLICATE KEY UPDATE " & dynwhere & ";"
                        sqlWriter.WriteLine(firstFile)
                        pb1.Value += 1
                    Next
                    sqlWriter.Close()
                End Using

            Next
            ' This ends the "Prepare Files to Export" log line, after all tables are written.
            logString = " --> Done"
            rtbWrite(logString, True, False, "actlog")
            Return True
        Catch ex As Exception
            rtbWrite(ex.Message, True, True, "actlog")
            talderexErrorHandler(ex)
            Return False
        Finally

        End Try
    End Function
End Class
