' Copies database rows between MySQL databases in two passes and reports progress as it goes.
' CreateLocalTables empties each tracked table in the local database and refills it with source
' rows updated after a cutoff. MergeRecords then compares local and remote copies on each table's
' unique key fields. It writes new or newer local rows into the rsync database and new or newer
' remote rows into the lsync database, each tagged with a cud_status. Both passes share the
' logString field and pb1, and check syncCancel before each table. Text goes to rtbLog or actlog
' through rtbWrite, which logWrite can later save to a timestamped folder.
Option Strict Off
Option Explicit On

Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Runtime.InteropServices
Imports renriZa

Partial Public Class dbSyncTool
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Picks the target box by case-insensitive name, either "rtbLog" or "actlog". Any other name
    ''' leaves rtb Nothing, so AppendText throws and the handler gets the exception. For example,
    ''' rtbWrite("abc") appends the current time, " - abc" and a line break. rtbWrite("abc", False,
    ''' False, "actlog") appends " abc" with no break, which is how the sync loops build a running
    ''' list of table names.
    ''' </summary>
    Public Function rtbWrite(Optional ByVal txtLine As String = "", Optional ByVal vbcrlfOf As Boolean = True, Optional ByVal timeOf As Boolean = True, Optional ByVal rtbOf As String = "rtbLog")
        Try

            Dim rtb As RichTextBox = Nothing
            Select Case rtbOf.ToLower
                Case "rtbLog".ToLower : rtb = rtbLog
                Case "actlog".ToLower : rtb = actlog
            End Select

            Dim b As String = String.Empty
            If timeOf = True Then
                b = Now & " - " & txtLine
            Else
                b = " " & txtLine
            End If

            ' An empty txtLine writes only a line break and ignores timeOf and vbcrlfOf, so
            ' rtbWrite() gives a blank line.
            If txtLine.Length = 0 Then
                rtb.AppendText(vbCrLf)
            Else
                rtb.AppendText(b)
                If vbcrlfOf = True Then rtb.AppendText(vbCrLf)
            End If
            rtb.ScrollToCaret()

            ' Processes pending window messages so the appended text is painted before the
            ' caller's next long database step.
            Application.DoEvents()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' The folder is the lowercased "serverpath" value plus ipdatasync/synclogs/ plus a 14-digit
    ''' timestamp to the second. Calls made in the same second therefore share one folder, and a
    ''' later call gets a new one. The file is named after the box unless fileNameOf is given, and
    ''' is lowercased in both cases.
    ''' </summary>
    Public Function logWrite(ByVal rtbOf As RichTextBox, Optional ByVal fileNameOf As String = "rtbName")
        Try
            Dim logFolder As String = String.Empty
            logFolder &= talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "ipnpath", "serverpath", "", "", "").ToLower & "/"
            logFolder = logFolder & "ipdatasync/synclogs/"
            logFolder = logFolder & Now.ToString("yyyyMMddHHmmss") & "/"

            ' CreateDirectory also creates any missing parent folders on the path.
            If Directory.Exists(logFolder) = False Then
                Directory.CreateDirectory(logFolder)
            End If

            Dim file As String = String.Empty
            Select Case fileNameOf
                Case "rtbName" : file = rtbOf.Name.ToLower
                Case Else : file = fileNameOf.ToLower
            End Select

            file = logFolder & file & ".@#$"

            ' PlainText writes only the box's text, without RTF formatting.
            rtbOf.SaveFile(file, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Function

    ''' <summary>
    ''' Runs one of three information_schema queries chosen by sqlstrof: column names of one table,
    ''' all tables of a schema, or partitioned tables. An unrecognised sqlstrof leaves the command
    ''' text empty, so execution fails. On any failure the message goes to rtbLog and to the
    ''' handler, and the DataTable is returned as loaded so far, usually empty.
    ''' </summary>
    Public Function schema_table(ByVal dbsName As String, Optional sqlstrof As String = "tables", Optional tableof As String = "") As DataTable
        Dim dt As New DataTable
        Dim dbc As MySqlConnection = Nothing
        Try
            Dim cmd As MySqlCommand = New MySqlCommand
            dbc = talderexGV.talderexDbsConnection(False)
            dbc.Open()
            ' The queries still filter on TABLE_SCHEMA explicitly, so the default database is not
            ' what scopes the results.
            dbc.ChangeDatabase(dbsName)
            cmd.CommandText = ""

            Dim sqlstr As String = ""
            Select Case sqlstrof.ToLower
                Case "columns".ToLower : _
                 sqlstr = "select DISTINCT column_name from information_schema.columns where table_name = @tableof AND TABLE_SCHEMA = @dbsName"
                Case "tables".ToLower : _
                    sqlstr = "SELECT * from INFORMATION_SCHEMA.tables where TABLE_SCHEMA = @dbsName"
                Case "partition".ToLower : _
                    sqlstr = "SELECT DISTINCT TABLE_NAME FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = @dbsName AND PARTITION_NAME IS NOT NULL"
            End Select
            cmd.CommandText = sqlstr
            cmd.Parameters.AddWithValue("@tableof", tableof)
            cmd.Parameters.AddWithValue("@dbsName", dbsName)

            cmd.Connection = dbc
            cmd.CommandType = CommandType.Text

            ' CloseConnection makes closing the reader close dbc too. The later Close and both
            ' Dispose calls then act on an already closed connection.
            Dim dbr As MySqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            dt.Load(dbr)
            cmd = Nothing
            dbr.Close()
            dbc.Close()
            dbc.Dispose()

            Return dt
        Catch ex As Exception
            rtbWrite(ex.Message)
            renriZaVariables.talderexErrorHandler(ex)
            Return dt
        Finally
            If dbc IsNot Nothing Then dbc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' For each tracked table, empties the same-named table in the local database and copies in
    ''' source rows with updated_at after the cutoff. Returns False on cancel or error. Tables
    ''' already processed stay refilled, and later ones are left untouched.
    ''' </summary>
    Public Function CreateLocalTables(ByVal dbsArray As String(), ByVal update_flagOf As Date, ByVal tracktblLocalOf As DataTable) As Boolean
        Dim tbl As New DataTable
        Dim dbc As MySqlConnection = Nothing

        Try
            Dim sql As String = ""
            Dim aff As Integer = 0
            Dim tblLocal As String = ""

            Dim cmd As MySqlCommand = New MySqlCommand
            dbc = talderexGV.talderexDbsConnection(False)
            dbc.Open()
            cmd.CommandText = ""
            cmd.Connection = dbc
            cmd.CommandType = CommandType.Text

            tblLocal = talderexGV.talderexDatabaseName("local", False, "")
            Dim tblSrv As String = talderexGV.talderexDatabaseName("def", False, "")

            pb1.Maximum = tracktblLocalOf.Rows.Count
            pb1.Value = 0
            For Each row As DataRow In tracktblLocalOf.Rows
                If syncCancel() = True Then Return False

                Select Case row.Item("fldtblname").ToString.ToLower
                    ' This case has no statements, so the two hold tables fall out of the Select
                    ' and are truncated and copied like any other table.
                    Case "trd_24h_posinvoicehold_det".ToLower,
                         "trd_24h_posinvoicehold_mst".ToLower
                    ' The two sync definition tables are skipped, but pb1 is still advanced so its
                    ' Value reaches Maximum.
                    Case "def_0001_sync_tables".ToLower,
                         "def_0002_sync_defaults".ToLower : pb1.Value = pb1.Value + 1 : Continue For
                End Select
                ' Table names are joined here without backticks, unlike the statements in
                ' MergeRecords.
                sql = "truncate " & tblLocal & "." & row.Item("fldtblname") & ""
                cmd.CommandText = sql
                aff = cmd.ExecuteNonQuery()

                sql = "insert into " & tblLocal & "." & row.Item("fldtblname") & " " &
                      "select * from " & row.Item("flddbname") & "." & row.Item("fldtblname") & " " &
                      "where updated_at > '" & update_flagOf.ToString("yyyy-MM-dd HH:mm:ss") & "'"
                cmd.CommandText = sql
                aff = cmd.ExecuteNonQuery()
                ' Takes the second underscore-separated part, so "trd_24h_posinvoicehold_det" logs
                ' "24h, ". A name without an underscore throws, and the method then returns False.
                logString = row.Item("fldtblname").ToString.Split("_")(1) & ", "
                rtbWrite(logString, False, False, "actlog")
                pb1.Value = pb1.Value + 1
            Next
            cmd = Nothing
            dbc.Close()
            dbc.Dispose()

            Return True
        Catch ex As Exception
            rtbWrite(ex.Message)

            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If dbc IsNot Nothing Then dbc.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' For each table except the two definition tables and the two hold tables, fills two change
    ''' tables. In rsync it writes local rows missing from remote or newer than their remote match.
    ''' In lsync it does the reverse, remote rows against local. Skipped tables do not advance pb1,
    ''' so its Value can end below Maximum.
    ''' </summary>
    Public Function MergeRecords(ByVal update_flagOf As Date, ByVal trackTblOf As DataTable) As Boolean
        Dim dbc As MySqlConnection = Nothing
        Try
            Dim sql As String = ""
            Dim aff As Integer = 0

            Dim cmd As MySqlCommand = New MySqlCommand
            dbc = talderexGV.talderexDbsConnection(False)
            dbc.Open()
            cmd.CommandText = ""
            cmd.Connection = dbc
            cmd.CommandType = CommandType.Text

            Dim tblLocal As String = ""
            Dim tblRsync As String = ""
            Dim tblLsync As String = ""
            Dim tblRemote As String = ""

            pb1.Value = 0
            pb1.Maximum = 100

            tblLocal = talderexGV.talderexDatabaseName("local", False, "")
            tblRemote = talderexGV.talderexDatabaseName("remote", False, "")
            Dim tblSrv As String = talderexGV.talderexDatabaseName("def", False, "")

            pb1.Maximum = trackTblOf.Rows.Count
            pb1.Value = 0

            For Each row As DataRow In trackTblOf.Rows
                If syncCancel() = True Then Return False

                Select Case row.Item("fldtblname").ToString.ToLower
                    Case "def_0001_sync_tables".ToLower,
                         "def_0002_sync_defaults".ToLower
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower
                    Case Else
                        logString = row.Item("fldtblname").ToString.Split("_")(1) & ", "
                        rtbWrite(logString, False, False, "actlog")

                        Dim sxfldnames_of As String = String.Empty
                        Dim scfldnames_of As String = String.Empty

                        ' Column names are read from the source database named in the tracking
                        ' row, not from the local or remote copies.
                        Dim dtsyncSchemaOf As DataTable = schema_table(row.Item("flddbname"), "columns", row.Item("fldtblname"))
                        For Each srow As DataRow In dtsyncSchemaOf.Rows
                            ' Collecting stops at cud_status. For columns id, name, cud_status, x,
                            ' the lists become "id,name" and "t1.id,t1.name", so x is left out of
                            ' both inserts.
                            If srow(0).ToLower = "cud_status".ToLower Then Exit For
                            sxfldnames_of = sxfldnames_of & srow(0).ToLower & ","
                            scfldnames_of = scfldnames_of & "t1." & srow(0).ToLower & ","
                        Next
                        sxfldnames_of = sxfldnames_of.TrimEnd(",")
                        scfldnames_of = scfldnames_of.TrimEnd(",")

                        Dim fld() As String

                        Dim talderexListOf As List(Of talderexRAFiles)
                        Dim joincond As String = String.Empty
                        Dim null_where_cond As String = String.Empty

                        ' Each entry's fldValue is comma-separated: part 0 is a field name, and
                        ' part 3 is "true" when that field is part of the key. For example,
                        ' "code,a,b,True" adds "t1.code = t2.code AND " and "t2.code IS NULL AND
                        ' ". An entry with fewer than four parts throws.
                        talderexListOf = CType(talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", row.Item("fldtblname").ToString.Split("_")(1), row.Item("fldtblname"), "", "", ""), List(Of talderexRAFiles))

                        For i As Integer = 0 To talderexListOf.Count - 1
                            fld = talderexListOf.Item(i).fldValue.Split(",")
                            If fld(3).ToLower = "True".ToLower Then 'check if fld is unique
                                joincond = joincond & "t1." & fld(0) & " = t2." & fld(0) & " AND "
                                null_where_cond = null_where_cond & "t2." & fld(0) & " IS NULL AND "
                            End If
                        Next

                        ' Removing five characters strips the trailing " AND ". With no key field,
                        ' both strings stay empty, and the SQL ends in "ON  WHERE ", which MySQL
                        ' rejects, so the method returns False.
                        If joincond <> String.Empty Then joincond = joincond.Remove(joincond.Length - 5, 5)
                        If null_where_cond <> String.Empty Then null_where_cond = null_where_cond.Remove(null_where_cond.Length - 5, 5)

                        tblRsync = talderexGV.talderexDatabaseName("rsync", False, "")
                        sql = "truncate `" & tblRsync & "`.`" & row.Item("fldtblname") & "`"
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()

                        ' This anti-join keeps local rows with no remote row matching on every key
                        ' field, and tags them 'INSERT'.
                        sql = "INSERT INTO `" & tblRsync & "`.`" & row.Item("fldtblname") & "` (" & sxfldnames_of & ", cud_status) " &
                              "SELECT " & scfldnames_of & ", 'INSERT' FROM `" & tblLocal & "`.`" & row.Item("fldtblname") & "` t1 " &
                              "LEFT OUTER JOIN `" & tblRemote & "`.`" & row.Item("fldtblname") & "` t2 ON " & joincond & " " &
                              "WHERE " & null_where_cond
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()

                        ' Unmatched rows have a NULL t2.updated_at, so this comparison is not true
                        ' for them. 'UPDATE' therefore covers only matched rows where the local
                        ' copy is newer, with no overlap with the 'INSERT' rows.
                        sql = "INSERT INTO `" & tblRsync & "`.`" & row.Item("fldtblname") & "` (" & sxfldnames_of & ", cud_status) " &
                              "SELECT " & scfldnames_of & ", 'UPDATE' FROM `" & tblLocal & "`.`" & row.Item("fldtblname") & "` t1 " &
                              "LEFT OUTER JOIN `" & tblRemote & "`.`" & row.Item("fldtblname") & "` t2 ON " & joincond & " " &
                              "WHERE t1.updated_at > t2.updated_at"
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()

                        tblLsync = talderexGV.talderexDatabaseName("lsync", False, "")
                        ' lsync is rebuilt the same way with the roles swapped, so remote rows are
                        ' compared against local.
                        sql = "truncate `" & tblLsync & "`.`" & row.Item("fldtblname") & "`"
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()


                        sql = "INSERT INTO `" & tblLsync & "`.`" & row.Item("fldtblname") & "` (" & sxfldnames_of & ", cud_status) " &
                              "SELECT " & scfldnames_of & ", 'INSERT' FROM `" & tblRemote & "`.`" & row.Item("fldtblname") & "` t1 " &
                              "LEFT OUTER JOIN `" & tblLocal & "`.`" & row.Item("fldtblname") & "` t2 ON " & joincond & " " &
                              "WHERE " & null_where_cond
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()

                        sql = "INSERT INTO `" & tblLsync & "`.`" & row.Item("fldtblname") & "` (" & sxfldnames_of & ", cud_status) " &
                              "SELECT " & scfldnames_of & ", 'UPDATE' FROM `" & tblRemote & "`.`" & row.Item("fldtblname") & "` t1 " &
                              "LEFT OUTER JOIN `" & tblLocal & "`.`" & row.Item("fldtblname") & "` t2 ON " & joincond & " " &
                              "WHERE t1.updated_at > t2.updated_at"
                        cmd.CommandText = sql
                        aff = cmd.ExecuteNonQuery()

                        pb1.Value = pb1.Value + 1
                End Select
            Next
            cmd = Nothing
            dbc.Close()
            dbc.Dispose()

            Return True
        Catch ex As Exception
            rtbWrite(ex.Message)
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
            If dbc IsNot Nothing Then dbc.Dispose()
        End Try
    End Function
End Class
