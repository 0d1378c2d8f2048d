Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "Local Variables"
#End Region

#Region "Update DB"


#Region "Document Structure Update"
    ''' <summary>
    ''' Brings the document database up to the current layout in one pass: it renames and redefines
    ''' columns, creates the invoice, exchange order and credit note tables, adds their keys, and
    ''' then flags the database. Every step sits inside one Try, so an exception from any step skips
    ''' all later steps and the update flag.
    ''' </summary>
    Private Sub doc_structure()
        ' Nothing between the steps checks the value returned into ra. Each step simply overwrites
        ' it, so only an exception stops the sequence. All database names below are concatenated
        ' without backticks, while the delivery update further down wraps its name in them.
        Try
            ' Nothing here creates this database, unlike the delivery update below, so it must
            ' already exist.
            Dim iDatabase As String = talderexGV.talderexDatabaseName("doc", False, "")

            'ALTER table structure.
            'main heading.
            ra = AlterTable("ALTER `doc_79_payment_mst` - mbcode",
                            "ALTER TABLE " & iDatabase & ".`doc_79_payment_mst` " & _
                                    "CHANGE COLUMN `macc` `mbcode` VARCHAR(12) NOT NULL DEFAULT ''")

            ' The receipt table gets the same `macc` to `mbcode` rename as the payment table, so
            ' both keep matching column names. Once renamed, `macc` no longer exists, so this
            ' statement fails if it runs again.
            ra = AlterTable("ALTER `doc_80_receipt_mst` - mbcode",
                            "ALTER TABLE " & iDatabase & ".`doc_80_receipt_mst` " & _
                                    "CHANGE COLUMN `macc` `mbcode` VARCHAR(12) NOT NULL DEFAULT ''")

            'mCash.
            ra = AlterTable("ALTER `doc_79_payment_mst` - mbcode",
                           "ALTER TABLE " & iDatabase & ".`doc_79_payment_mst` " & _
                                   "CHANGE COLUMN `mcash` `mcash` VARCHAR(8) NOT NULL DEFAULT 'Cash'")

            ' A CHANGE COLUMN that keeps the same name only redefines the type and default. Unlike
            ' the rename, it can run again without error.
            ra = AlterTable("ALTER `doc_79_payment_mst` - mbcode",
                           "ALTER TABLE " & iDatabase & ".`doc_80_receipt_mst` " & _
                                   "CHANGE COLUMN `mcash` `mcash` VARCHAR(8) NOT NULL DEFAULT 'Cash'")

            'table creation.
            ra = AlterTable("CREATE `doc_c3_invoice_det`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c3_invoice_det` ( " & _
                            "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT 'C350-00000001', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dispsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`lporef` varchar(25) NOT NULL DEFAULT '', " & _
                            "`tktno` varchar(25) NOT NULL DEFAULT '', " & _
                            "`passenger` varchar(100) NOT NULL DEFAULT '', " & _
                            "`sector` varchar(25) NOT NULL DEFAULT '', " & _
                            "`damt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`dpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' The master tables are created without keys, and the ALTER statements further down
            ' add them. Those ALTERs have no IF NOT EXISTS, so running them against a table that
            ' already has the keys fails on duplicate key names. `mino` becomes unique while
            ' defaulting to '', so only one row may leave it empty. Rows that rely on the defaults
            ' for `mautono` or `mtno` collide the same way.
            ra = AlterTable("CREATE `doc_c3_invoice_mst`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c3_invoice_mst` ( " & _
                            "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT 'C350-00000001', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcash` varchar(6) NOT NULL DEFAULT 'Cash', " & _
                            "`party` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatamount` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' This detail table carries `dnote` where the invoice detail has `lporef` and `tktno`.
            ' None of the detail tables get any keys in this routine.
            ra = AlterTable("CREATE `doc_c4_exchangeorder_det`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c4_exchangeorder_det` ( " & _
                            "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT 'C450-00000001', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dispsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`passenger` varchar(100) NOT NULL DEFAULT '', " & _
                            "`sector` varchar(25) NOT NULL DEFAULT '', " & _
                            "`dnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`damt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`dpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' This table has the same column list as the invoice master, minus `mcash`. Its
            ' default `mtno` of 'C450-00000001' matches the default `dtno` of the exchange order
            ' detail table, just as the C350 and C550 prefixes match within the invoice and credit
            ' note pairs. Like the other masters, it is created with no keys, and the index
            ' statements further down add them.
            ra = AlterTable("CREATE `doc_c4_exchangeorder_mst`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c4_exchangeorder_mst` ( " & _
                            "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT 'C450-00000001', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`party` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatamount` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' This detail table has `invref` in the place of the invoice's `lporef`.
            ra = AlterTable("CREATE `doc_c5_creditnote_det`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c5_creditnote_det` ( " & _
                            "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`dtno` varchar(15) NOT NULL DEFAULT 'C550-00000001', " & _
                            "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`dispsno` smallint(6) NOT NULL DEFAULT '1', " & _
                            "`invref` varchar(25) NOT NULL DEFAULT '', " & _
                            "`tktno` varchar(25) NOT NULL DEFAULT '', " & _
                            "`passenger` varchar(100) NOT NULL DEFAULT '', " & _
                            "`sector` varchar(25) NOT NULL DEFAULT '', " & _
                            "`damt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`dpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' This table matches the exchange order master column for column. Only the table name
            ' and the C550 prefix of the default `mtno` differ. Because of IF NOT EXISTS, a table
            ' that already exists keeps its current columns, so a change to this list has no
            ' effect on a database where the table is already there.
            ra = AlterTable("CREATE `doc_c5_creditnote_mst`",
                            "CREATE TABLE IF NOT EXISTS " & iDatabase & ".`doc_c5_creditnote_mst` ( " & _
                            "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT 'C550-00000001', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`party` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                            "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mvatamount` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post' " & _
                            ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            'index setup.
            'apply index.
            ra = AlterTable("ALTER `doc_c3_invoice_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c3_invoice_mst` " & _
                                    "ADD UNIQUE KEY `mautono_UNIQUE` (`mautono`), " & _
                                    "ADD UNIQUE KEY `mtno_UNIQUE` (`mtno`), " & _
                                    "ADD UNIQUE KEY `mino_UNIQUE` (`mino`), " & _
                                    "ADD KEY `ind_cash` (`mcash`) USING BTREE, " & _
                                    "ADD KEY `ind_time` (`mtime`) USING BTREE, " & _
                                    "ADD KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                                    "ADD KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                                    "ADD KEY `ind_user` (`muser`) USING BTREE, " & _
                                    "ADD KEY `ind_mino` (`mino`), " & _
                                    "ADD KEY `ind_date` (`mdate`), " & _
                                    "ADD KEY `ind_mpost` (`mpost`) USING BTREE")

            ' Each FULLTEXT key goes in its own ALTER because InnoDB builds only one full-text
            ' index per statement.
            ra = AlterTable("ALTER `doc_c3_invoice_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c3_invoice_mst` " & _
                                    "ADD FULLTEXT KEY `ind_partyfull` (`party`)")

            ' The party key and then the note key form the same pair, in the same order, for all
            ' three master tables. This key name already exists after a first run, so running the
            ' statement again fails on a duplicate key name. If that failure surfaces as an
            ' exception, the remaining tables and the update flag are skipped.
            ra = AlterTable("ALTER `doc_c3_invoice_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c3_invoice_mst` " & _
                                    "ADD FULLTEXT KEY `ind_notefull` (`mnote`)")

            ' This master table has no `mcash` column, so its key list leaves out the `ind_cash`
            ' key that the invoice table gets.
            ra = AlterTable("ALTER `doc_c4_exchangeorder_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c4_exchangeorder_mst` " & _
                                    "ADD UNIQUE KEY `mautono_UNIQUE` (`mautono`), " & _
                                    "ADD UNIQUE KEY `mtno_UNIQUE` (`mtno`), " & _
                                    "ADD UNIQUE KEY `mino_UNIQUE` (`mino`), " & _
                                    "ADD KEY `ind_time` (`mtime`) USING BTREE, " & _
                                    "ADD KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                                    "ADD KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                                    "ADD KEY `ind_user` (`muser`) USING BTREE, " & _
                                    "ADD KEY `ind_mino` (`mino`), " & _
                                    "ADD KEY `ind_date` (`mdate`), " & _
                                    "ADD KEY `ind_mpost` (`mpost`) USING BTREE")

            ' This statement uses the same description string as the other two key statements for
            ' this table. The description alone therefore does not show which of the three was
            ' running.
            ra = AlterTable("ALTER `doc_c4_exchangeorder_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c4_exchangeorder_mst` " & _
                                    "ADD FULLTEXT KEY `ind_partyfull` (`party`)")

            ' This is the last statement for the exchange order master. The table then has three
            ' unique keys, seven plain keys and two full-text keys, which is 12 in all. The
            ' invoice master has one more plain key, `ind_cash`, for 13 in all.
            ra = AlterTable("ALTER `doc_c4_exchangeorder_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c4_exchangeorder_mst` " & _
                                    "ADD FULLTEXT KEY `ind_notefull` (`mnote`)")

            ' Like the exchange order table, this one has no `mcash` column and gets no `ind_cash`
            ' key.
            ra = AlterTable("ALTER `doc_c5_creditnote_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c5_creditnote_mst` " & _
                                    "ADD UNIQUE KEY `mautono_UNIQUE` (`mautono`), " & _
                                    "ADD UNIQUE KEY `mtno_UNIQUE` (`mtno`), " & _
                                    "ADD UNIQUE KEY `mino_UNIQUE` (`mino`), " & _
                                    "ADD KEY `ind_time` (`mtime`) USING BTREE, " & _
                                    "ADD KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                                    "ADD KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                                    "ADD KEY `ind_user` (`muser`) USING BTREE, " & _
                                    "ADD KEY `ind_mino` (`mino`), " & _
                                    "ADD KEY `ind_date` (`mdate`), " & _
                                    "ADD KEY `ind_mpost` (`mpost`) USING BTREE")

            ' All three master tables use the same key names, such as `ind_partyfull` and
            ' `ind_notefull`. MySQL allows this because an index name only has to be unique within
            ' its own table.
            ra = AlterTable("ALTER `doc_c5_creditnote_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c5_creditnote_mst` " & _
                                    "ADD FULLTEXT KEY `ind_partyfull` (`party`)")

            ' This is the final key statement of the routine. Once it has run, the credit note
            ' master has the same 12 keys as the exchange order master. Only then does the update
            ' flag get written for the document database.
            ra = AlterTable("ALTER `doc_c5_creditnote_mst` - index",
                            "ALTER TABLE " & iDatabase & ".`doc_c5_creditnote_mst` " & _
                                    "ADD FULLTEXT KEY `ind_notefull` (`mnote`)")

            ' This line is reached only when none of the steps above has thrown.
            CreateUpdateFlag(iDatabase)

        Catch ex As Exception
            ' The exception is passed to the handler and not rethrown, so this Sub returns
            ' normally whether or not the update finished.
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally
        End Try
    End Sub
#End Region

#Region "Delivery Structure Update"
    ''' <summary>
    ''' Unlike the document update, this creates the delivery master with every key inline and with
    ''' range partitioning on to_days(`mdate`). MySQL requires each unique key on a partitioned
    ''' table to include every column of the partitioning expression, so both unique keys pair their
    ''' column with `mdate`. For example, `mautono` 5 may appear on two different dates but only
    ''' once per date. Rows below the popening boundary go to popening, and all later rows go to
    ''' pcurrent. CreateSingleDatabase copies only the pcurrent partition when inserData is set.
    ''' </summary>
    Private Sub del_structure()
        ' Both statements here use IF NOT EXISTS, and no separate key statement follows. A rerun
        ' against an existing database therefore runs without error and still reaches the update
        ' flag. An existing table keeps its old definition even if the statement below has
        ' changed.
        Try
            ' The database may not exist yet, so it is created before the table that is qualified
            ' by its name.
            Dim iDatabase As String = talderexGV.talderexDatabaseName("del", False, "")

            'db.
            ra = AlterTable("CREATE `" & iDatabase & "`",
                            "CREATE DATABASE IF NOT EXISTS `" & iDatabase & "`")

            'table.
            ra = AlterTable("CREATE `del_33_delivery_mst`",
                            "CREATE TABLE IF NOT EXISTS `" & iDatabase & "`.`del_33_delivery_mst` " & _
                            "(`mautono` int(10) unsigned NOT NULL DEFAULT 1, " & _
                            "`mtno` varchar(15) NOT NULL DEFAULT '3350-00000001', " & _
                            "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mdtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`mcash` VARCHAR(6) DEFAULT NULL, " & _
                            "`mcode` varchar(12) NOT NULL DEFAULT '0150-000001', " & _
                            "`mname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mordno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`mtcode` varchar(12) NOT NULL DEFAULT '0250-000001', " & _
                            "`mtname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mtruckno` varchar(15) NOT NULL DEFAULT '', " & _
                            "`micode` varchar(12) NOT NULL DEFAULT '0850-000001', " & _
                            "`miname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mocode` varchar(12) NOT NULL DEFAULT '0350-000001', " & _
                            "`msource` varchar(150) NOT NULL DEFAULT '', " & _
                            "`msplace` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mdplace` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mdcode` varchar(12) NOT NULL DEFAULT '1050-000001', " & _
                            "`mdname` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mgweight` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mtweight` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mnweight` decimal(13,2) NOT NULL DEFAULT 0, " & _
                            "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                            "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " & _
                            "`mcounter` varchar(2) NOT NULL DEFAULT '50', " & _
                            "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " & _
                            "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                            "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                            "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                            "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                            "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " & _
                            "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " & _
                            "KEY `ind_mino` (`mino`) USING BTREE, " & _
                            "KEY `ind_date` (`mdate`) USING BTREE, " & _
                            "KEY `ind_mcode` (`mcode`) USING BTREE, " & _
                            "KEY `ind_mordno` (`mordno`) USING BTREE, " & _
                            "KEY `ind_mtcode` (`mtcode`) USING BTREE, " & _
                            "KEY `ind_mtruckno` (`mtruckno`) USING BTREE, " & _
                            "KEY `ind_micode` (`micode`) USING BTREE, " & _
                            "KEY `ind_mocode` (`mocode`) USING BTREE, " & _
                            "KEY `ind_mdcode` (`mdcode`) USING BTREE, " & _
                            "KEY `ind_mcash` (`mcash`) USING BTREE, " & _
                            "KEY `ind_mpost` (`mpost`) USING BTREE) " & _
                            "ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " & _
                            "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " & _
                            "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            'update flag.
            CreateUpdateFlag(iDatabase)

        Catch ex As Exception
            ' As in the document update, the error is handled here and not rethrown, so a failure
            ' leaves the update flag unset.
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally
        End Try
    End Sub
#End Region


#End Region


    ''' <summary>
    ''' Both strings go unchanged to the form's default member, and its result is returned. So
    ''' doc_structure and del_structure end in the same call that cst_structure makes directly
    ''' through Me(...).
    ''' </summary>
    Private Function AlterTable(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        ' This method neither checks nor rewrites sqlStr. Any quoting of the database name has to
        ' be done by the caller when it builds the string.
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
