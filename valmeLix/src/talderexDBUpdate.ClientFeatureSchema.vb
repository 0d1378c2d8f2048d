' Builds MySQL table, partition and seed statements for optional per-client features and assigns
' each statement's text to ra under a descriptive label key. A range-partition clause is first
' copied from the layout of acc_40_paymentvoucher_mst, or from a two-partition fallback. That one
' string is reused by every partition ALTER that follows, so all tables partitioned here share the
' same partition names and bounds. Four blocks, for accounting entries, the web portal,
' consolidated invoices and consignment, run only when a comma-separated list read from rafiles
' contains galreniaDictionary("clientName"), compared trimmed and case-insensitively. Three
' custom-field tables are chosen instead by two chained lookups in dlistInfoplus and dlistClient.
' Every partition ALTER is assigned only when a live INFORMATION_SCHEMA count finds the table has
' no named partitions.
Imports MySql.Data.MySqlClient
Imports renriZa.renriZaVariables
Imports renriZa.renriZaVariables.talderexForms
Imports renriZa.renriZaArrays
Imports valmeLix.talderexGV
Imports System.Data.OleDb

Partial Public Class talderexDBUpdate
    Inherits Form

    ''' <summary>
    ''' Runs in a fixed order: the shared partition clause first, then the journal, web portal,
    ''' consolidated invoice and consignment blocks, each gated by its own client list, and last the
    ''' custom-field checks for 57, 95 and 97. The clause must be built before any block, because
    ''' every partition ALTER embeds it; moving a block above that step would embed an empty clause.
    ''' The blocks do not depend on one another, so a client can receive any mix of them, and each
    ''' block decides whether to partition a table from a count taken at the moment it runs.
    ''' </summary>
    Private Sub client_structure()
        ' One Try covers the whole method: an exception in any lookup, cast, count or string step
        ' ends everything after it. For example, a failure in the consignment block also means
        ' none of the custom-field tables are assigned.
        Try

            Dim rafiles As New List(Of renriZa.talderexRAFiles)
            ' str is reused for every feature list; each block gives it a fresh Split result
            ' before its loop starts, so entries left from an earlier block never reach a later
            ' comparison.
            Dim str() As String = Nothing
            Dim strRAFile As String

            ' partCount is shared by every partition check. Each check overwrites it just before
            ' its own If, so a non-zero count for one table never holds back the ALTER of another.
            Dim partCount As Integer = 0
            ' Built once and used unchanged by every partition ALTER in this method, so a master
            ' table and its detail table end up with partitions of the same names and the same
            ' bounds.
            Dim strPartition As String
            ' Receives SUM(mitemdisc) through Val, so it is 0 when the sum is zero and also when
            ' the returned text is empty or does not start with a number; only that zero case
            ' queues the discount backfill further down.
            Dim consignJobcard As Decimal = 0

            Dim dtPartition As DataTable
            ' Reads the partition layout of acc_40_paymentvoucher_mst, which serves as the
            ' template for every other table here. Ordering by PARTITION_ORDINAL_POSITION returns
            ' the entries in definition order, which for RANGE partitioning is ascending bound
            ' order, the same order MySQL demands when the clause is replayed in a new ALTER.
            ' PARTITION_DESCRIPTION carries each bound as text, either a number or MAXVALUE.
            dtPartition = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION " &
                                                  "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                  "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("acc", False, "") &
                                                  "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            ' Starts empty because both branches below build the clause purely by appending with
            ' &=.
            strPartition = String.Empty
            ' MySQL lists an unpartitioned table in INFORMATION_SCHEMA.PARTITIONS as one row whose
            ' partition_name is NULL, and the filter above drops that row. So a missing template
            ' table, an unpartitioned one and a Nothing result all reach the fallback branch.
            If (Not dtPartition Is Nothing AndAlso dtPartition.Rows.Count > 0) Then
                For Each drPartition As DataRow In dtPartition.Rows
                    ' Worked example: rows (p1, 100) and (p2, MAXVALUE) append "PARTITION p1
                    ' VALUES LESS THAN (100), " and then "PARTITION p2 VALUES LESS THAN MAXVALUE".
                    ' The result fits inside PARTITION BY RANGE (...) as it stands. Numeric bounds
                    ' get parentheses because MySQL RANGE syntax requires them around a value,
                    ' while MAXVALUE is accepted bare.
                    strPartition &= "PARTITION " & drPartition("PARTITION_NAME") & " VALUES LESS THAN "
                    ' The MAXVALUE entry is the only one written without a trailing comma; one
                    ' left after a last numeric bound is trimmed once the loop ends.
                    Select Case drPartition("PARTITION_DESCRIPTION").ToString.ToLower
                        ' Both the description and this literal are lowered before they are
                        ' compared, so MAXVALUE matches whatever its letter case.
                        Case "MAXVALUE".ToLower
                            strPartition &= drPartition("PARTITION_DESCRIPTION")
                        Case Else
                            strPartition &= "(" & drPartition("PARTITION_DESCRIPTION") & "), "
                    End Select
                Next
                ' With only numeric rows, say (p1, 100) and (p2, 200), the loop ends on "LESS THAN
                ' (200), ", and TrimEnd strips the trailing comma and space. It removes any run of
                ' commas and spaces at the end but stops at the closing parenthesis, so the last
                ' bound survives intact.
                strPartition = strPartition.TrimEnd(","c, " "c)
            Else
                ' Fallback when the template yields no partitions: an opening partition below a
                ' fixed to_days bound, followed by a catch-all. The comma and two spaces only
                ' separate this entry from the next one, and MySQL ignores the extra space.
                strPartition &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                ' MAXVALUE leaves the last partition unbounded, so a date at or after the opening
                ' bound still has a partition to land in and its insert is not rejected for lack
                ' of a matching range.
                strPartition &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If


            ' strRAFile is passed to talderexStreamRead on the next line, and the list it returns
            ' feeds all four client-list lookups below.
            strRAFile = talderexFileName("UserAdministrator", 1, 2, "", "")
            rafiles = renriZa.talderexRAFiles.talderexStreamRead(strRAFile)

            ' The object returned by talderexListObject is turned into text and split on commas.
            ' For example, "alpha, Beta" splits into "alpha" and " Beta". The trim and
            ' lower-casing in the comparison let both entries match their client names whatever
            ' the spacing or case.
            Dim strClient As String = talderexListObject(rafiles, "=", "Description", "Accounting Entries", "Auto Journal", "", "", "").ToString
            str = strClient.Split(",")
            ' Visits the split entries in order until the first one equal to the current client
            ' name.
            For Each strVar As String In str
                ' Select Case on a Boolean acts as an If: the True branch runs for the entry that
                ' equals the client name, and the empty Case Else passes over every other entry.
                ' Apart from trimming and case, the comparison is exact, so a partial name or a
                ' name with an extra suffix does not match.
                Select Case strVar.Trim.ToLower = galreniaDictionary("clientName").ToLower
                    Case True

                        ' In the journal table below, mconvert and mcurrent are
                        ' decimal(13,10). Ten of the thirteen digits are decimals, so only values
                        ' below 1000 fit, at most 999.9999999999. tdeb, tcrd, ddeb, dcrd, adeb and acrd are
                        ' decimal(13,2) and hold up to 99,999,999,999.99. updated_at changes on
                        ' every row update, while update_flag keeps the insert time.
                        Dim strPrefix As String = talderexDatabaseName("acc", False, "")
                        '//acc
                        ra("CREATE `acc_j6_journalvoucher`") = "CREATE TABLE IF NOT EXISTS `" & strPrefix & "`.`acc_j6_journalvoucher` " &
                                                             "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                                                             "`mtno` varchar(15) NOT NULL DEFAULT 'J650-00000001', " &
                                                             "`mino` varchar(15) NOT NULL DEFAULT '', " &
                                                             "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                             "`mscode` varchar(12) NOT NULL DEFAULT '', " &
                                                             "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`mcurrency` varchar(25) NOT NULL DEFAULT '', " &
                                                             "`mconvert` decimal(13,10) NOT NULL DEFAULT 0, " &
                                                             "`mcurrent` decimal(13,10) NOT NULL DEFAULT 0, " &
                                                             "`tcode` varchar(12) NOT NULL DEFAULT '', " &
                                                             "`tname` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`texpl` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`tdeb` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`tcrd` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`dcode` varchar(12) NOT NULL DEFAULT '', " &
                                                             "`dname` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`dexpl` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`ddeb` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`dcrd` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`acode` varchar(12) NOT NULL DEFAULT '', " &
                                                             "`aname` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`aexpl` varchar(100) NOT NULL DEFAULT '', " &
                                                             "`adeb` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`acrd` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                             "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                                                             "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                             "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                                                             "`muser` varchar(12) NOT NULL DEFAULT '', " &
                                                             "`mprintflag` smallint(2) DEFAULT '0', " &
                                                             "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                                                             "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                                             "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                                             "PRIMARY KEY (`mtno`, `mdate`), " &
                                                             "KEY `ind_mino` (`mino`) USING BTREE, " &
                                                             "KEY `ind_date` (`mdate`) USING BTREE, " &
                                                             "KEY `ind_scode` (`mscode`) USING BTREE, " &
                                                             "KEY `ind_tcode` (`tcode`) USING BTREE, " &
                                                             "KEY `ind_dcode` (`dcode`) USING BTREE, " &
                                                             "KEY `ind_acode` (`acode`) USING BTREE, " &
                                                             "KEY `ind_mpost` (`mpost`) USING BTREE " & _
                                                             ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' Counts the named partitions of the journal table as it stands when this
                        ' line runs. The count is zero both when the table exists unpartitioned
                        ' and when no such table exists in the schema. The ORDER BY has no effect
                        ' on the single COUNT(*) row.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                    "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                    "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                    "' AND TABLE_NAME = 'acc_j6_journalvoucher' AND partition_name IS NOT NULL " &
                                                    "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        ' Partitioning is assigned only when no partition exists, so rerunning the
                        ' method does not repartition a table that is already split. Such a table
                        ' keeps its existing bounds even if the template table's layout has
                        ' changed since.
                        If partCount = 0 Then

                            ' RANGE on to_days(mdate) puts each row in the first partition whose
                            ' bound exceeds the row's day number. MySQL requires every unique key
                            ' to contain all columns of the partitioning expression. The primary
                            ' key (mtno, mdate) contains mdate, so this ALTER is accepted. A new
                            ' unique key on this table that leaves out mdate would make it fail.
                            ra("ALTER `acc_j6_journalvoucher` - partition") = "ALTER TABLE `" & strPrefix & "`.`acc_j6_journalvoucher` " &
                                                                              "PARTITION BY RANGE (to_days(mdate)) (" & strPartition & ")"


                        End If

                        ' The defaults table lives in its own schema, resolved by
                        ' talderexDatabaseName with "def", separate from the acc schema used
                        ' above.
                        Dim strDefault As String = talderexDatabaseName("def", False, "")
                        ' Seeds four J600 defaults for galreniaDictionary("companyId"): two
                        ' account codes typed '04' and two text values. ON DUPLICATE KEY UPDATE
                        ' mautono = mautono assigns a column to itself, so a row that collides
                        ' with an existing key is left as it is instead of raising a duplicate-key
                        ' error, and a value already edited is not overwritten. The rate text has
                        ' ten decimal places, the same scale as mconvert and mcurrent in the
                        ' journal table.
                        ra("INSERT `def_0000_defaults`") = "INSERT INTO " & strDefault & ".`def_0000_defaults` " &
                                                            "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) " &
                                                            "VALUES " &
                                                            "('J600', '04', '" & galreniaDictionary("companyId") & "', 'Exchange Gain/Loss Account', '0450-000001'), " &
                                                            "('J600', '04', '" & galreniaDictionary("companyId") & "', 'Currency Control Account', '0450-000001'), " &
                                                            "('J600', 'Text', '" & galreniaDictionary("companyId") & "', 'Currency', 'Toman'), " &
                                                            "('J600', 'Text', '" & galreniaDictionary("companyId") & "', 'Currency Conversion Rate', '0.0009000000') " &
                                                            "ON DUPLICATE KEY UPDATE mautono = mautono"

                        ' Stops at the first matching entry, so a client listed twice still gets
                        ' the journal statements only once.
                        Exit For
                    ' Entries that do not match the client name fall here and nothing is assigned
                    ' for them.
                    Case Else

                End Select
                ' For Each took the array's enumerator when the loop began, so setting str to
                ' Nothing here neither ends nor changes the iteration, and the next entry is still
                ' visited.
                str = Nothing
            Next

            '//webportal
            Dim strWebPortal As String = talderexListObject(rafiles, "=", "Description", "Web Portal", "Web Portal", "", "", "").ToString
            ' Same split-and-match scheme as the accounting list, applied to the text returned for
            ' the Web Portal entry.
            str = strWebPortal.Split(",")

            For Each strVar As String In str
                ' Same trimmed, case-insensitive exact match against
                ' galreniaDictionary("clientName") as in the accounting block.
                Select Case strVar.Trim.ToLower = galreniaDictionary("clientName").ToLower
                    Case True
                        ' web_structure is called at most once per run of this method, because
                        ' Exit For follows it immediately.
                        web_structure()
                        Exit For
                    Case Else
                End Select
                ' As in the first loop, clearing str has no effect on the enumeration already in
                ' progress.
                str = Nothing
            Next

            ' Unlike the accounting lookup, this one leaves the third match value empty and passes
            ' "Consolidated Invoice" in two argument positions. The result is split and matched in
            ' the same way.
            Dim strSI As String = talderexListObject(rafiles, "=", "Description", "", "Consolidated Invoice", "", "", "Consolidated Invoice").ToString
            str = strSI.Split(",")
            For Each strVar As String In str
                Select Case strVar.Trim.ToLower = galreniaDictionary("clientName").ToLower
                    Case True

                        ' All trd_B8 sales invoice tables and the ALTERs on the trd_20 to trd_27
                        ' detail tables use this trd schema. In the detail table, dqty, dqtyrate,
                        ' drefrate and ddiscount are decimal(10,2), at most 99,999,999.99. dqtyamt
                        ' and dqtyvatamt are decimal(10,3), at most 9,999,999.999.
                        Dim strPrefix As String = talderexDatabaseName("trd", False, "")

                        'trd
                        ra("CREATE `trd_B8_salesinvoice_det`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_B8_salesinvoice_det` " &
                                                        "(`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                                                        "`dtno` varchar(15) NOT NULL DEFAULT 'B850-00000001', " &
                                                        "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                                                        "`dsno` smallint(6) NOT NULL DEFAULT 1, " &
                                                        "`dispsno` smallint(6) NOT NULL DEFAULT 1, " &
                                                        "`ftno` varchar(15) NOT NULL DEFAULT '', " &
                                                        "`fdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                        "`fino` varchar(15) NOT NULL DEFAULT '', " &
                                                        "`fnote` varchar(100) NOT NULL DEFAULT '', " &
                                                        "`fsno` smallint(6) NOT NULL DEFAULT 1, " &
                                                        "`dstore` varchar(12) NOT NULL DEFAULT '0850-000001', " &
                                                        "`dpcode` varchar(22) NOT NULL DEFAULT '0550-000001', " &
                                                        "`dpname` varchar(100) NOT NULL DEFAULT '', " &
                                                        "`dunit` varchar(3) NOT NULL DEFAULT '', " &
                                                        "`dqty` decimal(10, 2) NOT NULL DEFAULT 0, " &
                                                        "`dqtyrate` decimal(10, 2) NOT NULL DEFAULT 0, " &
                                                        "`dqtyamt` decimal(10, 3) NOT NULL DEFAULT 0, " &
                                                        "`drefrate` decimal(10, 2) NOT NULL DEFAULT 0, " &
                                                        "`ddiscount` decimal(10, 2) NOT NULL DEFAULT 0, " &
                                                        "`dcodtype` varchar(3) NOT NULL DEFAULT 'PID', " &
                                                        "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                                                        "`dbcode` varchar(22) NOT NULL DEFAULT '0550-000001', " &
                                                        "`dqtyvatpercent` decimal(10, 2) NOT NULL DEFAULT 0, " &
                                                        "`dqtyvatamt` decimal(10, 3) NOT NULL DEFAULT 0, " &
                                                        "`dpacking` varchar(20) NOT NULL DEFAULT '', " &
                                                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                                        "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                                        "PRIMARY KEY (`dtno`,`dsno`, `ddate`), " &
                                                        "KEY `ind_ddate` (`ddate`) USING BTREE, " &
                                                        "KEY `ind_store` (`dstore`) USING BTREE, " &
                                                        "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                                                        "KEY `ind_bcode` (`dbcode`) USING BTREE " & _
                                                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' Same partition count as for the journal, now for the sales invoice
                        ' detail; zero again covers both an unpartitioned table and one that does
                        ' not exist.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                    "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                    "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                    "' AND TABLE_NAME = 'trd_B8_salesinvoice_det' AND partition_name IS NOT NULL " &
                                                    "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        ' Only a table without named partitions gets the ALTER, so the detail and
                        ' master tables are each checked separately and may end up in different
                        ' states if one was already split.
                        If partCount = 0 Then

                            ' Detail rows are partitioned by ddate. The primary key (dtno, dsno,
                            ' ddate) contains ddate, which satisfies MySQL's unique-key rule for
                            ' partitioning. Because ddate is part of the key, two lines may share
                            ' dtno and dsno if their dates differ.
                            ra("ALTER `trd_B8_salesinvoice_det` - partition") = "ALTER TABLE `" & strPrefix &
                                                                            "`.`trd_B8_salesinvoice_det` PARTITION BY RANGE (to_days(ddate)) (" &
                                                                            strPartition & ")"

                        End If

                        ' Invoice master. Its primary key (mtno, mdate) and its unique key (mino,
                        ' mdate) both include mdate, so partitioning on to_days(mdate) below is
                        ' accepted. As a result, mino is unique only per date. Amount columns are
                        ' decimal(13,2), up to 99,999,999,999.99.
                        ra("CREATE `trd_B8_salesinvoice_mst`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_B8_salesinvoice_mst` " &
                                                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                                                            "`mtno` varchar(15) NOT NULL DEFAULT 'B850-00000001', " &
                                                            "`mino` varchar(15) NOT NULL DEFAULT '', " &
                                                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                            "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                                                            "`mcash` varchar(6) NOT NULL DEFAULT 'Cash', " &
                                                            "`mlpono` varchar(15) NOT NULL DEFAULT '', " &
                                                            "`mlpodate` date NOT NULL DEFAULT '2000-01-01', " &
                                                            "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                                                            "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                                                            "`scode` varchar(12) NOT NULL DEFAULT '', " &
                                                            "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                                                            "`mledger` char(2) NOT NULL DEFAULT '01', " &
                                                            "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mpamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mramt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mvatamount` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mvatitem` decimal(13,2) NOT NULL DEFAULT 0, " &
                                                            "`mvatinclusive` char(1) NOT NULL DEFAULT '', " &
                                                            "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                                                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                            "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                                                            "`muser` varchar(12) NOT NULL DEFAULT '', " &
                                                            "`mprintflag` smallint(2) DEFAULT '0', " &
                                                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                                                            "`mupdateflag` varchar(20) NOT NULL DEFAULT '', " &
                                                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                                            "PRIMARY KEY (`mtno`, `mdate`), " &
                                                            "UNIQUE KEY (`mino`, `mdate`) USING BTREE, " &
                                                            "KEY `ind_date` (`mdate`) USING BTREE, " &
                                                            "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                                                            "KEY `ind_scode` (`scode`) USING BTREE, " &
                                                            "KEY `ind_mccode` (`mccode`) USING BTREE, " &
                                                            "KEY `ind_mbcode` (`mbcode`) USING BTREE, " &
                                                            "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                                                            "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                                                            "KEY `ind_note` (`mnote`) USING BTREE, " &
                                                            "KEY `ind_cash` (`mcash`) USING BTREE, " &
                                                            "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                                                            "KEY `ind_time` (`mtime`) USING BTREE, " &
                                                            "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                                                            "KEY `ind_muser` (`muser`) USING BTREE, " &
                                                            "KEY `ind_mcounter` (`mcounter`) USING BTREE " & _
                                                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' Partition count for the master table, taken separately from the detail
                        ' table's count above.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                    "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                    "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                    "' AND TABLE_NAME = 'trd_B8_salesinvoice_mst' AND partition_name IS NOT NULL " &
                                                    "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        ' The ALTER is assigned only when the master has no named partitions.
                        If partCount = 0 Then

                            ' The master uses the same shared clause on mdate. A master and its
                            ' detail lines with equal mdate and ddate therefore fall into
                            ' partitions of the same name.
                            ra("ALTER `trd_B8_salesinvoice_mst` - partition") = "ALTER TABLE `" & strPrefix & "`.`trd_B8_salesinvoice_mst` " &
                                                                            "PARTITION BY RANGE (to_days(mdate)) (" & strPartition & ")"

                        End If

                        ' Adds mitemdisc directly after mdisc. The column is nullable with default
                        ' 0, so existing rows read 0 once it is added, and rows the backfill below
                        ' finds no detail for can hold NULL.
                        ra("ALTER `trd_B8_salesinvoice_mst` - `mitemdisc`") = "ALTER TABLE " & strPrefix & ".`trd_B8_salesinvoice_mst` ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`"

                        ' Reads the column's total through talderexScalarDataValue and converts it
                        ' with Val. Val parses leading numeric text and gives 0 for anything else,
                        ' so an empty result counts as zero. Any non-zero total skips the
                        ' backfill.
                        consignJobcard = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_B8_salesinvoice_mst", "", False).ToString())

                        ' Worked case: right after the column is added, every master holds 0, the
                        ' total is 0 and the backfill is assigned. Once any master holds, say,
                        ' 12.50, the total is 12.50 and later runs leave all values as they are.
                        If consignJobcard = 0 Then

                            ' Sets each master's mitemdisc to the sum of its detail lines'
                            ' ddiscount. Example: invoice B850-00000007 with line discounts 5.00
                            ' and 2.50 gets 7.50. The join matches on dtno only, so lines with
                            ' that number on any date are summed together. A master with no detail
                            ' lines gets NULL from the LEFT JOIN, which the nullable column
                            ' accepts. This entry's key includes the schema name.
                            ra("UPDATE `" & strPrefix & "` - `mitemdisc`") = "UPDATE `" & strPrefix & "`.`trd_B8_salesinvoice_mst` mst LEFT JOIN " & _
                                "(SELECT dtno, SUM(ddiscount) ddisc FROM `" & strPrefix & "`.`trd_B8_salesinvoice_det` GROUP BY dtno) det " & _
                                "ON det.dtno = mst.mtno " & _
                                "SET mst.mitemdisc = det.ddisc"

                        End If

                        ' Notes table keyed by nTno alone, one row per invoice number, with three
                        ' notes of up to 100 characters and a one-character print flag defaulting
                        ' to 'N'. It is not partitioned, so its primary key needs no date column.
                        ra("CREATE `trd_B8_salesinvoice_not`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_B8_salesinvoice_not` ( " &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`nTno` VARCHAR(15) NOT NULL DEFAULT 'B850-00000001', " &
                         "`note1` VARCHAR(100) NOT NULL DEFAULT '', " &
                         "`note2` VARCHAR(100) NOT NULL DEFAULT '', " &
                         "`note3` VARCHAR(100) NOT NULL DEFAULT '', " &
                         "`nPrint` VARCHAR(1) NOT NULL DEFAULT 'N', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`nTno`)" &
                         " ) " &
                         " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                        ' Adds the ttno/tsno pair to the sales invoice detail with a composite
                        ' index over both. Unlike the three tables that follow, trd_20 gets no
                        ' dpacking column from this statement.
                        ra("ALTER `trd_20_salesinvoice_det` - ttno, tsno") = "ALTER TABLE " & strPrefix & ".`trd_20_salesinvoice_det` " &
                            "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                            "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)"

                        ' For the POS invoice detail the same statement also adds dpacking, as
                        ' varchar(20) like trd_B8_salesinvoice_det, although the entry key names
                        ' only ttno and tsno.
                        ra("ALTER `trd_24_posinvoice_det` - ttno, tsno") = "ALTER TABLE " & strPrefix & ".`trd_24_posinvoice_det` " &
                            "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                            "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)"

                        ' The quotation detail gets the same three columns and the same ind_ttno
                        ' index as the POS detail.
                        ra("ALTER `trd_25_quotation_det` - ttno, tsno") = "ALTER TABLE " & strPrefix & ".`trd_25_quotation_det` " &
                            "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                            "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)"

                        ' The order confirmation detail gets the identical set: dpacking, ttno,
                        ' tsno and the composite ind_ttno index.
                        ra("ALTER `trd_26_orderconfirm_det` - ttno, tsno") = "ALTER TABLE " & strPrefix & ".`trd_26_orderconfirm_det` " &
                            "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                            "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)"


                        ' The delivery note detail gets the same set. After these statements, the
                        ' trd_24 to trd_27 detail tables all carry dpacking and the indexed
                        ' ttno/tsno pair.
                        ra("ALTER `trd_27_deliverynote_det` - ttno, tsno") = "ALTER TABLE " & strPrefix & ".`trd_27_deliverynote_det` " &
                            "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                            "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                            "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)"

                        ' Leaves the loop after the first match, so the consolidated invoice
                        ' statements are assigned only once per run.
                        Exit For

                    Case Else


                End Select
                str = Nothing
            Next

            ' Client list for the Consignment Entry feature, fetched with the same argument
            ' pattern as the consolidated invoice list and matched in the same way.
            Dim strCN As String = talderexListObject(rafiles, "=", "Description", "", "Consignment Entry", "", "", "Consignment Entry").ToString
            str = strCN.Split(",")
            For Each strVar As String In str
                Select Case strVar.Trim.ToLower = galreniaDictionary("clientName").ToLower
                    ' The True branch assigns five table definitions, four in the trd schema and
                    ' one in pjl, each followed by its own partition check.
                    Case True
                        'consignment
                        Dim strPrefix As String = talderexDatabaseName("trd", False, "")
                        '//trd

                        ra("CREATE `trd_C6_consignment_mst`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_C6_consignment_mst` " & _
                            "( " & _
                            "`mautono` int(11) unsigned NOT NULL, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " & _
                            "`mcode` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mamt` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mprintflag` smallint(2) NOT NULL DEFAULT '0', " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " & _
                            "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " & _
                            "KEY `ind_time` (`mtime`) USING BTREE, " & _
                            "KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                            "KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                            "KEY `ind_user` (`muser`) USING BTREE, " & _
                            "KEY `ind_mcode` (`mcode`) USING BTREE, " & _
                            "KEY `ind_mpost` (`mpost`) USING BTREE, " & _
                            "KEY `ind_note` (`mnote`) USING BTREE, " & _
                            "KEY `ind_date` (`mdate`) USING BTREE " & _
                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' trd_C6_consignment_mst has no primary key. Its three unique keys, (mtno,
                        ' mdate), (mino, mdate) and (mautono, mdate), all include mdate, and that
                        ' is what allows partitioning on to_days(mdate). mautono is NOT NULL with
                        ' no default, so inserts supply it, and it is unique only within a date.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                  "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                  "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                  "' AND TABLE_NAME = 'trd_C6_consignment_mst' AND partition_name IS NOT NULL " &
                                                  "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        ' Zero named partitions on the consignment master leads to the ALTER
                        ' below; any other count leaves the table untouched.
                        If partCount = 0 Then

                            ' Partitioned on mdate with the same shared clause as every other
                            ' table in this method.
                            ra("ALTER `trd_C6_consignment_mst` - partition") = "ALTER TABLE `" & strPrefix & "`.`trd_C6_consignment_mst` " & _
                                "PARTITION BY RANGE (to_days(mdate)) (" & strPartition & ")"

                        End If

                        ra("CREATE `trd_C6_consignment_det`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_C6_consignment_det` " & _
                            "( " & _
                            "`dautono` int(11) unsigned NOT NULL, " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`ddate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`dpcode` varchar(22) NOT NULL DEFAULT '', " & _
                            "`dpname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`dunit` varchar(3) NOT NULL DEFAULT '', " & _
                            "`dqty` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`dqtyrate` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`dqtyamt` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`dcodtype` varchar(3) NOT NULL DEFAULT '', " & _
                            "`dispsno` smallint(6) NOT NULL DEFAULT '0', " & _
                            "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " & _
                            "`dbcode` varchar(22) NOT NULL DEFAULT '', " & _
                            "`dstore` varchar(12) NOT NULL DEFAULT '', " & _
                            "`dqtyvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`dqtyvatamt` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " & _
                            "UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, " & _
                            "KEY `ind_dtno` (`dtno`) USING BTREE, " & _
                            "KEY `ind_pcode` (`dpcode`) USING BTREE, " & _
                            "KEY `ind_date` (`ddate`) " & _
                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' The consignment detail's unique keys (dtno, dsno, ddate) and (dautono,
                        ' ddate) both carry ddate, so partitioning by ddate is allowed. Its
                        ' dqtyamt is decimal(13,2), up to 99,999,999,999.99, wider than the
                        ' decimal(10,3) dqtyamt in the sales invoice detail.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                  "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                  "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                  "' AND TABLE_NAME = 'trd_C6_consignment_det' AND partition_name IS NOT NULL " &
                                                  "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' Detail rows are partitioned on ddate rather than mdate, the same
                            ' column their unique keys end in.
                            ra("ALTER `trd_C6_consignment_det` - partition") = "ALTER TABLE `" & strPrefix & "`.`trd_C6_consignment_det` " & _
                                "PARTITION BY RANGE (to_days(ddate)) (" & strPartition & ")"

                        End If

                        ra("CREATE `trd_C7_consignadjust_mst`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_C7_consignadjust_mst` " & _
                            "( " & _
                            "`mautono` int(11) unsigned NOT NULL, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT '', " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mprintflag` smallint(2) NOT NULL DEFAULT '0', " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " & _
                            "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " & _
                            "KEY `ind_time` (`mtime`) USING BTREE, " & _
                            "KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                            "KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                            "KEY `ind_user` (`muser`) USING BTREE, " & _
                            "KEY `ind_mpost` (`mpost`) USING BTREE, " & _
                            "KEY `ind_note` (`mnote`) USING BTREE, " & _
                            "KEY `ind_date` (`mdate`) USING BTREE " & _
                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' trd_C7_consignadjust_mst has the same key layout as the C6 master, three
                        ' unique keys each ending in mdate, but no mcode or mamt column. The count
                        ' decides whether it still needs partitioning.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                                          "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                                          "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                                          "' AND TABLE_NAME = 'trd_C7_consignadjust_mst' AND partition_name IS NOT NULL " &
                                                                          "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' Partitioned on mdate with the shared clause, which the three unique
                            ' keys permit.
                            ra("ALTER `trd_C7_consignadjust_mst` - partition") = "ALTER TABLE `" & strPrefix & "`.`trd_C7_consignadjust_mst` " & _
                                "PARTITION BY RANGE (to_days(mdate)) (" & strPartition & ")"

                        End If

                        ' Besides dtno and dsno, this detail table carries a second number pair,
                        ' djtno and djdsno, that no key covers. dretnqty and dbillqty are
                        ' decimal(10,2), up to 99,999,999.99. Its unique keys again include ddate.
                        ra("CREATE `trd_C7_consignadjust_det`") = "CREATE TABLE IF NOT EXISTS " & strPrefix & ".`trd_C7_consignadjust_det` " &
                            "( " & _
                            "`dautono` int(11) unsigned NOT NULL, " & _
                            "`djtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`djdsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`ddate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`dpcode` varchar(22) NOT NULL DEFAULT '', " & _
                            "`dpname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`dretnqty` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`dbillqty` decimal(10,2) NOT NULL DEFAULT '0.00', " & _
                            "`dcodtype` char(3) NOT NULL DEFAULT '', " & _
                            "`dispsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " & _
                            "`dbcode` varchar(22) NOT NULL DEFAULT '', " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " & _
                            "UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, " & _
                            "KEY `ind_dtno` (`dtno`) USING BTREE, " & _
                            "KEY `ind_pcode` (`dpcode`) USING BTREE, " & _
                            "KEY `ind_date` (`ddate`) " & _
                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                                          "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                                          "WHERE TABLE_SCHEMA = '" & strPrefix &
                                                                          "' AND TABLE_NAME = 'trd_C7_consignadjust_det' AND partition_name IS NOT NULL " &
                                                                          "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        ' Zero named partitions on the adjustment detail leads to the ALTER on
                        ' ddate below.
                        If partCount = 0 Then

                            ' Partitioned on ddate, the column both of this table's unique keys
                            ' end in.
                            ra("ALTER `trd_C7_consignadjust_det` - partition") = "ALTER TABLE `" & strPrefix & "`.`trd_C7_consignadjust_det` " & _
                                "PARTITION BY RANGE (to_days(ddate)) (" & strPartition & ")"

                        End If

                        'pjl

                        ra("CREATE `pjl_c6_consignment`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("pjl", False, "") & ".`pjl_c6_consignment` " &
                            "( " & _
                            "`jtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`jsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`ddate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`dtype` varchar(10) NOT NULL DEFAULT '', " & _
                            "`dpcode` varchar(22) NOT NULL DEFAULT '', " & _
                            "`drecdqty` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`dretnqty` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`dbillqty` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`dcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "PRIMARY KEY (`jtno`,`dtno`,`dsno`,`ddate`), " & _
                            "KEY `ind_dtno` (`dtno`) USING BTREE, " & _
                            "KEY `ind_counter` (`dcounter`) USING BTREE, " & _
                            "KEY `ind_type` (`dtype`) USING BTREE, " & _
                            "KEY `ind_date` (`ddate`) " & _
                            ") ENGINE=InnoDB DEFAULT CHARSET=utf8"

                        ' pjl_c6_consignment, created above, lives in the pjl schema, so the
                        ' count, the CREATE and the ALTER must all resolve the same
                        ' talderexDatabaseName("pjl") value. Its primary key (jtno, dtno, dsno,
                        ' ddate) includes ddate for the same partitioning rule.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                                          "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                                          "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("pjl", False, "") &
                                                                          "' AND TABLE_NAME = 'pjl_c6_consignment' AND partition_name IS NOT NULL " &
                                                                          "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' pjl_c6_consignment is partitioned on ddate with the same shared
                            ' clause. Its drecdqty, dretnqty and dbillqty are decimal(13,2), up to
                            ' 99,999,999,999.99.
                            ra("ALTER `pjl_c6_consignment` - partition") = "ALTER TABLE `" & talderexDatabaseName("pjl", False, "") & "`.`pjl_c6_consignment` " & _
                                "PARTITION BY RANGE (to_days(ddate)) (" & strPartition & ")"

                        End If

                        ' Ends the loop at the first match, so the five consignment definitions
                        ' are assigned only once.
                        Exit For
                    Case Else
                End Select
            Next
            ' Here str is cleared after the loop rather than inside it; it is not read again
            ' further down.
            str = Nothing

            'fields
            Dim strPathInfoplusCustomFldId As String = String.Empty
            ' Reassigned by each of the three custom-field lookups below; each If reads only the
            ' list assigned just before it.
            Dim alistCstField As List(Of renriZa.talderexRAFiles) = Nothing

            ' The text returned for the value "57" becomes the key for the second lookup, which is
            ' matched against the current client name.
            strPathInfoplusCustomFldId = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "57", "", "CustomFields", "", "")
            ' CType turns the lookup's result into a list. A result of another type makes the cast
            ' throw. A Nothing result makes the Count on the next line throw. Either exception
            ' jumps to the Catch and skips every later custom-field step.
            alistCstField = CType(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "List", strPathInfoplusCustomFldId, "", "", renriZa.renriZaVariables.galreniaDictionary("clientName"), ""), List(Of renriZa.talderexRAFiles))

            ' A list with at least one entry assigns the 57 custom table and its partition check;
            ' an empty list skips both.
            If alistCstField.Count > 0 Then

                ' cst_57_salesvoucher_13775 has the primary key (ctno, cdate), so it can be
                ' partitioned on to_days(cdate). It holds three code/name pairs, with codes up to
                ' 22 and names up to 100 characters.
                ra("CREATE `cst_57_salesvoucher_13775`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("cst", False, "") & ".`cst_57_salesvoucher_13775` " & _
                                                "( `dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                                                "`ctno` VARCHAR(15) NOT NULL DEFAULT '5750-00000001', " & _
                                                "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                                                "`cpcode1` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                "`cpcode2` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                "`cpcode3` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                "`cpname1` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                "`cpname2` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                "`cpname3` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                                                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                                                "PRIMARY KEY (`ctno`, `cdate`) ) " &
                                                " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                ' This count uses the cst schema, the same one the CREATE and ALTER for this table
                ' resolve through talderexDatabaseName.
                partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                              "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                              "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("cst", False, "") &
                                              "' AND TABLE_NAME = 'cst_57_salesvoucher_13775' AND partition_name IS NOT NULL " &
                                              "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                If partCount = 0 Then

                    ' Partitioned on cdate with the same shared clause.
                    ra("ALTER `cst_57_salesvoucher_13775` - partition") = "ALTER TABLE `" & talderexDatabaseName("cst", False, "") & "`.`cst_57_salesvoucher_13775` PARTITION BY RANGE (to_days(cdate)) (" & strPartition & ")"


                End If

            End If

            ' The same two-step lookup, now for the value "95".
            strPathInfoplusCustomFldId = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "95", "", "CustomFields", "", "")
            alistCstField = CType(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "List", strPathInfoplusCustomFldId, "", "", renriZa.renriZaVariables.galreniaDictionary("clientName"), ""), List(Of renriZa.talderexRAFiles))

            ' An empty list for 95 skips the quotation custom table entirely.
            If alistCstField.Count > 0 Then

                ' cst_95_quotation_13775 has the same columns and primary key (ctno, cdate) as the
                ' 57 table, including the same ctno default text.
                ra("CREATE `cst_95_quotation_13775`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("cst", False, "") & ".`cst_95_quotation_13775` " & _
                                               "( `dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                                               "`ctno` VARCHAR(15) NOT NULL DEFAULT '5750-00000001', " & _
                                               "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                                               "`cpcode1` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                               "`cpcode2` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                               "`cpcode3` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                               "`cpname1` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                               "`cpname2` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                               "`cpname3` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                                               "PRIMARY KEY (`ctno`, `cdate`) ) " &
                                               " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                ' Partition count for the quotation custom table in the cst schema.
                partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                             "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                             "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("cst", False, "") &
                                             "' AND TABLE_NAME = 'cst_95_quotation_13775' AND partition_name IS NOT NULL " &
                                             "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                If partCount = 0 Then

                    ' Partitioned on cdate, which the primary key includes.
                    ra("ALTER `cst_95_quotation_13775` - partition") = "ALTER TABLE `" & talderexDatabaseName("cst", False, "") & "`.`cst_95_quotation_13775` PARTITION BY RANGE (to_days(cdate)) (" & strPartition & ")"

                End If

            End If

            ' Identifier 97 works differently: the first entry of the resulting list names which
            ' of three job card tables to define.
            strPathInfoplusCustomFldId = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "97", "", "CustomFields", "", "")
            alistCstField = CType(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "List", strPathInfoplusCustomFldId, "", "", renriZa.renriZaVariables.galreniaDictionary("clientName"), ""), List(Of renriZa.talderexRAFiles))

            If alistCstField.Count > 0 Then

                ' Only item 0 is read, and other entries have no effect here. Its description is
                ' lowered, and the Case labels are lowered too, so they match whatever the letter
                ' case.
                Dim cstVar As String = alistCstField.Item(0).fldDescription.ToLower

                ' A description matching none of the three labels assigns nothing, since there is
                ' no Case Else.
                Select Case cstVar

                    Case "cst_97_jobcard_garage".ToLower

                        ' Vehicle job card table. Each vehicle attribute is varchar(25) with its
                        ' own index, and vodometer is stored as text with default '0'. The primary
                        ' key (ctno, cdate) again includes the partition column.
                        ra("CREATE `cst_97_jobcard_garage`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("cst", False, "") & ".`cst_97_jobcard_garage` " & _
                               "( `dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                               "`ctno` VARCHAR(15) NOT NULL DEFAULT '9750-00000001', " & _
                               "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                               "`vregistration` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vmake` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vmodel` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vcolour` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vderivative` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vidno` varchar(25) NOT NULL DEFAULT '', " & _
                               "`vodometer` varchar(25) NOT NULL DEFAULT '0', " & _
                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                               "PRIMARY KEY (`ctno`, `cdate`), " & _
                               "KEY `ind_vregistration` (`vregistration`) USING BTREE, " &
                               "KEY `ind_vmake` (`vmake`) USING BTREE, " &
                               "KEY `ind_vmodel` (`vmodel`) USING BTREE, " &
                               "KEY `ind_vcolour` (`vcolour`) USING BTREE, " &
                               "KEY `ind_vderivative` (`vderivative`) USING BTREE, " &
                               "KEY `ind_vidno` (`vidno`) USING BTREE, " &
                               "KEY `ind_vodometer` (`vodometer`) USING BTREE " & _
                               ") " &
                               " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                        ' Partition count for cst_97_jobcard_garage.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                     "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                     "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("cst", False, "") &
                                                     "' AND TABLE_NAME = 'cst_97_jobcard_garage' AND partition_name IS NOT NULL " &
                                                     "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' Partitioned on cdate with the same shared clause.
                            ra("ALTER `cst_97_jobcard_garage` - partition") = "ALTER TABLE `" & talderexDatabaseName("cst", False, "") & "`.`cst_97_jobcard_garage` PARTITION BY RANGE (to_days(cdate)) (" & strPartition & ")"

                        End If

                    Case "cst_97_jobcard_13480".ToLower

                        ' jexpstatus and jinvstatus are VARCHAR(7) with default 'Pending', whose
                        ' seven characters fill the column exactly. The primary key (ctno, cdate)
                        ' includes the partition column.
                        ra("CREATE `cst_97_jobcard_13480`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("cst", False, "") & ".`cst_97_jobcard_13480` " & _
                        "( `dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                       "`ctno` VARCHAR(15) NOT NULL DEFAULT '9750-00000001', " &
                       "`cdate` date NOT NULL DEFAULT '2000-01-01', " &
                       "`jtype` varchar(12) NOT NULL DEFAULT '', " &
                       "`jconfig` varchar(100) NOT NULL DEFAULT '', " &
                       "`jos` varchar(25) NOT NULL DEFAULT '', " &
                       "`jsw` varchar(100) NOT NULL DEFAULT '', " &
                       "`jnote` varchar(100) NOT NULL DEFAULT '', " &
                       "`jexpstatus` VARCHAR(7) NOT NULL DEFAULT 'Pending', " & _
                       "`jinvstatus` VARCHAR(7) NOT NULL DEFAULT 'Pending', " & _
                       "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                       "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                       "PRIMARY KEY (`ctno`, `cdate`), " &
                       "KEY `ind_jtype` (`jtype`) USING BTREE, " &
                       "KEY `ind_jconfig` (`jconfig`) USING BTREE, " &
                       "KEY `ind_jos` (`jos`) USING BTREE, " &
                       "KEY `ind_jsw` (`jsw`) USING BTREE, " &
                       "KEY `ind_expstatus` (`jexpstatus`) USING BTREE, " &
                       "KEY `ind_invstatus` (`jinvstatus`) USING BTREE " & _
                       ") " &
                       " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                        ' Partition count for cst_97_jobcard_13480.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                     "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                     "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("cst", False, "") &
                                                     "' AND TABLE_NAME = 'cst_97_jobcard_13480' AND partition_name IS NOT NULL " &
                                                     "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' Partitioned on cdate like the other job card tables.
                            ra("ALTER `cst_97_jobcard_13480` - partition") = "ALTER TABLE `" & talderexDatabaseName("cst", False, "") & "`.`cst_97_jobcard_13480` PARTITION BY RANGE (to_days(cdate)) (" & strPartition & ")"

                        End If

                    Case "cst_97_jobcard_13775".ToLower

                        ' Same layout as the 57 and 95 custom tables: three code/name pairs and
                        ' primary key (ctno, cdate), with the '9750-00000001' ctno default shared
                        ' by all three job card tables.
                        ra("CREATE `cst_97_jobcard_13775`") = "CREATE TABLE IF NOT EXISTS " & talderexDatabaseName("cst", False, "") & ".`cst_97_jobcard_13775` " & _
                                                                "( `dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                                                               "`ctno` VARCHAR(15) NOT NULL DEFAULT '9750-00000001', " & _
                                                               "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                                                               "`cpcode1` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                               "`cpcode2` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                               "`cpcode3` VARCHAR(22) NOT NULL DEFAULT '', " & _
                                                               "`cpname1` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                               "`cpname2` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                               "`cpname3` VARCHAR(100) NOT NULL DEFAULT '', " & _
                                                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                                               "PRIMARY KEY (`ctno`, `cdate`) ) " &
                                                               " ENGINE=INNODB DEFAULT CHARSET=UTF8"

                        ' Partition count for cst_97_jobcard_13775.
                        partCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                                                     "FROM INFORMATION_SCHEMA.PARTITIONS " &
                                                     "WHERE TABLE_SCHEMA = '" & talderexDatabaseName("cst", False, "") &
                                                     "' AND TABLE_NAME = 'cst_97_jobcard_13775' AND partition_name IS NOT NULL " &
                                                     "ORDER BY PARTITION_ORDINAL_POSITION DESC", False)

                        If partCount = 0 Then

                            ' Partitioned on cdate with the shared clause.
                            ra("ALTER `cst_97_jobcard_13775` - partition") = "ALTER TABLE `" & talderexDatabaseName("cst", False, "") & "`.`cst_97_jobcard_13775` PARTITION BY RANGE (to_days(cdate)) (" & strPartition & ")"

                        End If

                End Select


            End If

            ' Normal exit; the Catch below is reached only through an exception.
            Exit Sub

        Catch ex As Exception
            ' Any exception from a lookup, cast, count or string step goes to
            ' talderexErrorHandler. The method then returns without running the steps after the
            ' failing one.
            talderexErrorHandler(ex)
        End Try
    End Sub


End Class
