' Creates and upgrades the MySQL schema for the ticket tables. It creates the database, an airways
' table with one default row, and the ticket master and detail tables. It then adds newer columns,
' backfills them from the matching master rows, widens unique and primary keys to include the date
' column, and copies range partitioning from acc_40_paymentvoucher_mst. Each step passes a label
' and a SQL statement to the form's default member Me(...) and keeps the result in ra. The order
' matters: columns are added before the UPDATEs that fill them, and keys are widened before
' partitioning is applied.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub cnt_structure()
        ' An exception from any step ends the sequence at that point and goes to
        ' talderexErrorHandler, so no later step or CreateUpdateFlag runs after it.
        Try
            ' The name returned for "cnt" is spliced, backquoted or bare, into every statement
            ' below, so all tables land in that one database.
            Dim d As String = talderexGV.talderexDatabaseName("cnt", False, "")
            ' The database is created first because every CREATE TABLE below names it explicitly
            ' as `d`.`table`.
            ra = Me("CREATE `" & d & "`", "CREATE DATABASE IF NOT EXISTS `" & d & "`")
            ' IF NOT EXISTS leaves an existing table as it is, so on an older install the later
            ' ALTER steps are what bring it up to this layout.
            ra = Me("CREATE `cnt_a9_airways`", "CREATE TABLE IF NOT EXISTS `" + d + "`.`cnt_a9_airways` (" &
                                                        "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                                                        "`fldairwaysid` varchar(12) NOT NULL DEFAULT 'A950-000001', " &
                                                        "`fldairwaysname` varchar(100) NOT NULL DEFAULT '', " &
                                                        "`fldairwaysremark` varchar(100) NOT NULL DEFAULT '', " &
                                                        "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
                                                        "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                                                        "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
                                                        "`mstime` time NOT NULL DEFAULT '00:00:00', " &
                                                        "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                                        "UNIQUE KEY `fldmasterid_UNIQUE` (`fldairwaysid`), " &
                                                        "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
                                                        "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                                                        "KEY `ind_user` (`muser`) USING BTREE, " &
                                                        "KEY `ind_sdate` (`msdate`) USING BTREE, " &
                                                        "KEY `ind_stime` (`mstime`) USING BTREE, " &
                                                        "FULLTEXT KEY `ind_name` (`fldairwaysname`) " &
                                                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' fldairwaysid and mautono are both unique keys, so on a rerun the insert hits a
            ' duplicate. The self-assignment in ON DUPLICATE KEY UPDATE then leaves the existing
            ' row unchanged instead of failing or overwriting it.
            ra = Me("INSERT DEFAULT `cnt_a9_airways`", "INSERT INTO `" + d + "`.`cnt_a9_airways` (`mautono`, `fldairwaysid`, `fldairwaysname`, `fldairwaysremark`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES ('1', 'A950-000001', 'AIRLINE', 'AIRLINE', '50', '0350-000001', '2020-01-01', '00:00:00') ON DUPLICATE KEY UPDATE `fldairwaysid` = `fldairwaysid`")

            ' The primary key includes ddate because MySQL requires every unique key on a
            ' range-partitioned table to contain the partitioning column. The partition clause
            ' sits in a versioned comment and splits rows at a fixed cut-off into popening and
            ' pcurrent.
            ra = Me("CREATE `cnt_36_ticket_det`", "CREATE TABLE IF NOT EXISTS `" + d + "`.`cnt_36_ticket_det` (" &
                                   "`dtno` varchar(15) NOT NULL DEFAULT '3650-00000001', " &
                                   "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                                   "`dino` varchar(15) NOT NULL DEFAULT '', " &
                                   "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                                   "`dtktno` varchar(20) NOT NULL DEFAULT '', " &
                                   "`dname` varchar(100) NOT NULL DEFAULT '', " &
                                   "`droute` varchar(100) NOT NULL DEFAULT '', " &
                                   "`dnote` varchar(100) NOT NULL DEFAULT '', " &
                                   "`dtktdate` date NOT NULL DEFAULT '2000-01-01', " &
                                   "`drptdate` date NOT NULL DEFAULT '2000-01-01', " &
                                   "`dpamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                   "`dtax1` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                                   "`dtax2` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                                   "`dtamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                   "`dacode` varchar(12) NOT NULL DEFAULT '', " &
                                   "`dscode` varchar(12) NOT NULL DEFAULT '', " &
                                   "`dvcode` varchar(12) NOT NULL DEFAULT '', " &
                                   "`dispsno` smallint(6) NOT NULL DEFAULT '1', " &
                                   "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                                   "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                   "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                   "PRIMARY KEY (`dtno`,`dsno`,`ddate`), " &
                                   "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                                   "KEY `ind_tktno` (`dtktno`) USING BTREE, " &
                                   "KEY `ind_route` (`droute`) USING BTREE, " &
                                   "KEY `ind_tktdate` (`dtktdate`) USING BTREE, " &
                                   "KEY `ind_rptdate` (`drptdate`) USING BTREE, " &
                                   "KEY `ind_acode` (`dacode`) USING BTREE, " &
                                   "KEY `ind_scode` (`dscode`) USING BTREE, " &
                                   "KEY `ind_vcode` (`dvcode`) USING BTREE " &
                                   ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' mtno_UNIQUE and mino_UNIQUE pair their column with mdate, which keeps them valid
            ' under the partitioning by to_days(mdate) at the end of this statement.
            ra = Me("CREATE `cnt_36_ticket_mst`", "CREATE TABLE IF NOT EXISTS `" + d + "`.`cnt_36_ticket_mst` (" &
                                    "`mtno` varchar(15) NOT NULL DEFAULT '3650-00000001', " &
                                    "`mino` varchar(15) NOT NULL DEFAULT '', " &
                                    "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                                    "`mcash` varchar(6) NOT NULL DEFAULT 'Cash', " &
                                    "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                                    "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                                    "`mtype` varchar(6) NOT NULL DEFAULT 'Issue', " &
                                    "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                                    "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                    "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                                    "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                                    "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                                    "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                                    "`mupdateflag` varchar(20) NOT NULL DEFAULT '', " &
                                    "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                                    "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                                    "`mledger` char(2) NOT NULL DEFAULT '', " &
                                    "`mprintflag` smallint(2) DEFAULT '0', " &
                                    "`mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, " &
                                    "`mvatamount` decimal(13,2) NOT NULL DEFAULT 0, " &
                                    "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                                    "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                                    "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                                    "`mpostflag` varchar(15) NOT NULL DEFAULT 'CURRENT', " &
                                    "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                                    "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                                    "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`), " &
                                    "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`), " &
                                    "UNIQUE KEY `mautono_UNIQUE` (`mino`,`mdate`), " &
                                    "KEY `ind_cash` (`mcash`) USING BTREE, " &
                                    "KEY `ind_time` (`mtime`) USING BTREE, " &
                                    "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                                    "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                                    "KEY `ind_user` (`muser`) USING BTREE, " &
                                    "KEY `ind_mino` (`mino`), " &
                                    "KEY `ind_date` (`mdate`), " &
                                    "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                                    "KEY `ind_mledger` (`mledger`) USING BTREE, " &
                                    "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                                    "KEY `ind_note` (`mnote`) USING BTREE, " &
                                    "KEY `ind_mccode` (`mccode`), " &
                                    "KEY `ind_mbcode` (`mbcode`) USING BTREE, " &
                                    "KEY `ind_type` (`mtype`) " &
                                    ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' From here the ALTER steps add columns and keys that a table created before this
            ' layout may lack. They run whether or not the CREATE statements above just built the
            ' table.
            ra = Me("ALTER `cnt_a9_airways` - `mautono`",
                       "ALTER TABLE " & d & ".`cnt_a9_airways` CHANGE COLUMN `mautono` `mautono` INT(11) NOT NULL, DROP PRIMARY KEY")

            ra = Me("ALTER `cnt_36_ticket_mst` - `mautono`",
                       "ALTER TABLE " & d & ".`cnt_36_ticket_mst` ADD COLUMN `mautono` INT UNSIGNED NOT NULL  DEFAULT 1, ADD UNIQUE KEY `mautono_UNIQUE` (`mautono`)")

            ra = Me("ALTER `cnt_36_ticket_det` - `dautono`",
                        "ALTER TABLE " & d & ".`cnt_36_ticket_det` ADD COLUMN `dautono` INT UNSIGNED NOT NULL  DEFAULT 1, ADD UNIQUE KEY `dautono_UNIQUE` (`dautono`)")


            ' The AFTER clauses fix the column positions: dtax1 and dtax2 follow dpamt, then
            ' daddamt and damt follow in turn.
            ra = Me("ALTER `cnt_36_ticket_det` - `dtax1`, `dtax2`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` ADD COLUMN `dtax1` DECIMAL(13,2) NOT NULL  DEFAULT 0 AFTER `dpamt`, ADD COLUMN `dtax2` DECIMAL(13,2) NOT NULL  DEFAULT 0 AFTER `dtax1`")

            ra = Me("ALTER `cnt_36_ticket_det` - `daddamt`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` ADD COLUMN `daddamt` DECIMAL(13,2) NOT NULL  DEFAULT 0 AFTER `dtax2`")

            ' damt has to exist before the next UPDATE can fill it.
            ra = Me("ALTER `cnt_36_ticket_det` - `damt`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` ADD COLUMN `damt` DECIMAL(13,2) NOT NULL  DEFAULT 0 AFTER `daddamt`")

            ' The LEFT JOIN keeps detail rows that have no master. Their mtype is NULL, so they
            ' take the ELSE branch. For example, with dpamt 100, dtax1 10, dtax2 5 and daddamt 3,
            ' an Issue row gets 118 and any other row gets 112. Only rows where damt is still 0
            ' are touched, so a rerun keeps values already set.
            ra = Me("UPDATE `cnt_36_ticket_det` - `damt` Issue",
                                     "UPDATE " & d & ".`cnt_36_ticket_det` det LEFT JOIN (SELECT mtno, mtype FROM " & d & ".`cnt_36_ticket_mst`) mst ON mst.mtno = det.dtno SET det.damt = CASE WHEN mst.mtype = 'Issue' THEN det.dpamt + det.dtax1 + det.dtax2 + det.daddamt ELSE det.dpamt + det.dtax1 + det.dtax2 - det.daddamt END WHERE det.damt = 0")

            ra = Me("UPDATE `cnt_36_ticket_det` - `payable`",
                                     "UPDATE " & d & ".`cnt_36_ticket_det` SET payable = dpamt + dtax1 + dtax2 + daddamt WHERE payable = 0")

            ra = Me("ALTER `cnt_36_ticket_det` - `dino`, `ddate`, `dpost`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")

            ' With an INNER JOIN, a detail row whose dtno matches no master mtno keeps its empty
            ' or NULL dino.
            ra = Me("UPDATE `cnt_36_ticket_det` - `dino`",
                                     "UPDATE " & d & ".`cnt_36_ticket_det` det INNER JOIN (SELECT mtno, mino FROM " & d & ".`cnt_36_ticket_mst`) mst ON mst.mtno = det.dtno SET det.dino = mst.mino WHERE det.dino IS NULL OR det.dino = ''")

            ' dpost is copied from the master's mpost only where it is NULL or empty, so a detail
            ' row that already has a value keeps it.
            ra = Me("UPDATE `cnt_36_ticket_det` - `dpost`",
                                     "UPDATE " & d & ".`cnt_36_ticket_det` det INNER JOIN (SELECT mtno, mpost FROM " & d & ".`cnt_36_ticket_mst`) mst ON mst.mtno = det.dtno SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")

            ' This counts detail rows whose ddate still holds the column default. Val turns a
            ' non-numeric result into 0, which skips the update.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "cnt_36_ticket_det", "ddate = '2000-01-01'", False).ToString)
            Dim ddd As String
            ' When at least one row still has the default date, every detail row with a matching
            ' master gets its ddate from mdate, not just the defaulted rows.
            If countInt > 0 Then ra = Me("UPDATE `cnt_36_ticket_det` - `ddate`",
                                     "UPDATE " & d & ".`cnt_36_ticket_det` det INNER JOIN (SELECT mtno, mdate FROM " & d & ".`cnt_36_ticket_mst`) mst ON mst.mtno = det.dtno SET det.ddate = mst.mdate")

            Dim dtbl As DataTable = Nothing
            ' INFORMATION_SCHEMA.STATISTICS has one row per indexed column. A row for mdate under
            ' mtno_UNIQUE means the key already includes the date, so the rebuild is skipped.
            dtbl = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_mst' AND INDEX_NAME = 'mtno_UNIQUE' AND COLUMN_NAME = 'mdate'", 1, False)
            ' ddd is a String holding "0" or "1". The If below converts it, so "1" runs the ALTER
            ' and "0" skips it.
            If dtbl IsNot Nothing AndAlso dtbl.Rows.Count > 0 Then ddd = 0 Else ddd = 1
            ' The key is dropped and re-added in one ALTER so that mtno is never left without a
            ' unique index between the two changes.
            If ddd Then ra = Me("ALTER `cnt_36_ticket_mst` - `mtno_UNIQUE`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_mst` DROP INDEX `mtno_UNIQUE`, ADD UNIQUE INDEX `mtno_UNIQUE` (`mtno` ASC, `mdate` ASC)")

            dtbl = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_mst' AND INDEX_NAME = 'mino_UNIQUE' AND COLUMN_NAME = 'mdate'", 1, False)
            If dtbl IsNot Nothing AndAlso dtbl.Rows.Count > 0 Then ddd = 0 Else ddd = 1
            If ddd Then ra = Me("ALTER `cnt_36_ticket_mst` - `mino_UNIQUE`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_mst` DROP INDEX `mino_UNIQUE`, ADD UNIQUE INDEX `mino_UNIQUE` (`mino` ASC, `mdate` ASC)")

            dtbl = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_mst' AND INDEX_NAME = 'mautono_UNIQUE' AND COLUMN_NAME = 'mdate'", 1, False)
            If dtbl IsNot Nothing AndAlso dtbl.Rows.Count > 0 Then ddd = 0 Else ddd = 1
            If ddd Then ra = Me("ALTER `cnt_36_ticket_mst` - `mautono_UNIQUE`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_mst` DROP INDEX `mautono_UNIQUE`, ADD UNIQUE INDEX `mautono_UNIQUE` (`mino` ASC, `mdate` ASC)")

            ' The same check is done for the detail primary key. Adding ddate to it is what lets
            ' the detail table be partitioned by to_days(ddate).
            dtbl = talderexDbsTool.GetListTable("SELECT * FROM INFORMATION_SCHEMA.STATISTICS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_det' AND INDEX_NAME = 'PRIMARY' AND COLUMN_NAME = 'ddate'", 1, False)
            If dtbl IsNot Nothing AndAlso dtbl.Rows.Count > 0 Then ddd = 0 Else ddd = 1
            If ddd Then ra = Me("ALTER `cnt_36_ticket_det` - PRIMARY KEY",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` DROP PRIMARY KEY, ADD PRIMARY KEY (`dtno`, `dsno`, `ddate`)")

            ' A plain DROP INDEX; if the named index is absent, MySQL raises an error for this
            ' statement.
            ra = Me("ALTER `cnt_36_ticket_det` - DROP `ind_notefull`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_mst` DROP INDEX `ind_notefull`")

            ra = Me("ALTER `cnt_36_ticket_det` - DROP `ind_name`",
                                     "ALTER TABLE " & d & ".`cnt_36_ticket_det` DROP INDEX `ind_name`")

            ' Partition names and bounds are read in ordinal order. RANGE partitions must be
            ' listed with increasing bounds, so the copied order must stay as read.
            dtbl = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            Dim dStr As String = String.Empty
            If dtbl IsNot Nothing AndAlso dtbl.Rows.Count > 0 Then
                For Each dr As DataRow In dtbl.Rows
                    ' Each partition becomes "PARTITION name VALUES LESS THAN (bound), ". A
                    ' MAXVALUE entry is appended bare, with no parentheses and no trailing comma;
                    ' a comma left after a last numeric bound is trimmed once the loop ends.
                    dStr &= "PARTITION " & dr("PARTITION_NAME") & " VALUES LESS THAN "
                    ' The comparison is made in lower case so that MAXVALUE is recognised whatever
                    ' its case, and it is then appended exactly as the server reported it.
                    ddd = dr("PARTITION_DESCRIPTION").ToString.ToLower
                    If ddd = "MAXVALUE".ToLower Then dStr &= dr("PARTITION_DESCRIPTION") Else dStr &= "(" & dr("PARTITION_DESCRIPTION") & "), "
                Next
                ' For example, rows (p1, 100) and (pmax, MAXVALUE) give "PARTITION p1 VALUES LESS
                ' THAN (100), PARTITION pmax VALUES LESS THAN MAXVALUE". If the last bound is
                ' numeric, its trailing ", " is removed here.
                dStr = dStr.TrimEnd(","c, " "c)
            End If

            ' With no partitions found on the source table, dStr stays empty and both ticket
            ' tables are left as they are.
            If dStr.Length > 0 Then
                Dim partitionCount As Integer = 0
                ' A count of zero means the master table is not partitioned yet. Only then is the
                ' copied layout applied, so existing partitions are never replaced.
                partitionCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
                ' This partitions by to_days(mdate), which only succeeds once every unique key
                ' includes mdate, as ensured by the index rebuilds above.
                If partitionCount = 0 Then ra = Me("ALTER `cnt_36_ticket_mst` - partition", "ALTER TABLE `" & d & "`.`cnt_36_ticket_mst` PARTITION BY RANGE (to_days(mdate)) (" & dStr & ")")
                partitionCount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & d & "' AND TABLE_NAME = 'cnt_36_ticket_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
                ' The detail table reuses the same bounds, keyed on ddate, so each master row and
                ' its detail rows fall in partitions with the same ranges.
                If partitionCount = 0 Then ra = Me("ALTER `cnt_36_ticket_det` - partition", "ALTER TABLE `" & d & "`.`cnt_36_ticket_det` PARTITION BY RANGE (to_days(ddate)) (" & dStr & ")")
            End If

            ' This is called last, after every table in d has been created or altered, and
            ' receives the same database name.
            CreateUpdateFlag(d)

        Catch ex As Exception
            ' Any exception from the steps above ends up here; the method returns normally after
            ' the handler runs.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


End Class
