' Brings the serial-tracking and product-balance databases up to the current schema on a MySQL
' server, from within the update form. srl_structure creates the srl database and its serial
' tables when they are absent. prd_structure adds balance tables to the prd database and gives
' them one column per partition of an accounts table. It then copies balances out of the product
' table and seeds one balance row per product and store. Every statement goes through
' talderexTasks as a label plus SQL text, each sub ends by calling CreateUpdateFlag on its
' database, and an exception stops the rest of that sub and goes to talderexErrorHandler.
Imports MySql.Data.MySqlClient
Imports talderex = renriZa.renriZaTools
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each statement uses IF NOT EXISTS, so a database that already has some or all of these
    ''' tables keeps them exactly as they are, including any column or key differences from the
    ''' definitions written here.
    ''' </summary>
    Private Sub srl_structure()
        ' srl_05_serial is the only table here without partitions: it holds one row per
        ' fldserialproductid, its primary key, with two smallint flags. The journal stores qin and
        ' qout quantities and has no primary key, only a unique key on (dtno, dsno, pserial,
        ' ddate).
        Try
            ' The name returned here is used in CREATE DATABASE and to qualify every table below,
            ' so all tables go into that database whichever one the connection has selected.
            Dim strDBName As String = talderexGV.talderexDatabaseName("srl", False, "")

            ra = talderexTasks("CREATE `" + strDBName + "`", "CREATE DATABASE IF NOT EXISTS `" + strDBName + "`")

            'create `srl_05_journal`
            ra = talderexTasks("CREATE `srl_05_journal`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_05_journal` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-01-01', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `pserial` varchar(25) NOT NULL, `pmfgdate` date NOT NULL DEFAULT '1000-01-01', `pexpdate` date NOT NULL DEFAULT '1000-01-01', `qin` decimal(13,2) NOT NULL DEFAULT '0', `qout` decimal(13,2) NOT NULL DEFAULT '0', `dtype` char(2) NOT NULL DEFAULT '', UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, UNIQUE KEY `dtno_UNIQUE` (`dtno`,`dsno`,`pserial`,`ddate`) USING BTREE, KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE, KEY `ind_pmfgdate` (`pmfgdate`) USING BTREE, KEY `ind_pexpdate` (`pexpdate`) USING BTREE  ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_05_serial`
            ra = talderexTasks("CREATE `srl_05_serial`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_05_serial` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `fldserialproductid` varchar(22) NOT NULL, `fldserialenable` smallint(1) NOT NULL DEFAULT '0', `fldexpiryenable` smallint(1) NOT NULL DEFAULT '0', UNIQUE KEY `dautono_UNIQUE` (`dautono`) USING BTREE, PRIMARY KEY (`fldserialproductid`), KEY `ind_serial` (`fldserialenable`) USING BTREE, KEY `ind_mfgexp` (`fldexpiryenable`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            'create `srl_20_salesinvoice_srl`
            ra = talderexTasks("CREATE `srl_20_salesinvoice_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_20_salesinvoice_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_21_salesreturn_srl`
            ra = talderexTasks("CREATE `srl_21_salesreturn_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_21_salesreturn_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_22_purchaseinvoice_srl`
            ra = talderexTasks("CREATE `srl_22_purchaseinvoice_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_22_purchaseinvoice_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_23_purchasereturn_srl`
            ra = talderexTasks("CREATE `srl_23_purchasereturn_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_23_purchasereturn_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_24_posinvoice_srl`
            ra = talderexTasks("CREATE `srl_24_posinvoice_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_24_posinvoice_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_30_stocktransfer_srl`
            ra = talderexTasks("CREATE `srl_30_stocktransfer_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_30_stocktransfer_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dinstore` varchar(12) NOT NULL DEFAULT '', `doutstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dinstore` (`dinstore`) USING BTREE, KEY `ind_doutstore` (`doutstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_31_stockupdate_srl`
            ra = talderexTasks("CREATE `srl_31_stockupdate_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_31_stockupdate_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dtype` varchar(1) NOT NULL DEFAULT '+', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dtype` (`dtype`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'create `srl_32_stockopening_srl`
            ra = talderexTasks("CREATE `srl_32_stockopening_srl`", "CREATE TABLE IF NOT EXISTS " + strDBName + ".`srl_32_stockopening_srl` ( `dautono` int(11) unsigned NOT NULL DEFAULT '1', `dtno` varchar(15) NOT NULL DEFAULT '', `dsno` smallint(6) NOT NULL DEFAULT '0', `ddate` date NOT NULL DEFAULT '2000-00-00', `dpcode` varchar(22) NOT NULL DEFAULT '', `dtype` varchar(1) NOT NULL DEFAULT '+', `dstore` varchar(12) NOT NULL DEFAULT '', `psno` smallint(6) NOT NULL DEFAULT '0', `dispsno` smallint(6) NOT NULL DEFAULT '0', `dpost` varchar(6) NOT NULL DEFAULT '', `pserial` varchar(25) NOT NULL DEFAULT '', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`) USING BTREE, PRIMARY KEY (`dtno`,`dsno`,`dpcode`,`psno`,`ddate`), KEY `ind_ddate` (`ddate`) USING BTREE, KEY `ind_dpcode` (`dpcode`) USING BTREE, KEY `ind_dtype` (`dtype`) USING BTREE, KEY `ind_dstore` (`dstore`) USING BTREE, KEY `ind_pserial` (`pserial`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'set update flag
            CreateUpdateFlag(strDBName)
            ' Reached only when no step threw, so CreateUpdateFlag has run; an exception anywhere
            ' above skips the remaining CREATEs and the flag.
            Return
        Catch ex As Exception
            ' The exception goes to the shared handler and the sub then ends normally, so the
            ' caller gets no error from the call itself, and tables created before the failure
            ' remain.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Moves product balances out of prd_05_product into prd_05_product_balance and seeds
    ''' prd_08_stores_balance. The INSERT copies fldproductdtbal and fldproductclbal into flddtbal
    ''' and fldclbal, and the ALTER right after it drops those two source columns from
    ''' prd_05_product. The copy must therefore stay ahead of the drop, since once they are dropped
    ''' there is nothing left for it to read.
    ''' </summary>
    Private Sub prd_structure()
        Try
            Dim strDBName = talderexGV.talderexDatabaseName("prd", False, "")
            ' Partition names are read from acc_40_paymentvoucher_mst in the acc database, not
            ' from prd. Each name becomes a decimal column in both balance tables, so a partition
            ' added to that accounts table yields a new column here on the next run. The
            ' descending sort sets the final column order, as shown at the loops.
            Dim dtPartitions As DataTable = talderexDbsTool.GetListTable("SELECT partition_name FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" + talderexGV.talderexDatabaseName("acc", False, "") + "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst'  ORDER BY PARTITION_DESCRIPTION DESC", 1, False)
            Dim strSqlColDesc As String = String.Empty
            Dim dtColDesc As DataTable

            ' This column list is read before the CREATE below, so when prd_05_product_balance
            ' does not exist yet the query returns no rows and every check that follows finds its
            ' column missing.
            strSqlColDesc = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" + strDBName + "' AND TABLE_NAME = 'prd_05_product_balance'"
            dtColDesc = talderexDbsTool.GetListTable(strSqlColDesc, 1, False)

            ' The INSERT further down fills this table from prd_05_product. @bal_no starts at the
            ' highest mautono (0 on an empty table) and rises by one per product, so with a
            ' maximum of 5 and three products the rows get 6, 7 and 8. A product whose fldid
            ' already exists hits the unique key, and ON DUPLICATE KEY UPDATE `fldid` = `fldid`
            ' changes nothing, so existing balance rows are kept as they are.
            ra = talderexTasks("CREATE `prd_05_product_balance`", "CREATE TABLE IF NOT EXISTS `" + strDBName + "`.`prd_05_product_balance` (`mautono` int(10) unsigned NOT NULL DEFAULT 1, `fldid` varchar(12) NOT NULL DEFAULT '0150-000001', `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `fldmasterid_UNIQUE` (`fldid`), UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            'alter `prd_05_product_balance`
            'check `prd_05_product_balance`.`flddtbal`
            If (dtColDesc.Select("COLUMN_NAME = 'flddtbal'").FirstOrDefault() Is Nothing) Then
                ' Each check searches dtColDesc for the name and alters the table only when no row
                ' matches, so existing columns and their data are left in place.
                ra = talderexTasks("ALTER TABLE `prd_05_product_balance` - `flddtbal`", "ALTER TABLE `" + strDBName + "`.`prd_05_product_balance` ADD COLUMN `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00' AFTER `fldid`")
            End If
            'check `prd_05_product_balance`.`fldclbal`
            If (dtColDesc.Select("COLUMN_NAME = 'fldclbal'").FirstOrDefault() Is Nothing) Then
                ' Both checks add their column AFTER fldid, so the later ADD pushes the earlier
                ' one right. Adding flddtbal and then fldclbal gives fldid, fldclbal, flddtbal,
                ' the same order the CREATE uses.
                ra = talderexTasks("ALTER TABLE `prd_05_product_balance` - `fldclbal`", "ALTER TABLE `" + strDBName + "`.`prd_05_product_balance` ADD COLUMN `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00' AFTER `fldid`")
            End If

            'check `prd_05_product_balance` partition
            If (dtPartitions IsNot Nothing AndAlso dtPartitions.Rows.Count > 0) Then
                ' Each partition name becomes a decimal(13,2) column defaulting to 0.00. Because
                ' every ADD goes AFTER fldid, the column added last sits next to fldid: partitions
                ' returned as B then A end up as fldid, A, B. The descending query therefore
                ' leaves the columns in ascending PARTITION_DESCRIPTION order.
                For Each row As DataRow In dtPartitions.Rows
                    If (dtColDesc.Select("COLUMN_NAME = '" & row.Item("partition_name") & "'").FirstOrDefault() Is Nothing) Then
                        ra = talderexTasks("ALTER TABLE `prd_05_product_balance` - `" & row.Item("partition_name") & "`",
                                      "ALTER TABLE `" + strDBName + "`.`prd_05_product_balance` " +
                                      "ADD COLUMN `" & row.Item("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' AFTER `fldid`")

                    End If
                Next
            End If

            'update `prd_05_product_balance`
            ra = talderexTasks("INSERT `prd_05_product_balance`", "INSERT INTO `" + strDBName + "`.`prd_05_product_balance` (`mautono`, `fldid`, `flddtbal`, `fldclbal`) " + "(SELECT @bal_no := @bal_no + 1, fldproductid, fldproductdtbal, fldproductclbal FROM `" + strDBName + "`.`prd_05_product`, (SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" + strDBName + "`.`prd_05_product_balance`) AS bal_start) " + "ON DUPLICATE KEY UPDATE `fldid` = `fldid`")

            'alter `prd_05_product` - DROP `fldproductdtbal`, `fldproductclbal`
            ra = talderexTasks("ALTER TABLE `prd_05_product` - DROP `fldproductdtbal`, `fldproductclbal`", "ALTER TABLE `" + strDBName + "`.`prd_05_product` " + "DROP COLUMN `fldproductdtbal`, " + "DROP COLUMN `fldproductclbal`")

            'create `prd_08_stores_balance`
            ra = talderexTasks("CREATE `prd_08_stores_balance`", "CREATE TABLE IF NOT EXISTS `" + strDBName + "`.`prd_08_stores_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT '1', `fldstorid` varchar(12) NOT NULL, `fldprodid` varchar(12) NOT NULL, `popening` decimal(13,2) NOT NULL DEFAULT '0.00', `pcurrent` decimal(13,2) NOT NULL DEFAULT '0.00', `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`fldprodid`, `fldstorid`), UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            'alter `prd_08_stores_balance`
            'check `prd_08_stores_balance` partition
            strSqlColDesc = "SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '" + strDBName + "' AND TABLE_NAME = 'prd_08_stores_balance'"
            ' Unlike the product balance list, this one is read after its CREATE, so a freshly
            ' created table already shows popening and pcurrent, and only partition names other
            ' than those two get added.
            dtColDesc = talderexDbsTool.GetListTable(strSqlColDesc, 1, False)

            ' When the accounts query returns no partitions, neither loop runs and both balance
            ' tables keep only the columns their CREATE gives them.
            If (dtPartitions IsNot Nothing AndAlso dtPartitions.Rows.Count > 0) Then
                ' Same pattern as the loop for prd_05_product_balance, but the columns go AFTER
                ' fldprodid, so they end up in ascending partition order directly after it.
                For Each row As DataRow In dtPartitions.Rows
                    If (dtColDesc.Select("COLUMN_NAME = '" & row.Item("partition_name") & "'").FirstOrDefault() Is Nothing) Then
                        ra = talderexTasks("ALTER TABLE `prd_08_stores_balance` - `" & row.Item("partition_name") & "`",
                                      "ALTER TABLE `" + strDBName + "`.`prd_08_stores_balance` " +
                                      "ADD COLUMN `" & row.Item("partition_name") & "` decimal(13,2) NOT NULL DEFAULT '0.00' AFTER `fldprodid`")

                    End If
                Next
            End If

            'update `prd_08_stores_balance`
            Dim dtStores As DataTable = talderexDbsTool.GetListTable("SELECT `fldstoreid` FROM `" + strDBName + "`.`prd_08_stores` ORDER BY `fldstoreid`", 1, False)
            ' Stores come from prd_08_stores. When there are none, no balance rows are seeded and
            ' the sub goes straight on to set the update flag.
            If (dtStores IsNot Nothing AndAlso dtStores.Rows.Count > 0) Then
                ' The store id is spliced into the SQL as a quoted literal, so it passes through
                ' MySqlHelper.EscapeString first.
                For Each row As DataRow In dtStores.Rows
                    ' One INSERT per store adds a row for every product in prd_05_product under
                    ' that store id. The bal_start derived table sets @bal_no to the current
                    ' highest mautono, and each selected row increments it, so with a maximum of 6
                    ' and three products the new rows get 7, 8 and 9. A pair already present hits
                    ' the (fldprodid, fldstorid) primary key and the no-op UPDATE keeps the old
                    ' row, though @bal_no still advanced and leaves a gap. Two stores and three
                    ' products give six rows on a first run.
                    ra = talderexTasks("INSERT `prd_08_stores_balance`",
                                  "INSERT INTO `" + strDBName + "`.`prd_08_stores_balance` (`mautono`, `fldstorid`, `fldprodid`) " +
                                  "(SELECT @bal_no := @bal_no + 1, '" & MySqlHelper.EscapeString(row.Item("fldstoreid").ToString()) & "', fldproductid  FROM `" & strDBName & "`.`prd_05_product`, " &
                                  "(SELECT @bal_no := COALESCE(MAX(`mautono`), 0) FROM `" & strDBName & "`.`prd_08_stores_balance`) AS bal_start) " &
                                  "ON DUPLICATE KEY UPDATE `fldstorid` = `fldstorid`")

                Next
            End If

            'set update flag
            CreateUpdateFlag(strDBName)
            ' Reached only when every step finished without an exception, so CreateUpdateFlag has
            ' run on the prd database by this point.
            Return
        Catch ex As Exception
            ' Any failure lands here, including one from the first query. Steps already executed
            ' stay applied, because nothing in this sub undoes them.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Every schema step in both subs goes through here. The label and the SQL text are handed
    ''' unchanged to the form's default property, and its string result is what the subs store in
    ''' ra.
    ''' </summary>
    Private Function talderexTasks(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
