' Writes progress messages to the form's log box, saves that box to a timestamped folder, and
' prepares a database for sync tracking. CreateUpdateFlag adds update_flag and updated_at
' timestamp columns to each table in the schema listing. scriptSyncTrackingTrigger writes a MySQL
' script whose triggers read updated_at, so the columns must exist before the script is run. The
' triggers record inserts and changes in def_0001_sync_tables, and deletions in
' def_0003_sync_delete, in the database given by talderexDatabaseName("def"). Exceptions are
' passed to talderexErrorHandler rather than thrown.
Imports System.IO
Imports System.Data
Imports System.Windows.Forms

Imports vallaDex.database
Imports vallaDex.utility

Imports renriZa
Imports renriZa.talderexFunctions
Imports renriZa.talderexDbsFunctions
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "FORM EVENTS"
#End Region

#Region "INSTANCIATION AND INITIALIZATION OF THE FORM"
#End Region

#Region "USER INTERFACE"
    'Messages Writter
    Public Function rtbWrite(Optional ByVal txtLine As String = "" _
                         , Optional ByVal vbcrlfOf As Boolean = True _
                         , Optional ByVal timeOf As Boolean = True _
                         , Optional ByVal rtbOf As String = "rtbLog")

        Try
            ' Only the default target, or an empty name, writes to rtbLog; any other box name
            ' returns without writing anything.
            Select Case True
                Case rtbOf.Length <= 0, rtbOf = "rtbLog" 'Do Nothing
                Case Else : Exit Function
            End Select

            ' An empty line appends just a line break, whatever vbcrlfOf says.
            If txtLine.Length = 0 Then
                rtbLog.AppendText(vbCrLf)
            Else
                rtbLog.AppendText(txtLine)
                If vbcrlfOf Then rtbLog.AppendText(vbCrLf)
            End If
            rtbLog.ScrollToCaret()
            ' DoEvents lets the box repaint during long loops that run on the UI thread.
            Application.DoEvents()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Function

    'Log File Writer
    Public Function logWrite(ByVal rtbOf As RichTextBox, Optional ByVal fileNameOf As String = "rtbName")
        Try
            Dim SaveLog As String = String.Empty
            Dim PathLog As String = String.Empty

            ' The path is CommonApplicationData\ipnfxlog\<yyyyMMddHHmmss>\, so each call made in a
            ' different second gets a new folder.
            PathLog &= Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\"
            PathLog &= "ipnfxlog\"
            PathLog &= Now.ToString("yyyyMMddHHmmss") & "\"

            If Not Directory.Exists(PathLog) Then Directory.CreateDirectory(PathLog)

            SaveLog = String.Empty
            ' With the default argument, the box's own Name is the file name; otherwise the given
            ' name is used. Both are lowercased and get the fixed extension below.
            Select Case fileNameOf
                Case "rtbName" : SaveLog = rtbOf.Name.ToLower
                Case Else : SaveLog = fileNameOf.ToLower
            End Select
            SaveLog = PathLog & SaveLog & ".@#$"
            rtbOf.SaveFile(SaveLog, RichTextBoxStreamType.PlainText)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Function
#End Region

