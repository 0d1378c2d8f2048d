' Moves the debit and credit balances of four master tables (customers, suppliers, employees,
' accounts) into companion balance tables, and creates a product temp table in a second database.
' mst_balance runs the same sequence for each master table in the given schema: read the balance
' table's column list, create the table if it is absent, add any missing balance and per-partition
' columns, copy IDs and balances across, then drop the old balance columns from the master table.
' The partition names of the payment voucher table in the acc database are read once and shared by
' all four sections. pjl_structure creates one table in the pjl database. Every statement goes
' through dbUpdateRA, which passes a description and the SQL text to the form's default member;
' each result is stored in ra.
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' mstDbsOf is the schema name for all four master and balance tables and is concatenated
    ''' straight into every statement. The four sections run in a fixed order, and within each
    ''' section the copy must come before the drop.
    ''' </summary>
    Private Sub mst_balance(ByVal mstDbsOf As String)
        ' The partition list comes from the acc database, not from mstDbsOf. MySQL reports a
        ' single row with a NULL partition_name for an unpartitioned table, and the IS NOT NULL
        ' filter removes it, so an unpartitioned voucher table yields no rows. The descending
        ' ordinal order matters for the column order built below.
        Try
            '-->part talderexBacnyV2 Utama Upgrade #20180818.01
            Dim voucherPartitions As DataTable = talderexDbsTool.GetListTable("SELECT partition_name FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", 1, False)
            ' sStmt is reused for each section's column-list query.
            Dim sStmt As String = String.Empty
            ' Each section replaces this table with the column list of its own balance table, so
            ' every Select check below tests only the table it is working on.
            Dim pDtTbCHKChange As DataTable = Nothing
            'create mst_01_customer level
            sStmt = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & mstDbsOf & "' AND TABLE_NAME = 'mst_01_customer_balance'"
            ' The list is read before the create statement. It therefore shows only the columns of
            ' a balance table left by an earlier run.
            pDtTbCHKChange = talderexDbsTool.GetListTable(sStmt, 1, False)
            'create table if not exist
            ra = dbUpdateRA("CREATE `mst_01_customer_balance`", _
                            "CREATE TABLE IF NOT EXISTS `" & mstDbsOf & "`.`mst_01_customer_balance` " & _
                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`fldid` varchar(12) NOT NULL DEFAULT '0150-000001', " & _
                            "`fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `fldmasterid_UNIQUE` (`fldid`), " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) " & _
                            "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            '@add new column 'flddtbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'flddtbal'").FirstOrDefault Is Nothing Then
                ' Each added column goes directly after fldid. flddtbal is added first and
                ' fldclbal second, so the result is fldid, fldclbal, flddtbal, which matches the
                ' column order of the create statement.
                ra = dbUpdateRA("ALTER TABLE `mst_01_customer_balance` - `flddtbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_01_customer_balance` " & _
                                "ADD COLUMN `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '@add new column 'fldclbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'fldclbal'").FirstOrDefault Is Nothing Then
                ' This is added after flddtbal, so it lands between fldid and flddtbal.
                ra = dbUpdateRA("ALTER TABLE `mst_01_customer_balance` - `fldclbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_01_customer_balance` " & _
                                "ADD COLUMN `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '-->part talderexBacnyV2 Utama Upgrade #20180818.01
            If Not (voucherPartitions Is Nothing OrElse voucherPartitions.Rows.Count <= 0) Then
                ' Every voucher partition name becomes a decimal(13,2) column with a 0.00 default
                ' in this balance table. The list is walked in descending ordinal order and each
                ' column goes after fldid, so the final order is ascending. For example,
                ' partitions p1, p2, p3 are processed as p3, p2, p1, giving fldid, p3, then fldid,
                ' p2, p3, then fldid, p1, p2, p3.
                For Each kRow As DataRow In voucherPartitions.Rows
                    ' The partition name is matched as a literal against the column snapshot. Only
                    ' names not already present as columns get an ALTER.
                    If pDtTbCHKChange.Select("COLUMN_NAME = '" & kRow("partition_name") & "'").FirstOrDefault Is Nothing Then
                        ' The raw partition name is used both as the description text and as the
                        ' back-quoted column name.
                        ra = dbUpdateRA("ALTER TABLE `mst_01_customer_balance` - `" & kRow("partition_name") & "`", _
                                        "ALTER TABLE `" & mstDbsOf & "`.`mst_01_customer_balance` " & _
                                        "ADD COLUMN `" & kRow("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                        "AFTER `fldid`")
                    End If
                Next
            End If
            ' IDs are copied into fldid with their debit and credit balances. The period columns of
            ' new rows take their 0.00 defaults. If an ID already exists, the no-op update runs instead of
            ' raising a duplicate-key error, so that row keeps its balances.
            ra = dbUpdateRA("INSERT `mst_01_customer_balance`", _
                            "INSERT INTO `" & mstDbsOf & "`.`mst_01_customer_balance` (`mautono`, `fldid`, `flddtbal`, `fldclbal`) " & _
                                            "(SELECT @bal_no := @bal_no + 1, flddebtorid, flddebtordtbal, flddebtorclbal " & _
                                            " FROM `" & mstDbsOf & "`.`mst_01_customer`, " & _
                                            "(SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" & mstDbsOf & "`.`mst_01_customer_balance`) AS bal_start) " & _
                            "ON DUPLICATE KEY UPDATE `fldid` = `fldid`")
            ' This runs after the ID and balance copy and is not guarded by a column check. The old
            ' debit and credit balance values are copied into the new table before they are dropped.
            ra = dbUpdateRA("ALTER TABLE `mst_01_customer` - DROP `flddebtordtbal`, `flddebtorclbal`", _
                            "ALTER TABLE `" & mstDbsOf & "`.`mst_01_customer` " & _
                            "DROP COLUMN `flddebtordtbal`, " & _
                            "DROP COLUMN `flddebtorclbal`")
            'create mst_02_supplier level
            sStmt = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & mstDbsOf & "' AND TABLE_NAME = 'mst_02_supplier_balance'"
            ' This takes a fresh snapshot for the supplier balance table and overwrites the
            ' customer one.
            pDtTbCHKChange = talderexDbsTool.GetListTable(sStmt, 1, False)
            'create table if not exist
            ra = dbUpdateRA("CREATE `mst_02_supplier_balance`", _
                            "CREATE TABLE IF NOT EXISTS `" & mstDbsOf & "`.`mst_02_supplier_balance` " & _
                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`fldid` varchar(12) NOT NULL DEFAULT '0150-000001', " & _
                            "`fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `fldmasterid_UNIQUE` (`fldid`), " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) " & _
                            "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            '@add new column 'flddtbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'flddtbal'").FirstOrDefault Is Nothing Then
                ' The placement matches the customer section: flddtbal goes first, after fldid.
                ra = dbUpdateRA("ALTER TABLE `mst_02_supplier_balance` - `flddtbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_02_supplier_balance` " & _
                                "ADD COLUMN `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '@add new column 'fldclbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'fldclbal'").FirstOrDefault Is Nothing Then
                ' Added second, this lands between fldid and flddtbal.
                ra = dbUpdateRA("ALTER TABLE `mst_02_supplier_balance` - `fldclbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_02_supplier_balance` " & _
                                "ADD COLUMN `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '-->part talderexBacnyV2 Utama Upgrade #20180818.01
            If Not (voucherPartitions Is Nothing OrElse voucherPartitions.Rows.Count <= 0) Then
                ' This repeats the partition-column pass for suppliers with the same shared list.
                ' With no partitions the loop is skipped and only the fixed columns exist.
                For Each kRow As DataRow In voucherPartitions.Rows
                    ' The check is against the supplier snapshot taken above, not the customer
                    ' one.
                    If pDtTbCHKChange.Select("COLUMN_NAME = '" & kRow("partition_name") & "'").FirstOrDefault Is Nothing Then
                        ' The partition order works as in the customer section, giving ascending
                        ' partition columns right after fldid.
                        ra = dbUpdateRA("ALTER TABLE `mst_02_supplier_balance` - `" & kRow("partition_name") & "`", _
                                        "ALTER TABLE `" & mstDbsOf & "`.`mst_02_supplier_balance` " & _
                                        "ADD COLUMN `" & kRow("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                        "AFTER `fldid`")
                    End If
                Next
            End If
            ' An existing supplier ID keeps its row and balances. Only IDs not yet present get a
            ' new row with their debit and credit balances copied.
            ra = dbUpdateRA("INSERT `mst_02_supplier_balance`", _
                            "INSERT INTO `" & mstDbsOf & "`.`mst_02_supplier_balance` (`mautono`, `fldid`, `flddtbal`, `fldclbal`) " & _
                                            "(SELECT @bal_no := @bal_no + 1, fldcreditorid, fldcreditordtbal, fldcreditorclbal " & _
                                            " FROM `" & mstDbsOf & "`.`mst_02_supplier`, " & _
                                            "(SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" & mstDbsOf & "`.`mst_02_supplier_balance`) AS bal_start) " & _
                            "ON DUPLICATE KEY UPDATE `fldid` = `fldid`")
            ' This drop is not guarded by a column check. The old supplier balance values were
            ' copied by the insert above.
            ra = dbUpdateRA("ALTER TABLE `mst_02_supplier` - DROP `fldcreditordtbal`, `fldcreditorclbal`", _
                            "ALTER TABLE `" & mstDbsOf & "`.`mst_02_supplier` " & _
                            "DROP COLUMN `fldcreditordtbal`, " & _
                            "DROP COLUMN `fldcreditorclbal`")
            'create mst_03_employees level
            sStmt = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & mstDbsOf & "' AND TABLE_NAME = 'mst_03_employees_balance'"
            ' This takes a fresh snapshot for the employees balance table.
            pDtTbCHKChange = talderexDbsTool.GetListTable(sStmt, 1, False)
            'create table if not exist
            ra = dbUpdateRA("CREATE `mst_03_employees_balance`", _
                            "CREATE TABLE IF NOT EXISTS `" & mstDbsOf & "`.`mst_03_employees_balance` " & _
                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`fldid` varchar(12) NOT NULL DEFAULT '0150-000001', " & _
                            "`fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `fldmasterid_UNIQUE` (`fldid`), " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) " & _
                            "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            '@add new column 'flddtbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'flddtbal'").FirstOrDefault Is Nothing Then
                ' The placement matches the earlier sections: flddtbal goes first, after fldid.
                ra = dbUpdateRA("ALTER TABLE `mst_03_employees_balance` - `flddtbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_03_employees_balance` " & _
                                "ADD COLUMN `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '@add new column 'fldclbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'fldclbal'").FirstOrDefault Is Nothing Then
                ' Added second, this lands between fldid and flddtbal.
                ra = dbUpdateRA("ALTER TABLE `mst_03_employees_balance` - `fldclbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_03_employees_balance` " & _
                                "ADD COLUMN `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '-->part talderexBacnyV2 Utama Upgrade #20180818.01
            If Not (voucherPartitions Is Nothing OrElse voucherPartitions.Rows.Count <= 0) Then
                ' This is the same per-partition column pass, applied to the employees balance
                ' table.
                For Each kRow As DataRow In voucherPartitions.Rows
                    ' The check is against the employees snapshot.
                    If pDtTbCHKChange.Select("COLUMN_NAME = '" & kRow("partition_name") & "'").FirstOrDefault Is Nothing Then
                        ' Each partition column is inserted after fldid, so the final order is
                        ' ascending by partition ordinal.
                        ra = dbUpdateRA("ALTER TABLE `mst_03_employees_balance` - `" & kRow("partition_name") & "`", _
                                        "ALTER TABLE `" & mstDbsOf & "`.`mst_03_employees_balance` " & _
                                        "ADD COLUMN `" & kRow("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                        "AFTER `fldid`")
                    End If
                Next
            End If
            ' An existing employee ID keeps its row and balances. Only IDs not yet present get a
            ' new row with their debit and credit balances copied.
            ra = dbUpdateRA("INSERT `mst_03_employees_balance`", _
                            "INSERT INTO `" & mstDbsOf & "`.`mst_03_employees_balance` (`mautono`, `fldid`, `flddtbal`, `fldclbal`) " & _
                                            "(SELECT @bal_no := @bal_no + 1, fldemployeeid, fldemployeedtbal, fldemployeeclbal " & _
                                            " FROM `" & mstDbsOf & "`.`mst_03_employees`, " & _
                                            "(SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" & mstDbsOf & "`.`mst_03_employees_balance`) AS bal_start) " & _
                            "ON DUPLICATE KEY UPDATE `fldid` = `fldid`")
            ' This must come after the insert above, which reads fldemployeedtbal and
            ' fldemployeeclbal from mst_03_employees. Run first, it would leave those values
            ' nowhere to be copied from.
            ra = dbUpdateRA("ALTER TABLE `mst_03_employees` - DROP `fldemployeedtbal`, `fldemployeeclbal`", _
                            "ALTER TABLE `" & mstDbsOf & "`.`mst_03_employees` " & _
                            "DROP COLUMN `fldemployeedtbal`, " & _
                            "DROP COLUMN `fldemployeeclbal`")
            'create mst_04_accounts level
            sStmt = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" & mstDbsOf & "' AND TABLE_NAME = 'mst_04_accounts_balance'"
            ' This takes a fresh snapshot for the accounts balance table, the last of the four
            ' sections.
            pDtTbCHKChange = talderexDbsTool.GetListTable(sStmt, 1, False)
            'create table if not exist
            ra = dbUpdateRA("CREATE `mst_04_accounts_balance`", _
                            "CREATE TABLE IF NOT EXISTS `" & mstDbsOf & "`.`mst_04_accounts_balance` " & _
                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`fldid` varchar(12) NOT NULL DEFAULT '0150-000001', " & _
                            "`fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `fldmasterid_UNIQUE` (`fldid`), " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) " & _
                            "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            '@add new column 'flddtbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'flddtbal'").FirstOrDefault Is Nothing Then
                ' The placement matches the earlier sections: flddtbal goes first, after fldid.
                ra = dbUpdateRA("ALTER TABLE `mst_04_accounts_balance` - `flddtbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_04_accounts_balance` " & _
                                "ADD COLUMN `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '@add new column 'fldclbal'
            If pDtTbCHKChange.Select("COLUMN_NAME = 'fldclbal'").FirstOrDefault Is Nothing Then
                ' Added second, this lands between fldid and flddtbal.
                ra = dbUpdateRA("ALTER TABLE `mst_04_accounts_balance` - `fldclbal`", _
                                "ALTER TABLE `" & mstDbsOf & "`.`mst_04_accounts_balance` " & _
                                "ADD COLUMN `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                "AFTER `fldid`")
            End If
            '-->part talderexBacnyV2 Utama Upgrade #20180818.01
            If Not (voucherPartitions Is Nothing OrElse voucherPartitions.Rows.Count <= 0) Then
                ' This is the same per-partition column pass, applied to the accounts balance
                ' table.
                For Each kRow As DataRow In voucherPartitions.Rows
                    ' The check is against the accounts snapshot.
                    If pDtTbCHKChange.Select("COLUMN_NAME = '" & kRow("partition_name") & "'").FirstOrDefault Is Nothing Then
                        ' Each partition column is inserted after fldid, so the final order is
                        ' ascending by partition ordinal.
                        ra = dbUpdateRA("ALTER TABLE `mst_04_accounts_balance` - `" & kRow("partition_name") & "`", _
                                        "ALTER TABLE `" & mstDbsOf & "`.`mst_04_accounts_balance` " & _
                                        "ADD COLUMN `" & kRow("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' " & _
                                        "AFTER `fldid`")
                    End If
                Next
            End If
            ' An existing account ID keeps its row and balances. Only IDs not yet present get a
            ' new row with their debit and credit balances copied.
            ra = dbUpdateRA("INSERT `mst_04_accounts_balance`", _
                            "INSERT INTO `" & mstDbsOf & "`.`mst_04_accounts_balance` (`mautono`, `fldid`, `flddtbal`, `fldclbal`) " & _
                                            "(SELECT @bal_no := @bal_no + 1, fldaccountid, fldaccountdtbal, fldaccountclbal " & _
                                            " FROM `" & mstDbsOf & "`.`mst_04_accounts`, " & _
                                            "(SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" & mstDbsOf & "`.`mst_04_accounts_balance`) AS bal_start) " & _
                            "ON DUPLICATE KEY UPDATE `fldid` = `fldid`")
            ' This must come after the insert above, which reads fldaccountdtbal and
            ' fldaccountclbal from mst_04_accounts. It is the last statement of mst_balance.
            ra = dbUpdateRA("ALTER TABLE `mst_04_accounts` - DROP `fldaccountdtbal`, `fldaccountclbal`", _
                            "ALTER TABLE `" & mstDbsOf & "`.`mst_04_accounts` " & _
                            "DROP COLUMN `fldaccountdtbal`, " & _
                            "DROP COLUMN `fldaccountclbal`")
        Catch ex As Exception
            ' An exception that reaches here ends the whole method, so any statements after the
            ' failing one are skipped. For example, a failure in the supplier section leaves the
            ' employees and accounts sections untouched.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Builds one table in the pjl database. It does not depend on mst_balance or on the voucher
    ''' partition list.
    ''' </summary>
    Private Sub pjl_structure()
        ' The Try wraps only the single create statement, so its outcome does not affect other
        ' update steps.
        Try
            ' The pjl database name is fetched the same way as the acc name used for the partition
            ' query. Unlike mstDbsOf, it is inserted below without back quotes.
            Dim pjlDbsOf As String = talderexGV.talderexDatabaseName("pjl", False, "")
            ' mautono is AUTO_INCREMENT and leads the composite primary key (mautono, tno, sno),
            ' as InnoDB requires for an auto-increment column. cod and store get their own B-tree
            ' indexes. IF NOT EXISTS leaves an existing table as it is, including its columns.
            ra = dbUpdateRA("CREATE `pjl_05_product_temp`", _
                            "CREATE TABLE IF NOT EXISTS " & pjlDbsOf & ".`pjl_05_product_temp` ( " & _
                            "`mautono` INT(11) NOT NULL AUTO_INCREMENT, " & _
                            "`tno` VARCHAR(15) NOT NULL, " & _
                            "`sno` SMALLINT(6) NOT NULL DEFAULT '1', " & _
                            "`date` DATE NOT NULL DEFAULT '2000-01-01', " & _
                            "`store` VARCHAR(12) DEFAULT NULL, " & _
                            "`cod` VARCHAR(22) NOT NULL, " & _
                            "`unit` VARCHAR(3) DEFAULT NULL, " & _
                            "`qin` DECIMAL(10 , 2 ) DEFAULT NULL, " & _
                            "`qout` DECIMAL(10 , 2 ) DEFAULT NULL, " & _
                            "`post` VARCHAR(6) DEFAULT NULL, " & _
                            "`updated_at` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "PRIMARY KEY (`mautono` , `tno` , `sno`), " & _
                            "KEY `ind_pcode` (`cod`) USING BTREE, " & _
                            "KEY `ind_store` (`store`) USING BTREE " & _
                            ") " & _
                            " ENGINE=INNODB DEFAULT CHARSET=UTF8")

        Catch ex As Exception
            ' Exceptions go to the same handler mst_balance uses.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Both arguments are handed unchanged to the form's default indexed member. Its string result
    ''' is what every call site stores in ra.
    ''' </summary>
    Private Function dbUpdateRA(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        ' Me(...) with arguments calls the class's default property. descriptionStr is the label
        ' text each call site builds, and sqlStr is the statement text.
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
