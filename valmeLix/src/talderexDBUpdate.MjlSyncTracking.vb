' Generates a MySQL script of triggers that record changes to six aging tables of the given
' database in sync control tables. scriptSyncTrackingMJL reads the database's table list and keeps
' only the mjl_01 to mjl_03 debtor, creditor and employee aging tables and their discount tables.
' For each of these tables it builds column lists from the DBupdate list settings, then writes
' drop-and-create statements for delete, insert and update triggers. The script is only written to
' disk, not run, and is named after the database followed by _trigger_syncTracking.sql. Progress
' shows on the form's pb1 bar, and errors go to talderexErrorHandler.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.IO.Compression
Imports renriZa
Imports renriZa.renriZaVariables
Imports vallaDex.vallaDexVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    '*****************************************************************************

    Function scriptSyncTrackingMJL(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing) As Object
        Dim dtblArray As New DataTable
        Try

            '*****************************************************************************
            '   Script Sync Tracking
            '*****************************************************************************

            Dim selectData As String = ""
            Dim rowCount As Integer = 0
            Dim talderexFields As String = ""
            ' Name of the database that holds def_0001_sync_tables and def_0003_sync_delete, which
            ' every generated trigger writes to.
            Dim dbsCtrl As String = talderexGV.talderexDatabaseName("def", False, "")


            ' Each row describes one table; the loop below reads column 1 as the database name and
            ' column 2 as the table name.
            dtblArray = dbsUtil.schema_table(dbsName, "tables", "")

            pb2.Maximum = dtblArray.Rows.Count ' Get maximum count from datatable
            pb2.Value = 0

            'Create SQL statement/syntax

            Dim scriptFolderPath As String = scriptFolder
            ' When no folder is passed, the script goes to a Scripts subfolder of the ToolsPath
            ' setting.
            If scriptFolderPath = Nothing Then scriptFolderPath = CStr(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts")
            Dim scriptFilePath As String = My.Computer.FileSystem.CombinePath(scriptFolderPath, dbsName & "_trigger_syncTracking.sql")

            If Not Directory.Exists(scriptFolderPath) Then Directory.CreateDirectory(scriptFolderPath)
            ' Deleting and recreating the file makes each run replace the previous script rather
            ' than append to it; OpenOrCreate then opens the fresh empty file.
            If File.Exists(scriptFilePath) Then File.Delete(scriptFilePath)
            File.Create(scriptFilePath).Dispose()
            Dim st As New StreamWriter(File.Open(scriptFilePath, FileMode.OpenOrCreate))


            Using st
                With st
                    ' The trigger bodies contain semicolons, so in MySQL client syntax $$ ends
                    ' each statement until DELIMITER ; is restored at the end.
                    .WriteLine("DELIMITER $$")
                    .WriteLine("USE `" & dbsName & "`$$")
                    .WriteLine(" ")

                    '************************************************************************************************************
                    '       Sync Tracking Script
                    '************************************************************************************************************

                    pb1.Value = 0
                    pb1.Maximum = dtblArray.Rows.Count

                    For Each dr As DataRow In dtblArray.Rows
                        Dim chckList As String = dr(2).ToString.ToLower
                        ' The comparison is case-insensitive; every other table in the database is
                        ' skipped and gets no triggers.
                        If chckList = "mjl_01_debtoraging".ToLower OrElse chckList = "mjl_01_debtoragingdiscount".ToLower OrElse _
                            chckList = "mjl_02_creditoraging".ToLower OrElse chckList = "mjl_02_creditoragingdiscount".ToLower OrElse _
                            chckList = "mjl_03_employeeaging".ToLower OrElse chckList = "mjl_03_employeeagingdiscount".ToLower Then

                            Dim delFieldList As String = String.Empty
                            Dim updFieldList As String = String.Empty
                            Dim OldfldSync As String = String.Empty
                            Dim NewfldSync As String = String.Empty

                            ' The lookup keys are the second underscore-separated part of the
                            ' table name and the full name, e.g. "01" and "mjl_01_debtoraging";
                            ' only the text before the first comma of the value is kept, and it
                            ' names the OLD column written to fldid in the delete record.
                            Dim fldNoSync As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", dr(2).ToString.Split("_")(1), dr(2), "", "", "").ToString.Split(",")(0)
                            Dim talderexSyncTableLists = DirectCast(talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dr(2).ToString.Split("_")(1), dr(2), "", "", ""), List(Of talderexRAFiles))

                            For iField As Integer = 0 To talderexSyncTableLists.Count - 1
                                ' Each fldValue is comma-separated: item 0 is the column name, and
                                ' item 3, when it reads "true" in any case, puts the column into
                                ' the delete record's where text.
                                Dim talderexSyncTableField() As String = talderexSyncTableLists(iField).fldValue.Split(",")
                                ' For columns a and b this builds "a= ', OLD.a, ', b= ', OLD.b, ',
                                ' ", pieces of a CONCAT argument list that alternate quoted labels
                                ' with OLD values.
                                If talderexSyncTableField(3).ToLower = "True".ToLower Then delFieldList = delFieldList & "" & talderexSyncTableField(0) & "= ', OLD." & talderexSyncTableField(0) & ", ', "
                                ' Columns described as fldsync make up the row compared in the
                                ' update trigger.
                                If talderexSyncTableLists(iField).fldDescription = "fldsync" Then OldfldSync = OldfldSync & "OLD." & talderexSyncTableField(0) & ", " : NewfldSync = NewfldSync & "NEW." & talderexSyncTableField(0) & ", "
                            Next

                            ' Cutting the last 5 characters removes the trailing ", ', ", so the
                            ' example becomes "a= ', OLD.a, ', b= ', OLD.b". The delete trigger
                            ' wraps it as CONCAT('a= ', OLD.a, ', b= ', OLD.b), which stores text
                            ' like "a= 5, b= 7".
                            If Not delFieldList = String.Empty Then delFieldList = delFieldList.Remove(delFieldList.Length - 5, 5)
                            If Not OldfldSync = String.Empty Then OldfldSync = OldfldSync.Remove(OldfldSync.Length - 2, 2)
                            If Not NewfldSync = String.Empty Then NewfldSync = NewfldSync.Remove(NewfldSync.Length - 2, 2)

                            ' <=> is MySQL's null-safe equality applied to row constructors, so
                            ' the update trigger body runs only when at least one fldsync column
                            ' changed, including changes to or from NULL. When there are no
                            ' fldsync columns, there is no guard.
                            If Not OldfldSync = String.Empty Then updFieldList = "IF !((" & OldfldSync & ") <=> (" & NewfldSync & ")) THEN"

                            ' A table with no column for the delete record gets no delete trigger.
                            If Not dr(2).ToString.ToLower = "def_0003_sync_delete" AndAlso delFieldList <> String.Empty Then
                                .WriteLine("DROP TRIGGER IF EXISTS `" & dr(2) & "_SYNC_TRACKING_DELETE`$$")
                                .WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                                .WriteLine("`" & dr(2) & "_SYNC_TRACKING_DELETE`")
                                .WriteLine("AFTER DELETE ON `" & dr(2) & "` FOR EACH ROW")
                                .WriteLine("BEGIN")
                                ' The year and company id come from galreniaDictionary at
                                ' generation time and are written into the trigger as literals, so
                                ' the script matches the session that produced it.
                                .WriteLine("SELECT flddescription INTO @statflag FROM `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & "` " & _
                                           "WHERE fldid = '" & galreniaDictionary("databaseYear") & "' AND " & _
                                           "fldtype = '" & galreniaDictionary("companyId") & "'" & ";")
                                ' A delete is recorded only when the first comma-separated item of
                                ' that flddescription is not SYNC, and only for a row whose atno
                                ' differs from its ajno.
                                .WriteLine("IF SUBSTRING_INDEX(@statflag, ',', 1) <> 'SYNC' THEN")
                                .WriteLine("IF OLD.atno <> OLD.ajno THEN")
                                .WriteLine("INSERT INTO `" & dbsCtrl & "`.`def_0003_sync_delete` ")
                                .WriteLine("(`flddbname`, `fldtblname`, `fldid`, `fldwhere`)")
                                ' The closing parenthesis after the CONCAT text ends the VALUES
                                ' list; on a duplicate key, only update_flag and updated_at of the
                                ' existing delete record are refreshed.
                                .WriteLine("VALUES ('" & dr(1) & "', '" & dr(2) & "', OLD." & fldNoSync & ", CONCAT('" & delFieldList & ")) " & _
                                           "ON DUPLICATE KEY UPDATE `update_flag` = now(), `updated_at` = now();")
                                .WriteLine("END IF;")
                                .WriteLine("END IF;")
                                .WriteLine("END$$")
                                .WriteLine(" ")
                            End If

                            '************************************************************************************************************
                            '       Insert Tracking
                            '************************************************************************************************************

                            .WriteLine("DROP TRIGGER IF EXISTS `" & dr(2) & "_SYNC_TRACKING_INSERT`$$")
                            .WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            .WriteLine("`" & dr(2) & "_SYNC_TRACKING_INSERT`")
                            .WriteLine("AFTER INSERT ON `" & dr(2) & "` FOR EACH ROW")
                            .WriteLine("BEGIN")
                            .WriteLine("UPDATE `" & dbsCtrl & "`.`def_0001_sync_tables` ")
                            ' The atno/ajno test sits in the WHERE clause, so an inserted row with
                            ' equal values leaves the sync table row untouched.
                            .WriteLine("SET update_flag = NEW.updated_at " & _
                                       "WHERE NEW.atno <> NEW.ajno AND " & _
                                       "flddbname = '" & dr(1) & "' AND " & _
                                       "fldtblname = '" & dr(2) & "'" & ";")
                            .WriteLine("END$$")
                            .WriteLine(" ")

                            '************************************************************************************************************
                            '       Update Tracking
                            '************************************************************************************************************

                            .WriteLine("DROP TRIGGER IF EXISTS `" & dr(2) & "_SYNC_TRACKING_UPDATE`$$")
                            .WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            .WriteLine("`" & dr(2) & "_SYNC_TRACKING_UPDATE`")
                            .WriteLine("AFTER UPDATE ON `" & dr(2) & "` FOR EACH ROW")
                            .WriteLine("BEGIN")

                            If Not updFieldList = String.Empty Then .WriteLine(updFieldList)

                            .WriteLine("UPDATE `" & dbsCtrl & "`.`def_0001_sync_tables` ")
                            ' Besides the optional fldsync guard, the flag is set only when
                            ' updated_at itself changed, and it takes the new updated_at value.
                            .WriteLine("SET update_flag = NEW.updated_at WHERE NEW.atno <> NEW.ajno AND NEW.updated_at <> OLD.updated_at AND " & _
                                       "flddbname = '" & dr(1) & "' AND " & _
                                       "fldtblname = '" & dr(2) & "';")

                            If Not updFieldList = String.Empty Then .WriteLine("END IF;")

                            .WriteLine("END$$")
                            .WriteLine(" ")
                            ' Only matched tables are counted, while the maximum was set to the
                            ' number of all tables in the database.
                            pb1.Value += 1
                        End If
                    Next

                    ' Restores the default delimiter so that later statements in the same client
                    ' session end with ; again.
                    .WriteLine("DELIMITER ;")
                End With
            End Using

            st.Close()

            pb1.Value = 0
            ' Returns Nothing on success and failure alike; errors go only to talderexErrorHandler.
            Return Nothing
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

End Class
