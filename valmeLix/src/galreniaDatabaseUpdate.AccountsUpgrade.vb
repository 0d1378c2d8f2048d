' Upgrades the accounts schema for one version step. It creates aging and opening-aging tables and
' range-partitions them by date, copying the partition layout of the payment voucher master. It
' also widens four cash columns and adds a guarantee table with an extra cheque field. Each step
' first checks INFORMATION_SCHEMA or uses IF NOT EXISTS, so a rerun skips parts that are already
' upgraded. The partition clause is built once at the start and reused by all four partitioned
' tables. A separate method routes a version key to its structure routine.
Imports renriZa
Imports System.Windows.Forms

Partial Public Class galreniaDatabaseUpdate

#Region "ACC"

    Private Sub acc_02_20220201()
        Try
            ' Schema name built from the "acc" key. It is put in front of every table name below
            ' and used in each INFORMATION_SCHEMA filter, so all statements target the same
            ' database.
            Dim ls_db As String = talderexGV.talderexDatabaseName("acc", False, "")
            ' Reused for each table's partition count. Zero means that table is not partitioned
            ' yet.
            Dim ln_partition As Integer = 0
            Dim ln_field_found As Integer = 0
            ' Reused for each cash column check. It holds the column's current maximum length as
            ' text.
            Dim ls_maxchar As String = String.Empty

            ' Reads the partition names and upper bounds of the payment voucher master in ordinal
            ' order. The order matters because RANGE partitions must be listed with ascending
            ' bounds, or the ALTER statements below are rejected.
            Dim lDTAging As DataTable = Me.talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            Dim ls_part As String = String.Empty
            If Not lDTAging Is Nothing AndAlso lDTAging.Rows.Count > 0 Then
                For Each lDR As DataRow In lDTAging.Rows
                    ' Builds one "PARTITION name VALUES LESS THAN ..." entry per row. For example,
                    ' rows p1 with bound 738000 and pmax with MAXVALUE give "PARTITION p1 VALUES
                    ' LESS THAN (738000), PARTITION pmax VALUES LESS THAN MAXVALUE".
                    ls_part &= "PARTITION " & lDR("PARTITION_NAME") & " VALUES LESS THAN "
                    ' MAXVALUE must appear without parentheses. The check is case-insensitive, so
                    ' any casing reported by the catalog is matched.
                    If lDR("PARTITION_DESCRIPTION").ToString.ToLower = "MAXVALUE".ToLower Then
                        ls_part &= lDR("PARTITION_DESCRIPTION")
                    Else
                        ' A numeric bound is wrapped in parentheses and followed by ", " ready for
                        ' the next entry.
                        ls_part &= "(" & lDR("PARTITION_DESCRIPTION") & "), "
                    End If
                Next
                ' Removes the trailing ", " left when the last partition has a numeric bound
                ' rather than MAXVALUE. Without this, the clause ends in a comma and the ALTER
                ' fails.
                ls_part = ls_part.TrimEnd(","c, " "c)
            Else
                ' Fallback when the source table has no partitions. It uses one partition below a
                ' fixed cutoff and a catch-all MAXVALUE partition, so every date still has a
                ' partition to land in.
                ls_part += "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                ls_part += "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If

            '' ====== 2022-02-01
            ra = talderexDB("CREATE `acc_5x_aging_det`", "CREATE TABLE IF NOT EXISTS " & ls_db & ".`acc_5x_aging_det` (" +
"  `dtno` varchar(15) NOT NULL DEFAULT '5X50-00000001'," +
"  `dsno` smallint(6) NOT NULL DEFAULT 0," +
"  `ddate` date NOT NULL DEFAULT '2000-01-01'," +
"  `acode` varchar(12) NOT NULL DEFAULT ''," +
"  `atno` varchar(15) NOT NULL DEFAULT ''," +
"  `aino` varchar(15) NOT NULL DEFAULT ''," +
"  `adate` date NOT NULL DEFAULT '2000-01-01'," +
"  `atsno` smallint(6) NOT NULL DEFAULT '0'," +
"  `ajno` varchar(15) NOT NULL DEFAULT ''," +
"  `ajino` varchar(15) NOT NULL DEFAULT ''," +
"  `ajdate` date NOT NULL DEFAULT '2000-01-01'," +
"  `ajsno` smallint(6) NOT NULL DEFAULT '0'," +
"  `asno` smallint(6) NOT NULL DEFAULT '0'," +
"  `aexpl` varchar(150) NOT NULL DEFAULT ''," +
"  `adeb` decimal(13,2) NOT NULL DEFAULT '0.00'," +
"  `acrd` decimal(13,2) NOT NULL DEFAULT '0.00'," +
"  `adisc` decimal(13,2) NOT NULL DEFAULT '0.00'," +
"  `adorc` varchar(4) NOT NULL DEFAULT ''," +
"  `apost` varchar(6) NOT NULL DEFAULT ''," +
"  `dispsno` smallint(6) NOT NULL DEFAULT '0'," +
"  `dpost` varchar(6) NOT NULL DEFAULT ''," +
"  `dautono` int(11) unsigned NOT NULL DEFAULT '0'," +
"  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," +
"  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," +
"  UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`)," +
"  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`)," +
"  KEY `ind_acode` (`acode`)," +
"  KEY `ind_jdate` (`ajdate`)" +
") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Counts existing partitions on the new aging detail table. Only an unpartitioned
            ' table is altered, so a rerun does not repartition it. MySQL requires every unique
            ' key to include the partitioning column, which is why each unique key on this table
            ' contains ddate.
            ln_partition = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_5x_aging_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If ln_partition = 0 Then
                ' Partitions by to_days(ddate). The shared clause's bounds are day numbers, so
                ' both sides use the same scale.
                ra = talderexDB("ALTER `acc_5X_aging_det` - partition",
                "ALTER TABLE `" & ls_db & "`.`acc_5x_aging_det` PARTITION BY RANGE (to_days(ddate)) (" & ls_part & ")")
            End If

            ' Aging master table. Each of its unique keys includes mdate, so the same partition
            ' clause can be applied to it on mdate.
            ra = talderexDB("CREATE `acc_5x_aging_mst`", "CREATE TABLE IF NOT EXISTS " & ls_db & ".`acc_5x_aging_mst` (" +
                        "  `mautono` int(11) unsigned NOT NULL DEFAULT '0'," +
                        "  `mtno` varchar(15) NOT NULL DEFAULT ''," +
                        "  `mino` varchar(15) NOT NULL DEFAULT ''," +
                        "  `mdate` date NOT NULL DEFAULT '2000-01-01'," +
                        "  `mpost` varchar(6) NOT NULL DEFAULT 'Post'," +
                        "  `mcode` varchar(12) NOT NULL DEFAULT ''," +
                        "  `mexpl` varchar(150) NOT NULL DEFAULT ''," +
                        "  `mtime` time NOT NULL DEFAULT '00:00:00'," +
                        "  `mwdate` date NOT NULL DEFAULT '2000-01-01'," +
                        "  `muser` varchar(12) NOT NULL DEFAULT '0350-000001'," +
                        "  `mcounter` char(2) NOT NULL DEFAULT '50'," +
                        "  `mledger` char(2) NOT NULL DEFAULT ''," +
                        "  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," +
                        "  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," +
                        "  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`)," +
                        "  UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`)," +
                        "  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`)," +
                        "  KEY `ind_mledger` (`mledger`)," +
                        "  KEY `ind_mdate` (`mdate`)," +
                        "  KEY `ind_mcode` (`mcode`)," +
                        "  KEY `ind_mcounter` (`mcounter`)" +
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Same rerun guard as for the detail table, here partitioning on mdate.
            ln_partition = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_5x_aging_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If ln_partition = 0 Then
                ra = talderexDB("ALTER `acc_5x_aging_mst` - partition",
                    "ALTER TABLE `" & ls_db & "`.`acc_5x_aging_mst` PARTITION BY RANGE (to_days(mdate)) (" & ls_part & ")")
            End If

            ' If the opening-aging detail table holds no rows, both opening tables are dropped.
            ' The CREATE statements below then rebuild them with the current layout. If rows
            ' exist, nothing is dropped, and CREATE IF NOT EXISTS leaves the existing tables and
            ' data unchanged.
            Dim ln As Integer = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM " & ls_db & ".`acc_94_agingopening_det`", False)
            If ln = 0 Then
                ' The detail table and the master table are dropped together, so both are
                ' recreated from the same definitions.
                ra = talderexDB("DROP `acc_94_agingopening_det`",
                    "DROP TABLE IF EXISTS " & ls_db & ".`acc_94_agingopening_det`")
                ra = talderexDB("DROP `acc_94_agingopening_mst`",
                    "DROP TABLE IF EXISTS " & ls_db & ".`acc_94_agingopening_mst`")


            End If

            ' Opening-aging detail table. Its three unique keys all end in ddate, which the
            ' partitioning step below requires.
            ra = talderexDB("CREATE `acc_94_agingopening_det`", "CREATE TABLE IF NOT EXISTS " & ls_db & ".`acc_94_agingopening_det` (" +
                "  `dtno` varchar(15) NOT NULL DEFAULT '9450-00000001'," +
                "  `ddate` date NOT NULL DEFAULT '2000-01-01'," +
                "  `dsno` smallint(6) NOT NULL DEFAULT '0'," +
                "  `dispsno` smallint(6) NOT NULL DEFAULT '0'," +
                "  `dpost` varchar(6) NOT NULL DEFAULT ''," +
                "  `acode` varchar(12) NOT NULL DEFAULT ''," +
                "  `ajno` varchar(15) NOT NULL DEFAULT ''," +
                "  `ajino` varchar(15) NOT NULL DEFAULT ''," +
                "  `ajdate` date NOT NULL DEFAULT '2000-01-01'," +
                "  `ajsno` smallint(6) NOT NULL DEFAULT '0'," +
                "  `aexpl` varchar(150) NOT NULL DEFAULT ''," +
                "  `adeb` decimal(13,2) NOT NULL DEFAULT '0.00'," +
                "  `acrd` decimal(13,2) NOT NULL DEFAULT '0.00'," +
                "  `adorc` varchar(4) NOT NULL DEFAULT ''," +
                "  `dautono` int(10) unsigned NOT NULL DEFAULT 1," +
                "  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," +
                "  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," +
                "  UNIQUE KEY `ajno_UNIQUE` (`ajno`, `ajsno`, `ddate`) USING BTREE," +
                "  UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE," +
                "  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`)," +
                "  KEY `ind_acode` (`acode`) USING BTREE," +
                "  KEY `ind_ajno` (`ajno`) USING BTREE," +
                "  KEY `ind_ajino` (`ajino`) USING BTREE," +
                "  KEY `ind_ajdate` (`ajdate`) USING BTREE," +
                "  KEY `ind_adorc` (`adorc`) USING BTREE" +
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Partitions the opening detail table only when it has no partitions. That covers a
            ' fresh table, whether just created or recreated after the drop above.
            ln_partition = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_94_agingopening_det' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If ln_partition = 0 Then
                ra = talderexDB("ALTER `acc_94_agingopening_det` - partition",
                      "ALTER TABLE `" & ls_db & "`.`acc_94_agingopening_det` PARTITION BY RANGE (to_days(ddate)) (" & ls_part & ")")
            End If

            ' Opening-aging master table, laid out like the aging master but with its own default
            ' transaction number.
            ra = talderexDB("CREATE `acc_94_agingopening_mst`", "CREATE TABLE IF NOT EXISTS " & ls_db & ".`acc_94_agingopening_mst` (" +
                        "  `mautono` int(11) unsigned NOT NULL DEFAULT '0'," +
                        "  `mtno` varchar(15) NOT NULL DEFAULT '9450-00000001'," +
                        "  `mino` varchar(15) NOT NULL DEFAULT ''," +
                        "  `mdate` date NOT NULL DEFAULT '2000-01-01'," +
                        "  `mpost` varchar(6) NOT NULL DEFAULT 'Post'," +
                        "  `mcode` varchar(12) NOT NULL DEFAULT ''," +
                        "  `mexpl` varchar(150) NOT NULL DEFAULT ''," +
                        "  `mtime` time NOT NULL DEFAULT '00:00:00'," +
                        "  `mwdate` date NOT NULL DEFAULT '2000-01-01'," +
                        "  `muser` varchar(12) NOT NULL DEFAULT '0350-000001'," +
                        "  `mcounter` char(2) NOT NULL DEFAULT '50'," +
                        "  `mledger` char(2) NOT NULL DEFAULT ''," +
                        "  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," +
                        "  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," +
                        "  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE," +
                        "  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`)," +
                        "  UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE," +
                        "  KEY `ind_mledger` (`mledger`) USING BTREE," +
                        "  KEY `ind_mdate` (`mdate`) USING BTREE," +
                        "  KEY `ind_mcode` (`mcode`) USING BTREE," +
                        "  KEY `ind_mcounter` (`mcounter`) USING BTREE" +
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Partition guard for the opening master, using mdate as the range column.
            ln_partition = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_94_agingopening_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If ln_partition = 0 Then
                ra = talderexDB("ALTER `acc_94_agingopening_mst` - partition",
                      "ALTER TABLE `" & ls_db & "`.`acc_94_agingopening_mst` PARTITION BY RANGE (to_days(mdate)) (" & ls_part & ")")
            End If

            ' The length comes back as text and is compared with "10". Any other value triggers
            ' the change. For example, a current length of 8 gives "8" <> "10", so the column is
            ' redefined as VARCHAR(10) NOT NULL DEFAULT ''.
            ls_maxchar = talderexDbsTool.talderexScalarQueryValue("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND COLUMN_NAME = 'mcash'", False)
            ' Once the column is already 10 characters, the comparison is false and no ALTER runs
            ' on later upgrades.
            If ls_maxchar <> "10" Then
                ra = talderexDB("ALTER `acc_40_paymentvoucher_mst` - mcash",
                    "ALTER TABLE `" & ls_db & "`.`acc_40_paymentvoucher_mst` CHANGE COLUMN `mcash` `mcash` VARCHAR(10) NOT NULL DEFAULT ''")
            End If

            ' Same length check and widening for the receipt voucher master.
            ls_maxchar = talderexDbsTool.talderexScalarQueryValue("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_41_receiptvoucher_mst' AND COLUMN_NAME = 'mcash'", False)
            If ls_maxchar <> "10" Then
                ra = talderexDB("ALTER `acc_41_receiptvoucher_mst` - mcash",
                    "ALTER TABLE `" & ls_db & "`.`acc_41_receiptvoucher_mst` CHANGE COLUMN `mcash` `mcash` VARCHAR(10) NOT NULL DEFAULT ''")
            End If

            ' Same check for the second payment voucher master table.
            ls_maxchar = talderexDbsTool.talderexScalarQueryValue("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_55_paymentvoucher_mst' AND COLUMN_NAME = 'mcash'", False)
            If ls_maxchar <> "10" Then
                ra = talderexDB("ALTER `acc_55_paymentvoucher_mst` - mcash",
                    "ALTER TABLE `" & ls_db & "`.`acc_55_paymentvoucher_mst` CHANGE COLUMN `mcash` `mcash` VARCHAR(10) NOT NULL DEFAULT ''")
            End If

            ' Same check for the second receipt voucher master table.
            ls_maxchar = talderexDbsTool.talderexScalarQueryValue("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & ls_db & "' AND TABLE_NAME = 'acc_56_receiptvoucher_mst' AND COLUMN_NAME = 'mcash'", False)
            If ls_maxchar <> "10" Then
                ra = talderexDB("ALTER `acc_56_receiptvoucher_mst` - mcash",
                    "ALTER TABLE `" & ls_db & "`.`acc_56_receiptvoucher_mst` CHANGE COLUMN `mcash` `mcash` VARCHAR(10) NOT NULL DEFAULT ''")
            End If

            ' Guarantee table, keyed by transaction number and date. It is not partitioned here.
            ' chq_UNIQUE initially allows a given cheque number only once per cheque type.
            ra = talderexDB("CREATE `acc_18_guarantee_mst`", "CREATE TABLE IF NOT EXISTS " & ls_db & ".`acc_18_guarantee_mst` (" +
                "  `mautono` int(10) unsigned NOT NULL DEFAULT '1'," +
                "  `mtno` varchar(15) NOT NULL DEFAULT '1850-00000001'," +
                "  `mino` varchar(15) NOT NULL DEFAULT ''," +
                "  `mdate` date NOT NULL DEFAULT '2000-01-01'," +
                "  `mchqtype` varchar(15) NOT NULL DEFAULT 'Receipt Collect'," +
                "  `mcode` varchar(12) NOT NULL DEFAULT ''," +
                "  `mprtname` varchar(100) NOT NULL DEFAULT ''," +
                "  `mnote` varchar(150) NOT NULL DEFAULT ''," +
                "  `mchqno` varchar(20) NOT NULL DEFAULT ''," +
                "  `mdattype` varchar(5) NOT NULL DEFAULT 'Blank'," +
                "  `mchqdate` date NOT NULL DEFAULT '1000-01-01'," +
                "  `mdebamt` decimal(13,2) NOT NULL DEFAULT '0.00'," +
                "  `mcrdamt` decimal(13,2) NOT NULL DEFAULT '0.00'," +
                "  `mbank` varchar(100) NOT NULL DEFAULT ''," +
                "  `mtime` time NOT NULL DEFAULT '00:00:00'," +
                "  `wdate` date NOT NULL DEFAULT '2000-01-01'," +
                "  `mcounter` char(2) NOT NULL DEFAULT '50'," +
                "  `muser` varchar(12) NOT NULL DEFAULT ''," +
                "  `mpost` varchar(6) NOT NULL DEFAULT 'Post'," +
                "  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," +
                "  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," +
                "  PRIMARY KEY (`mtno`,`mdate`)," +
                "  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE," +
                "  UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE," +
                "  UNIQUE KEY `chq_UNIQUE` (`mchqno`,`mchqtype`) USING BTREE," +
                "  KEY `ind_mcode` (`mcode`) USING BTREE," +
                "  KEY `ind_chqno` (`mchqno`) USING BTREE," +
                "  KEY `ind_chqtype` (`mchqtype`) USING BTREE," +
                "  KEY `ind_mpost` (`mpost`) USING BTREE" +
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Checks whether the mchqmicr column exists on the guarantee table. Both the column
            ' and the rebuilt index are added only when it is missing, so this block runs once.
            ln_field_found = Me.talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS " _
                & "WHERE COLUMN_NAME = 'mchqmicr'  " _
                    & "AND TABLE_NAME = 'acc_18_guarantee_mst' " _
                    & "AND TABLE_SCHEMA = '" & ls_db & "'", False)
            If ln_field_found = 0 Then
                ' Places the new column directly after mchqno. It defaults to an empty string, so
                ' existing rows stay valid under NOT NULL.
                ra = talderexDB("ALTER `acc_18_guarantee_mst` - mchqmicr",
                    "ALTER TABLE `" & ls_db & "`.`acc_18_guarantee_mst` " _
                        & "ADD COLUMN `mchqmicr` VARCHAR(50) NOT NULL DEFAULT '' AFTER `mchqno`")
                ' Rebuilds chq_UNIQUE to include mchqmicr. The same cheque number and type may
                ' then repeat as long as mchqmicr differs. The index drop and the re-add are sent
                ' as one ALTER statement.
                ra = talderexDB("ALTER `acc_18_guarantee_mst` - mchqmicr_index",
                      "ALTER TABLE `" & ls_db & "`.`acc_18_guarantee_mst` " _
                          & "DROP INDEX `chq_UNIQUE` , " _
                          & "ADD UNIQUE INDEX `chq_UNIQUE` USING BTREE (`mchqno`, `mchqmicr`, `mchqtype`)")

            End If
            ' Runs after all table changes above and receives the same schema name. These two
            ' calls are reached only if no earlier step threw an exception.
            mbrtnoUpdate(ls_db)
            charFieldUpdate(ls_db)
        Catch ex As Exception
            ' Any exception in any step lands here and skips all later steps. Because the earlier
            ' steps check their state first, a rerun after the failing step succeeds redoes only
            ' the missing parts.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Routes a version key to its structure routine. A key with no matching Case does nothing and
    ''' raises no error.
    ''' </summary>
    Private Sub mjl_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    ' Runs only for the single version key handled here. Any exception it raises
                    ' is passed to the shared error handler.
                    mjl_02_20220201()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
