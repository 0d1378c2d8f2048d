' Builds a MySQL log database and writes the trigger scripts that feed and guard it, reporting
' progress on the open talderexDBUpdate form. logDBTrigger and blockDBTrigger read the enabled
' tables from schemaTables, group them by schema and write one DELIMITER-wrapped .sql file per
' schema, passing a shared StreamWriter to scriptLogTrigger or scriptBlockTrigger for the
' per-table trigger text. logDBCreate runs its statements directly: it recreates the log schema
' with a copy of each source table plus the cud_ columns that the log triggers' INSERT statements
' name. scriptDropLogTriggers writes a script that drops every BACKUPLOG_ and BACKUPBLOCK_ trigger
' found on the server. Every method first points talderexDB at talderexFrm, and on an error hands
' the exception to talderexErrorHandler and returns Nothing.
Imports System.IO
Imports System.Windows.Forms
Imports renriZa
Imports MySql.Data.MySqlClient

Public Class galreniaDatabaseLog
    ''' <summary>
    ''' Supplies the database-name and list lookups (talderexDatabaseName, talderexListObject) used
    ''' to build table references and the default script folder.
    ''' </summary>
    Dim talderexGV As New renriZaVariables

    ''' <summary>
    ''' GetListTable runs each SELECT built here and returns its rows as a DataTable.
    ''' </summary>
    Private WithEvents talderexDbsTool As New talderexDatabaseTools
    Dim ra As String = String.Empty
    ''' <summary>
    ''' Typed as talderexDBUpdate so its pb1, pb2, rtbWrite and label members can be reached; every
    ''' method assigns it from talderexFrm before use, and that conversion only succeeds if the open
    ''' form really is a talderexDBUpdate.
    ''' </summary>
    Private WithEvents talderexDB As talderexDBUpdate
    ''' <summary>
    ''' logDBCreate declares its own local command and connection, which shadow this field and
    ''' SQLCon inside that method.
    ''' </summary>
    Dim cmd As New MySqlCommand
    Private SQLCon As MySqlConnection
    ''' <summary>
    ''' schema_table is called with "COLUMNS", "tables" or "partition" to read that kind of schema
    ''' information for a database and table.
    ''' </summary>
    Dim dbsUtil As New galreniaDatabaseUtilities
    ''' <summary>
    ''' This is looked up once, when this object is created. Every method works through it for
    ''' progress and log output, so the talderexDBUpdate form has to be open by then.
    ''' </summary>
    Private talderexFrm As System.Windows.Forms.Form = Application.OpenForms("talderexDBUpdate")

    ''' <summary>
    ''' Returns a message when the log database has no settings row or is switched off, and Nothing
    ''' both when the scripts were written and when an error was handled, so the result alone does
    ''' not tell those two apart. When scriptFolder is not given, files go to the Scripts folder
    ''' under the path talderexListObject returns for ToolsPath.
    ''' </summary>
    Public Function logDBTrigger(ByVal logDBNameOf As String, Optional ByVal scriptFolder As String = Nothing) As String
        talderexDB = talderexFrm
        Dim resltS = String.Empty
        Try
            ' The name is escaped for the string literal, and a null name is turned into an empty
            ' string first so the query text can still be built.
            Dim mdtAll As DataTable = talderexDbsTool.GetListTable("SELECT * FROM `" & talderexGV.talderexDatabaseName("def") & "`.`" & _
                                                              talderexGV.talderexListObject(renriZaVariables.dlistRalviria, , , "0044", , "TableLogDefault") & "` " & "WHERE logdb = '" & MySqlHelper.EscapeString(If(logDBNameOf, String.Empty)) & "'")
            If mdtAll Is Nothing OrElse mdtAll.Rows.Count = 0 Then
                resltS = "Log Database does not exist"
                Return resltS
            End If
            ' Only the first matching row is read, both for this flag and for the settings later
            ' passed to scriptLogTrigger; any further rows with the same logdb are ignored.
            If mdtAll.Rows(0).Item("logflag") = "0" Then
                resltS = "Log Database not Active"
                Return resltS
            End If
            Dim drLogOf As DataRow = mdtAll.Rows(0)

            Dim dTableALL As New DataTable
            ' Only tables flagged tblyn = 1 are scripted; sorting by schema and table name sets
            ' the order in which schema files are written.
            dTableALL = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp") & _
                                                ".schemaTables WHERE tblyn = 1 ORDER BY tblschema, tblname")
            Dim sTableDbs As DataTable
            Dim dvTableDbs As DataView = dTableALL.DefaultView

            'logdb
            sTableDbs = dvTableDbs.ToTable(True, "tblschema")

            'progressbars
            talderexDB.pb1.Maximum = dvTableDbs.ToTable(True, "tblschema").Rows.Count
            ' pb1 counts the distinct tblschema values and advances once per schema file written.
            talderexDB.pb1.Value = 0

            ' An empty list only marks the link label with an error; the loop then does nothing
            ' and the run still ends with "Completed!".
            If dTableALL.Rows.Count = 0 Then renriZaVariables.mdiParentForm.ep1.SetError(talderexDB.lnklblLogTrigger_Font_7, "Select Database!")
            For Each dr0 As DataRow In dvTableDbs.ToTable(True, "tblschema").Rows
                ' Schema names are lowercased here and in every file name and USE statement; the
                ' mysql and sys schemas never get a script.
                Select Case dr0.Item("tblschema").ToString.ToLower
                    Case "mysql", "sys"
                    Case Else
                        talderexDB.rtbWrite(dr0.Item("tblschema").ToString.ToLower, , , "rtbLog")
                        talderexDB.rtbWrite("..........", , , "rtbLog")

                        Dim fileName1 = ""
                        'scriptfolder
                        Dim mfolderName As String
                        mfolderName = scriptFolder
                        ' VB compares a String with = Nothing as if Nothing were an empty string,
                        ' so both a missing and an empty scriptFolder fall back to the default
                        ' folder.
                        If mfolderName = Nothing Then mfolderName = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, , , "talderexPath", "ToolsPath") & "\Scripts"


                        ' For a schema named ABC the file becomes abc_log_trigger.sql inside
                        ' mfolderName, one file per schema.
                        fileName1 = My.Computer.FileSystem.CombinePath(mfolderName, dr0.Item("tblschema").ToString.ToLower & "_log_trigger.sql")
                        If Directory.Exists(mfolderName) = False Then Directory.CreateDirectory(mfolderName)
                        ' FileMode.OpenOrCreate below does not truncate, so deleting and
                        ' recreating the file first is what keeps text from an earlier, longer
                        ' script from surviving past the new end.
                        If System.IO.File.Exists(fileName1) Then System.IO.File.Delete(fileName1)
                        System.IO.File.Create(fileName1).Dispose()

                        Dim dtable2 As DataTable
                        ' DataTable.Select compares strings case-insensitively by default, so the
                        ' lowercased name still matches the schema value as stored; the rows come
                        ' back sorted by tblname.
                        dtable2 = dTableALL.Select("tblschema = '" & dr0.Item("tblschema").ToString.ToLower & _
                                                   "'", "tblname").CopyToDataTable
                        Dim sw As New StreamWriter(System.IO.File.Open(fileName1, FileMode.OpenOrCreate))
                        Using sw
                            ' DELIMITER $$ lets the trigger bodies keep their inner semicolons;
                            ' every statement scriptLogTrigger writes ends in $$, and DELIMITER ;
                            ' restores the normal terminator at the end of the file.
                            sw.WriteLine("DELIMITER $$")
                            sw.WriteLine("USE `" + dr0.Item("tblschema").ToString.ToLower + "`$$")
                            sw.WriteLine(" ")
                            ' scriptLogTrigger catches its own errors and returns, so a failure
                            ' part way through one schema still gets DELIMITER ; written and the
                            ' loop moves on to the next schema.
                            scriptLogTrigger(dr0.Item("tblschema").ToString.ToLower, dtable2, drLogOf, sw)
                            sw.WriteLine("DELIMITER ;")
                        End Using
                        sw.Close()

                        talderexDB.rtbWrite("Done!", True, , "rtbLog")

                        talderexDB.pb1.Value = talderexDB.pb1.Value + 1
                End Select
            Next
            talderexDB.rtbWrite("Completed!", True, , "rtbLog")
            talderexDB.lblMessage_SubHead.Text = "Completed!"

            ' Nothing marks success for the caller; only the two early returns above carry a
            ' message.
            resltS = Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            resltS = Nothing
        Finally
        End Try
        Return resltS
    End Function
    ''' <summary>
    ''' Walks the schemas the same way as logDBTrigger but writes &lt;schema&gt;_block_trigger.sql
    ''' files through scriptBlockTrigger, returning Nothing in every case, including a missing or
    ''' inactive log database. Its triggers keep the BACKUPBLOCK_ names, so running its script
    ''' replaces the date-checked block triggers a log script created while leaving that script's
    ''' BACKUPLOG_ triggers in place.
    ''' </summary>
    Public Function blockDBTrigger(ByVal logDBNameOf As String, Optional ByVal scriptFolder As String = Nothing)
        talderexDB = talderexFrm
        Try
            Dim mdtAll As DataTable = talderexDbsTool.GetListTable("SELECT * FROM `" & talderexGV.talderexDatabaseName("def") & "`.`" & _
                                                              talderexGV.talderexListObject(renriZaVariables.dlistRalviria, , , "0044", , "TableLogDefault") & "` " & "WHERE logdb = '" & MySqlHelper.EscapeString(If(logDBNameOf, String.Empty)) & "'")

            ' OrElse short-circuits, so Rows(0) is only read once a row is known to exist.
            If mdtAll Is Nothing OrElse mdtAll.Rows.Count = 0 OrElse mdtAll.Rows(0).Item("logflag") = "0" Then
                Return Nothing
            End If

            Dim dTableALL As New DataTable
            dTableALL = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp") & _
                                                ".schemaTables WHERE tblyn = 1 ORDER BY tblschema, tblname")
            Dim sTableDbs As DataTable
            Dim dvTableDbs As DataView = dTableALL.DefaultView

            sTableDbs = dvTableDbs.ToTable(True, "tblschema")

            'progressbars
            talderexDB.pb1.Maximum = dvTableDbs.ToTable(True, "tblschema").Rows.Count
            talderexDB.pb1.Value = 0

            If dTableALL.Rows.Count = 0 Then renriZaVariables.mdiParentForm.ep1.SetError(talderexDB.lnklblLogBlockTrigger_Font_7, "Select Database!")
            For Each dr0 As DataRow In dvTableDbs.ToTable(True, "tblschema").Rows
                Select Case dr0.Item("tblschema").ToString.ToLower
                    Case "mysql", "sys"
                    Case Else
                        talderexDB.rtbWrite(dr0.Item("tblschema").ToString.ToLower, , , "rtbLog")
                        talderexDB.rtbWrite("..........", , , "rtbLog")

                        Dim fileName1 = ""
                        'scriptfolder
                        Dim mfolderName As String
                        mfolderName = scriptFolder
                        If mfolderName = Nothing Then mfolderName = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, , , "talderexPath", "ToolsPath") & "\Scripts"


                        ' The _block_trigger.sql suffix keeps these files apart from the
                        ' _log_trigger.sql files written to the same folder.
                        fileName1 = My.Computer.FileSystem.CombinePath(mfolderName, dr0.Item("tblschema").ToString.ToLower & "_block_trigger.sql")
                        If Directory.Exists(mfolderName) = False Then Directory.CreateDirectory(mfolderName)
                        If System.IO.File.Exists(fileName1) Then System.IO.File.Delete(fileName1)
                        System.IO.File.Create(fileName1).Dispose()


                        Dim dtable2 As DataTable
                        dtable2 = dTableALL.Select("tblschema = '" & dr0.Item("tblschema").ToString.ToLower & _
                                                   "'", "tblname").CopyToDataTable
                        Dim sw As New StreamWriter(System.IO.File.Open(fileName1, FileMode.OpenOrCreate))
                        Using sw
                            sw.WriteLine("DELIMITER $$")
                            sw.WriteLine("USE `" + dr0.Item("tblschema").ToString.ToLower + "`$$")
                            sw.WriteLine(" ")
                            ' Only this schema's rows are handed on; the DELIMITER lines around
                            ' the call are what let its $$-terminated statements run in a MySQL
                            ' client.
                            Call scriptBlockTrigger(dr0.Item("tblschema").ToString.ToLower, dtable2, logDBNameOf, sw)
                            sw.WriteLine("DELIMITER ;")
                        End Using
                        sw.Close()

                        talderexDB.rtbWrite("Done!", True, , "rtbLog")

                        talderexDB.pb1.Value = talderexDB.pb1.Value + 1
                End Select
            Next
            talderexDB.rtbWrite("Completed!", True, , "rtbLog")
            talderexDB.lblMessage_SubHead.Text = "Completed!"
            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Writes up to six triggers per table: BEFORE triggers named BACKUPBLOCK_ that refuse changes
    ''' reaching into the closed period, and AFTER triggers named BACKUPLOG_ that copy the row, with
    ''' a cud_status of DELETE, INSERT or UPDATE, into the table of the same name in the log
    ''' database. When logdelete is false, deletes are refused outright and no BACKUPLOG_DELETE_
    ''' trigger is written.
    ''' </summary>
    Public Function scriptLogTrigger(ByVal dbsName As String, ByRef dTableTOf As DataTable, ByVal drLogOf As DataRow, ByVal swOf As StreamWriter)
        talderexDB = talderexFrm
        Try
            'registration of db
            Dim column_name As Integer = 0
            ' Positions of fields in a schemaTables row; only tblname (3) and tblupdate (4) are
            ' read below.
            Dim column_pos As Integer = 1
            Dim column_pkey As Integer = 2
            Dim column_tblname As Integer = 3
            Dim column_tblupdate As Integer = 4

            Dim tLogDbs As String = drLogOf.Item("logdb").ToString
            ' The logdelete value is converted from its string form to a Boolean; it chooses
            ' between the two delete behaviours below.
            Dim tLogDelete As Boolean = drLogOf.Item("logdelete").ToString
            ' The closing date is written into the SQL as a 'yyyy-MM-dd' literal; a null or
            ' non-date logclose makes CDate throw before any trigger is written, and the handler
            ' below then ends the call.
            Dim closeDate As String = CDate(drLogOf.Item("logclose")).ToString("yyyy-MM-dd")
            Dim tTimeStamp As String = CDate(drLogOf.Item("logtimestamp")).ToString("yyyy-MM-dd HH:mm:ss")

            Dim tTableKey As String = "" 'iigi nevtreh orj ireh StarTable
            Dim iNumTable As Integer = 0

            '--------------------------
            talderexDB.pb2.Maximum = dTableTOf.Rows.Count
            ' pb2 restarts for each schema file and counts tables, not triggers.
            talderexDB.pb2.Value = 0

            For Each druot As DataRow In dTableTOf.Rows
                Dim dts0Of As DataTable = Nothing
                ' In the database that talderexDatabaseName("mjl") names, only the six tables
                ' listed are scripted; tables in other schemas go on to the checks below.
                Select Case dbsName
                    Case talderexGV.talderexDatabaseName("mjl").ToLower
                        Select Case druot.Item(column_tblname).ToString.ToLower
                            Case "mjl_01_debtoraging".ToLower, "mjl_01_debtoragingdiscount".ToLower
                            Case "mjl_02_creditoraging".ToLower, "mjl_02_creditoragingdiscount".ToLower
                            Case "mjl_03_employeeaging".ToLower, "mjl_03_employeeagingdiscount".ToLower
                            Case Else : GoTo nextRow
                        End Select
                End Select


                ' As logDBCreate leaves them out of the log database (its only caller passes no
                ' syncDefaultTblFlag).
                Select Case druot.Item(column_tblname).ToString.ToLower
                    Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower,
                         "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower : GoTo nextRow
                End Select

                ' The column list comes from the source schema and every column is copied by name,
                ' so the log table must carry the same column names, as logDBCreate gives it.
                dts0Of = dbsUtil.schema_table(dbsName, "COLUMNS", druot.Item(column_tblname))
                Dim sInsertColumnsDbs As String = String.Empty
                Dim sInsertValues_newDbs As String = String.Empty
                Dim sInsertValues_oldDbs As String = String.Empty

                For Each drC0 As DataRow In dts0Of.Rows
                    ' For columns id and amt the three strings end as "`id`, `amt`", "OLD.id,
                    ' OLD.amt" and "NEW.id, NEW.amt" once the trailing ", " is cut off below.
                    sInsertColumnsDbs = sInsertColumnsDbs & "`" & drC0.Item("column_name").ToString & "`, "
                    sInsertValues_oldDbs = sInsertValues_oldDbs & "OLD." & drC0.Item("column_name").ToString & ", "
                    sInsertValues_newDbs = sInsertValues_newDbs & "NEW." & drC0.Item("column_name").ToString & ", "
                Next
                If sInsertColumnsDbs <> String.Empty Then sInsertColumnsDbs = sInsertColumnsDbs.Remove(sInsertColumnsDbs.Length - 2, 2)    'removes last comma of the store string
                If sInsertValues_oldDbs <> String.Empty Then sInsertValues_oldDbs = sInsertValues_oldDbs.Remove(sInsertValues_oldDbs.Length - 2, 2)    'removes last comma of the store string
                If sInsertValues_newDbs <> String.Empty Then sInsertValues_newDbs = sInsertValues_newDbs.Remove(sInsertValues_newDbs.Length - 2, 2)    'removes last comma of the store string

                ' tblupdate holds either one column, "docdate", whose own value is compared with
                ' the closing date, or four parts, "docdate,abc_01_head,headid,parentid". The
                ' four-part form looks the date up elsewhere: SELECT docdate INTO @mstdate FROM
                ' `<db for abc>`.`abc_01_head` WHERE headid = OLD.parentid. String.Split always
                ' returns at least one element, so an empty value is replaced with an empty array
                ' below.
                Dim updateParts As String() = druot.Item(column_tblupdate).ToString.Split(",")
                If druot.Item(column_tblupdate).ToString = String.Empty Then updateParts = New String() {}
                Dim dateColumn = String.Empty
                Dim headTable = String.Empty
                Dim parentKeyColumn = String.Empty
                Dim headKeyColumn = String.Empty

                ' With "docdate,abc_01_head,headid,parentid", dateColumn is docdate, headTable
                ' abc_01_head, headKeyColumn headid and parentKeyColumn parentid; with just
                ' "docdate" the last three stay empty.
                If updateParts.Length > 0 Then dateColumn = updateParts(0)
                If updateParts.Length > 1 Then headTable = updateParts(1) : headKeyColumn = updateParts(2) : parentKeyColumn = updateParts(3)


                ' Each trigger is dropped first, so running the script again replaces it instead
                ' of failing on an existing name.
                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_DELETE_" & druot.Item(column_tblname) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_DELETE_" & druot.Item(column_tblname) & "`")
                swOf.WriteLine("BEFORE DELETE ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")
                ' With logdelete off every delete is refused and nothing is logged; with it on,
                ' deletes are checked against the closing date and then logged.
                Select Case tLogDelete
                    Case False
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END$$")
                        swOf.WriteLine(" ")
                    Case True
                        ' Without tblupdate there is no date to test, so every delete is refused;
                        ' with one part the row's own date decides, so a row dated before the
                        ' closing date is refused while one dated on or after it passes.
                        Select Case updateParts.Length
                            Case 0
                                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                            Case 1
                                swOf.WriteLine("IF OLD." & dateColumn & " < '" & closeDate & "' THEN")
                                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                                swOf.WriteLine("END IF;")
                            Case Else
                                ' SELECT ... INTO leaves the variable unchanged when no row
                                ' matches, so resetting it first makes a missing head row read as
                                ' NULL instead of a value left from an earlier statement in the
                                ' session.
                                swOf.WriteLine("SET @mstdate = NULL;")
                                ' The head table's database is found from the text before its
                                ' first underscore, so abc_01_head is looked up through
                                ' talderexDatabaseName("abc").
                                swOf.WriteLine("SELECT " & dateColumn & " INTO @mstdate FROM `" & talderexGV.talderexDatabaseName(headTable.Split("_")(0)) & "`.`" & headTable & "` ")
                                swOf.WriteLine("WHERE " & headKeyColumn & " = OLD." & parentKeyColumn & ";")

                                ' A delete whose head row cannot be found is refused, as is one
                                ' whose head date falls before the closing date.
                                swOf.WriteLine("IF @mstdate IS NULL THEN ")
                                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                                swOf.WriteLine("END IF;")

                                swOf.WriteLine("IF @mstdate < '" & closeDate & "' THEN")
                                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                                swOf.WriteLine("END IF;")
                        End Select

                        swOf.WriteLine("END$$") : swOf.WriteLine(" ")

                        ' The log copy uses the OLD values, since after the delete only they
                        ' describe the removed row.
                        swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPLOG_DELETE_" & druot.Item(column_tblname) & "`$$")
                        swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                        swOf.WriteLine("`BACKUPLOG_DELETE_" & druot.Item(column_tblname) & "`")
                        swOf.WriteLine("AFTER DELETE ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                        swOf.WriteLine("BEGIN")
                        swOf.WriteLine("INSERT INTO `" & tLogDbs & "`.`" & druot.Item(column_tblname) & "` ")
                        swOf.WriteLine("(" & sInsertColumnsDbs & ", `cud_status`)")
                        swOf.WriteLine("VALUES (" & sInsertValues_oldDbs & ", 'DELETE');")
                        swOf.WriteLine("END$$")

                        swOf.WriteLine(" ")
                End Select

                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_INSERT_" & druot.Item(column_tblname) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_INSERT_" & druot.Item(column_tblname) & "`")
                swOf.WriteLine("BEFORE INSERT ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")

                ' Without tblupdate the insert block trigger contains no test and lets every
                ' insert through.
                Select Case updateParts.Length
                    Case 0
                    Case 1
                        swOf.WriteLine("IF NEW." & dateColumn & " < '" & closeDate & "' THEN")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                    Case Else
                        swOf.WriteLine("SET @mstdate = NULL;")
                        swOf.WriteLine("SELECT " & dateColumn & " INTO @mstdate FROM `" & talderexGV.talderexDatabaseName(headTable.Split("_")(0)) & "`.`" & headTable & "` ")
                        swOf.WriteLine("WHERE " & headKeyColumn & " = NEW." & parentKeyColumn & ";")
                        ' Unlike the delete and update triggers, an insert whose head row is
                        ' missing is allowed; only a head found with a date before the closing
                        ' date refuses it.
                        swOf.WriteLine("IF NOT @mstdate IS NULL AND @mstdate < '" & closeDate & "' THEN ")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                End Select
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")


                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPLOG_INSERT_" & druot.Item(column_tblname) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPLOG_INSERT_" & druot.Item(column_tblname) & "`")
                swOf.WriteLine("AFTER INSERT ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("INSERT INTO `" & tLogDbs & "`.`" & druot.Item(column_tblname) & "` ")
                swOf.WriteLine("(" & sInsertColumnsDbs & ", `cud_status`)")
                swOf.WriteLine("VALUES (" & sInsertValues_newDbs & ", 'INSERT');")
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_UPDATE_" & druot.Item(column_tblname) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_UPDATE_" & druot.Item(column_tblname) & "`")
                swOf.WriteLine("BEFORE UPDATE ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")

                ' Both the old and the new date are tested, so an update can neither change a
                ' closed row nor move an open row into the closed period.
                Select Case updateParts.Length
                    Case 0
                    Case 1
                        swOf.WriteLine("IF OLD." & dateColumn & " < '" & closeDate & "' THEN")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")

                        swOf.WriteLine("IF NEW." & dateColumn & " < '" & closeDate & "' THEN")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                    Case Else
                        swOf.WriteLine("SET @mstdate = NULL;")
                        swOf.WriteLine("SELECT " & dateColumn & " INTO @mstdate FROM `" & talderexGV.talderexDatabaseName(headTable.Split("_")(0)) & "`.`" & headTable & "` ")
                        swOf.WriteLine("WHERE " & headKeyColumn & " = OLD." & parentKeyColumn & ";")
                        swOf.WriteLine("IF @mstdate IS NULL THEN ")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                        swOf.WriteLine("IF @mstdate < '" & closeDate & "' THEN")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")

                        ' Reset again so that, when the head for NEW.parentid is missing, the
                        ' lookup cannot reuse the date found for OLD.parentid and the NULL test
                        ' refuses the update.
                        swOf.WriteLine("SET @mstdate = NULL;")
                        swOf.WriteLine("SELECT " & dateColumn & " INTO @mstdate FROM `" & talderexGV.talderexDatabaseName(headTable.Split("_")(0)) & "`.`" & headTable & "` ")
                        swOf.WriteLine("WHERE " & headKeyColumn & " = NEW." & parentKeyColumn & ";")
                        swOf.WriteLine("IF @mstdate IS NULL THEN ")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                        swOf.WriteLine("IF @mstdate < '" & closeDate & "' THEN")
                        swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                        swOf.WriteLine("END IF;")
                End Select

                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPLOG_UPDATE_" & druot.Item(column_tblname) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPLOG_UPDATE_" & druot.Item(column_tblname) & "`")
                swOf.WriteLine("AFTER UPDATE ON `" & druot.Item(column_tblname) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("INSERT INTO `" & tLogDbs & "`.`" & druot.Item(column_tblname) & "` ")
                swOf.WriteLine("(" & sInsertColumnsDbs & ", `cud_status`)")
                ' An update is logged with its NEW values only; this trigger keeps no copy of the
                ' old values.
                swOf.WriteLine("VALUES (" & sInsertValues_newDbs & ", 'UPDATE');")
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                ' Skipped tables jump past this step, so pb2 stops short of its maximum when some
                ' tables are filtered out.
                talderexDB.pb2.Value += 1

' The label has to stay directly before Next, since every skip above jumps here to move on to the
' next table.
nextRow:
            Next
            ' Both exits return Nothing; the outcome shows only in the written file and in the
            ' error handler.
            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Writes three BEFORE triggers per table that refuse every delete, insert and update with no
    ''' date test. Only the talderexDatabaseName("mjl") filter is applied, so unlike
    ''' scriptLogTrigger the hold and sync tables are scripted too; the table name is read from
    ''' field 3 of the row.
    ''' </summary>
    Public Function scriptBlockTrigger(ByVal dbsName As String, ByRef dTableTOf As DataTable, ByVal logDBNameOf As String, ByVal swOf As StreamWriter)
        talderexDB = talderexFrm
        Try
            Dim tTableKey As String = "" 'iigi nevtreh orj ireh StarTable
            Dim iNumTable As Integer = 0

            '--------------------------
            talderexDB.pb2.Maximum = dTableTOf.Rows.Count
            talderexDB.pb2.Value = 0

            For Each druot As DataRow In dTableTOf.Rows
                Dim dts0Of As DataTable = Nothing
                Select Case dbsName
                    Case talderexGV.talderexDatabaseName("mjl").ToLower
                        Select Case druot.Item(3).ToString.ToLower
                            Case "mjl_01_debtoraging".ToLower, "mjl_01_debtoragingdiscount".ToLower
                            Case "mjl_02_creditoraging".ToLower, "mjl_02_creditoragingdiscount".ToLower
                            Case "mjl_03_employeeaging".ToLower, "mjl_03_employeeagingdiscount".ToLower
                            Case Else : GoTo nextRow
                        End Select
                End Select


                ' These names are the same ones scriptLogTrigger uses for its block triggers, so
                ' either script replaces the other's.
                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_DELETE_" & druot.Item(3) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_DELETE_" & druot.Item(3) & "`")
                swOf.WriteLine("BEFORE DELETE ON `" & druot.Item(3) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")
                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_INSERT_" & druot.Item(3) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_INSERT_" & druot.Item(3) & "`")
                swOf.WriteLine("BEFORE INSERT ON `" & druot.Item(3) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")
                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                swOf.WriteLine("DROP TRIGGER IF EXISTS `BACKUPBLOCK_UPDATE_" & druot.Item(3) & "`$$")
                swOf.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                swOf.WriteLine("`BACKUPBLOCK_UPDATE_" & druot.Item(3) & "`")
                swOf.WriteLine("BEFORE UPDATE ON `" & druot.Item(3) & "` FOR EACH ROW")
                swOf.WriteLine("BEGIN")
                swOf.WriteLine("DECLARE msg VARCHAR(255);")
                swOf.WriteLine("SET msg = 'Disabled!';")
                swOf.WriteLine("SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = msg;")
                swOf.WriteLine("END$$")
                swOf.WriteLine(" ")

                ' pb2 counts each table scripted; filtered tables skip the step.
                talderexDB.pb2.Value += 1

nextRow:
            Next
            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try
    End Function

#Region "SCRIPTS"
    ''' <summary>
    ''' Drops and recreates the log schema, so rows logged there before are lost, then builds one
    ''' log table per source table across dbsArray. Each copy loses any auto-increment, primary key
    ''' and indexes (and, with PartitionFlag, its partitioning) and gains cud_autono, cud_status and
    ''' cud_updated; inserData also copies the current rows, and syncDefaultTblFlag keeps the two
    ''' sync tables and fills def_0001_sync_tables. Statements run one at a time on a single open
    ''' connection, so an error stops the build and leaves the schema as far as it got.
    ''' </summary>
    Public Function logDBCreate(ByVal logDBNameOf As String, ByVal dbsArray() As String, Optional ByVal PartitionFlag As Boolean = False, Optional ByVal syncDefaultTblFlag As Boolean = False, Optional ByVal inserData As Boolean = False)
        talderexDB = talderexFrm
        Dim SQLCon As MySqlConnection = Nothing
        Try
            SQLCon = talderexGV.talderexDbsConnection
            SQLCon.Open()
            Dim cmd As New MySqlCommand
            cmd.Connection = SQLCon
            cmd.CommandType = CommandType.Text
            Dim intRes As Integer = 0
            Dim dbsTableUtil As New DataTable
            Dim dtPartUtil As New DataTable

            Dim qrys = ""
            ' An empty name returns before anything is dropped; the Finally block still closes the
            ' connection.
            If logDBNameOf.Length <= 0 Then Return Nothing
            ' The schema is dropped whether or not it exists, so this call replaces any earlier
            ' log database of the same name.
            qrys = "DROP SCHEMA IF EXISTS `" & logDBNameOf & "`"
            cmd.CommandText = qrys
            intRes = cmd.ExecuteNonQuery
            qrys = "CREATE SCHEMA `" & logDBNameOf & "`"
            cmd.CommandText = qrys
            intRes = cmd.ExecuteNonQuery

            For ii = 0 To dbsArray.Length - 1

                'dbsTable database tblname
                dbsTableUtil = dbsUtil.schema_table(dbsArray(ii), "tables", "")
                ' A database with no tables is skipped entirely.
                If dbsTableUtil Is Nothing OrElse dbsTableUtil.Rows.Count = 0 Then Continue For 'Exclude if there is no table in schema 
                'partitioned tables
                dtPartUtil = dbsUtil.schema_table(dbsArray(ii), "partition")

                ' Maximum is one less than the table count and the guard at the end of the loop
                ' stops there, because a ProgressBar throws if Value is set above Maximum; with
                ' three tables the bar goes 0, 1, 2.
                talderexDB.pb2.Maximum = dbsTableUtil.Rows.Count - 1
                talderexDB.pb2.Value = 0
                For Each dbsTable1 As DataRow In dbsTableUtil.Rows
                    ' In the "tables" result field 1 holds the schema and field 2 the table name;
                    ' in schema srv_01_mjl_talderex_curr_jnl only the six listed tables get a log
                    ' copy.
                    Select Case dbsTable1.Item(1).ToString.ToLower
                        Case "srv_01_mjl_talderex_curr_jnl".ToLower
                            Select Case dbsTable1.Item(2).ToString.ToLower
                                Case "mjl_01_debtoraging".ToLower, "mjl_01_debtoragingdiscount".ToLower
                                Case "mjl_02_creditoraging".ToLower, "mjl_02_creditoragingdiscount".ToLower
                                Case "mjl_03_employeeaging".ToLower, "mjl_03_employeeagingdiscount".ToLower
                                Case Else : GoTo nextRow
                            End Select

                    End Select
                    Select Case dbsTable1.Item(2).ToString.ToLower
                        ' These two tables never get a log table, matching the tables
                        ' scriptLogTrigger skips.
                        Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower : GoTo nextRow
                    End Select

                    If syncDefaultTblFlag = False Then
                        Select Case dbsTable1.Item(2).ToString.ToLower
                            Case "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower : GoTo nextRow
                        End Select
                    End If


                    'copies
                    qrys = "CREATE TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` like `" & dbsTable1.Item(1) & "`.`" & dbsTable1.Item(2) & "`"

                    cmd.CommandText = qrys
                    intRes = cmd.ExecuteNonQuery

                    If inserData Then
                        'insert data
                        Dim tinsertPart As String = String.Empty
                        ' dtPartUtil lists partitions of the whole database, so it is filtered by
                        ' TABLE_NAME; for a partitioned source table only rows in the partition
                        ' named pcurrent are copied, other tables are copied whole.
                        If dtPartUtil IsNot Nothing AndAlso dtPartUtil.Rows.Count > 0 Then
                            If dtPartUtil.Select("TABLE_NAME = '" & dbsTable1.Item(2) & "'").FirstOrDefault IsNot Nothing Then
                                tinsertPart = " PARTITION (`pcurrent`)"
                            End If
                        End If
                        qrys = "INSERT INTO `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` " & _
                               "SELECT * FROM `" & dbsTable1.Item(1) & "`.`" & dbsTable1.Item(2) & "`" & tinsertPart
                        cmd.CommandText = qrys
                        intRes = cmd.ExecuteNonQuery
                    ElseIf syncDefaultTblFlag Then
                        Select Case dbsTable1.Item(2).ToString.ToLower
                            Case "def_0001_sync_tables".ToLower
                                qrys = "INSERT INTO `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` " & _
                                                                                    "SELECT * FROM `" & dbsTable1.Item(1) & "`.`" & dbsTable1.Item(2) & "`"
                                cmd.CommandText = qrys
                                intRes = cmd.ExecuteNonQuery
                        End Select
                    End If

                    'remove auto increment
                    Dim dtCol1 As DataTable = Nothing
                    ' Redefining the column with its COLUMN_TYPE and NOT NULL but without
                    ' AUTO_INCREMENT removes that attribute, and it is done in the same ALTER as
                    ' dropping the primary key because MySQL requires an auto-increment column to
                    ' be part of a key. A table has at most one such column, so reading the first
                    ' row is enough.
                    dtCol1 = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(logDBNameOf) & "' AND TABLE_NAME = '" & dbsTable1.Item(2) & "' " & _
                                                    "AND EXTRA = 'auto_increment'", 1)
                    If dtCol1 IsNot Nothing AndAlso dtCol1.Rows.Count > 0 Then
                        'remove extra from column
                        qrys = "ALTER TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` CHANGE COLUMN " & _
                            "`" & dtCol1.Rows(0).Item("COLUMN_NAME") & "` `" & dtCol1.Rows(0).Item("COLUMN_NAME") & "` " & dtCol1.Rows(0).Item("COLUMN_TYPE") & " NOT NULL, DROP PRIMARY KEY"
                        cmd.CommandText = qrys
                        intRes = cmd.ExecuteNonQuery
                    End If
                    'remove index
                    dtCol1 = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & MySqlHelper.EscapeString(logDBNameOf) & "' AND TABLE_NAME = '" & dbsTable1.Item(2) & "'", 1)
                    If dtCol1 IsNot Nothing AndAlso dtCol1.Rows.Count > 0 Then
                        Dim dropKey = String.Empty
                        Dim dropIndex = String.Empty
                        For Each drIndex As DataRow In dtCol1.Rows
                            Select Case drIndex.Item("INDEX_NAME").ToString.ToLower
                                Case "PRIMARY".ToLower
                                    If dtCol1.Rows(0).Item("SEQ_IN_INDEX") = 1 Then
                                        dropKey = "ALTER TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` DROP PRIMARY KEY"

                                    End If
                                Case Else
                                    If dropIndex = String.Empty Then
                                        dropIndex = "ALTER TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` "
                                    End If
                                    If drIndex.Item("SEQ_IN_INDEX") = 1 Then
                                        dropIndex = dropIndex & _
                                        "DROP INDEX `" & drIndex.Item("INDEX_NAME") & "`, "

                                    End If
                            End Select
                        Next
                        ' Cuts the trailing ", " left after the last DROP INDEX.
                        If dropIndex <> String.Empty Then dropIndex = dropIndex.Remove(dropIndex.Length - 2, 2)
                        ' The primary key is dropped in its own statement, before the other
                        ' indexes.
                        If dropKey <> String.Empty Then
                            cmd.CommandText = dropKey
                            intRes = cmd.ExecuteNonQuery
                        End If
                        If dropIndex <> String.Empty Then
                            cmd.CommandText = dropIndex
                            intRes = cmd.ExecuteNonQuery
                        End If
                    End If
                    ' dbsTableUtil is reused here for the partition lookup; the running For Each
                    ' is not affected, as it enumerates the Rows collection it obtained when it
                    ' started.
                    If PartitionFlag Then
                        dbsTableUtil = dbsUtil.schema_table(logDBNameOf, "partition", dbsTable1.Item(2))
                        If dbsTableUtil IsNot Nothing AndAlso dbsTableUtil.Rows.Count > 0 Then
                            'remove tble from partition
                            qrys = "ALTER TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` REMOVE PARTITIONING"
                            cmd.CommandText = qrys
                            intRes = cmd.ExecuteNonQuery
                        End If
                    End If

                    'add column and key 
                    qrys = "ALTER TABLE `" & logDBNameOf & "`.`" & dbsTable1.Item(2) & "` " & _
                                "ADD COLUMN `cud_autono` int(11) UNSIGNED NOT NULL AUTO_INCREMENT," & _
                                "ADD COLUMN `cud_status` VARCHAR(20) NOT NULL DEFAULT ''," & _
                                "ADD COLUMN `cud_updated` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," & _
                                "ADD PRIMARY KEY (`cud_autono`), "
                    qrys = qrys & "ADD INDEX `ind_status` (`cud_status` ASC)"
                    cmd.CommandText = qrys
                    intRes = cmd.ExecuteNonQuery

                    If talderexDB.pb2.Value < talderexDB.pb2.Maximum Then talderexDB.pb2.Value += 1
