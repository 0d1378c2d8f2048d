Imports System.Data
Imports System.Data.SqlClient

Imports valmeLix.wfSystemInfo

Imports valmeLix.wfCPanelTask
Imports valmeLix.wfControlPanel

Partial Public Class galreniaDatabaseUpdate


    ''' <summary>
    ''' Upgrade step for the trade schema. It creates the proforma and t1 to t4 document tables
    ''' partitioned by date, adds packing and source reference columns, and widens amount scales to
    ''' four places. It then rebuilds the 20h copies of the sales invoice tables. Apart from the ADD
    ''' COLUMN statements, each step is guarded by IF NOT EXISTS or a schema lookup.
    ''' </summary>
    Private Sub trd_02_20220201()
        ' Each statement goes out through its own talderexDB call, with no transaction around them
        ' in this method. MySQL commits every CREATE, ALTER and DROP on its own, so a failure
        ' part-way leaves all earlier schema changes applied. A rerun then gets past those changes
        ' only through the existence checks.
        Try
            ' Every table below lives in this schema. Only the partition lookup reads the
            ' accounting schema.
            Dim ldbname As String = talderexGV.talderexDatabaseName("trd", False, "")
            ' Each of the ten partition tests below reassigns this from a fresh COUNT(*) before
            ' testing it. A count left from one table therefore never decides whether the next
            ' table gets partitioned.
            Dim partitionCount As Integer = 0
            ' This is used only in the last block, against the 20h copies. It holds the counts
            ' from INFORMATION_SCHEMA.STATISTICS, COLUMNS and PARTITIONS that guard each DROP
            ' INDEX, ADD COLUMN and REMOVE PARTITIONING.
            Dim existsCount As Integer = 0
            ' NUMERIC_SCALE comes back through CStr and is compared as the text "4", so the scale
            ' is never parsed as a number. Near the end the same variable holds an index name read
            ' for the detail copy.
            Dim numericScale As String = String.Empty
            ' The new trade tables take their partition names and bounds from the payment voucher
            ' master in the accounting schema, so both schemas split rows on the same day
            ' boundaries. Rows are read in ordinal order, lowest bound first, which is the order
            ' RANGE partitions must be listed in.
            Dim voucherPartitions As DataTable = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            ' This clause is built once and shared by all ten PARTITION BY statements: the
            ' proforma tables and the t1 to t4 tables, master and detail. Every table partitioned
            ' in this run therefore gets identical partition names and bounds, whichever branch
            ' built the clause.
            Dim partitionClause As String = String.Empty

            ' The IsNot Nothing test comes first and AndAlso stops there when the lookup gave
            ' Nothing, so Rows is never read on a missing table. An empty table falls to the same
            ' fallback branch as Nothing.
            If voucherPartitions IsNot Nothing AndAlso voucherPartitions.Rows.Count > 0 Then
                ' Each row adds one PARTITION entry. Names are written without backquotes, exactly
                ' as INFORMATION_SCHEMA reports them for the voucher table, so a name MySQL would
                ' need quoted would break the statement.
                For Each ldrow As DataRow In voucherPartitions.Rows
                    ' Each bound is copied as the stored number and later applied to to_days() of
                    ' a date. It keeps its meaning only while the source table is also ranged on a
                    ' to_days day count.
                    partitionClause &= "PARTITION " & ldrow("PARTITION_NAME") & " VALUES LESS THAN "
                    ' MAXVALUE has to be written without brackets, so it is matched
                    ' case-insensitively and appended as-is.
                    If ldrow("PARTITION_DESCRIPTION").ToString.ToLower = "MAXVALUE".ToLower Then
                        ' The original description text is appended here, not the lower-cased copy
                        ' used in the test. The clause therefore spells MAXVALUE the way
                        ' INFORMATION_SCHEMA returned it.
                        partitionClause &= ldrow("PARTITION_DESCRIPTION")
                    Else
                        ' Only bounded partitions get a following separator; one left after a final
                        ' bounded partition is trimmed once the loop ends.
                        ' Example: rows (p1, 737790) and (pmax, MAXVALUE) give "PARTITION p1
                        ' VALUES LESS THAN (737790), PARTITION pmax VALUES LESS THAN MAXVALUE".
                        partitionClause &= "(" & ldrow("PARTITION_DESCRIPTION") & "), "
                    End If
                Next
                ' TrimEnd removes every trailing comma and space character, not just one pair. For
                ' example, "... (737790), " becomes "... (737790)". When the last row is MAXVALUE
                ' nothing trails, so the string comes back unchanged.
                partitionClause = partitionClause.TrimEnd(","c, " "c)
            Else
                ' If the lookup returns Nothing or no rows, a two-way split is used instead.
                ' to_days('2020-01-01') is 737790, so a row dated 2019-12-31 goes to popening and
                ' a row dated 2020-01-01 or later goes to pcurrent. The 2000-01-01 column defaults
                ' also land in popening.
                partitionClause &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                ' This branch needs no trimming because its last entry is MAXVALUE, which has no
                ' separator after it. The extra space after the first comma is ignored by SQL.
                partitionClause &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If
            ' IF NOT EXISTS makes this a no-op when the table already exists, so an existing table
            ' keeps its old columns and gets later columns only through the ALTER statements
            ' below. Both unique keys end in ddate because MySQL requires every unique key of a
            ' partitioned table to contain the columns of the partition expression. If ddate is
            ' removed from either key, the partitioning ALTER below fails.
            ra = talderexDB("CREATE `trd_c9_proforma_det`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_c9_proforma_det` (" &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '0', " &
                "`dtno` varchar(15) NOT NULL DEFAULT 'C950-00000001', " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                "`dstore` varchar(12) NOT NULL DEFAULT '0850-000001', " &
                "`dpcode` varchar(22) NOT NULL DEFAULT '0550-000001', " &
                "`dpname` varchar(100) NOT NULL DEFAULT '', " &
                "`dunit` varchar(3) NOT NULL DEFAULT '', " &
                "`dqty` decimal(10,2) NOT NULL DEFAULT 0, " &
                "`dqtyrate` decimal(10,2) NOT NULL DEFAULT 0, " &
                "`dqtyamt` decimal(10,3) NOT NULL DEFAULT 0, " &
                "`drefrate` decimal(10,2) NOT NULL DEFAULT 0, " &
                "`ddiscount` decimal(10,2) NOT NULL DEFAULT 0, " &
                "`dcodtype` varchar(3) NOT NULL DEFAULT '', " &
                "`dispsno` smallint(6) NOT NULL DEFAULT 0, " &
                "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`dbcode` varchar(22) NOT NULL DEFAULT '', " &
                "`dqtyvatpercent` decimal(10,2) NOT NULL DEFAULT 0, " &
                "`dqtyvatamt` decimal(10,3) NOT NULL DEFAULT 0, " &
                "`dpacking` varchar(20) NOT NULL DEFAULT '', " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " &
                "UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`), " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_store` (`dstore`) USING BTREE, " &
                "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                "KEY `ind_date` (`ddate`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Partitioning is applied only when the table has no partitions. A rerun therefore
            ' leaves an existing layout in place, even one that differs from the clause built
            ' above.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_c9_proforma_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' A count of zero covers two cases: a table the CREATE above has just made, and an
            ' older table that was never partitioned. Either way, this ALTER is the step that
            ' moves any existing rows into the date partitions.
            If partitionCount = 0 Then
                ' PARTITION BY rebuilds the whole table. Detail rows are split on ddate and the
                ' master below on mdate using the same clause, so a header and its lines of one
                ' date fall in partitions with the same name.
                ra = talderexDB("ALTER `trd_c9_proforma_det` - partition", "ALTER TABLE `" & ldbname & "`.`trd_c9_proforma_det` PARTITION BY RANGE (to_days(ddate)) (" & partitionClause & ")")
            End If
            ' mtno_UNIQUE, mautono_UNIQUE and mino_UNIQUE all end in mdate for the partitioning
            ' rule, so uniqueness holds only within one date: the same mtno may appear on two
            ' different dates. mino is NOT NULL with default '', so only one row per mdate may
            ' leave it empty.
            ra = talderexDB("CREATE `trd_c9_proforma_mst`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_c9_proforma_mst` (" &
                "`mautono` int(11) unsigned NOT NULL DEFAULT '0', " &
                "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                "`mtno` varchar(15) NOT NULL DEFAULT 'C950-00000001', " &
                "`mino` varchar(15) NOT NULL DEFAULT '', " &
                "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mcash` varchar(6) NOT NULL DEFAULT 'Cash', " &
                "`mtype` varchar(8) NOT NULL DEFAULT 'Invoice', " &
                "`mtrack` varchar(20) NOT NULL DEFAULT '', " &
                "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                "`scode` varchar(12) NOT NULL DEFAULT '', " &
                "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                "`mamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mnamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mtaxable` decimal(13,2) DEFAULT '0.00', " &
                "`mdisc` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mitemdisc` decimal(13,2) DEFAULT '0.00', " &
                "`mramt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mpamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mlpono` varchar(15) NOT NULL DEFAULT '', " &
                "`mlpodate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mupdateflag` varchar(20) NOT NULL DEFAULT '', " &
                "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                "`mledger` char(2) NOT NULL DEFAULT '', " &
                "`mprintflag` smallint(2) DEFAULT '0', " &
                "`mvatpercent` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mvatamount` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mvatitem` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mvatinclusive` char(1) DEFAULT 'N', " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`), " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                "KEY `ind_cash` (`mcash`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                "KEY `ind_user` (`muser`) USING BTREE, " &
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_note` (`mnote`) USING BTREE, " &
                "KEY `ind_mbcode` (`mbcode`) USING BTREE, " &
                "KEY `ind_mino` (`mino`) USING BTREE, " &
                "KEY `ind_date` (`mdate`) USING BTREE, " &
                "KEY `ind_scode` (`scode`) USING BTREE, " &
                "KEY `ind_mccode` (`mccode`) USING BTREE, " &
                "KEY `ind_type` (`mtype`), " &
                "KEY `ind_track` (`mtrack`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The ORDER BY in this query does not change COUNT(*), which yields one row. What
            ' matters is the filter on partition_name: a table without partitions still has one
            ' row in INFORMATION_SCHEMA.PARTITIONS, with a NULL name, so excluding NULL makes an
            ' unpartitioned table count 0.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_c9_proforma_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' As with the detail table, the master is partitioned only on the pass that finds it
            ' unpartitioned. A later change to the voucher table's layout does not reach a master
            ' that already has partitions.
            If partitionCount = 0 Then
                ' mdate is NOT NULL with a date default, so to_days(mdate) gives a day number for
                ' every row. A row dated beyond the last bounded partition needs a MAXVALUE entry
                ' to land anywhere. The fallback clause has one; a copied layout has one only when
                ' the voucher table does.
                ra = talderexDB("ALTER `trd_c9_proforma_mst` - partition", "ALTER TABLE `" & ldbname & "`.`trd_c9_proforma_mst` PARTITION BY RANGE (to_days(mdate)) (" & partitionClause & ")")
            End If
            ' The notes table is never partitioned, so its unique keys need no date, and nTno and
            ' dautono are each unique across all dates.
            ra = talderexDB("CREATE `trd_c9_proforma_not`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_c9_proforma_not` (" &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '0', " &
                "`nTno` varchar(15) NOT NULL DEFAULT 'C950-00000001', " &
                "`note1` varchar(100) NOT NULL DEFAULT '', " &
                "`note2` varchar(100) NOT NULL DEFAULT '', " &
                "`note3` varchar(100) NOT NULL DEFAULT '', " &
                "`nPrint` varchar(1) NOT NULL DEFAULT '', " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE, " &
                "UNIQUE KEY `dautono_UNIQUE` (`dautono`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' These ADD COLUMN statements have no existence check, unlike the scale changes below,
            ' so a repeat run issues them against columns that are already present. Existing rows
            ' get '' and 0, meaning no source reference. ind_ttno serves lookups by source number
            ' with or without line, but not by tsno alone.
            ra = talderexDB("ALTER `trd_24_posinvoice_det` - dpacking, ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_24_posinvoice_det` " &
                "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' MySQL applies an ALTER with several clauses as one statement. If any clause fails,
            ' for example because ind_ttno already exists, none of the four changes is made to
            ' this table, and control jumps to the handler.
            ra = talderexDB("ALTER `trd_25_quotation_det` - dpacking, ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_25_quotation_det` " &
                "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' ASC on both index parts matches MySQL's default index order. The ind_ttno built here
            ' therefore has the same column order as the ind_ttno declared in the t-table CREATE
            ' statements below.
            ra = talderexDB("ALTER `trd_26_orderconfirm_det` - dpacking, ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_26_orderconfirm_det` " &
                "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' tsno is a signed SMALLINT, so a source line number must stay within -32768 to 32767.
            ' The default of 0 lies inside that range, and ttno's default '' keeps the pair
            ' non-null for the index.
            ra = talderexDB("ALTER `trd_27_deliverynote_det` - dpacking, ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_27_deliverynote_det` " &
                "ADD COLUMN `dpacking` varchar(20) NOT NULL DEFAULT '', " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' The proforma detail table was created above with dpacking but without ttno and tsno,
            ' so only those two are added here. This must stay after the CREATE so that a newly
            ' created table also gets them.
            ra = talderexDB("ALTER `trd_c9_proforma_det` - ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_c9_proforma_det` " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' The invoice detail gets only ttno and tsno here; dpacking is not added to it.
            ' Whatever columns it has after this, the scale changes and mbrtnoUpdate is what the
            ' 20h detail copy clones at the end.
            ra = talderexDB("ALTER `trd_20_salesinvoice_det` - ttno, tsno", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_det` " &
                "ADD COLUMN `ttno` VARCHAR(15) NOT NULL DEFAULT '', " &
                "ADD COLUMN `tsno` SMALLINT(6) NOT NULL DEFAULT 0, " &
                "ADD INDEX `ind_ttno` USING BTREE (`ttno` ASC, `tsno` ASC)")

            ' AFTER puts the column next to drefrate and needs drefrate to exist, or the statement
            ' fails.
            ra = talderexDB("ALTER `trd_22_purchaseinvoice_det` - drefwrate", "ALTER TABLE " & ldbname & ".`trd_22_purchaseinvoice_det` " &
                "ADD COLUMN `drefwrate` decimal(10,2) NOT NULL DEFAULT '0' AFTER `drefrate`")

            ' mdays goes after mcash. The t1 and t4 masters below declare mdays in the same
            ' position.
            ra = talderexDB("ALTER `trd_20_salesinvoice_mst` - mdays", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_mst` " &
                "ADD COLUMN `mdays` SMALLINT(6) NOT NULL DEFAULT 0 AFTER `mcash`")

            ' The scale is read first so a rerun does not rebuild a table whose column already has
            ' four places. Any scale other than 4, including a larger one, triggers the change.
            ' CHANGE COLUMN restates the whole column, so NOT NULL and DEFAULT 0 replace whatever
            ' the column had before.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_mst' AND COLUMN_NAME = 'mdisc'", False))
            ' Example: a DECIMAL(13,2) column reports NUMERIC_SCALE 2. "2" <> "4" holds, so the
            ' ALTER runs. On the next run the column reports 4 and the statement is skipped.
            If numericScale <> "4" Then
                ' DECIMAL(13,4) leaves 9 integer digits, so the largest value is 999,999,999.9999,
                ' against 99,999,999,999.99 for DECIMAL(13,2). An existing value beyond 9 integer
                ' digits does not fit the new type.
                ra = talderexDB("ALTER `trd_20_salesinvoice_mst` - mdisc", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_mst` " &
                    "CHANGE COLUMN `mdisc` `mdisc` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' Each column gets its own read and compare, so a rerun changes only the columns still
            ' short of four places. A column already widened is left untouched even when its
            ' neighbours still need the change.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_mst' AND COLUMN_NAME = 'mvatamount'", False))
            ' The test is the same as for mdisc: only an exact "4" skips the change. Both 2 and 6
            ' count as different and trigger the ALTER.
            If numericScale <> "4" Then
                ' Raising the scale keeps stored values and pads them. For example, 1250.75 stored
                ' as DECIMAL(13,2) becomes 1250.7500, provided its integer part fits in 9 digits.
                ra = talderexDB("ALTER `trd_20_salesinvoice_mst` - mvatamount", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_mst` " &
                    "CHANGE COLUMN `mvatamount` `mvatamount` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' This is the last of the three master-table scale checks on the sales invoice; the
            ' return tables repeat the same three columns further down.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_mst' AND COLUMN_NAME = 'mvatitem'", False))
            ' After this change, mvatitem and mvatamount have the same DECIMAL(13,4) type that the
            ' t1 and t4 master CREATE statements declare for them.
            If numericScale <> "4" Then
                ' CHANGE COLUMN names mvatitem twice because the first name is the old one and the
                ' second the new. Keeping both the same changes only the definition.
                ra = talderexDB("ALTER `trd_20_salesinvoice_mst` - mvatitem", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_mst` " &
                    "CHANGE COLUMN `mvatitem` `mvatitem` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' DECIMAL(10,4) leaves 6 integer digits, so quantities stop at 999,999.9999.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_det' AND COLUMN_NAME = 'dqty'", False))
            ' Quantity columns are checked only on the detail tables; the master tables carry no
            ' dqty.
            If numericScale <> "4" Then
                ' Example: 1234567.50 has 7 integer digits and cannot be held by DECIMAL(10,4),
                ' whose integer part is 6 digits. Such a value blocks or alters this change
                ' depending on the server's SQL mode.
                ra = talderexDB("ALTER `trd_20_salesinvoice_det` - dqty", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_det` " &
                    "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0")
            End If

            ' The line VAT amount is widened to DECIMAL(10,4), while dqtyamt below becomes
            ' DECIMAL(13,4). The t-tables created below use the same pair of types.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_det' AND COLUMN_NAME = 'dqtyvatamt'", False))
            ' Precision stays at 10 while the scale becomes 4, so the integer part is 6 digits.
            ' The largest line VAT amount is then 999,999.9999.
            If numericScale <> "4" Then
                ' NOT NULL is part of the restated definition. If any row holds NULL in this
                ' column, the server has to convert it, and under strict mode the ALTER stops
                ' there.
                ra = talderexDB("ALTER `trd_20_salesinvoice_det` - dqtyvatamt", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_det` " &
                    "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0")
            End If

            ' Unlike dqtyvatamt, the line amount keeps the master-level precision of 13. That
            ' allows 9 integer digits, up to 999,999,999.9999.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20_salesinvoice_det' AND COLUMN_NAME = 'dqtyamt'", False))
            ' Only this column's scale is read, so this check is separate from the dqty and
            ' dqtyvatamt changes just above.
            If numericScale <> "4" Then
                ' DEFAULT 0 replaces any default the column had. An insert that omits dqtyamt now
                ' stores 0.0000.
                ra = talderexDB("ALTER `trd_20_salesinvoice_det` - dqtyamt", "ALTER TABLE " & ldbname & ".`trd_20_salesinvoice_det` " &
                    "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' The return tables get the same scale changes as the invoice tables, so both carry
            ' four places in the same columns.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_mst' AND COLUMN_NAME = 'mdisc'", False))
            ' The return master is read column by column, just as the invoice master was. Each
            ' table is found by TABLE_NAME in this schema alone, so the same table name in another
            ' schema is never touched.
            If numericScale <> "4" Then
                ' On the return master, mdisc is widened to DECIMAL(13,4), matching the mdisc type
                ' in the t4 return master created below.
                ra = talderexDB("ALTER `trd_21_salesreturn_mst` - mdisc", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_mst` " &
                    "CHANGE COLUMN `mdisc` `mdisc` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' Each scale is read again just before its own test. A change applied to mdisc
            ' therefore has no effect on the mvatamount decision.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_mst' AND COLUMN_NAME = 'mvatamount'", False))
            If numericScale <> "4" Then
                ' A CHANGE that alters the scale rebuilds the table in MySQL. On a large return
                ' master, each of these statements costs one full copy of the table.
                ra = talderexDB("ALTER `trd_21_salesreturn_mst` - mvatamount", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_mst` " &
                    "CHANGE COLUMN `mvatamount` `mvatamount` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' This is the last of the three master columns on the return side. After it, the
            ' return master's amount columns match the invoice master's.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_mst' AND COLUMN_NAME = 'mvatitem'", False))
            If numericScale <> "4" Then
                ' The type matches the t4 master's mvatitem, DECIMAL(13,4) NOT NULL DEFAULT 0.
                ra = talderexDB("ALTER `trd_21_salesreturn_mst` - mvatitem", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_mst` " &
                    "CHANGE COLUMN `mvatitem` `mvatitem` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            ' Return detail quantities get the same DECIMAL(10,4) limit as invoice quantities, so
            ' a return line can hold at most 999,999.9999.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_det' AND COLUMN_NAME = 'dqty'", False))
            If numericScale <> "4" Then
                ' Like every scale change here, this runs only when the column reports something
                ' other than 4. A first run changes it and later runs skip it.
                ra = talderexDB("ALTER `trd_21_salesreturn_det` - dqty", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_det` " &
                    "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0")
            End If

            ' The line VAT amount on returns follows the invoice detail: precision 10 and scale 4.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_det' AND COLUMN_NAME = 'dqtyvatamt'", False))
            If numericScale <> "4" Then
                ' If this table has no dqtyvatamt column, the ALTER fails and jumps to the
                ' handler. The dqtyamt change after it is then never reached.
                ra = talderexDB("ALTER `trd_21_salesreturn_det` - dqtyvatamt", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_det` " &
                    "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0")
            End If

            ' This is the last scale check in the step; the t-table section follows.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_21_salesreturn_det' AND COLUMN_NAME = 'dqtyamt'", False))
            If numericScale <> "4" Then
                ' After this, both return tables and both invoice tables carry four places in the
                ' same six columns, matching the types used in the t-table CREATE statements
                ' below.
                ra = talderexDB("ALTER `trd_21_salesreturn_det` - dqtyamt", "ALTER TABLE " & ldbname & ".`trd_21_salesreturn_det` " &
                    "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            End If

            '*---------------------- database update new table ----------------------*'
            ra = talderexDB("CREATE `trd_t1_salesinvoice_det`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t1_salesinvoice_det` (" &
                "`dtno` char(15) NOT NULL, " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2020-01-01', " &
                "`dstore` char(12) DEFAULT NULL, " &
                "`dpcode` char(22) NOT NULL, " &
                "`dpname` varchar(100) DEFAULT NULL, " &
                "`dunit` char(3) DEFAULT NULL, " &
                "`dqty` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dqtyrate` decimal(10,2) DEFAULT NULL, " &
                "`dqtyamt` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`drefrate` decimal(10,2) DEFAULT NULL, " &
                "`ddiscount` decimal(10,2) DEFAULT NULL, " &
                "`dcodtype` char(3) NOT NULL, " &
                "`dispsno` smallint(6) DEFAULT NULL, " &
                "`dpost` char(6) DEFAULT NULL, " &
                "`dbcode` char(22) DEFAULT NULL, " &
                "`dqtyvatpercent` decimal(10,2) DEFAULT NULL, " &
                "`dqtyvatamt` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dpacking` char(20) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`ttno` char(15) NOT NULL DEFAULT '', " &
                "`tsno` smallint(6) NOT NULL DEFAULT '0', " &
                "UNIQUE KEY `dautono` (`dautono`,`ddate`), " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_store` (`dstore`) USING BTREE, " &
                "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                "KEY `ind_date` (`ddate`), " &
                "KEY `ind_ttno` (`ttno`,`tsno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The t-tables use the same clause as the proforma tables. Their dautono and
            ' det_UNIQUE keys both end in ddate for the same partitioning rule.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t1_salesinvoice_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' The check comes after the CREATE, so a t1 detail table that existed earlier without
            ' partitions is also partitioned here, not just a newly created one.
            If partitionCount = 0 Then
                ' ddate defaults to 2020-01-01 here, while the proforma tables default to
                ' 2000-01-01. Under the fallback clause, an undated t1 line goes to pcurrent,
                ' since popening holds only days below to_days('2020-01-01').
                ra = talderexDB("ALTER `trd_t1_salesinvoice_det` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t1_salesinvoice_det` PARTITION BY RANGE (to_days(ddate)) (" & partitionClause & ")")
            End If

            ' Here mino is nullable, and MySQL does not treat NULLs as equal in a unique index, so
            ' any number of rows per date may leave mino NULL. mbrtno is NOT NULL with default ''
            ' under mbrtno_UNIQUE, so only one row per mdate can keep the empty default. The same
            ' limit applies to the mautono default of 1.
            ra = talderexDB("CREATE `trd_t1_salesinvoice_mst`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t1_salesinvoice_mst` (" &
                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`mtno` char(15) NOT NULL, " &
                "`mbrtno` char(15) NOT NULL DEFAULT '', " &
                "`mino` char(15) DEFAULT NULL, " &
                "`mdate` date NOT NULL DEFAULT '2020-01-01', " &
                "`mcash` char(6) DEFAULT NULL, " &
                "`mdays` smallint(6) NOT NULL DEFAULT '0', " &
                "`mtype` char(8) NOT NULL DEFAULT 'Invoice', " &
                "`mtrack` char(20) NOT NULL DEFAULT '', " &
                "`mpost` char(6) DEFAULT NULL, " &
                "`mcode` char(12) DEFAULT NULL, " &
                "`scode` char(12) DEFAULT NULL, " &
                "`mnote` varchar(100) DEFAULT NULL, " &
                "`mamt` decimal(13,2) DEFAULT NULL, " &
                "`mnamt` decimal(13,2) DEFAULT NULL, " &
                "`mtaxable` decimal(13,2) DEFAULT '0.00', " &
                "`mdisc` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mitemdisc` decimal(13,2) DEFAULT '0.00', " &
                "`mramt` decimal(13,2) DEFAULT NULL, " &
                "`mpamt` decimal(13,2) DEFAULT NULL, " &
                "`mtime` time DEFAULT NULL, " &
                "`wdate` date DEFAULT NULL, " &
                "`mlpono` char(15) DEFAULT NULL, " &
                "`mlpodate` date DEFAULT NULL, " &
                "`mupdateflag` char(20) DEFAULT NULL, " &
                "`mcounter` char(2) DEFAULT NULL, " &
                "`muser` char(12) DEFAULT NULL, " &
                "`mledger` char(2) DEFAULT NULL, " &
                "`mprintflag` smallint(2) DEFAULT '0', " &
                "`mvatpercent` decimal(13,2) DEFAULT NULL, " &
                "`mvatamount` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mvatitem` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mvatinclusive` char(1) DEFAULT 'N', " &
                "`mccode` char(12) DEFAULT NULL, " &
                "`mbcode` char(12) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mautono` (`mautono`,`mdate`), " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mbrtno_UNIQUE` (`mbrtno`,`mdate`), " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                "KEY `ind_cash` (`mcash`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                "KEY `ind_user` (`muser`) USING BTREE, " &
                "KEY `ind_mino` (`mino`), " &
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                "KEY `ind_date` (`mdate`), " &
                "KEY `ind_scode` (`scode`), " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_note` (`mnote`) USING BTREE, " &
                "KEY `ind_mccode` (`mccode`), " &
                "KEY `ind_mbcode` (`mbcode`) USING BTREE, " &
                "KEY `ind_type` (`mtype`), " &
                "KEY `ind_track` (`mtrack`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The query filters on trd_t1_salesinvoice_mst, so this count is independent of the t1
            ' detail table's partitions just above.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t1_salesinvoice_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' Only an unpartitioned master gets the layout. A master partitioned in an earlier run
            ' keeps whatever bounds it had then.
            If partitionCount = 0 Then
                ' mdate also defaults to 2020-01-01. A master and its lines inserted without dates
                ' therefore fall into partitions with the same name.
                ra = talderexDB("ALTER `trd_t1_salesinvoice_mst` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t1_salesinvoice_mst` PARTITION BY RANGE (to_days(mdate)) (" & partitionClause & ")")
            End If

            ' nTno is NOT NULL with no default, so every insert must supply it. dautono defaults
            ' to 1 and is unique across the whole table, so only one row can rely on that default.
            ra = talderexDB("CREATE `trd_t1_salesinvoice_not`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t1_salesinvoice_not` (" &
                "`nTno` char(15) NOT NULL, " &
                "`note1` varchar(100) DEFAULT NULL, " &
                "`note2` varchar(100) DEFAULT NULL, " &
                "`note3` varchar(100) DEFAULT NULL, " &
                "`nPrint` char(1) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "UNIQUE KEY `dautono` (`dautono`), " &
                "UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            '*---------------------- database update new table ----------------------*'
            ra = talderexDB("CREATE `trd_t2_stockissue_det`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t2_stockissue_det` (" &
                "`dtno` char(15) NOT NULL, " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2020-01-01', " &
                "`dstore` char(12) DEFAULT NULL, " &
                "`dpcode` char(22) NOT NULL, " &
                "`dpname` varchar(100) DEFAULT NULL, " &
                "`dunit` char(3) DEFAULT NULL, " &
                "`dqty` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dqtyrate` decimal(10,2) DEFAULT NULL, " &
                "`dqtyamt` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`drefrate` decimal(10,2) DEFAULT NULL, " &
                "`ddiscount` decimal(10,2) DEFAULT NULL, " &
                "`dcodtype` char(3) NOT NULL, " &
                "`dispsno` smallint(6) DEFAULT NULL, " &
                "`dpost` char(6) DEFAULT NULL, " &
                "`dbcode` char(22) DEFAULT NULL, " &
                "`dqtyvatpercent` decimal(10,2) DEFAULT NULL, " &
                "`dqtyvatamt` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dpacking` char(20) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`ttno` char(15) NOT NULL DEFAULT '', " &
                "`tsno` smallint(6) NOT NULL DEFAULT '0', " &
                "UNIQUE KEY `dautono` (`dautono`,`ddate`), " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_store` (`dstore`) USING BTREE, " &
                "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                "KEY `ind_date` (`ddate`), " &
                "KEY `ind_ttno` (`ttno`,`tsno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The stock issue detail table has the same columns and keys as the t1 detail table.
            ' Its partition check follows the same pattern against its own name.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t2_stockissue_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' As with every t-table, partitioning happens only on the run that finds the table
            ' without partitions.
            If partitionCount = 0 Then
                ' Both unique keys on this table end in ddate, so the ALTER meets MySQL's
                ' partitioning rule without any key change.
                ra = talderexDB("ALTER `trd_t2_stockissue_det` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t2_stockissue_det` PARTITION BY RANGE (to_days(ddate)) (" & partitionClause & ")")
            End If

            ' Compared with the t1 master, this master lacks mcash, mdays, mtype, mtrack,
            ' mtaxable, the VAT columns, mccode and mbcode. It keeps the same four unique keys
            ' ending in mdate, so it can be partitioned the same way below.
            ra = talderexDB("CREATE `trd_t2_stockissue_mst`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t2_stockissue_mst` (" &
                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`mtno` char(15) NOT NULL, " &
                "`mbrtno` char(15) NOT NULL DEFAULT '', " &
                "`mino` char(15) DEFAULT NULL, " &
                "`mdate` date NOT NULL DEFAULT '2020-01-01', " &
                "`mpost` char(6) DEFAULT NULL, " &
                "`mcode` char(12) DEFAULT NULL, " &
                "`scode` char(12) DEFAULT NULL, " &
                "`mnote` varchar(100) DEFAULT NULL, " &
                "`mamt` decimal(13,2) DEFAULT NULL, " &
                "`mnamt` decimal(13,2) DEFAULT NULL, " &
                "`mdisc` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mitemdisc` decimal(13,2) DEFAULT '0.00', " &
                "`mramt` decimal(13,2) DEFAULT NULL, " &
                "`mpamt` decimal(13,2) DEFAULT NULL, " &
                "`mtime` time DEFAULT NULL, " &
                "`wdate` date DEFAULT NULL, " &
                "`mlpono` char(15) DEFAULT NULL, " &
                "`mlpodate` date DEFAULT NULL, " &
                "`mupdateflag` char(20) DEFAULT NULL, " &
                "`mcounter` char(2) DEFAULT NULL, " &
                "`muser` char(12) DEFAULT NULL, " &
                "`mledger` char(2) DEFAULT NULL, " &
                "`mprintflag` smallint(2) DEFAULT '0', " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mautono` (`mautono`,`mdate`), " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mbrtno_UNIQUE` (`mbrtno`,`mdate`), " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                "KEY `ind_user` (`muser`) USING BTREE, " &
                "KEY `ind_mino` (`mino`), " &
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                "KEY `ind_date` (`mdate`), " &
                "KEY `ind_scode` (`scode`), " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_note` (`mnote`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The count is taken after the CREATE, covering both a new stock issue master and an
            ' older unpartitioned one.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t2_stockissue_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If partitionCount = 0 Then
                ' Every unique key on this master contains mdate, so range partitioning on
                ' to_days(mdate) is accepted as created.
                ra = talderexDB("ALTER `trd_t2_stockissue_mst` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t2_stockissue_mst` PARTITION BY RANGE (to_days(mdate)) (" & partitionClause & ")")
            End If

            ' Like the proforma notes, this table is never partitioned. Its two unique keys
            ' therefore hold across all dates: each nTno can appear once in the whole table, and
            ' nTno has no default, so every insert must supply it.
            ra = talderexDB("CREATE `trd_t2_stockissue_not`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t2_stockissue_not` (" &
                "`nTno` char(15) NOT NULL, " &
                "`note1` varchar(100) DEFAULT NULL, " &
                "`note2` varchar(100) DEFAULT NULL, " &
                "`note3` varchar(100) DEFAULT NULL, " &
                "`nPrint` char(1) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "UNIQUE KEY `dautono` (`dautono`), " &
                "UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            '*---------------------- database update new table ----------------------*'
            ra = talderexDB("CREATE `trd_t3_stockapprove_det`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t3_stockapprove_det` (" &
                "`dtno` char(15) NOT NULL, " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2020-01-01', " &
                "`dstore` char(12) DEFAULT NULL, " &
                "`dpcode` char(22) NOT NULL, " &
                "`dpname` varchar(100) DEFAULT NULL, " &
                "`dunit` char(3) DEFAULT NULL, " &
                "`dqty` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dqtyrate` decimal(10,2) DEFAULT NULL, " &
                "`dqtyamt` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`drefrate` decimal(10,2) DEFAULT NULL, " &
                "`ddiscount` decimal(10,2) DEFAULT NULL, " &
                "`dcodtype` char(3) NOT NULL, " &
                "`dispsno` smallint(6) DEFAULT NULL, " &
                "`dpost` char(6) DEFAULT NULL, " &
                "`dbcode` char(22) DEFAULT NULL, " &
                "`dqtyvatpercent` decimal(10,2) DEFAULT NULL, " &
                "`dqtyvatamt` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dpacking` char(20) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`ttno` char(15) NOT NULL DEFAULT '', " &
                "`tsno` smallint(6) NOT NULL DEFAULT '0', " &
                "UNIQUE KEY `dautono` (`dautono`,`ddate`), " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_store` (`dstore`) USING BTREE, " &
                "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                "KEY `ind_date` (`ddate`), " &
                "KEY `ind_ttno` (`ttno`,`tsno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The stock approve detail table declares the same columns and keys as the stock issue
            ' detail table, and gets the same partition check.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t3_stockapprove_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If partitionCount = 0 Then
                ' Detail rows of this table are split on ddate using the shared clause, just like
                ' the other t-tables.
                ra = talderexDB("ALTER `trd_t3_stockapprove_det` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t3_stockapprove_det` PARTITION BY RANGE (to_days(ddate)) (" & partitionClause & ")")
            End If

            ' This declares the same columns, types and keys as trd_t2_stockissue_mst; only the
            ' table name differs.
            ra = talderexDB("CREATE `trd_t3_stockapprove_mst`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t3_stockapprove_mst` (" &
                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`mtno` char(15) NOT NULL, " &
                "`mbrtno` char(15) NOT NULL DEFAULT '', " &
                "`mino` char(15) DEFAULT NULL, " &
                "`mdate` date NOT NULL DEFAULT '2020-01-01', " &
                "`mpost` char(6) DEFAULT NULL, " &
                "`mcode` char(12) DEFAULT NULL, " &
                "`scode` char(12) DEFAULT NULL, " &
                "`mnote` varchar(100) DEFAULT NULL, " &
                "`mamt` decimal(13,2) DEFAULT NULL, " &
                "`mnamt` decimal(13,2) DEFAULT NULL, " &
                "`mdisc` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mitemdisc` decimal(13,2) DEFAULT '0.00', " &
                "`mramt` decimal(13,2) DEFAULT NULL, " &
                "`mpamt` decimal(13,2) DEFAULT NULL, " &
                "`mtime` time DEFAULT NULL, " &
                "`wdate` date DEFAULT NULL, " &
                "`mlpono` char(15) DEFAULT NULL, " &
                "`mlpodate` date DEFAULT NULL, " &
                "`mupdateflag` char(20) DEFAULT NULL, " &
                "`mcounter` char(2) DEFAULT NULL, " &
                "`muser` char(12) DEFAULT NULL, " &
                "`mledger` char(2) DEFAULT NULL, " &
                "`mprintflag` smallint(2) DEFAULT '0', " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mautono` (`mautono`,`mdate`), " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mbrtno_UNIQUE` (`mbrtno`,`mdate`), " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                "KEY `ind_user` (`muser`) USING BTREE, " &
                "KEY `ind_mino` (`mino`), " &
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                "KEY `ind_date` (`mdate`), " &
                "KEY `ind_scode` (`scode`), " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_note` (`mnote`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' This count reads only trd_t3_stockapprove_mst, so it is unaffected by the
            ' partitioning just applied to the t3 detail table.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t3_stockapprove_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If partitionCount = 0 Then
                ' The master is split on mdate with the same clause as its detail table on ddate.
                ' Partition names therefore match across the pair.
                ra = talderexDB("ALTER `trd_t3_stockapprove_mst` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t3_stockapprove_mst` PARTITION BY RANGE (to_days(mdate)) (" & partitionClause & ")")
            End If

            ' This has the same definition as the t1 and t2 notes tables: no partitioning, and
            ' nTno and dautono each unique across the whole table.
            ra = talderexDB("CREATE `trd_t3_stockapprove_not`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t3_stockapprove_not` (" &
                "`nTno` char(15) NOT NULL, " &
                "`note1` varchar(100) DEFAULT NULL, " &
                "`note2` varchar(100) DEFAULT NULL, " &
                "`note3` varchar(100) DEFAULT NULL, " &
                "`nPrint` char(1) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "UNIQUE KEY `dautono` (`dautono`), " &
                "UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            '*---------------------- database update new table ----------------------*'
            ra = talderexDB("CREATE `trd_t4_salesreturn_det`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t4_salesreturn_det` (" &
                "`dtno` char(15) NOT NULL, " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2020-01-01', " &
                "`dstore` char(12) DEFAULT NULL, " &
                "`dpcode` char(22) NOT NULL, " &
                "`dpname` varchar(100) DEFAULT NULL, " &
                "`dunit` char(3) DEFAULT NULL, " &
                "`dqty` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dqtyrate` decimal(10,2) DEFAULT NULL, " &
                "`dqtyamt` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`drefrate` decimal(10,2) DEFAULT NULL, " &
                "`ddiscount` decimal(10,2) DEFAULT NULL, " &
                "`dcodtype` char(3) NOT NULL, " &
                "`dispsno` smallint(6) DEFAULT NULL, " &
                "`dpost` char(6) DEFAULT NULL, " &
                "`dbcode` char(22) DEFAULT NULL, " &
                "`dqtyvatpercent` decimal(10,2) DEFAULT NULL, " &
                "`dqtyvatamt` decimal(10,4) NOT NULL DEFAULT '0.0000', " &
                "`dpacking` char(20) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`ttno` char(15) NOT NULL DEFAULT '', " &
                "`tsno` smallint(6) NOT NULL DEFAULT '0', " &
                "UNIQUE KEY `dautono` (`dautono`,`ddate`), " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE, " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_store` (`dstore`) USING BTREE, " &
                "KEY `ind_pcode` (`dpcode`) USING BTREE, " &
                "KEY `ind_date` (`ddate`), " &
                "KEY `ind_ttno` (`ttno`,`tsno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The return detail table is the fourth detail table with this identical definition;
            ' its check reads only its own partitions.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t4_salesreturn_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If partitionCount = 0 Then
                ' As with the t1 detail table, a line inserted without a date lands in the
                ' partition covering 2020-01-01.
                ra = talderexDB("ALTER `trd_t4_salesreturn_det` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t4_salesreturn_det` PARTITION BY RANGE (to_days(ddate)) (" & partitionClause & ")")
            End If

            ' This declares the same columns and keys as trd_t1_salesinvoice_mst, including mtype
            ' defaulting to 'Invoice' and the nullable mino under mino_UNIQUE.
            ra = talderexDB("CREATE `trd_t4_salesreturn_mst`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t4_salesreturn_mst` (" &
                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "`mtno` char(15) NOT NULL, " &
                "`mbrtno` char(15) NOT NULL DEFAULT '', " &
                "`mino` char(15) DEFAULT NULL, " &
                "`mdate` date NOT NULL DEFAULT '2020-01-01', " &
                "`mcash` char(6) DEFAULT NULL, " &
                "`mdays` smallint(6) NOT NULL DEFAULT '0', " &
                "`mtype` char(8) NOT NULL DEFAULT 'Invoice', " &
                "`mtrack` char(20) NOT NULL DEFAULT '', " &
                "`mpost` char(6) DEFAULT NULL, " &
                "`mcode` char(12) DEFAULT NULL, " &
                "`scode` char(12) DEFAULT NULL, " &
                "`mnote` varchar(100) DEFAULT NULL, " &
                "`mamt` decimal(13,2) DEFAULT NULL, " &
                "`mnamt` decimal(13,2) DEFAULT NULL, " &
                "`mtaxable` decimal(13,2) DEFAULT '0.00', " &
                "`mdisc` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mitemdisc` decimal(13,2) DEFAULT '0.00', " &
                "`mramt` decimal(13,2) DEFAULT NULL, " &
                "`mpamt` decimal(13,2) DEFAULT NULL, " &
                "`mtime` time DEFAULT NULL, " &
                "`wdate` date DEFAULT NULL, " &
                "`mlpono` char(15) DEFAULT NULL, " &
                "`mlpodate` date DEFAULT NULL, " &
                "`mupdateflag` char(20) DEFAULT NULL, " &
                "`mcounter` char(2) DEFAULT NULL, " &
                "`muser` char(12) DEFAULT NULL, " &
                "`mledger` char(2) DEFAULT NULL, " &
                "`mprintflag` smallint(2) DEFAULT '0', " &
                "`mvatpercent` decimal(13,2) DEFAULT NULL, " &
                "`mvatamount` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mvatitem` decimal(13,4) NOT NULL DEFAULT '0.0000', " &
                "`mvatinclusive` char(1) DEFAULT 'N', " &
                "`mccode` char(12) DEFAULT NULL, " &
                "`mbcode` char(12) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mautono` (`mautono`,`mdate`), " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mbrtno_UNIQUE` (`mbrtno`,`mdate`), " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                "KEY `ind_cash` (`mcash`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                "KEY `ind_user` (`muser`) USING BTREE, " &
                "KEY `ind_mino` (`mino`), " &
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " &
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " &
                "KEY `ind_date` (`mdate`), " &
                "KEY `ind_scode` (`scode`), " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_note` (`mnote`) USING BTREE, " &
                "KEY `ind_mccode` (`mccode`), " &
                "KEY `ind_mbcode` (`mbcode`) USING BTREE, " &
                "KEY `ind_type` (`mtype`), " &
                "KEY `ind_track` (`mtrack`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' This is the last partition check in the step; after it, all ten tables that share
            ' partitionClause have been tested.
            partitionCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_t4_salesreturn_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If partitionCount = 0 Then
                ' Once this runs, the t4 master and its detail table share partition names, as
                ' every other master and detail pair does.
                ra = talderexDB("ALTER `trd_t4_salesreturn_mst` - partition", "ALTER TABLE `" & ldbname & "`.`trd_t4_salesreturn_mst` PARTITION BY RANGE (to_days(mdate)) (" & partitionClause & ")")
            End If

            ' This is the last notes table created here. Like the others, it stays unpartitioned,
            ' so its dautono default of 1 can be used by only one row in the table.
            ra = talderexDB("CREATE `trd_t4_salesreturn_not`", "CREATE TABLE IF NOT EXISTS " & ldbname & ".`trd_t4_salesreturn_not` (" &
                "`nTno` char(15) NOT NULL, " &
                "`note1` varchar(100) DEFAULT NULL, " &
                "`note2` varchar(100) DEFAULT NULL, " &
                "`note3` varchar(100) DEFAULT NULL, " &
                "`nPrint` char(1) DEFAULT NULL, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                "UNIQUE KEY `dautono` (`dautono`), " &
                "UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' This runs after every t-table exists and before the 20h copies are cloned, so the
            ' copies take whatever structure the trd_20 tables have once it returns.
            mbrtnoUpdate(ldbname)

            '*------------------------ sales invoice foreign table ------------------------*'
            ra = talderexDB("DROP `trd_20h_salesinvoice_mst`", "DROP TABLE IF EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_mst`")
            ' IF EXISTS lets a run with no copies yet pass without an error. Dropping before the
            ' CREATE means the copies are rebuilt on every run, and any rows they held are
            ' discarded.
            ra = talderexDB("DROP `trd_20h_salesinvoice_det`", "DROP TABLE IF EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_det`")
            ' The notes copy is dropped with the master and detail copies, so all three are
            ' rebuilt from their sources together.
            ra = talderexDB("DROP `trd_20h_salesinvoice_not`", "DROP TABLE IF EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_not`")

            ' LIKE copies the current column definitions and indexes of the trd_20 tables. This
            ' must stay after the added columns, the scale changes and mbrtnoUpdate, or the copies
            ' will not match the tables as they end up.
            ra = talderexDB("CREATE `trd_20h_salesinvoice_mst`", "CREATE TABLE IF NOT EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_mst` LIKE `" & ldbname & "`.`trd_20_salesinvoice_mst`")
            ' LIKE copies structure and indexes but no rows, so the detail copy starts empty. That
            ' is why the index drops and REMOVE PARTITIONING below work on empty tables.
            ra = talderexDB("CREATE `trd_20h_salesinvoice_det`", "CREATE TABLE IF NOT EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_det` LIKE `" & ldbname & "`.`trd_20_salesinvoice_det`")
            ' Because the drops above have just run, IF NOT EXISTS finds no table here, and the
            ' copy is created fresh from trd_20_salesinvoice_not.
            ra = talderexDB("CREATE `trd_20h_salesinvoice_not`", "CREATE TABLE IF NOT EXISTS `" & ldbname & "`.`trd_20h_salesinvoice_not` LIKE `" & ldbname & "`.`trd_20_salesinvoice_not`")
            '*------------------------ sales invoice foreign table ------------------------*'

            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_mst' AND INDEX_NAME = 'mautono_UNIQUE'", False))
            ' Unique keys are dropped from the master copy so it can hold rows that repeat
            ' mautono, mbrtno or mino on one date. mtno_UNIQUE is kept, so (mtno, mdate) stays
            ' unique. Each drop runs only if the index exists, because DROP INDEX on a missing
            ' name fails.
            If existsCount > 0 Then
                ' When mautono_UNIQUE is absent from the copy, for example because the source
                ' master never had it, the count is 0 and the copy is left as cloned.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_mst` - mautono_UNIQUE", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_mst` DROP INDEX `mautono_UNIQUE`")
            End If

            ' mbrtno_UNIQUE exists in the copy only if trd_20_salesinvoice_mst carried it at clone
            ' time, so the count decides whether the drop runs.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_mst' AND INDEX_NAME = 'mbrtno_UNIQUE'", False))
            If existsCount > 0 Then
                ' With this key gone, several rows in the copy can share one mbrtno on the same
                ' date, including the empty default.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_mst` - mbrtno_UNIQUE", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_mst` DROP INDEX `mbrtno_UNIQUE`")
            End If

            ' This is the third key tested on the master copy. Each test queries STATISTICS anew,
            ' so an earlier drop does not affect this count.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_mst' AND INDEX_NAME = 'mino_UNIQUE'", False))
            If existsCount > 0 Then
                ' Once mino_UNIQUE is dropped, the master copy keeps mtno_UNIQUE as its only
                ' unique key that includes mdate.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_mst` - mino_UNIQUE", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_mst` DROP INDEX `mino_UNIQUE`")
            End If

            ' The name read here is only tested for being non-empty. The statement always drops
            ' dautono_UNIQUE, so it works only when the index holding dautono in the copied detail
            ' table has that name. det_UNIQUE is kept, so (dtno, dsno, ddate) stays unique in the
            ' copy.
            numericScale = CStr(talderexDbsTool.talderexScalarQueryValue("SELECT INDEX_NAME FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_det' AND COLUMN_NAME = 'dautono'", False))
            ' Example: if STATISTICS lists dautono under an index named dautono_UNIQUE, the name
            ' is non-empty and the drop succeeds. If dautono sits in an index with another name,
            ' the name is still non-empty but the DROP fails and goes to the handler.
            If numericScale.Length > 0 Then
                ' The copy is still partitioned at this point. Dropping a unique key is allowed
                ' there, because the partitioning rule limits only which unique keys may exist,
                ' not their removal.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_det` - dautono_UNIQUE", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_det` DROP INDEX `dautono_UNIQUE`")
            End If

            ' Only dautono_UNIQUE is dropped from the notes copy; every other index cloned from
            ' the source stays.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_not' AND INDEX_NAME = 'dautono_UNIQUE'", False))
            ' The notes copy is tested by index name, unlike the detail copy, which was tested by
            ' column.
            If existsCount > 0 Then
                ' With dautono_UNIQUE gone, the notes copy can hold several rows sharing one
                ' dautono, while ntno_UNIQUE, if cloned, still keeps nTno unique.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_not` - dautono_UNIQUE", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_not` DROP INDEX `dautono_UNIQUE`")
            End If

            ' The copy was just cloned, so mname is missing unless trd_20_salesinvoice_mst already
            ' has it. The check keeps ADD COLUMN from running against a column the source brought
            ' over.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_mst' AND COLUMN_NAME = 'mname'", False))
            ' The count reads the copy, not trd_20_salesinvoice_mst. Whether mname is present
            ' comes down to what the clone brought over.
            If existsCount = 0 Then
                ' With no AFTER clause, mname becomes the last column of the master copy. The copy
                ' holds no rows yet, so NOT NULL DEFAULT '' needs no backfill.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_mst` - mname", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_mst` ADD COLUMN `mname` VARCHAR(100) NOT NULL DEFAULT ''")
            End If

            ' Any partitioning the copy took over from its source is removed here, leaving the
            ' table as one unpartitioned piece. With no partitions, none of its remaining unique
            ' keys needs to contain the date.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_mst' AND partition_name IS NOT NULL", False))
            ' Only partitions with a name are counted, so an unpartitioned copy gives 0 and REMOVE
            ' PARTITIONING, which would fail on such a table, is skipped.
            If existsCount > 0 Then
                ' REMOVE PARTITIONING rebuilds the table as one piece. The copy is empty here, so
                ' the rebuild has no rows to move.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_mst` - PARTITION", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_mst` REMOVE PARTITIONING")
            End If

            ' The detail copy is checked on its own. Of the three copies, only the master and the
            ' detail table are tested for partitions; the notes copy is left as cloned.
            existsCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ldbname & "' AND TABLE_NAME = 'trd_20h_salesinvoice_det' AND partition_name IS NOT NULL", False))
            If existsCount > 0 Then
                ' After this, the detail copy is unpartitioned, so det_UNIQUE and the other keys
                ' no longer have to include ddate.
                ra = talderexDB("ALTER `trd_20h_salesinvoice_det` - PARTITION", "ALTER TABLE " & ldbname & ".`trd_20h_salesinvoice_det` REMOVE PARTITIONING")
            End If

            ' This runs last, after the 20h copies exist and have lost their partitioning.
            charFieldUpdate(ldbname)

        Catch ex As Exception
            ' Any exception ends the step at the statement that failed, and nothing after it runs
            ' in this call. The error goes to the global handler rather than to the caller. The
            ' talderexDB results stored in ra are not checked here.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
