' Generates MySQL trigger scripts that fill numbering columns automatically when rows are
' inserted. Each function reads the database's table list through dbsUtil.schema_table and treats
' column 2 of each row as a table name. For each table it asks information_schema whether a given
' column exists, and writes a DROP/CREATE TRIGGER pair for each match into a file named after the
' database in a Scripts folder. All three share the same order: resolve the folder, recreate the
' file empty, write the DELIMITER and USE header, loop over the tables while advancing pb1, then
' restore the delimiter. The generated triggers take the next number as the column's current MAX
' plus one. Errors go to talderexErrorHandler and every path returns Nothing.
Imports System.IO
Imports vallaDex.clsFTP
Imports vallaDex.wsFtp

Imports System.Net.Mail
Imports renriZa
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes &lt;dbsName&gt;_trigger_mino.sql with a BEFORE INSERT and a BEFORE UPDATE
    ''' receipt-number trigger for every table that has an mcash and a mino column. Returns Nothing on success
    ''' and failure alike, and errors go only to talderexErrorHandler.
    ''' </summary>
    Function scriptRefnoTrigger(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)
        Dim rsTables As DataTable = New DataTable
        Dim sSql, scriptFile As String
        Dim sw As StreamWriter
        Dim folder As String
        Dim rsTab As DataTable
        Dim srefno As String
        Try
            sSql = ""
            ' Column 2 of each returned row is used below as the table name.
            rsTables = dbsUtil.schema_table(dbsName, "tables", "")
            'MAIN
            pb2.Maximum = rsTables.Rows.Count
            ' pb2 is only sized and reset here; the per-table progress in the loop goes to pb1.
            pb2.Value = 0

            folder = scriptFolder
            ' In VB, comparing a String to Nothing is also true for "", so an empty scriptFolder
            ' falls back to the default path too.
            If folder = Nothing Then
                folder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            End If
            scriptFile = My.Computer.FileSystem.CombinePath(folder, String.Concat(dbsName, "_trigger_mino.sql"))
            If Directory.Exists(folder) = False Then
                Directory.CreateDirectory(folder)
            End If
            ' Any earlier script is deleted and an empty file is created; disposing the FileStream
            ' releases its handle so File.Open can reopen the file for the writer, which then
            ' starts at offset zero.
            If File.Exists(scriptFile) Then ' Create file 
                File.Delete(scriptFile)
            End If
            Dim fs As FileStream = File.Create(scriptFile)
            fs.Dispose()
            sw = New StreamWriter(File.Open(scriptFile, FileMode.OpenOrCreate))
            Using sw
                ' DELIMITER is a mysql client directive: with $$ as the terminator, the semicolons
                ' inside trigger bodies do not end the statement, so the script is meant for a
                ' client that understands it.
                sw.WriteLine("DELIMITER $$")
                sw.WriteLine("USE `" & dbsName & "`$$")
                sw.WriteLine(" ")
                pb1.Value = 0
                pb1.Maximum = rsTables.Rows.Count
                For Each rows As DataRow In rsTables.Rows
                    pb1.Value = pb1.Value + 1
                    ' Single quotes in the schema and table names are doubled so they cannot end
                    ' the string literal early.
                    sSql = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & dbsName.Replace("'", "''") & "' AND " & _
                                         "TABLE_NAME = '" & rows(2).ToString.Replace("'", "''") & "' AND " & _
                                         "COLUMN_NAME IN ('mcash')"
                    rsTab = talderexDbsTool.GetListTable(sSql)
                    ' Tables without an mcash column are skipped before the second lookup.
                    If rsTab.Rows.Count = 0 Then
                        Continue For
                    End If
                    Dim mcashVal As String = String.Empty
                    mcashVal += rsTab.Rows(0)("COLUMN_NAME").ToString

                    ' The result is the generated WHERE condition; for example "" becomes "mcash",
                    ' then "mcash = NEW.mcash", so each payment type keeps its own counter.
                    mcashVal = mcashVal & " = NEW." & rsTab.Rows(0)("COLUMN_NAME").ToString

                    sSql = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & dbsName.Replace("'", "''") & "' AND " & _
                                         "TABLE_NAME = '" & rows(2).ToString.Replace("'", "''") & "' AND " & _
                                         "COLUMN_NAME IN ('mino')"
                    rsTab = talderexDbsTool.GetListTable(sSql)
                    srefno = String.Empty
                    If rsTab.Rows.Count <> 0 Then
                        srefno = rsTab.Rows(0)("COLUMN_NAME").ToString
                    Else
                        ' A table needs both columns; with mcash but no mino, no trigger is
                        ' written for it.
                        Continue For
                    End If

                    ' DROP IF EXISTS lets the script be run again over triggers it created
                    ' earlier.
                    sw.WriteLine("DROP TRIGGER IF EXISTS `" & rows(2) & "_bi_mino`$$")
                    ' CURRENT_USER makes whoever runs the script the definer, so that account
                    ' needs read access to the table in the talderex database.
                    sw.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                    sw.WriteLine("`" & rows(2) & "_bi_mino`")
                    sw.WriteLine("BEFORE INSERT ON `" & rows(2) & "` FOR EACH ROW")
                    sw.WriteLine("BEGIN")
                    sw.WriteLine("DECLARE newino VARCHAR(15);")
                    ' The database year and company id are concatenated as literals now, so the
                    ' generated script stays tied to the values galreniaDictionary holds when it
                    ' is written.
                    sw.WriteLine("SELECT flddescription INTO @statflag FROM `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0011", , "TableFinancialYear") & "` " & _
                                 "WHERE fldid = '" & galreniaDictionary("databaseYear") & "' AND " & _
                                 "fldtype = '" & galreniaDictionary("companyId") & "'" & _
                                 ";")
                    ' Only the first comma-separated field of flddescription is compared; when it
                    ' is SYNC, the trigger leaves mino exactly as supplied.
                    sw.WriteLine("IF SUBSTRING_INDEX(@statflag, ',', 1) <> 'SYNC' THEN")
                    sw.WriteLine("SELECT  CASE ")
                    ' Example: if the highest Cash number is CAS-00000041, SUBSTRING_INDEX keeps
                    ' 00000041, adding 1 gives 42, and LPAD returns CAS-00000042. With no Cash
                    ' rows, COALESCE turns the NULL MAX into 0, giving CAS-00000001. MAX compares
                    ' strings, which matches numeric order only while the numbers stay at 8
                    ' zero-padded digits.
                    sw.WriteLine("WHEN NEW.mcash = 'Cash' THEN CONCAT('CAS-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Card' THEN CONCAT('CRD-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Cheque' THEN CONCAT('CHQ-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Credit' THEN CONCAT('CDT-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Transfer' THEN CONCAT('TRF-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    ' With an mcash value outside the five listed, CASE yields NULL, so newino and
                    ' then mino become NULL.
                    sw.WriteLine("END INTO newino FROM " & rows(2) & " WHERE " & mcashVal & ";")
                    sw.WriteLine("SET NEW." & srefno & " = newino;")
                    sw.WriteLine("END IF;")
                    sw.WriteLine("END$$")
                    sw.WriteLine(" ")
                    sw.WriteLine("DROP TRIGGER IF EXISTS `" & rows(2) & "_bu_mino`$$")
                    sw.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                    sw.WriteLine("`" & rows(2) & "_bu_mino`")
                    sw.WriteLine("BEFORE UPDATE ON `" & rows(2) & "` FOR EACH ROW")
                    sw.WriteLine("BEGIN")
                    sw.WriteLine("DECLARE newino VARCHAR(15);")
                    sw.WriteLine("SELECT flddescription INTO @statflag FROM `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0011", , "TableFinancialYear") & "` " & _
                                 "WHERE fldid = '" & galreniaDictionary("databaseYear") & "' AND " & _
                                 "fldtype = '" & galreniaDictionary("companyId") & "'" & _
                                 ";")
                    sw.WriteLine("IF SUBSTRING_INDEX(@statflag, ',', 1) <> 'SYNC' THEN")
                    ' Renumbering happens only when the payment type changes. If either side is
                    ' NULL, the comparison is NULL and the branch is not taken.
                    sw.WriteLine("IF NOT OLD.mcash = NEW.mcash THEN ")
                    sw.WriteLine("SELECT  CASE ")
                    sw.WriteLine("WHEN NEW.mcash = 'Cash' THEN CONCAT('CAS-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Card' THEN CONCAT('CRD-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Cheque' THEN CONCAT('CHQ-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Credit' THEN CONCAT('CDT-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    sw.WriteLine("WHEN NEW.mcash = 'Transfer' THEN CONCAT('TRF-', LPAD(COALESCE(MAX(SUBSTRING_INDEX(" & srefno & ", '-', -1)), 0) + 1, 8, '0')) ")
                    ' The counter is read from rows of the new payment type, so a row moved from
                    ' Cash to Card receives the next CRD number.
                    sw.WriteLine("END INTO newino FROM " & rows(2) & " WHERE " & mcashVal & ";")
                    sw.WriteLine("SET NEW." & srefno & " = newino;")
                    sw.WriteLine("END IF;")
                    sw.WriteLine("END IF;")
                    sw.WriteLine("END$$")
                    sw.WriteLine(" ")
                Next
                ' Restores the default terminator so later statements in the same client session
                ' end with a semicolon again.
                sw.WriteLine("DELIMITER ;")

            End Using
            sw.Close()

            pb1.Value = 0
            Return Nothing
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try


    End Function
    ''' <summary>
    ''' Writes &lt;dbsName&gt;_trigger_autono.sql with a BEFORE INSERT trigger that sets mautono or
    ''' dautono to one more than that column's current maximum. It has the same file handling and
    ''' error path as scriptRefnoTrigger.
    ''' </summary>
    Function scriptAutonoTrigger(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)
        Dim rsTables As DataTable = New DataTable
        Dim sSql, scriptFile As String
        Dim sw As StreamWriter
        Dim folder As String
        Dim rsTab As DataTable
        Dim srefno As String
        Try
            sSql = ""
            rsTables = dbsUtil.schema_table(dbsName, "tables", "")
            'MAIN
            pb2.Maximum = rsTables.Rows.Count
            pb2.Value = 0

            folder = scriptFolder
            If folder = Nothing Then
                folder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            End If
            scriptFile = My.Computer.FileSystem.CombinePath(folder, String.Concat(dbsName, "_trigger_autono.sql"))
            If Directory.Exists(folder) = False Then
                Directory.CreateDirectory(folder)
            End If
            If File.Exists(scriptFile) Then ' Create file 
                File.Delete(scriptFile)
            End If
            Dim fs As FileStream = File.Create(scriptFile)
            fs.Dispose()
            sw = New StreamWriter(File.Open(scriptFile, FileMode.OpenOrCreate))
            Using sw
                sw.WriteLine("DELIMITER $$")
                sw.WriteLine("USE `" & dbsName & "`$$")
                sw.WriteLine(" ")
                pb1.Value = 0
                pb1.Maximum = rsTables.Rows.Count
                For Each rows As DataRow In rsTables.Rows
                    pb1.Value = pb1.Value + 1
                    ' Both candidate columns are queried at once; with no ORDER BY, a table
                    ' holding both gets a trigger only for whichever row comes back first.
                    sSql = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & dbsName.Replace("'", "''") & "' AND " & _
                                         "TABLE_NAME = '" & rows(2).ToString.Replace("'", "''") & "' AND " & _
                                         "COLUMN_NAME IN ('mautono', 'dautono')"
                    rsTab = talderexDbsTool.GetListTable(sSql)
                    If rsTab.Rows.Count = 0 Then
                        Continue For
                    End If
                    srefno = rsTab.Rows(0)("COLUMN_NAME").ToString
                    Select Case srefno
                        ' The query already limits COLUMN_NAME to these two names, so any row that
                        ' reaches here matches this case.
                        Case "mautono", "dautono"
                            sw.WriteLine("DROP TRIGGER IF EXISTS `" & rows(2) & "_bi_autono`$$")
                            sw.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            sw.WriteLine("`" & rows(2) & "_bi_autono`")
                            sw.WriteLine("BEFORE INSERT ON `" & rows(2) & "` FOR EACH ROW")
                            sw.WriteLine("BEGIN")
                            sw.WriteLine("DECLARE newautono INT;")
                            ' Example: with a current MAX of 17 the new row gets 18; an empty
                            ' table gets COALESCE(NULL, 0) + 1 = 1. Any value supplied on insert
                            ' is overwritten.
                            sw.WriteLine("SELECT  COALESCE(MAX(" & srefno & "), 0) + 1 INTO newautono FROM " & rows(2) & ";")
                            sw.WriteLine("SET NEW." & srefno & " = newautono;")
                            sw.WriteLine("END$$")
                            sw.WriteLine(" ")
                    End Select
                Next
                sw.WriteLine("DELIMITER ;")

            End Using
            sw.Close()

            pb1.Value = 0
            Return Nothing
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try


    End Function
    ''' <summary>
    ''' Writes &lt;dbsName&gt;_trigger_branchno.sql with a BEFORE INSERT trigger that builds mbrtno
    ''' from the inserted row's mtno, a branch code looked up in the terminal table, and a
    ''' per-branch counter.
    ''' </summary>
    Function scriptBranchnoTrigger(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing)
        Dim rsTables As DataTable = New DataTable
        Dim sSql, scriptFile As String
        Dim sw As StreamWriter
        Dim folder As String
        Dim rsTab As DataTable
        Dim srefno As String
        Try
            sSql = ""
            rsTables = dbsUtil.schema_table(dbsName, "tables", "")
            'MAIN
            pb2.Maximum = rsTables.Rows.Count
            pb2.Value = 0

            folder = scriptFolder
            If folder = Nothing Then
                folder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            End If
            scriptFile = My.Computer.FileSystem.CombinePath(folder, String.Concat(dbsName, "_trigger_branchno.sql"))
            If Directory.Exists(folder) = False Then
                Directory.CreateDirectory(folder)
            End If
            If File.Exists(scriptFile) Then ' Create file 
                File.Delete(scriptFile)
            End If
            Dim fs As FileStream = File.Create(scriptFile)
            fs.Dispose()
            sw = New StreamWriter(File.Open(scriptFile, FileMode.OpenOrCreate))
            Using sw
                sw.WriteLine("DELIMITER $$")
                sw.WriteLine("USE `" & dbsName & "`$$")
                sw.WriteLine(" ")
                pb1.Value = 0
                pb1.Maximum = rsTables.Rows.Count
                For Each rows As DataRow In rsTables.Rows
                    pb1.Value = pb1.Value + 1
                    sSql = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & dbsName.Replace("'", "''") & "' AND " & _
                                         "TABLE_NAME = '" & rows(2).ToString.Replace("'", "''") & "' AND " & _
                                         "COLUMN_NAME IN ('mbrtno')"
                    ' Only the mbrtno column qualifies, and the generated trigger also reads
                    ' NEW.mtno, so target tables must have both columns.
                    rsTab = talderexDbsTool.GetListTable(sSql)
                    If rsTab.Rows.Count = 0 Then
                        Continue For
                    End If
                    srefno = rsTab.Rows(0)("COLUMN_NAME").ToString
                    Select Case srefno
                        Case "mbrtno"
                            sw.WriteLine("DROP TRIGGER IF EXISTS `" & rows(2) & "_bi_brtno`$$")
                            sw.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            sw.WriteLine("`" & rows(2) & "_bi_brtno`")
                            sw.WriteLine("BEFORE INSERT ON `" & rows(2) & "` FOR EACH ROW")
                            sw.WriteLine("BEGIN")
                            sw.WriteLine("DECLARE newsno VARCHAR(15);")
                            ' The branch code is the fldtype of the terminal row whose fldgroup
                            ' equals characters 3–4 of NEW.mtno.
                            sw.WriteLine("SELECT fldtype INTO @branch FROM `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0010", _
                                     "Company", "TableTerminal") & "` " & _
                                     "WHERE fldgroup = SUBSTRING(NEW.mtno, 3, 2);")
                            ' Layout: 2 characters from mtno, then the branch, then '-', then 8
                            ' digits starting at position 8. Example: mtno AB07…, branch BR01,
                            ' highest existing BR01 number ending in 00000009 gives
                            ' ABBR01-00000010. The counter filter takes 4 characters from position
                            ' 3, so branches share counters correctly only when codes are 4
                            ' characters; a NULL @branch makes CONCAT return NULL.
                            sw.WriteLine("SELECT CONCAT(SUBSTRING(NEW.mtno, 1, 2), @branch, '-', LPAD(COALESCE(MAX(SUBSTRING(`mbrtno`, 8)), 0) + 1, 8, '0')) INTO newsno FROM " & rows(2) & " WHERE SUBSTRING(`mbrtno`, 3, 4) = @branch;")
                            sw.WriteLine("SET NEW." & srefno & " = newsno;")
                            sw.WriteLine("END$$")
                            sw.WriteLine(" ")
                    End Select
                Next
                sw.WriteLine("DELIMITER ;")

            End Using
            sw.Close()


            pb1.Value = 0
            ' The function has no declared return type, so callers get Nothing whether or not the
            ' script was written.
            Return Nothing
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try


    End Function

End Class
