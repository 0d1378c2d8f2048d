' Builds and upgrades the MySQL schemas of four optional modules, with one private method for each
' database prefix: opt, rst, ctv and clc. Each method resolves its database name from the prefix
' and runs its DDL and backfill statements one after another through exeSQLCommand. It then calls
' CreateUpdateFlag on that database. The CREATE steps use IF NOT EXISTS so they can run again,
' while the ALTER and UPDATE steps expect the table to have a particular earlier shape. Order
' matters inside each method, because later statements use columns that earlier ones add, and an
' exception from any step jumps to the shared error handler and skips the rest of that method.
Imports MySql.Data.MySqlClient


Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the opt database and its detail and master tables when they are absent, then marks
    ''' the database through CreateUpdateFlag. Nothing here alters a table that already exists, so
    ''' an existing table keeps its old columns.
    ''' </summary>
    Private Sub opt_structure()
#Region "ENT Structure Update"
        'JAN-2021
        Try
            ' DbName is placed between backticks in every statement below, so it must be a bare
            ' identifier with no backticks of its own.
            Dim DbName As String = talderexGV.talderexDatabaseName("opt", False, "")
            ' IF NOT EXISTS makes this a no-op when the database already exists, so the method can
            ' run on every upgrade.
            ra = exeSQLCommand("CREATE `" & DbName & "`", "CREATE DATABASE IF NOT EXISTS `" & DbName & "`")

            ra = exeSQLCommand("CREATE `opt_70_opticals_det`",
                "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`opt_70_opticals_det` (" &
                "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                "`dtno` varchar(15) NOT NULL DEFAULT '7050-00000001', " &
                "`dino` varchar(15) NOT NULL DEFAULT '', " &
                "`mddate` date NOT NULL DEFAULT '2000-01-01', " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`dispsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                "`dcash` varchar(6) NOT NULL DEFAULT 'Cash', " &
                "`dexpl` varchar(100) NOT NULL DEFAULT 'Advance Amount', " &
                "`damt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "PRIMARY KEY (`dtno`,`dsno`,`ddate`), " &
                "KEY `ind_cash` (`dcash`) USING BTREE, " &
                "KEY `ind_expl` (`dexpl`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
                " /*!50100 PARTITION BY RANGE (to_days(ddate))" &
                " (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB," &
                " PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' Both unique keys include mdate for the same partitioning rule, so mtno and mino are
            ' unique only within a single date, and the same mtno on two different dates is
            ' accepted. Because mino defaults to empty, two rows inserted on one date without an
            ' mino collide on the (mino, mdate) key.
            ra = exeSQLCommand("CREATE `opt_70_opticals_mst`",
                "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`opt_70_opticals_mst` (" &
                "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                "`mtno` varchar(15) NOT NULL DEFAULT '7050-00000001', " &
                "`mino` varchar(15) NOT NULL DEFAULT '', " &
                "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mddate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                "`mprintflag` smallint(2) NOT NULL DEFAULT '0', " &
                "`mupdateflag` varchar(20) NOT NULL DEFAULT '', " &
                "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`mstat` varchar(10) NOT NULL DEFAULT 'Pending', " &
                "`mname` varchar(100) NOT NULL DEFAULT '', " &
                "`mtel` varchar(25) NOT NULL DEFAULT '', " &
                "`mmob` varchar(25) NOT NULL DEFAULT '', " &
                "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                "`fcode` varchar(12) NOT NULL DEFAULT '', " &
                "`fname` varchar(50) NOT NULL DEFAULT '', " &
                "`funit` varchar(3) NOT NULL DEFAULT 'PCS', " &
                "`fqty` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`famt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`lcode` varchar(12) NOT NULL DEFAULT '', " &
                "`lname` varchar(50) NOT NULL DEFAULT '', " &
                "`lunit` varchar(3) NOT NULL DEFAULT 'PCS', " &
                "`lqty` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`lamt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mamt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mdisc` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`adisc` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mvatpercent` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mvatamount` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mnamt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mramt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`mcamt` decimal(13,2) NOT NULL DEFAULT '0', " &
                "`rsphadd` varchar(15) NOT NULL DEFAULT '', " &
                "`rsphdis` varchar(15) NOT NULL DEFAULT '', " &
                "`rcyladd` varchar(15) NOT NULL DEFAULT '', " &
                "`rcyldis` varchar(15) NOT NULL DEFAULT '', " &
                "`raxisadd` varchar(15) NOT NULL DEFAULT '', " &
                "`raxisdis` varchar(15) NOT NULL DEFAULT '', " &
                "`ipdadd` varchar(15) NOT NULL DEFAULT '', " &
                "`ipddis` varchar(15) NOT NULL DEFAULT '', " &
                "`lsphadd` varchar(15) NOT NULL DEFAULT '', " &
                "`lsphdis` varchar(15) NOT NULL DEFAULT '', " &
                "`lcyladd` varchar(15) NOT NULL DEFAULT '', " &
                "`lcyldis` varchar(15) NOT NULL DEFAULT '', " &
                "`laxisadd` varchar(15) NOT NULL DEFAULT '', " &
                "`laxisdis` varchar(15) NOT NULL DEFAULT '', " &
                "`mpostflag` varchar(15) NOT NULL DEFAULT '', " &
                "PRIMARY KEY (`mtno`, `mdate`), " &
                "UNIQUE KEY (`mino`, `mdate`) USING BTREE, " &
                "KEY `ind_fcode` (`fcode`) USING BTREE, " &
                "KEY `ind_lcode` (`lcode`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_ddate` (`mddate`) USING BTREE, " &
                "KEY `ind_time` (`mtime`) USING BTREE, " &
                "KEY `ind_wdate` (`wdate`) USING BTREE, " &
                "KEY `ind_muser` (`muser`) USING BTREE, " &
                "KEY `ind_mcounter` (`mcounter`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
                " /*!50100 PARTITION BY RANGE (to_days(mdate))" &
                " (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB," &
                " PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' Reached only when every statement above returned without throwing.
            Call CreateUpdateFlag(DbName)

        Catch ex As Exception
            ' A failure on the detail table lands here and leaves the master table uncreated until
            ' the method runs again.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
            'අන්තිම
        End Try
#End Region
    End Sub

    ''' <summary>
    ''' Upgrades existing rst invoice tables in place instead of creating them. It adds line date,
    ''' post status and discount columns and backfills them from the master rows. It then widens the
    ''' detail quantity and amount columns to four decimal places.
    ''' </summary>
    Private Sub rst_structure()
        Try
            ' No CREATE DATABASE runs here, so the database and both invoice tables must already
            ' exist. Most statements in this method insert DbName without backticks.
            Dim DbName As String = talderexGV.talderexDatabaseName("rst", False, "")

            'Table changes for January 2021

            ra = exeSQLCommand("ALTER `rst_75_invoice_det` - `ddate`, `dpost`",
                    "ALTER TABLE " & DbName & ".`rst_75_invoice_det` " &
                    "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                    "ADD COLUMN `dpost` VARCHAR(6) NOT NULL DEFAULT 'Post' AFTER `dispsno`, " &
                    "ADD INDEX `ind_date` (`ddate` ASC)")

            ' This runs after the preceding ALTER has added dpost with its default of Post. It
            ' copies each master's mpost onto that master's detail lines, and the WHERE clause
            ' limits the write to lines that differ. For example, a master at Pending whose lines
            ' read Post has those lines changed to Pending.
            ra = exeSQLCommand("UPDATE `rst_75_invoice_det` - `dpost`",
                    "UPDATE " & DbName & ".`rst_75_invoice_det` det " &
                    "INNER JOIN (SELECT mtno, mpost FROM " & DbName & ".`rst_75_invoice_mst`) mst ON mst.mtno = det.dtno " &
                    "SET det.dpost = mst.mpost WHERE det.dpost <> mst.mpost")

            ' Counts detail lines that still hold ddate's default date; right after the ALTER,
            ' that is every existing line. Val turns the scalar's text into a number, and
            ' non-numeric text gives 0. Only the table name is passed here, not DbName.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "rst_75_invoice_det", "ddate = '2000-01-01'", False).ToString)

            ' When any line still holds the default, the UPDATE below rewrites ddate on every
            ' joined line, not only on the defaulted ones. For example, with 3 of 100 lines at the
            ' default, countInt is 3 and all 100 lines whose dtno matches a master take that
            ' master's mdate. Once no line holds the default, later runs skip this step.
            If countInt > 0 Then
                ' Because this is an inner join, a line whose dtno has no master row keeps the
                ' default date, so the count stays above zero and this update runs again on each
                ' call.
                ra = exeSQLCommand("UPDATE `rst_75_invoice_det` - `ddate`",
                    "UPDATE " & DbName & ".`rst_75_invoice_det` det " &
                    "INNER JOIN (SELECT mtno, mdate FROM " & DbName & ".`rst_75_invoice_mst`) mst ON mst.mtno = det.dtno " &
                    "SET det.ddate = mst.mdate")
            End If

            ' ddiscpercent and the two master columns below are nullable with a default of 0,
            ' unlike the NOT NULL columns added earlier.
            ra = exeSQLCommand("ALTER `rst_75_invoice_det` - `ddiscpercent`",
                    "ALTER TABLE " & DbName & ".`rst_75_invoice_det` " &
                    "ADD COLUMN `ddiscpercent` DECIMAL(13,2) NULL DEFAULT 0 AFTER `ddiscount`")

            ' mdiscpercent must exist before the next ALTER, which places mitemdisc AFTER it.
            ra = exeSQLCommand("ALTER `rst_75_invoice_mst` - `mdiscpercent`",
                    "ALTER TABLE " & DbName & ".`rst_75_invoice_mst` " &
                    "ADD COLUMN `mdiscpercent` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")

            ' Adds a header-level total of line discounts, which the backfill below fills in.
            ra = exeSQLCommand("ALTER `rst_75_invoice_mst` - `mitemdisc`",
                    "ALTER TABLE " & DbName & ".`rst_75_invoice_mst` " &
                    "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdiscpercent`")
            ' A zero sum, which is what a newly added column of zeros gives, is taken to mean the
            ' column has not been backfilled yet. A table whose line discounts really do total
            ' zero therefore repeats the backfill on each run.
            Dim decSum As Decimal = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "rst_75_invoice_mst", "", False).ToString)
            If decSum = 0 Then
                ' Each master gets the sum of ddiscount over its lines; for example, lines of 2.50
                ' and 1.25 give mitemdisc 3.75. Because of the LEFT JOIN, a master with no lines
                ' gets NULL, which the nullable column accepts.
                ra = exeSQLCommand("UPDATE `" & DbName & "` - `mitemdisc`",
                    "UPDATE `" & DbName & "`.`rst_75_invoice_mst` mst " &
                    "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & DbName & "`.`rst_75_invoice_det` " &
                    "GROUP BY dtno) det ON det.dtno = mst.mtno " &
                    "SET mst.mitemdisc = det.ddisc")
            End If

            'Changed on request: 20230524
            ra = exeSQLCommand("ALTER `rst_75_invoice_det` - Decimal 3",
                    "ALTER TABLE " & DbName & ".`rst_75_invoice_det` " &
                    "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0 , " &
                    "CHANGE COLUMN `dqtyrate` `dqtyrate` DECIMAL(10,4) NOT NULL DEFAULT 0 , " &
                    "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0 , " &
                    "CHANGE COLUMN `drefrate` `drefrate` DECIMAL(10,4) NOT NULL DEFAULT 0 , " &
                    "CHANGE COLUMN `ddiscount` `ddiscount` DECIMAL(10,4) NOT NULL DEFAULT 0 , " &
                    "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(13,4) NOT NULL DEFAULT 0")

            ' The widening just above makes dqty, dqtyrate, drefrate and ddiscount DECIMAL(10,4),
            ' which allows six integer digits, at most 999999.9999. dqtyamt and dqtyvatamt become
            ' DECIMAL(13,4), which allows nine. The flag call is reached only if the whole
            ' sequence ran without an exception.
            Call CreateUpdateFlag(DbName)

        Catch ex As Exception
            ' An exception leaves every step after the failing one unrun until the next call,
            ' including the column widening.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
            'අන්තිම
        End Try
    End Sub

    ''' <summary>
    ''' Creates the ctv database with a contract master and a maintenance master, both partitioned
    ''' on mdate in the same way as the opt tables.
    ''' </summary>
    Private Sub ctv_structure()

        Try
            Dim DbName As String = talderexGV.talderexDatabaseName("ctv", False, "")
            ra = exeSQLCommand("CREATE `" & DbName & "`", "CREATE DATABASE IF NOT EXISTS `" & DbName & "`")

            ' No PRIMARY KEY is declared, so InnoDB uses the first UNIQUE index whose columns are
            ' all NOT NULL, here (mautono, mdate), as the clustered index. Both unique keys
            ' include mdate, as partitioning on to_days(mdate) requires. mgpslat DECIMAL(8,6)
            ' reaches ±99.999999 and mgpslong DECIMAL(9,6) reaches ±999.999999, which covers
            ' latitudes up to 90 and longitudes up to 180. updated_at refreshes on every row
            ' change, while update_flag is set only at insert.
            ra = exeSQLCommand("CREATE `ctv_j7_contract_mst`",
                        "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`ctv_j7_contract_mst` (" &
                        "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                        "`mtno` varchar(15) NOT NULL DEFAULT 'J750-00000001', " &
                        "`mino` varchar(12) NOT NULL DEFAULT '', " &
                        "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mcode` varchar(12) NOT NULL DEFAULT '0150-000001', " &
                        "`mname` varchar(100) NOT NULL DEFAULT '', " &
                        "`mgrano` varchar(20) NOT NULL DEFAULT '', " &
                        "`mcompany` varchar(100) NOT NULL DEFAULT '', " &
                        "`mincharge` varchar(50) NOT NULL DEFAULT '', " &
                        "`mcontact` varchar(50) NOT NULL DEFAULT '', " &
                        "`mgpslat` decimal(8,6) NOT NULL DEFAULT 0, " &
                        "`mgpslong` decimal(9,6) NOT NULL DEFAULT 0, " &
                        "`mcertamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                        "`mamcamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                        "`mdays` smallint(6) NOT NULL DEFAULT 0, " &
                        "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                        "`mstdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`meddate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mndate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                        "`mstat` varchar(6) NOT NULL DEFAULT 'Active', " &
                        "`mlicense` varchar(20) NOT NULL DEFAULT '', " &
                        "`mreceipt` varchar(20) NOT NULL DEFAULT '', " &
                        "`mtracksheet` varchar(20) NOT NULL DEFAULT '', " &
                        "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
                        "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                        "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                        "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                        "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " &
                        "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                        "KEY `ind_mino` (`mino`) USING BTREE, " &
                        "KEY `ind_mgrano` (`mgrano`) USING BTREE, " &
                        "KEY `ind_date` (`mdate`) USING BTREE, " &
                        "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                        "KEY `ind_mcompany` (`mcompany`) USING BTREE, " &
                        "KEY `ind_mincharge` (`mincharge`) USING BTREE, " &
                        "KEY `ind_mcontact` (`mcontact`) USING BTREE, " &
                        "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                        "KEY `ind_mstat` (`mstat`) USING BTREE " &
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
                        " /*!50100 PARTITION BY RANGE (to_days(mdate))" &
                        " (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB," &
                        " PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' mcontract is varchar(15), the same width as mtno in the contract table, and it is
            ' indexed. Since mautono defaults to 1 and is unique together with mdate, two rows
            ' inserted on the same date without an mautono collide.
            ra = exeSQLCommand("CREATE `ctv_j8_maintenance_mst`",
                "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`ctv_j8_maintenance_mst` (" &
                "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                "`mtno` varchar(15) NOT NULL DEFAULT 'J850-00000001', " &
                "`mino` varchar(12) NOT NULL DEFAULT '', " &
                "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mvdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mscode` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                "`mgrano` varchar(20) NOT NULL DEFAULT '', " &
                "`mcontract` varchar(15) NOT NULL DEFAULT '', " &
                "`mcode` varchar(12) NOT NULL DEFAULT '0150-000001', " &
                "`mdescription` varchar(500) NOT NULL DEFAULT '', " &
                "`mcomment` varchar(500) NOT NULL DEFAULT '', " &
                "`mtype` varchar(9) NOT NULL DEFAULT 'Post', " &
                "`msource` varchar(6) NOT NULL DEFAULT 'Active', " &
                "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`mstat` varchar(6) NOT NULL DEFAULT 'Active', " &
                "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
                "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " &
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                "KEY `ind_mino` (`mino`) USING BTREE, " &
                "KEY `ind_date` (`mdate`) USING BTREE, " &
                "KEY `ind_vdate` (`mvdate`) USING BTREE, " &
                "KEY `ind_mscode` (`mscode`) USING BTREE, " &
                "KEY `ind_mgrano` (`mgrano`) USING BTREE, " &
                "KEY `ind_mcontract` (`mcontract`) USING BTREE, " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_mtype` (`mtype`) USING BTREE, " &
                "KEY `ind_msource` (`msource`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                "KEY `ind_mstat` (`mstat`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
                " /*!50100 PARTITION BY RANGE (to_days(mdate))" &
                " (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB," &
                " PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            ' Runs only if both CREATE statements finished without throwing.
            Call CreateUpdateFlag(DbName)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
            'අන්තිම
        End Try
    End Sub

    ''' <summary>
    ''' Creates the clc database with patient, treatment and doctor tables, upgrades an older
    ''' patient layout and seeds a default doctor row. None of these tables is partitioned.
    ''' </summary>
    Private Sub clc_structure()

        Try
            Dim DbName As String = talderexGV.talderexDatabaseName("clc", False, "")
            ra = exeSQLCommand("CREATE `" & DbName & "`", "CREATE DATABASE IF NOT EXISTS `" & DbName & "`")

            ' FULLTEXT indexes on InnoDB need MySQL 5.6 or later. fldpatientid and fldpatientregno
            ' both default to fixed values, so a second patient inserted without either value
            ' collides with the first on the primary or unique key.
            ra = exeSQLCommand("CREATE `clc_38_patient`",
                        "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`clc_38_patient` (" &
                        "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                        "`fldpatientid` varchar(12) NOT NULL DEFAULT '3850-000001', " &
                        "`fldpatientregno` varchar(15) NOT NULL DEFAULT '', " &
                        "`fldpatientname1` varchar(100) NOT NULL DEFAULT '', " &
                        "`fldpatientname2` varchar(50) NOT NULL DEFAULT '', " &
                        "`fldpatientname3` varchar(50) NOT NULL DEFAULT '', " &
                        "`fldpatientremark` varchar(100) NOT NULL DEFAULT '', " &
                        "`flddob` date NOT NULL DEFAULT '2000-01-01', " &
                        "`fldgender` varchar(11) NOT NULL DEFAULT 'Other', " &
                        "`fldnationality` varchar(12) NOT NULL DEFAULT '0050-000001', " &
                        "`fldeid` varchar(15) NOT NULL DEFAULT '', " &
                        "`fldcontact1` varchar(50) NOT NULL DEFAULT '', " &
                        "`fldcontact2` varchar(50) NOT NULL DEFAULT '', " &
                        "`fldcontact3` varchar(50) NOT NULL DEFAULT '', " &
                        "`flddiabetic` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldhighbp` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldheart` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldallergy` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldgastric` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldpregnant` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldmedication` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldother` smallint(6) NOT NULL DEFAULT 0, " &
                        "`fldotherdet` varchar(100) NOT NULL DEFAULT '', " &
                        "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
                        "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                        "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mstime` time NOT NULL DEFAULT '00:00:00', " &
                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                        "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                        "PRIMARY KEY (`fldpatientid`), " &
                        "UNIQUE KEY `fldpatientregno_UNIQUE` (`fldpatientregno`), " &
                        "FULLTEXT KEY `fldpatientname1_FULLTEXT` (`fldpatientname1`), " &
                        "FULLTEXT KEY `fldpatientname2_FULLTEXT` (`fldpatientname2`), " &
                        "FULLTEXT KEY `fldpatientname3_FULLTEXT` (`fldpatientname3`), " &
                        "FULLTEXT KEY `fldcontact1_FULLTEXT` (`fldcontact1`), " &
                        "FULLTEXT KEY `fldcontact2_FULLTEXT` (`fldcontact2`), " &
                        "FULLTEXT KEY `fldcontact3_FULLTEXT` (`fldcontact3`) " &
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Renames the single name column of an older patient table to fldpatientname1. A table
            ' created by the statement above has no fldpatientname column, so MySQL rejects this
            ' statement there.
            ra = exeSQLCommand("ALTER `clc_38_patient`",
                        "ALTER TABLE " & DbName & ".`clc_38_patient` " &
                        "CHANGE COLUMN `fldpatientname` `fldpatientname1` varchar(100) NOT NULL DEFAULT ''")

            ' Places the new name columns after fldpatientname1, so this depends on the rename
            ' above. They are NOT NULL without a default, so existing rows get empty strings. The
            ' fldcontact3 added here is nullable, while the CREATE statement above declares it NOT
            ' NULL.
            ra = exeSQLCommand("ALTER `clc_38_patient`",
                        "ALTER TABLE " & DbName & ".`clc_38_patient` " &
                        "ADD COLUMN `fldpatientname2` VARCHAR(50) NOT NULL AFTER `fldpatientname1`, " &
                        "ADD COLUMN `fldpatientname3` VARCHAR(50) NOT NULL AFTER `fldpatientname2`, " &
                        "ADD COLUMN `fldcontact3` VARCHAR(50) NULL DEFAULT NULL AFTER `fldcontact2`")

            ' mdoctor defaults to the same id as the doctor row seeded below, so a treatment saved
            ' without a doctor refers to that row. The primary and unique keys pair mtno and mino
            ' with mdate even though this table is not partitioned.
            ra = exeSQLCommand("CREATE `clc_39_treatment`",
                        "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`clc_39_treatment` (" &
                        "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                        "`mtno` varchar(15) NOT NULL DEFAULT '3950-00000001', " &
                        "`mino` varchar(15) NOT NULL DEFAULT '', " &
                        "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mpost` varchar(6) NOT NULL DEFAULT '', " &
                        "`mregno` varchar(15) NOT NULL DEFAULT '', " &
                        "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                        "`mdiagnosis` varchar(2500) NOT NULL DEFAULT '', " &
                        "`mtreatment` varchar(2500) NOT NULL DEFAULT '', " &
                        "`mconsent` varchar(500) NOT NULL DEFAULT '', " &
                        "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                        "`wdate` date NOT NULL DEFAULT  '2000-01-01', " &
                        "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                        "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                        "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                        "`mdoctor` varchar(12) NOT NULL DEFAULT '3750-000001', " &
                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                        "PRIMARY KEY (`mtno`,`mdate`), " &
                        "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                        "KEY `mcode_INDEX` (`mcode`) USING BTREE, " &
                        "KEY `mregno_INDEX` (`mregno`) USING BTREE, " &
                        "KEY `mdoctor_INDEX` (`mdoctor`) USING BTREE " &
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Keyed on mautono, which has no AUTO_INCREMENT and defaults to 1, with flddoctorid
            ' unique on its own.
            ra = exeSQLCommand("CREATE `clc_37_doctor`",
                        "CREATE TABLE IF NOT EXISTS `" & DbName & "`.`clc_37_doctor` (" &
                        "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                        "`flddoctorid` varchar(12) NOT NULL DEFAULT '3750-000001', " &
                        "`flddoctorname` varchar(100) NOT NULL DEFAULT '', " &
                        "`flddoctorremark` varchar(100) NOT NULL DEFAULT '', " &
                        "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
                        "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
                        "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
                        "`mstime` time NOT NULL DEFAULT '00:00:00', " &
                        "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                        "PRIMARY KEY (`mautono`), " &
                        "UNIQUE KEY `flddoctorid_UNIQUE` (`flddoctorid`) USING BTREE " &
                        ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' ON DUPLICATE KEY UPDATE assigns flddoctorid to itself. So when a row with this id
            ' already exists, or one with mautono 1 (the default taken by the omitted column), the
            ' statement changes nothing and does not fail. msdate takes the server date only on
            ' the first insert.
            ra = exeSQLCommand("INSERT DEFAULT `clc_37_doctor`",
                        "INSERT INTO `" & DbName & "`.`clc_37_doctor`" &
                        " (`flddoctorid`, `flddoctorname`, `flddoctorremark`, `mcounter`, `muser`, `msdate`, `mstime`)" &
                        " VALUES ('3750-000001', 'Doctor', '', '50', '0350-000001', CURRENT_DATE(), '00:00:00')" &
                        " ON DUPLICATE KEY UPDATE `flddoctorid`=`flddoctorid`")

            ' Follows the seed, so the flag is reached only after every table and the default
            ' doctor are in place.
            Call CreateUpdateFlag(DbName)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
            'අන්තිම
        End Try
    End Sub

    ''' <summary>
    ''' Takes a short description of the statement and the SQL text, and returns a string that every
    ''' caller here stores in ra.
    ''' </summary>
    Private Function exeSQLCommand(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        ' Passes both strings to the form's default member through Me(...) and returns its result
        ' unchanged.
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