nextRow:
                Next

            Next
            cmd = Nothing
            SQLCon.Close()

            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
            ' Closing here as well releases the connection on the error and early-return paths.
            If SQLCon IsNot Nothing Then SQLCon.Close()
        End Try
    End Function
    ''' <summary>
    ''' Writes log_trigger_drop.sql with one DROP TRIGGER statement for each BACKUPLOG_ and
    ''' BACKUPBLOCK_ trigger listed in INFORMATION_SCHEMA.TRIGGERS, grouped under a USE per schema;
    ''' the script is only written, not run.
    ''' </summary>
    Public Function scriptDropLogTriggers(Optional ByVal scriptFolder As String = Nothing)
        talderexDB = talderexFrm
        Try
            Dim mfolderName As String
            mfolderName = scriptFolder
            If mfolderName = Nothing Then mfolderName = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, , , "talderexPath", "ToolsPath") & "\Scripts"


            Dim fileName1 As String = My.Computer.FileSystem.CombinePath(mfolderName, "log_trigger_drop.sql")
            If Directory.Exists(mfolderName) = False Then Directory.CreateDirectory(mfolderName)
            If System.IO.File.Exists(fileName1) Then System.IO.File.Delete(fileName1)
            System.IO.File.Create(fileName1).Dispose()

            ' The prefixes are matched by length, 10 characters for BACKUPLOG_ and 12 for
            ' BACKUPBLOCK_, and limited to the AFTER and BEFORE timings the trigger scripts give
            ' them; the query itself builds each DROP statement.
            Dim dtGroup2 As DataTable = talderexDbsTool.GetListTable( _
                    "SELECT TRIGGER_SCHEMA tblschema, CONCAT('DROP TRIGGER  IF EXISTS ', TRIGGER_NAME, ';') as dropStr FROM  INFORMATION_SCHEMA.TRIGGERS WHERE ACTION_TIMING = 'AFTER' AND SUBSTRING(TRIGGER_NAME, 1, 10) = 'BACKUPLOG_'", 1)
            Dim dtGroup3 As DataTable = talderexDbsTool.GetListTable( _
                    "SELECT TRIGGER_SCHEMA tblschema, CONCAT('DROP TRIGGER  IF EXISTS ', TRIGGER_NAME, ';') as dropStr FROM  INFORMATION_SCHEMA.TRIGGERS WHERE ACTION_TIMING = 'BEFORE' AND SUBSTRING(TRIGGER_NAME, 1, 12) = 'BACKUPBLOCK_'", 1)
            ' Both queries return the same two columns, so Merge appends the block triggers to the
            ' log triggers.
            If dtGroup3.Rows.Count > 0 Then dtGroup2.Merge(dtGroup3)

            ' With no such triggers the method returns here, leaving the freshly created empty
            ' file in place.
            If dtGroup2.Rows.Count = 0 Then Return Nothing

            Dim dvGroup As DataView = dtGroup2.DefaultView
            Dim sGroup As DataTable = dvGroup.ToTable(True, "tblschema")
            'progressbars
            talderexDB.pb1.Maximum = dvGroup.ToTable(True, "tblschema").Rows.Count
            talderexDB.pb1.Value = 0

            Dim sw As New StreamWriter(System.IO.File.Open(fileName1, FileMode.OpenOrCreate))
            Using sw

                ' No DELIMITER change is needed, since the DROP statements have no bodies and end
                ' in plain semicolons.
                For Each drGroup As DataRow In dvGroup.ToTable(True, "tblschema").Rows
                    Select Case drGroup.Item("tblschema").ToString.ToLower
                        Case "mysql", "sys"
                        Case Else
                            sw.WriteLine("USE `" + drGroup.Item("tblschema").ToString.ToLower + "`;")

                            Dim sGroup2 As DataTable = dtGroup2.Select("tblschema = '" & drGroup.Item("tblschema").ToString.ToLower & "'").CopyToDataTable
                            ' pb2 counts the triggers of the current schema, while pb1 counts the
                            ' schemas.
                            talderexDB.pb2.Value = 0
                            talderexDB.pb2.Maximum = sGroup2.Rows.Count
                            For Each drGroup22 As DataRow In sGroup2.Rows
                                talderexDB.pb2.Value += 1
                                sw.WriteLine(drGroup22.Item("dropStr"))
                            Next
                            sw.WriteLine(" ")

                            talderexDB.pb1.Value += 1

                    End Select
                Next
            End Using
            sw.Close()

            Return Nothing

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

#End Region


End Class
