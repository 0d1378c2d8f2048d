' Generates MySQL cleanup scripts for one schema by reading INFORMATION_SCHEMA through
' talderexDbsTool.GetListTable and writing .sql files into a scripts folder; none of these methods
' run the scripts themselves. scriptRemoveAI writes per-table scripts that take auto-increment and
' the primary key off mautono/dautono, plus per-table scripts that add unique and full-text
' indexes. scriptRemovePartition and scriptDropTriggers each write a single schema-wide script.
' Every method resolves the folder the same way, drives the shared pb1 progress bar from 0 up to
' the row count, and resets it to 0 at the end. Exceptions go to talderexErrorHandler and the
' method returns Nothing.
Imports System.IO
Imports System.Data
Imports renriZa
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits Form

#Region "script to remove auto increment"

    ''' <summary>
    ''' Writes one _remove_AI.sql per table whose primary key is on mautono or dautono, and one
    ''' _unique_Index.sql per table that has either column. It always returns Nothing, and errors
    ''' are passed to talderexErrorHandler.
    ''' </summary>
    Public Function scriptRemoveAI(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)

        Try

            Dim scriptDir As String = scriptFolder
            ' In VB a String compared with Nothing by = is also equal when empty, so both a
            ' missing and an empty scriptFolder fall back to the ToolsPath entry plus "\Scripts".
            If scriptDir = Nothing Then scriptDir = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"

            If (Not System.IO.Directory.Exists(scriptDir)) Then System.IO.Directory.CreateDirectory(scriptDir)

            ' The escaped name is used only inside quoted SQL literals in the metadata queries;
            ' the scripts' USE lines write dbsName as passed, inside backquotes. A Nothing dbsName
            ' becomes an empty schema filter, so every query returns no rows.
            Dim sqlDbsName As String = MySqlHelper.EscapeString(If(dbsName, String.Empty))

            ' STATISTICS holds one row per column per index, so this yields each table whose
            ' PRIMARY key includes mautono or dautono. A composite key holding both columns gives
            ' two rows for the same table.
            Dim dtfrom As DataTable = talderexDbsTool.GetListTable("SELECT COLUMN_NAME, TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & _
                                                              sqlDbsName & "' AND INDEX_NAME = 'PRIMARY' AND COLUMN_NAME IN ('mautono', 'dautono')", 1, False)
            ' Rows for unique indexes on the listed columns; the second loop looks tables up here
            ' to append a second column to the new unique index.
            Dim dtNon As DataTable = talderexDbsTool.GetListTable("SELECT COLUMN_NAME, TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & _
                                                             sqlDbsName & "' AND NON_UNIQUE = 0 AND COLUMN_NAME IN ('ajdate', 'cdate', 'dat', 'ddate', 'dmdate', 'mchequedate', 'mdate')", 1, False)

            If (dtfrom IsNot Nothing AndAlso dtfrom.Rows.Count > 0) Then

                pb1.Value = 0
                pb1.Maximum = dtfrom.Rows.Count

                For Each dr As DataRow In dtfrom.Rows
                    pb1.Value += 1
                    Dim scriptPath As String = My.Computer.FileSystem.CombinePath(scriptDir, dr("TABLE_NAME") & "_remove_AI.sql")
                    If (System.IO.File.Exists(scriptPath)) Then System.IO.File.Delete(scriptPath)
                    ' Creating and disposing at once releases the handle, so File.Open on the next
                    ' line can open the now-empty file without a sharing conflict.
                    System.IO.File.Create(scriptPath).Dispose()

                    Dim scriptWriter As New IO.StreamWriter(IO.File.Open(scriptPath, System.IO.FileMode.OpenOrCreate))
                    Dim dataColumn As List(Of talderexRAFiles) = Nothing
                    Dim textColumn As String = String.Empty
                    Using scriptWriter
                        ' With DELIMITER $$ every statement in the script ends in $$ instead of a
                        ' semicolon, so it has to be run by a client that understands the
                        ' DELIMITER command, such as the mysql command-line tool.
                        scriptWriter.WriteLine("DELIMITER $$")
                        scriptWriter.WriteLine("USE `" & dbsName & "`$$")
                        scriptWriter.WriteLine(" ")

                        ' For these ten tables the `ind_name` index is dropped before the key
                        ' change; the second loop may later re-create `ind_name` in the
                        ' _unique_Index script.
                        If (dr("TABLE_NAME") = "mst_01_customer" OrElse dr("TABLE_NAME") = "mst_02_supplier" OrElse _
                            dr("TABLE_NAME") = "mst_03_employees" OrElse dr("TABLE_NAME") = "mst_04_accounts" OrElse _
                            dr("TABLE_NAME") = "mst_06_group" OrElse dr("TABLE_NAME") = "mst_10_location" OrElse _
                            dr("TABLE_NAME") = "prd_05_product" OrElse dr("TABLE_NAME") = "prd_07_productgroup" OrElse _
                            dr("TABLE_NAME") = "prd_08_stores" OrElse dr("TABLE_NAME") = "prd_09_productbrand") Then

                            ' The lookup key is the table name's second underscore segment, so
                            ' mst_01_customer gives "01" and prd_05_product gives "05".
                            textColumn = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", dr("TABLE_NAME").ToString.Split("_")(1), "", "TableMaster", "", "")
                            dataColumn = talderexGV.talderexListObject(dlistDBupdate, "=", "List", dr("TABLE_NAME").ToString.Split("_")(1), textColumn, "", "", "")

                            scriptWriter.WriteLine("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                            "DROP INDEX `ind_name`$$")

                        End If

                        ' Redefining the column without AUTO_INCREMENT removes that attribute.
                        ' This has to come before DROP PRIMARY KEY, because MySQL refuses to leave
                        ' an auto-increment column without a key.
                        scriptWriter.WriteLine("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                        "CHANGE COLUMN `" & dr("COLUMN_NAME") & "` `" & dr("COLUMN_NAME") & "` INT(11) UNSIGNED NOT NULL DEFAULT 0$$")
                        scriptWriter.WriteLine("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                        "DROP PRIMARY KEY$$")

                        scriptWriter.WriteLine(" ")

                    End Using

                    scriptWriter.Close()
                Next
            End If

            ' This reads COLUMNS, not STATISTICS, so it covers every table that has mautono or
            ' dautono, keyed or not. A table with both columns yields two rows for the same file
            ' name, and the later row's statements are appended to the same script.
            Dim dtColumn As DataTable = talderexDbsTool.GetListTable("SELECT COLUMN_NAME, TABLE_NAME, TABLE_SCHEMA FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & sqlDbsName & "' AND COLUMN_NAME IN ('mautono', 'dautono')", 1, False)
            If (dtColumn IsNot Nothing AndAlso dtColumn.Rows.Count > 0) Then

                pb1.Value = 0
                pb1.Maximum = dtColumn.Rows.Count
                ' HashSet.Add returns True only the first time a table name is added, so firstRow
                ' tells the first row of a table apart from a repeat for its second column.
                Dim doneTables As New HashSet(Of String)

                For Each dr As DataRow In dtColumn.Rows
                    pb1.Value += 1
                    Dim firstRow As Boolean = doneTables.Add(dr("TABLE_NAME").ToString)
                    Dim scriptPath As String = My.Computer.FileSystem.CombinePath(scriptDir, dr("TABLE_NAME") & "_unique_Index.sql")
                    ' Only the first row for a table resets the file; a repeat row keeps the
                    ' earlier statements and appends below them.
                    If (firstRow AndAlso System.IO.File.Exists(scriptPath)) Then System.IO.File.Delete(scriptPath)
                    If (firstRow) Then System.IO.File.Create(scriptPath).Dispose()

                    Dim scriptWriter As New IO.StreamWriter(IO.File.Open(scriptPath, System.IO.FileMode.Append))
                    Dim dataColumn As List(Of talderexRAFiles) = Nothing
                    Dim textColumn As String = String.Empty
                    Using scriptWriter
                        ' Each row writes its own DELIMITER and USE header, so a table with both
                        ' columns has the header twice in its script.
                        scriptWriter.WriteLine("DELIMITER $$")
                        scriptWriter.WriteLine("USE `" & dbsName & "`$$")
                        scriptWriter.WriteLine(" ")

                        Dim sqlTableName As String = MySqlHelper.EscapeString(dr("TABLE_NAME").ToString)

                        Dim nonUnique As String = Nothing
                        ' When the table has none of the listed unique columns, nonUnique stays
                        ' Nothing and the new unique index covers the key column alone.
                        If (dtNon.Select("TABLE_NAME = '" & dr("TABLE_NAME") & "'").FirstOrDefault IsNot Nothing) Then _
                            nonUnique = dtNon.Select("TABLE_NAME = '" & dr("TABLE_NAME") & "'").FirstOrDefault()("COLUMN_NAME")

                        ' Finds indexes named exactly mautono or dautono on the current column;
                        ' each one gets a DROP line, so the _UNIQUE index written below takes
                        ' their place.
                        Dim dtNew As DataTable = talderexDbsTool.GetListTable("SELECT INDEX_NAME FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & sqlDbsName & "' AND TABLE_NAME = '" & sqlTableName & "' AND " & _
                                                                         "INDEX_NAME IN ('dautono', 'mautono') AND " & _
                                                                         "COLUMN_NAME = '" & dr("COLUMN_NAME") & "'", 1, False)
                        If (dtNew.Rows.Count > 0) Then
                            For Each drn As DataRow In dtNew.Rows
                                scriptWriter.Write("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                            "DROP INDEX `" & drn("INDEX_NAME") & "`")
                                scriptWriter.WriteLine("$$")
                            Next
                        End If

                        ' The count comes from the live database and not from what the script
                        ' already holds. For a table with both columns and no _UNIQUE index, both
                        ' rows see 0, and the script adds both mautono_UNIQUE and dautono_UNIQUE.
                        ' If either already exists, neither is added.
                        dtNew = talderexDbsTool.GetListTable("SELECT COUNT(*) AS count FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & sqlDbsName & "' AND TABLE_NAME = '" & sqlTableName & "' AND " & _
                                                        "INDEX_NAME IN ('dautono_UNIQUE', 'mautono_UNIQUE') AND " & _
                                                        "COLUMN_NAME IN ('mautono', 'dautono')", 1, False)
                        If (dtNew.Rows(0).Item("count") = 0) Then
                            ' For example, column mautono with nonUnique mdate gives: ADD UNIQUE
                            ' INDEX `mautono_UNIQUE` (`mautono` ASC, `mdate` ASC)$$.
                            scriptWriter.Write("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                        "ADD UNIQUE INDEX `" & dr("COLUMN_NAME") & "_UNIQUE` " & _
                                        "(`" & dr("COLUMN_NAME") & "` ASC")
                            If (nonUnique IsNot Nothing) Then _
                                scriptWriter.Write(", `" & nonUnique & "` ASC")

                            scriptWriter.WriteLine(")$$")

                        End If


                        If (dr("TABLE_NAME") = "mst_01_customer" OrElse dr("TABLE_NAME") = "mst_02_supplier" OrElse _
                            dr("TABLE_NAME") = "mst_03_employees" OrElse dr("TABLE_NAME") = "mst_04_accounts" OrElse _
                            dr("TABLE_NAME") = "mst_06_group" OrElse dr("TABLE_NAME") = "mst_10_location" OrElse _
                            dr("TABLE_NAME") = "prd_05_product" OrElse dr("TABLE_NAME") = "prd_07_productgroup" OrElse _
                            dr("TABLE_NAME") = "prd_08_stores" OrElse dr("TABLE_NAME") = "prd_09_productbrand") Then

                            ' dataColumn is the list that the fldname lookups in the full-text
                            ' query and statement read from.
                            textColumn = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", dr("TABLE_NAME").ToString.Split("_")(1), "", "TableMaster", "", "")
                            dataColumn = talderexGV.talderexListObject(dlistDBupdate, "=", "List", dr("TABLE_NAME").ToString.Split("_")(1), textColumn, "", "", "")

                            ' Only the first name in the comma-separated fldname value gets a
                            ' full-text index, and only if no FULLTEXT index on it exists yet, not
                            ' counting an `ind_name` that the _remove_AI script drops.
                            Dim dropsName As Boolean = dtfrom IsNot Nothing AndAlso dtfrom.Select("TABLE_NAME = '" & dr("TABLE_NAME") & "'").Length > 0
                            ' For example, a fldname value of "name,code" makes the query check
                            ' for an existing FULLTEXT index on the column name alone.
                            Dim dtFullText As DataTable = talderexDbsTool.GetListTable("SELECT COUNT(*) AS count FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & sqlDbsName & "' AND TABLE_NAME = '" & sqlTableName & "' AND " & _
                                                                                  "INDEX_TYPE = 'FULLTEXT' AND " & If(dropsName, "INDEX_NAME <> 'ind_name' AND ", "") & _
                                                                                  "COLUMN_NAME = '" & talderexGV.talderexListObject(dataColumn, "=", "Value", dr("TABLE_NAME").ToString.Split("_")(1), "", "", "", "fldname").ToString.Split(",")(0) & "'", 1, False)
                            ' The firstRow guard keeps a table with both mautono and dautono from
                            ' getting two `ind_name` statements in one script.
                            If (firstRow AndAlso dtFullText.Rows(0).Item("count") = 0) Then
                                scriptWriter.WriteLine("ALTER TABLE `" & dr("TABLE_SCHEMA") & "`.`" & dr("TABLE_NAME") & "` " & _
                                                "ADD FULLTEXT INDEX `ind_name` " & _
                                                "(`" & talderexGV.talderexListObject(dataColumn, "=", "Value", dr("TABLE_NAME").ToString.Split("_")(1), "", "", "", "fldname").ToString.Split(",")(0) & "` ASC)$$")
                            End If

                        End If

                        scriptWriter.WriteLine(" ")

                    End Using

                    scriptWriter.Close()
                Next
            End If

            ' All three methods leave pb1 at 0 when they finish normally; on an exception it keeps
            ' its last value.
            pb1.Value = 0

            Return Nothing

        Catch ex As Exception
            ' Files written before the failure stay on disk, and the method still returns Nothing.
            talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try

    End Function

#End Region

#Region "script to remove Partition"

    ''' <summary>
    ''' Writes &lt;dbsName&gt;_partition_remove.sql, containing a USE line and then one REMOVE
    ''' PARTITIONING statement for each partitioned table in the schema.
    ''' </summary>
    Public Function scriptRemovePartition(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)

        Try
            Dim scriptDir As String = scriptFolder
            If scriptDir = Nothing Then scriptDir = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"

            Dim scriptPath As String = My.Computer.FileSystem.CombinePath(scriptDir, dbsName & "_partition_remove.sql")
            If (Not System.IO.Directory.Exists(scriptDir)) Then System.IO.Directory.CreateDirectory(scriptDir)
            ' The file is reset before the query runs, so a schema without partitioned tables
            ' leaves an empty file behind when the method returns early.
            If (System.IO.File.Exists(scriptPath)) Then System.IO.File.Delete(scriptPath)
            System.IO.File.Create(scriptPath).Dispose()

            ' PARTITIONS has one row per partition, and unpartitioned tables appear with a NULL
            ' PARTITION_NAME. The filter keeps partitioned tables only, and DISTINCT turns their
            ' many rows into one statement per table.
            Dim dtfrom As DataTable = talderexDbsTool.GetListTable("SELECT DISTINCT CONCAT('ALTER TABLE `', TABLE_SCHEMA, '`.`', TABLE_NAME, '` REMOVE PARTITIONING;') as removeStr " & _
                                                              "FROM INFORMATION_SCHEMA.PARTITIONS WHERE PARTITION_NAME IS NOT NULL AND TABLE_SCHEMA = '" & MySqlHelper.EscapeString(If(dbsName, String.Empty)) & "'", 1, False)
            If (dtfrom.Rows.Count = 0) Then Return Nothing

            ' Unlike the scriptRemoveAI scripts, this one uses plain semicolon terminators and no
            ' DELIMITER line.
            Dim scriptWriter As New IO.StreamWriter(IO.File.Open(scriptPath, System.IO.FileMode.OpenOrCreate))
            Using scriptWriter
                scriptWriter.WriteLine("USE `" & dbsName & "`;")

                pb1.Value = 0
                pb1.Maximum = dtfrom.Rows.Count

                For Each dr As DataRow In dtfrom.Rows
                    pb1.Value += 1
                    ' Each row is already a complete statement built by CONCAT on the server, so
                    ' it is written out unchanged.
                    scriptWriter.WriteLine(dr("removeStr"))
                Next
                scriptWriter.WriteLine(" ")
            End Using
            scriptWriter.Close()

            pb1.Value = 0

            Return Nothing

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        End Try

    End Function

#End Region

#Region "script to drop all triggers"

    ''' <summary>
    ''' Writes &lt;dbsName&gt;_trigger_drop.sql, containing a USE line and then one DROP TRIGGER IF
    ''' EXISTS statement for each trigger in the schema.
    ''' </summary>
    Public Function scriptDropTriggers(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)

        Try
            Dim scriptDir As String = scriptFolder
            If scriptDir = Nothing Then scriptDir = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"

            Dim scriptPath As String = My.Computer.FileSystem.CombinePath(scriptDir, dbsName & "_trigger_drop.sql")
            If (Not System.IO.Directory.Exists(scriptDir)) Then System.IO.Directory.CreateDirectory(scriptDir)
            ' As with the partition script, the file is emptied first, so a schema without
            ' triggers leaves an empty file.
            If (System.IO.File.Exists(scriptPath)) Then System.IO.File.Delete(scriptPath)
            System.IO.File.Create(scriptPath).Dispose()

            ' Trigger names come out unqualified, so the statements act on dbsName only because
            ' the script's USE line runs first. IF EXISTS lets the script run again without errors
            ' once the triggers are gone.
            Dim dtfrom As DataTable = talderexDbsTool.GetListTable("SELECT CONCAT('DROP TRIGGER  IF EXISTS ', TRIGGER_NAME, ';') as dropStr " & _
                                                              "FROM  INFORMATION_SCHEMA.TRIGGERS WHERE TRIGGER_SCHEMA = '" & MySqlHelper.EscapeString(If(dbsName, String.Empty)) & "'", 1, False)
            If (dtfrom.Rows.Count = 0) Then Return Nothing

            Dim scriptWriter As New IO.StreamWriter(IO.File.Open(scriptPath, System.IO.FileMode.OpenOrCreate))
            Using scriptWriter
                ' The USE line is the only thing that ties the unqualified DROP TRIGGER lines to
                ' this schema, so it must stay first in the file.
                scriptWriter.WriteLine("USE `" & dbsName & "`;")

                pb1.Value = 0
                pb1.Maximum = dtfrom.Rows.Count

                For Each dr As DataRow In dtfrom.Rows
                    pb1.Value += 1
                    ' One statement per trigger row; the blank line written after the loop only
                    ' separates output.
                    scriptWriter.WriteLine(dr("dropStr"))
                Next
                scriptWriter.WriteLine(" ")
            End Using
            scriptWriter.Close()

            pb1.Value = 0

            Return Nothing

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        End Try

    End Function

#End Region

End Class