#Region "GALRENIA INFO PLUS IMPLEMENTATION FUNCTIONS"
    Public Function CreateUpdateFlag(ByVal dbsName As String)
        Dim tables As New DataTable
        Try
            Dim strSQL As String = ""
            Dim iaffected As Integer = 0
            Dim datarow As DataRow
            Dim stmt As String = ""

            ' Columns 1 and 2 of each schema row are used as the schema and table names.
            tables = dbsUtil.schema_table(dbsName, "tables", "")

            pb2.Maximum = tables.Rows.Count
            pb2.Value = 0
            For Each datarow In tables.Rows
                ' Each statement goes to the form's default member with an "ALTER <table>" label.
                ' update_flag keeps its creation time, while updated_at is refreshed by MySQL
                ' whenever the row is updated.
                iaffected = Me("ALTER " & datarow(2) _
                                , "ALTER TABLE " & datarow(1) & "." & datarow(2) _
                                & " ADD COLUMN update_flag TIMESTAMP DEFAULT CURRENT_TIMESTAMP")
                iaffected = Me("ALTER " & datarow(2) _
                                , "ALTER TABLE " & datarow(1) & "." & datarow(2) _
                                & " ADD COLUMN updated_at " _
                                & "TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP")
            Next

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try
    End Function

    Public Function scriptSyncTrackingTrigger(ByVal dbsName As String _
                                              , Optional ByVal scriptFolder As String = Nothing)
        Dim tables As New DataTable
        Try
            Dim strSQL As String = ""
            Dim iaffected As Integer = 0
            Dim datarow As DataRow
            Dim stmt As String = ""
            Dim trigger_sync_database As String = String.Empty
            ' Name of the database that holds the sync bookkeeping tables the generated triggers
            ' write to.
            trigger_sync_database = talderexGV.talderexDatabaseName("def", False, "")

            tables = dbsUtil.schema_table(dbsName, "tables", "")
            pb2.Maximum = tables.Rows.Count
            pb2.Value = 0

            ' VB treats an empty string as equal to Nothing, so an empty folder argument also
            ' falls back to ToolsPath\Scripts.
            If scriptFolder = Nothing Then scriptFolder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"
            Dim scriptFile As String = My.Computer.FileSystem.CombinePath(scriptFolder, dbsName & "_trigger_syncTracking.sql")

            If Not Directory.Exists(scriptFolder) Then Directory.CreateDirectory(scriptFolder)

            ' Deleting and recreating the file leaves it empty, so the OpenOrCreate stream below
            ' holds no text from an earlier run.
            If File.Exists(scriptFile) Then File.Delete(scriptFile)
            If Not File.Exists(scriptFile) Then File.Create(scriptFile).Dispose()

            Using fwrite As New StreamWriter(File.Open(scriptFile, FileMode.OpenOrCreate))
                fwrite.WriteLine("DELIMITER $$")
                ' USE makes the unqualified table names in the trigger definitions resolve in
                ' dbsName.
                fwrite.WriteLine("USE `" & dbsName & "`$$")
                fwrite.WriteLine(" ")

                pb1.Value = 0
                pb1.Maximum = tables.Rows.Count
                For Each datarow In tables.Rows
                    Select Case datarow(2).ToString.ToLower
                        ' The sync bookkeeping tables and the balance tables get no triggers; GoTo
                        ' only advances the progress bar.
                        Case "def_0001_sync_tables".ToLower _
                             , "def_0002_sync_defaults".ToLower _
                             , "trd_24h_posinvoicehold_det".ToLower _
                             , "trd_24h_posinvoicehold_mst".ToLower _
                             , "trd_24h_posinvoicehold_mst".ToLower _
                             , "mst_01_customer_balance".ToLower _
                             , "mst_02_supplier_balance".ToLower _
                             , "mst_03_employees_balance".ToLower _
                             , "mst_04_accounts_balance".ToLower _
                             , "prd_05_product_balance".ToLower _
                             , "prd_08_stores_balance".ToLower
                            GoTo pbValue
                    End Select

                    Dim sqlALTER As String = String.Empty
                    Dim sqlUPDATE As String = String.Empty
                    Dim sqlsyncOLD As String = String.Empty
                    Dim sqlsyncNEW As String = String.Empty
                    ' Lookups are keyed by the second underscore-separated part of the table name,
                    ' e.g. "01" for "mst_01_customer_balance". The key column is the first
                    ' comma-separated item of the returned value.
                    Dim sqlKEY As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", datarow(2).ToString.Split("_")(1), datarow(2), "", "", "").ToString.Split(",")(0)
                    Dim fieldDefs As List(Of talderexRAFiles): fieldDefs = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", datarow(2).ToString.Split("_")(1), datarow(2), "", "", "")
                    Dim separator As Char() = ","
                    Dim cnt As Integer = 0
                    '----------------------------------------------------------------------------
                    'Columns UPDATE.
                    While cnt <= fieldDefs.Count - 1

                        ' In each comma-separated field spec, item 0 is the column name and item 3
                        ' marks whether the column goes into the delete record's text.
                        Dim fieldSpec As String() = fieldDefs(cnt).fldValue.Split(separator)
                        If fieldSpec(3).ToLower = "True".ToLower Then _
                        sqlUPDATE &= "" & fieldSpec(0) & "= ', OLD." & fieldSpec(0) & ", ', "
                        ' Fields whose description is "fldsync" form the OLD and NEW column lists
                        ' that the update trigger compares.
                        If fieldDefs(cnt).fldDescription = "fldsync" Then sqlsyncOLD &= "OLD." & fieldSpec(0) & ", " : sqlsyncNEW &= "NEW." & fieldSpec(0) & ", "
                        cnt += 1
                    End While

                    'Colums UPDATE.
                    If Not sqlUPDATE = String.Empty Then sqlUPDATE = sqlUPDATE.Remove(sqlUPDATE.Length - 5, 5)
                    If Not sqlsyncOLD = String.Empty Then sqlsyncOLD = sqlsyncOLD.Remove(sqlsyncOLD.Length - 2, 2)
                    If Not sqlsyncNEW = String.Empty Then sqlsyncNEW = sqlsyncNEW.Remove(sqlsyncNEW.Length - 2, 2)

                    ' <=> is MySQL's null-safe equality, so a column staying NULL counts as
                    ' unchanged. Only a real change in a sync column lets the update trigger go
                    ' on.
                    If Not sqlsyncOLD = String.Empty Then sqlALTER = "IF !((" & sqlsyncOLD & ") <=> (" & sqlsyncNEW & ")) THEN"
                    ' The delete log table gets no delete trigger of its own, so removing its rows
                    ' is never logged; nor does a table with no column for the delete record.
                    If datarow(2).ToString.ToLower <> "def_0003_sync_delete" AndAlso sqlUPDATE <> String.Empty Then
                        fwrite.WriteLine("DROP TRIGGER IF EXISTS `" & datarow(2) & "_SYNC_TRACKING_DELETE`$$")
                        fwrite.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                        fwrite.WriteLine("`" & datarow(2) & "_SYNC_TRACKING_DELETE`")
                        fwrite.WriteLine("AFTER DELETE ON `" & datarow(2) & "` FOR EACH ROW")
                        fwrite.WriteLine("BEGIN")

                        ' The year and company id are written into the script as literal values,
                        ' so the script must be regenerated if they change.
                        fwrite.WriteLine("SELECT " _
                                         & "flddescription INTO @statflag " _
                                         & "FROM `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & "` " _
                                         & "WHERE fldid = '" & renriZaVariables.galreniaDictionary("databaseYear") & "' AND " _
                                         & "fldtype = '" & renriZaVariables.galreniaDictionary("companyId") & "';")
                        ' When the first comma-separated item of the status text is SYNC, the
                        ' delete is not recorded.
                        fwrite.WriteLine("IF SUBSTRING_INDEX(@statflag, ',', 1) <> 'SYNC' THEN")

                        fwrite.WriteLine("INSERT INTO `" & trigger_sync_database & "`.`def_0003_sync_delete` ")
                        fwrite.WriteLine("(`flddbname`, `fldtblname`, `fldid`, `fldwhere`)")
                        ' With the example above, this emits CONCAT('a= ', OLD.a, ', b= ',
                        ' OLD.b)); the second parenthesis closes VALUES. A repeated key only
                        ' refreshes the timestamps.
                        fwrite.WriteLine("VALUES ('" & datarow(1) & "', '" & datarow(2) & "', OLD." & sqlKEY & ", CONCAT('" & sqlUPDATE & ")) " _
                                         & "ON DUPLICATE KEY UPDATE `update_flag` = now(), `updated_at` = now();")

                        fwrite.WriteLine("END IF;")
                        fwrite.WriteLine("END$$")
                        fwrite.WriteLine(" ")
                    End If

                    fwrite.WriteLine("DROP TRIGGER IF EXISTS `" & datarow(2) & "_SYNC_TRACKING_INSERT`$$")
                    fwrite.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                    fwrite.WriteLine("`" & datarow(2) & "_SYNC_TRACKING_INSERT`")
                    fwrite.WriteLine("AFTER INSERT ON `" & datarow(2) & "` FOR EACH ROW")
                    fwrite.WriteLine("BEGIN")
                    fwrite.WriteLine("UPDATE `" & trigger_sync_database & "`.`def_0001_sync_tables` ")
                    ' Every insert stamps this table's row in def_0001_sync_tables with the new
                    ' row's updated_at.
                    fwrite.WriteLine("SET update_flag = NEW.updated_at WHERE flddbname = '" & datarow(1) & "' AND fldtblname = '" & datarow(2) & "';")
                    fwrite.WriteLine("END$$")
                    fwrite.WriteLine(" ")

                    fwrite.WriteLine("DROP TRIGGER IF EXISTS `" & datarow(2) & "_SYNC_TRACKING_UPDATE`$$")
                    fwrite.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                    fwrite.WriteLine("`" & datarow(2) & "_SYNC_TRACKING_UPDATE`")
                    fwrite.WriteLine("AFTER UPDATE ON `" & datarow(2) & "` FOR EACH ROW")
                    fwrite.WriteLine("BEGIN")
                    ' Without sync columns there is no IF wrapper, so any update that moves
                    ' updated_at is recorded.
                    If Not sqlALTER = String.Empty Then fwrite.WriteLine(sqlALTER)
                    fwrite.WriteLine("UPDATE `" & trigger_sync_database & "`.`def_0001_sync_tables` ")
                    ' The WHERE clause skips updates in which updated_at did not change.
                    fwrite.WriteLine("SET update_flag = NEW.updated_at " _
                         & "WHERE NEW.updated_at <> OLD.updated_at " _
                         & "AND flddbname = '" & datarow(1) & "' AND fldtblname = '" & datarow(2) & "';")
                    If Not sqlALTER = String.Empty Then fwrite.WriteLine("END IF;")
                    fwrite.WriteLine("END$$")
                    fwrite.WriteLine(" ")
pbValue:
                    ' Skipped tables also reach this label, so pb1 still ends at the table count.
                    pb1.Value += 1
                Next
                fwrite.WriteLine("DELIMITER ;")
                fwrite.Close()
            End Using

            pb1.Value = 0

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            ' An error part way through can leave a partly written script on disk.
            Return Nothing
        Finally
        End Try
    End Function
#End Region

#Region "PURGE FOR THE TALDEREX_TOOLS"
#End Region

End Class
