' Generates, for each table of a MySQL database, a .sql script that drops and recreates posting
' triggers, so that voucher detail rows are mirrored into account balance, ledger and aging tables
' in other schemas. The single function walks the table list and writes one file per table in the
' script folder. Only the payment and receipt voucher detail tables get trigger text: an
' after-insert trigger that posts, an after-delete trigger that reverses, and an after-update
' trigger that reverses the old row and then posts the new one. Table names per account group come
' from lookup lists in renriZa.renriZaVariables, read through talderexGV.talderexListObject, and
' schema names come from talderexGV.talderexDatabaseName. Progress is shown on the form's pb1 bar,
' and any exception goes to the shared error handler.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "SCRIPTS"
    ''' <summary>
    ''' Builds the trigger scripts for every table of dbsName and always returns Nothing; its only
    ''' results are the .sql files on disk and the progress bar movement. No SQL is executed here:
    ''' the files must be run later by a client that understands the DELIMITER command. scriptFolder
    ''' chooses the output folder, and when it is omitted the configured tools path plus "\Scripts"
    ''' is used instead.
    ''' </summary>
    Public Function scriptTransactionTrigger(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing) As Object
        Dim dtbTables As New DataTable

        Try

            Dim scriptPath As String = ""
            ' The table list comes from the schema helper. Each row's third column, row(2), is
            ' treated as the table name throughout, both for the output file name and for the
            ' trigger target.
            dtbTables = dbsUtil.schema_table(dbsName, "tables", "")
            ' Both bars get the table count as their maximum, but only pb1 is advanced inside the
            ' loop, one step per table, so its Value never passes its Maximum.
            pb2.Maximum = dtbTables.Rows.Count
            pb2.Value = 0

            Dim ForlderScript As String = String.Empty
            Dim ForlderFile As String = String.Empty

            ForlderScript = scriptFolder

            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string, so both an omitted and an empty scriptFolder fall back to the default path.
            If ForlderScript = Nothing Then
                ' The default folder is the value looked up in the initialization list under the
                ' talderexPath and ToolsPath keys, with "\Scripts" appended.
                ForlderScript = talderexGV.talderexListObject(renriZa.renriZaVariables.mlistInitialize,
                                                                                   "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"
            End If

            pb1.Value = 0
            pb1.Maximum = dtbTables.Rows.Count

            ' One script file is produced per table, whether or not that table gets triggers.
            ' Tables other than the two voucher detail tables get a file holding only the
            ' DELIMITER and USE lines.
            For Each row As DataRow In dtbTables.Rows

                ' The bar is advanced before the file is written, so it counts the table currently
                ' being processed.
                pb1.Value += 1

                '* ******************************************************************************************************************************************************
                '* SCRIPT DDL TRIGGER
                '* ------------------------------------------------------------------------------------------------------------------------------------------------------
                ForlderFile = My.Computer.FileSystem.CombinePath(ForlderScript, row(2) + "_trigger_post.sql")

                ' The folder check runs on every pass, so the first table creates the folder and
                ' later checks find it already present.
                If Not System.IO.Directory.Exists(ForlderScript) Then
                    System.IO.Directory.CreateDirectory(ForlderScript)
                End If

                ' The old file is deleted and an empty one is created before opening, because
                ' FileMode.OpenOrCreate does not truncate. Without this, a shorter new script
                ' would leave trailing bytes of an older, longer one at the end of the file.
                If (System.IO.File.Exists(ForlderFile) = True) Then
                    System.IO.File.Delete(ForlderFile)
                End If
                System.IO.File.Create(ForlderFile).Dispose()

                Dim writeFile As System.IO.StreamWriter
                ' The writer wraps the FileStream, so disposing the writer at the end of the Using
                ' block also closes the file handle, including when an exception leaves the block
                ' early.
                writeFile = New System.IO.StreamWriter(System.IO.File.Open(ForlderFile, System.IO.FileMode.OpenOrCreate))

                Using writeFile

                    ' DELIMITER $$ lets the trigger bodies contain semicolon-terminated
                    ' statements. Every top-level statement emitted below therefore ends in $$,
                    ' and the final DELIMITER ; restores the default.
                    writeFile.WriteLine("DELIMITER $$")

                    ' Selecting the database first makes the unqualified table name in each ON
                    ' clause resolve inside dbsName; for example, AFTER INSERT ON
                    ' `acc_40_paymentvoucher_det` binds to that table in dbsName.
                    writeFile.WriteLine("USE `" & dbsName & "`$$")
                    writeFile.WriteLine(" ")

                    ' The "def" schema holds def_0000_defaults, the settings table that every
                    ' generated trigger reads its ENABLE switches from at run time. These switches
                    ' can therefore be changed without regenerating the scripts.
                    Dim dbGlobal As String = talderexGV.talderexDatabaseName("def")

                    ' Each code is an account group and becomes one WHEN branch. At run time the
                    ' trigger picks the branch by the first two characters of the detail row's
                    ' account code, so an account beginning "02" is posted against the group "02"
                    ' tables.
                    Dim stfDetails As String() = New String() {"01", "02", "03", "04"}
                    ' These hold per-group table names and per-voucher SQL fragments that are
                    ' spliced into the generated text; they are reassigned inside the loops before
                    ' each use.
                    Dim dctMst As String = String.Empty
                    Dim dctBal As String = String.Empty
                    Dim ledgerTable As String = String.Empty
                    Dim agingTable As String = String.Empty
                    Dim balanceSign As String = String.Empty
                    Dim debitAmount As String = String.Empty
                    Dim creditAmount As String = String.Empty
                    Dim addeb As String = String.Empty

                    ' Only the payment and receipt voucher detail tables receive triggers; for any
                    ' other table nothing is written between USE and DELIMITER ;.
                    Select Case row(2)
                        Case "acc_40_paymentvoucher_det", "acc_41_receiptvoucher_det"

                            ' The two tables differ only in the direction of posting: a payment
                            ' raises the closing balance and is recorded as a debit, while a
                            ' receipt lowers it and is recorded as a credit. The amounts are SQL
                            ' expressions, not numbers, so "NEW.damt" is copied verbatim into the
                            ' trigger text.
                            Select Case row(2)
                                Case "acc_40_paymentvoucher_det"
                                    balanceSign = "+"
                                    debitAmount = "NEW.damt"
                                    creditAmount = "0"
                                    ' addeb is written as a quoted literal into the aging row's
                                    ' adorc column, so both voucher kinds store 'adeb' there.
                                    addeb = "adeb"
                                Case "acc_41_receiptvoucher_det"
                                    balanceSign = "-"
                                    debitAmount = "0"
                                    creditAmount = "NEW.damt"
                                    addeb = "adeb"
                            End Select

                            '*==========================================================================================================================================
                            writeFile.WriteLine("DROP TRIGGER IF EXISTS `" & dbsName & "`.`" & row(2) & "_ai_post`$$")
                            ' DEFINER = CURRENT_USER makes the trigger run with the privileges of
                            ' whoever executes the script. That account must be able to write to
                            ' the mst and mjl schemas that the trigger body touches.
                            writeFile.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            writeFile.WriteLine("`" & dbsName & "`.`" & row(2) & "_ai_post` ")
                            ' AFTER INSERT posts each newly inserted detail row. The AFTER DELETE
                            ' and AFTER UPDATE triggers below undo and redo exactly what this one
                            ' writes, so all three must stay in step when any of them changes.
                            writeFile.WriteLine("AFTER INSERT ON `" & row(2) & "` FOR EACH ROW")
                            writeFile.WriteLine("BEGIN")

                            ' Posting is gated by two settings read at run time, 'Online Post
                            ' Accounts' and then 'Trigger Post Accounts', both in group '0034',
                            ' and both must equal ENABLE. The second SELECT reuses @fldvalue; in
                            ' MySQL a SELECT INTO that finds no row leaves the variable unchanged,
                            ' so a missing second setting keeps the ENABLE from the first.
                            writeFile.WriteLine(vbTab & "SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & "FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & "WHERE fldgroup ='0034' AND flddescription = 'Online Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine("    IF @fldvalue = 'ENABLE' THEN")

                            writeFile.WriteLine(vbTab & vbTab & "SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & vbTab & "FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & vbTab & "WHERE fldgroup ='0034' AND flddescription = 'Trigger Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "IF @fldvalue = 'ENABLE' THEN")

                            ' Only rows whose dpost is 'Post' affect balances, ledger and aging;
                            ' every other status is ignored by all three triggers.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & "IF NEW.dpost = 'Post' THEN")

                            ' When 'Post Value Date' is ENABLE, the value date is taken from the
                            ' matching header row's cvdate. Otherwise the ledger's vdat falls back
                            ' to the detail's ddate through the IF() in the VALUES list.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "SELECT fldvalue INTO @valuedate ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "FROM `" & dbGlobal & "`.`def_0000_defaults` ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "WHERE fldgroup ='0034' AND flddescription = 'Post Value Date';")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "IF @valuedate = 'ENABLE' THEN")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT cvdate INTO @cvdate")
                            ' The header table name is the detail table name with its last three
                            ' characters replaced by "cst", so "acc_40_paymentvoucher_det" becomes
                            ' "acc_40_paymentvoucher_cst". Only the pcurrent partition is
                            ' searched, keyed by the transaction number.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "FROM `" & dbsName & "`.`" & row(2).ToString.Substring(0, (row(2).ToString.Length) - 3) & "cst` PARTITION (`pcurrent`) ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE ctno = NEW.dtno;")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            ' A MySQL CASE statement with no matching WHEN raises an error. The
                            ' ELSE BEGIN END written after the loop is what lets rows with account
                            ' codes outside "01" to "04" pass without posting instead of failing
                            ' the insert.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "CASE SUBSTRING(NEW.dlcode, 1, 2)")

                            ' Each group's master, balance, ledger and aging table names are
                            ' looked up by its code. Adding a group therefore means adding its
                            ' code to stfDetails and matching entries in that list.
                            For Each loopSTFDetails In stfDetails

                                dctMst = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableMaster", "", "")
                                dctBal = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableBalance", "", "")
                                ledgerTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsLedger", "", "")
                                agingTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsAging", "", "")

                                ' listFile is the column list for the group's master table; below,
                                ' it supplies the names of the ledger-type and id columns used in
                                ' the aging check.
                                Dim listFile As List(Of renriZa.talderexRAFiles) =
                                    talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate,
                                                            "=", "List", loopSTFDetails, dctMst, "", "", "")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "WHEN '" & loopSTFDetails & "' THEN")

                                ' The balance update runs for every group and shifts fldclbal of
                                ' the account whose fldid equals the detail's account code. For a
                                ' payment of 250 the generated line is SET fldclbal = fldclbal +
                                ' NEW.damt, raising the balance by 250; a receipt of 250 lowers it
                                ' by 250.
                                writeFile.WriteLine("                       UPDATE `" & _
                                                    talderexGV.talderexDatabaseName("mst") & "`.`" & dctBal & "` ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab &
                                                    "SET fldclbal = fldclbal " & balanceSign & " NEW.damt")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE fldid = NEW.dlcode;")
                                writeFile.WriteLine(" ")

                                ' Groups 01 to 03 write the ten common ledger columns, while group
                                ' 04 adds mtrntype and mcounter, so its VALUES list has two more
                                ' entries.
                                Select Case loopSTFDetails

                                    Case "01", "02", "03"

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                                "`.`" & ledgerTable & "` PARTITION (`pcurrent`)")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(cod, tno, tsno, ino, dat, vdat, expl, deb, crd, post) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "VALUES (NEW.dlcode, NEW.dtno, NEW.dsno, NEW.dino, NEW.ddate, ")

                                        ' The vdat value is chosen in SQL at trigger time, not
                                        ' here: @cvdate when the value-date switch is ENABLE, else
                                        ' NEW.ddate. The debit and credit slots receive the
                                        ' fragments chosen for this table, for example "0,
                                        ' NEW.damt" for a receipt.
                                        writeFile.WriteLine("                        IF(@valuedate = 'ENABLE', @cvdate, NEW.ddate), " & _
                                                            "NEW.dexpl, " & debitAmount & ", " & creditAmount & ", NEW.dpost);")
                                    Case "04"
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                                                                            talderexGV.talderexDatabaseName("mjl") & _
                                                                                            "`.`" & ledgerTable & "` PARTITION (`pcurrent`) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "(cod, tno, tsno, ino, dat, vdat, expl, " & _
                                                                                  "deb, crd, post, mtrntype, mcounter) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "VALUES (NEW.dlcode, NEW.dtno, NEW.dsno, NEW.dino, NEW.ddate, ")

                                        writeFile.WriteLine("                        IF(@valuedate = 'ENABLE', @cvdate, NEW.ddate), " & _
                                                            "NEW.dexpl, ")

                                        ' mtrntype and mcounter take the first two and the next
                                        ' two characters of the transaction number, so a dtno
                                        ' starting "0512" stores "05" and "12".
                                        writeFile.WriteLine("                        " & debitAmount & ", " & _
                                                            creditAmount & ", NEW.dpost, SUBSTRING(NEW.dtno, 1, 2), SUBSTRING(NEW.dtno, 3, 2));")
                                End Select

                                writeFile.WriteLine(" ")

                                ' Aging entries exist only for groups 01 to 03, and only when the
                                ' account's master row marks its ledger type as 'Aging'; group 04
                                ' never gets one.
                                Select Case loopSTFDetails
                                    Case "01", "02", "03"
                                        ' The column names come from the values looked up for
                                        ' fldledgertype and fldid, keeping only the part before
                                        ' the first comma. The SELECT therefore uses whatever
                                        ' column the list names for that master table.
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "SELECT " & _
                                             talderexGV.talderexListObject(listFile, "=", "Value", loopSTFDetails, "", "", "", "fldledgertype").ToString.Split(",")(0) & " INTO @ldgtype ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "FROM `" & talderexGV.talderexDatabaseName("mst") & "`.`" & dctMst & "` ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "WHERE " & _
                                             talderexGV.talderexListObject(listFile, "=", "Value", loopSTFDetails, "", "", "", "fldid").ToString.Split(",")(0) & " = NEW.dlcode;")
                                        writeFile.WriteLine(" ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "IF @ldgtype = 'Aging' THEN")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                            talderexGV.talderexDatabaseName("mjl") & _
                                            "`.`" & agingTable & "` PARTITION (`pcurrent`) ")

                                        ' The aging row references itself: atno and ajno both get
                                        ' NEW.dtno, aino and ajino get NEW.dino, and atsno and
                                        ' ajsno get NEW.dispsno. The delete and update triggers
                                        ' rely on atno = ajno to find exactly these rows, so
                                        ' changing these values means changing those WHERE clauses
                                        ' too.
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(acode, atno, aino, adate, atsno, ajno, ajino, ajdate, ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab &
                                                            "ajsno, asno, aexpl, adeb, acrd, adisc, adorc, apost) ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(NEW.dlcode, NEW.dtno, NEW.dino, NEW.ddate, NEW.dispsno, NEW.dtno, NEW.dino, ")
                                        ' asno and adisc are fixed at 0, and adorc gets the quoted
                                        ' addeb literal.
                                        writeFile.WriteLine("                             NEW.ddate, NEW.dispsno, 0, NEW.dexpl, " & debitAmount & ", " & creditAmount & ", 0, '" & addeb & "', NEW.dpost);")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "END IF;")
                                        writeFile.WriteLine(" ")
                                End Select

                            Next
                            ' Emitted once after all WHEN branches, so the CASE always has an
                            ' ELSE; see the note on the CASE line.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE BEGIN END;")
                            writeFile.WriteLine(" ")

                            ' The closing lines unwind the blocks in reverse order: first the
                            ' CASE, then the dpost check, then the trigger switch and finally the
                            ' online switch.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "END CASE;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine("END$$")
                            writeFile.WriteLine(" ")

                            '*==========================================================================================================================================
                            writeFile.WriteLine("DROP TRIGGER IF EXISTS `" & dbsName & "`.`" & row(2) & "_ad_post`$$")
                            ' AFTER DELETE undoes what the insert trigger posted, using OLD values
                            ' and the same two switches. It does not read the value-date setting,
                            ' because the deletes match rows by number, not by date.
                            writeFile.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            writeFile.WriteLine("`" & dbsName & "`.`" & row(2) & "_ad_post` ")
                            writeFile.WriteLine("AFTER DELETE ON `" & row(2) & "` FOR EACH ROW")
                            writeFile.WriteLine("BEGIN")

                            writeFile.WriteLine(vbTab & "SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & "FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & "WHERE fldgroup ='0034' AND flddescription = 'Online Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine("    IF @fldvalue = 'ENABLE' THEN")

                            writeFile.WriteLine(vbTab & vbTab & "SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & vbTab & "FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & vbTab & "WHERE fldgroup ='0034' AND flddescription = 'Trigger Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "IF @fldvalue = 'ENABLE' THEN")

                            ' The reversal runs only when the deleted row was posted, matching the
                            ' insert trigger's rule that only 'Post' rows were applied.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & "IF OLD.dpost = 'Post' THEN")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "CASE SUBSTRING(OLD.dlcode, 1, 2)")

                            For Each loopSTFDetails In stfDetails

                                dctMst = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableMaster", "", "")
                                dctBal = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableBalance", "", "")
                                ledgerTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsLedger", "", "")
                                agingTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsAging", "", "")

                                Dim listFile As List(Of renriZa.talderexRAFiles) =
                                    talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate,
                                                            "=", "List", loopSTFDetails, dctMst, "", "", "")

                                Select Case loopSTFDetails
                                    Case "01", "02", "03", "04"
                                        debitAmount = "NEW.damt"
                                        creditAmount = "0"
                                        addeb = "adeb"
                                End Select

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "WHEN '" & loopSTFDetails & "' THEN")

                                writeFile.WriteLine("                       UPDATE `" & _
                                                    talderexGV.talderexDatabaseName("mst") & "`.`" & dctBal & "` ")

                                ' The sign is flipped from the insert direction so that the delete
                                ' cancels the insert. A payment of 100 added 100 on insert, and
                                ' deleting it subtracts OLD.damt, restoring the original fldclbal.
                                ' balanceSign still holds the value set for this table above.
                                writeFile.WriteLine("                       SET fldclbal = fldclbal " & If(balanceSign = "+", "-", "+") & " OLD.damt ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE fldid = OLD.dlcode;")
                                writeFile.WriteLine(" ")

                                ' Ledger rows are removed for every group by transaction number
                                ' and sequence, the same tno and tsno that the insert wrote from
                                ' dtno and dsno.
                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DELETE FROM `" & _
                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                "`.`" & ledgerTable & "` PARTITION (`pcurrent`) ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE tno = OLD.dtno AND tsno = OLD.dsno;")

                                Select Case loopSTFDetails

                                    ' Aging rows exist only for groups 01 to 03, so only those
                                    ' groups get this delete. It matches the self-referencing rows
                                    ' the insert wrote, where atno equals ajno, and rows in which
                                    ' atno differs from ajno are not touched. No ledger-type check
                                    ' is needed, because deleting a row that was never inserted
                                    ' changes nothing.
                                    Case "01", "02", "03"

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DELETE FROM `" & _
                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                "`.`" & agingTable & "` PARTITION (`pcurrent`) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE atno = OLD.dtno AND atsno = OLD.dispsno AND atno = ajno;")

                                End Select
                                writeFile.WriteLine(" ")

                            Next

                            ' ELSE BEGIN END and END CASE close the reversal CASE, and the three
                            ' END IF lines then close the dpost, trigger and online checks.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE BEGIN END;")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "END CASE;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine("END$$")
                            writeFile.WriteLine(" ")

                            '*==========================================================================================================================================
                            writeFile.WriteLine("DROP TRIGGER IF EXISTS `" & dbsName & "`.`" & row(2) & "_au_post`$$")
                            ' AFTER UPDATE combines the other two: it first reverses the old row
                            ' exactly as the delete trigger does, then posts the new row as the
                            ' insert trigger does. A change of amount, account or status therefore
                            ' nets out.
                            writeFile.WriteLine("CREATE DEFINER = CURRENT_USER TRIGGER ")
                            writeFile.WriteLine("`" & dbsName & "`.`" & row(2) & "_au_post` ")
                            writeFile.WriteLine("AFTER UPDATE ON `" & row(2) & "` FOR EACH ROW")
                            writeFile.WriteLine("BEGIN")

                            ' The whole body is skipped unless updated_at changed. If either value
                            ' is NULL the comparison yields NULL and the IF is false, so an update
                            ' that leaves updated_at unchanged or NULL posts nothing.
                            writeFile.WriteLine(vbTab & "IF NOT OLD.updated_at = NEW.updated_at THEN")

                            writeFile.WriteLine(vbTab & "    SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & "    FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & "    WHERE fldgroup ='0034' AND flddescription = 'Online Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & "    IF @fldvalue = 'ENABLE' THEN")

                            writeFile.WriteLine(vbTab & "        SELECT fldvalue INTO @fldvalue ")
                            writeFile.WriteLine(vbTab & vbTab & "    FROM `" & dbGlobal & "`.`def_0000_defaults`")
                            writeFile.WriteLine(vbTab & vbTab & "    WHERE fldgroup ='0034' AND flddescription = 'Trigger Post Accounts';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "    IF @fldvalue = 'ENABLE' THEN")

                            ' The reversal half is gated by OLD.dpost and uses only OLD columns,
                            ' like the delete trigger.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & "    IF OLD.dpost = 'Post' THEN")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    CASE SUBSTRING(OLD.dlcode, 1, 2)")

                            For Each loopSTFDetails In stfDetails

                                dctMst = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableMaster", "", "")
                                dctBal = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableBalance", "", "")
                                ledgerTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsLedger", "", "")
                                agingTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsAging", "", "")

                                Dim listFile As List(Of renriZa.talderexRAFiles) =
                                    talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate,
                                                            "=", "List", loopSTFDetails, dctMst, "", "", "")

                                Select Case loopSTFDetails
                                    Case "01", "02", "03", "04"
                                        debitAmount = "NEW.damt"
                                        creditAmount = "0"
                                        addeb = "adeb"
                                End Select

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "        WHEN '" & loopSTFDetails & "' THEN")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "            UPDATE `" & _
                                                    talderexGV.talderexDatabaseName("mst") & "`.`" & dctBal & "` ")

                                ' When a posted payment's amount changes from 100 to 150, this
                                ' reversal subtracts 100 and the re-posting below adds 150, for a
                                ' net change of +50.
                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab &
                                                    "            SET fldclbal = fldclbal " & If(balanceSign = "+", "-", "+") & " OLD.damt ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    WHERE fldid = OLD.dlcode;")
                                writeFile.WriteLine(" ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    DELETE FROM `" & _
                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                "`.`" & ledgerTable & "` PARTITION (`pcurrent`) ")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    WHERE tno = OLD.dtno AND tsno = OLD.dsno;")

                                Select Case loopSTFDetails

                                    Case "01", "02", "03"

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    DELETE FROM `" & _
                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                "`.`" & agingTable & "` PARTITION (`pcurrent`) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    WHERE atno = OLD.dtno AND atsno = OLD.dispsno AND atno = ajno;")

                                End Select
                                writeFile.WriteLine(" ")

                            Next

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE BEGIN END;")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "END CASE;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            ' The re-posting half is emitted after the reversal's END IF, so it is
                            ' still inside both switches. It runs whenever the new row is 'Post',
                            ' whether or not the old one was.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "IF NEW.dpost = 'Post' THEN")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    SELECT fldvalue INTO @valuedate ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    FROM `" & dbGlobal & "`.`def_0000_defaults` ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    WHERE fldgroup ='0034' AND flddescription = 'Post Value Date';")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    IF @valuedate = 'ENABLE' THEN")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "        SELECT cvdate INTO @cvdate")
                            ' Uses the same header-name derivation as the insert trigger. The
                            ' value date is read again here because this branch runs independently
                            ' of the reversal.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "        FROM `" & dbsName & "`.`" & row(2).ToString.Substring(0, (row(2).ToString.Length) - 3) & "cst` PARTITION (`pcurrent`) ")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "        WHERE ctno = NEW.dtno;")
                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "    END IF;")
                            writeFile.WriteLine(" ")

                            ' A second CASE on the new account code means that moving a detail row
                            ' to another group reverses it in the old group and posts it in the
                            ' new one.
                            writeFile.WriteLine("                   CASE SUBSTRING(NEW.dlcode, 1, 2)")

                            For Each loopSTFDetails In stfDetails

                                dctMst = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableMaster", "", "")
                                dctBal = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "TableBalance", "", "")
                                ledgerTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsLedger", "", "")
                                agingTable = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus,
                                                                                      "=", "Value", loopSTFDetails, "", "AccountsAging", "", "")

                                Dim listFile As List(Of renriZa.talderexRAFiles) =
                                    talderexGV.talderexListObject(renriZa.renriZaVariables.dlistDBupdate,
                                                            "=", "List", loopSTFDetails, dctMst, "", "", "")

                                Select Case loopSTFDetails
                                    Case "01", "02", "03", "04"
                                        ' The reversal loops above set debitAmount and
                                        ' creditAmount to "NEW.damt" and "0" for every group, so
                                        ' the direction is rebuilt here from balanceSign. For a
                                        ' receipt ("-"), debit becomes "0" and credit becomes
                                        ' "NEW.damt", matching what the insert trigger writes.
                                        debitAmount = If(balanceSign = "+", "NEW.damt", "0")
                                        creditAmount = If(balanceSign = "+", "0", "NEW.damt")
                                        addeb = "adeb"
                                End Select

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "WHEN '" & loopSTFDetails & "' THEN")

                                writeFile.WriteLine("                     UPDATE `" & _
                                                    talderexGV.talderexDatabaseName("mst") & "`.`" & dctBal & "` ")

                                ' Applies the new amount in the table's own direction, mirroring
                                ' the reversal above.
                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab &
                                                    "SET fldclbal = fldclbal " & balanceSign & " NEW.damt")

                                writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE fldid = NEW.dlcode;")
                                writeFile.WriteLine(" ")

                                Select Case loopSTFDetails

                                    Case "01", "02", "03"

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                                                                                talderexGV.talderexDatabaseName("mjl") & _
                                                                                                "`.`" & ledgerTable & "` PARTITION (`pcurrent`)")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(cod, tno, tsno, ino, dat, vdat, expl, deb, crd, post) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "VALUES (NEW.dlcode, NEW.dtno, NEW.dsno, NEW.dino, NEW.ddate, ")

                                        writeFile.WriteLine("                        IF(@valuedate = 'ENABLE', @cvdate, NEW.ddate), " & _
                                                            "NEW.dexpl, " & debitAmount & ", " & creditAmount & ", NEW.dpost);")
                                    Case "04"
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                                            talderexGV.talderexDatabaseName("mjl") & _
                                                            "`.`" & ledgerTable & "` PARTITION (`pcurrent`) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "(cod, tno, tsno, ino, dat, vdat, expl, " & _
                                                            "deb, crd, post, mtrntype, mcounter) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "VALUES (NEW.dlcode, NEW.dtno, NEW.dsno, NEW.dino, NEW.ddate, ")

                                        writeFile.WriteLine("                        IF(@valuedate = 'ENABLE', @cvdate, NEW.ddate), " & _
                                                            "NEW.dexpl, ")

                                        writeFile.WriteLine("                        " & debitAmount & ", " & _
                                                            creditAmount & ", NEW.dpost, SUBSTRING(NEW.dtno, 1, 2), SUBSTRING(NEW.dtno, 3, 2));")
                                End Select

                                writeFile.WriteLine(" ")

                                ' Follows the same aging rule as the insert trigger: groups 01 to
                                ' 03 only, and only for accounts whose ledger type reads 'Aging'.
                                Select Case loopSTFDetails
                                    Case "01", "02", "03"
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "SELECT " & _
                                                            talderexGV.talderexListObject(listFile, "=", "Value", loopSTFDetails, "", "", "", "fldledgertype").ToString.Split(",")(0) & " INTO @ldgtype ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "FROM `" & talderexGV.talderexDatabaseName("mst") & "`.`" & dctMst & "` ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "WHERE " & _
                                            talderexGV.talderexListObject(listFile, "=", "Value", loopSTFDetails, "", "", "", "fldid").ToString.Split(",")(0) & " = NEW.dlcode;")
                                        writeFile.WriteLine(" ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & "IF @ldgtype = 'Aging' THEN")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "INSERT INTO `" & _
                                            talderexGV.talderexDatabaseName("mjl") & _
                                            "`.`" & agingTable & "` PARTITION (`pcurrent`) ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(acode, atno, aino, adate, atsno, ajno, ajino, ajdate, ")

                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab &
                                                            "ajsno, asno, aexpl, adeb, acrd, adisc, adorc, apost) ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES ")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                            "(NEW.dlcode, NEW.dtno, NEW.dino, NEW.ddate, NEW.dispsno, NEW.dtno, NEW.dino, ")
                                        writeFile.WriteLine("                             NEW.ddate, NEW.dispsno, 0, NEW.dexpl, " & debitAmount & ", " & creditAmount & ", 0, '" & addeb & "', NEW.dpost);")
                                        writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "END IF;")
                                        writeFile.WriteLine(" ")
                                End Select

                            Next

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE BEGIN END;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & vbTab & vbTab & "END CASE;")
                            writeFile.WriteLine(" ")

                            ' This trigger has one more END IF than the others: after closing the
                            ' NEW.dpost, trigger and online checks, it closes the outer updated_at
                            ' test.
                            writeFile.WriteLine(vbTab & vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine(vbTab & "END IF;")
                            writeFile.WriteLine(" ")

                            writeFile.WriteLine("END$$")
                            writeFile.WriteLine(" ")
                            '*==========================================================================================================================================

                    End Select

                    ' Written for every table, so each script restores the default delimiter even
                    ' when it holds no trigger.
                    writeFile.WriteLine("DELIMITER ;")

                End Using

                writeFile.Close()

            Next

            ' pb1 is reset once all tables are done. The function reports success only through the
            ' absence of an error, since it returns Nothing on both paths.
            pb1.Value = 0
            Return Nothing

        Catch ex As Exception
            ' Any failure, such as an unwritable folder, goes to the shared handler and the method
            ' still returns Nothing. Files written for earlier tables stay on disk, and the
            ' current one may be incomplete.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

#End Region

End Class
