' Creates the service-centre MySQL database and brings its tables to the layout this code expects.
' The tables are three job card master/detail pairs, a job expense master/detail pair, expense and
' job type lists, and voucher and journal link tables. svc_structure builds every statement as a
' string around one database name and passes it, with a short label, to execDbs, which hands both
' to this form's default member and returns a String kept in ra. The one column-existence test
' reads information_schema through talderexDbsTool.GetListTable before it decides whether to
' alter. The job card masters share one shape: they are keyed by (mtno, mdate) and split into date
' partitions, while their details are keyed by (dtno, dsno) and are not partitioned.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports MySqlBackup
Partial Public Class talderexDBUpdate
    Inherits Form

#Region "DBS FUNCTION"
    ''' <summary>
    ''' Builds or completes the service-centre schema in a fixed order: the database, then each
    ''' table, then columns added to tables that already exist, then default rows, and finally the
    ''' update flags. Each CREATE uses IF NOT EXISTS, so the routine can run again on a database
    ''' that is already set up. Because of that, an existing table keeps its old definition when a
    ''' column is added to a CREATE string here. Such a column reaches older databases only through
    ''' a separate ALTER step, as with jexpstatus below. If anything in the Try block throws, the
    ''' remaining steps are skipped and the error goes to talderexErrorHandler.
    ''' </summary>
    Private Sub svc_structure()
        ' A single Try covers every step, including the final CreateUpdateFlag call. MySQL commits
        ' each CREATE and ALTER as soon as it runs, so when a later step throws, the tables,
        ' columns and seed rows made before it stay in place and are not rolled back. The next run
        ' then starts again from the first CREATE.
        Try
            ' dtCount and sqlCount serve only the jexpstatus check. sqlCount holds the
            ' information_schema COUNT query, and dtCount holds the one-row table it returns.
            Dim dtCount As DataTable
            ' The query is assembled by concatenation, with dbsName placed inside single quotes as
            ' a string literal rather than as a backticked identifier.
            Dim sqlCount As String
            ' dbsName is spliced into every statement: inside backticks as a schema identifier
            ' and, in the information_schema query, inside single quotes as a literal. A name
            ' containing either quote character would end the quoting early, so the value must be
            ' free of both. The same value is passed to CreateUpdateFlag at the end, so the flags
            ' are written to the same schema these tables live in.
            Dim dbsName As String = talderexGV.talderexDatabaseName("svc", False, "")
#Region "service_center"

            '**** Create database if not exists ****
            ra = execDbs("CREATE `" & dbsName & "`", "CREATE DATABASE IF NOT EXISTS `" & dbsName & "`")

            '**** Create table if not exists ****
            ra = execDbs("CREATE `svc_97_jobcard_det`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_97_jobcard_det` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`dtno` varchar(15) NOT NULL DEFAULT '9750-00000001', " &
                         "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`vexpl` text, " &
                         "`vdamt` varchar(15) NOT NULL DEFAULT '', " &
                         "`dispvsno` varchar(2) NOT NULL DEFAULT '', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`dtno`,`dsno`) " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ra = execDbs("CREATE `svc_97_jobcard_mst`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_97_jobcard_mst` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`mtno` varchar(15) NOT NULL DEFAULT '9750-00000001', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mddate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                         "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mscode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mname1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mname2` varchar(45) NOT NULL DEFAULT '', " &
                         "`mname3` varchar(45) NOT NULL DEFAULT '', " &
                         "`mtel1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mtel2` varchar(20) NOT NULL DEFAULT '', " &
                         "`mtel3` varchar(20) NOT NULL DEFAULT '', " &
                         "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mramt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mcamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mledger` char(2) NOT NULL DEFAULT '', " &
                         "`mtime` time NOT NULL DEFAULT '00:00:00', `wdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mprintflag` smallint(2) DEFAULT '0', " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`mstatus` varchar(6) NOT NULL DEFAULT 'Active', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`mtno`, `mdate`), " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_ddate` (`mddate`) USING BTREE, " &
                         "KEY `ind_scode` (`mscode`) USING BTREE, " &
                         "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                         "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                         "KEY `ind_mstatus` (`mstatus`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2021-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")


            '**** Create table if not exists ****
            ra = execDbs("CREATE `svc_j4_jobcard_det`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j4_jobcard_det` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`dtno` varchar(15) NOT NULL DEFAULT 'J450-00000001', " &
                         "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`vexpl` text, " &
                         "`vdamt` varchar(15) NOT NULL DEFAULT '', " &
                         "`dispvsno` varchar(2) NOT NULL DEFAULT '', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`dtno`,`dsno`) " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Uses the same master layout as the 97 table, with jtype, jconfig, jos, jsw and jnote
            ' added. All of these except jnote get their own BTREE index. The CREATE text has no
            ' jexpstatus or jinvstatus, so those two columns reach this table only through the
            ' guarded ALTER that follows, which places them after mstatus. The partition split is
            ' at 2020-01-01: a card dated 2019-12-31 is stored in popening, and one dated
            ' 2020-01-01 is stored in pcurrent.
            ra = execDbs("CREATE `svc_j4_jobcard_mst`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j4_jobcard_mst` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`mtno` varchar(15) NOT NULL DEFAULT 'J450-00000001', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mddate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                         "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mscode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mname1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mname2` varchar(45) NOT NULL DEFAULT '', " &
                         "`mname3` varchar(45) NOT NULL DEFAULT '', " &
                         "`mtel1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mtel2` varchar(20) NOT NULL DEFAULT '', " &
                         "`mtel3` varchar(20) NOT NULL DEFAULT '', " &
                         "`jtype` varchar(12) NOT NULL DEFAULT '', " &
                         "`jconfig` varchar(100) NOT NULL DEFAULT '', " &
                         "`jos` varchar(25) NOT NULL DEFAULT '', " &
                         "`jsw` varchar(100) NOT NULL DEFAULT '', " &
                         "`jnote` varchar(100) NOT NULL DEFAULT '', " &
                         "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mramt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mcamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mledger` char(2) NOT NULL DEFAULT '', " &
                         "`mtime` time NOT NULL DEFAULT '00:00:00', `wdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mprintflag` smallint(2) DEFAULT '0', " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`mstatus` varchar(6) NOT NULL DEFAULT 'Active', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`mtno`, `mdate`), " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_ddate` (`mddate`) USING BTREE, " &
                         "KEY `ind_scode` (`mscode`) USING BTREE, " &
                         "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                         "KEY `ind_jtype` (`jtype`) USING BTREE, " &
                         "KEY `ind_jconfig` (`jconfig`) USING BTREE, " &
                         "KEY `ind_jos` (`jos`) USING BTREE, " &
                         "KEY `ind_jsw` (`jsw`) USING BTREE, " &
                         "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                         "KEY `ind_mstatus` (`mstatus`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            '**** Create field if not exists ****
            sqlCount = "SELECT COUNT(*) AS fldcount from information_schema.COLUMNS WHERE table_schema = '" & dbsName & "' AND table_name = 'svc_j4_jobcard_mst' AND COLUMN_NAME = 'jexpstatus'"
            ' COUNT(*) with no GROUP BY yields exactly one row, so Rows(0) exists whenever the
            ' query succeeds. Schema, table and column name together identify at most one column,
            ' so fldcount is 0 while jexpstatus is missing and 1 once it exists. The arguments
            ' after the SQL text are passed through as given.
            dtCount = talderexDbsTool.GetListTable(sqlCount, 1, False)
            ' Only jexpstatus is tested, yet jinvstatus and both indexes are added in the same
            ' ALTER, so the step treats the two columns as arriving together. On a fresh database
            ' the table was just created without jexpstatus, so this runs once; on the next run
            ' the count is 1 and the ALTER is skipped. VARCHAR(7) holds exactly the seven letters
            ' of 'Pending', the default for both columns.
            If dtCount.Rows(0)("fldcount") = 0 Then ra = execDbs("ALTER `svc_j4_jobcard_mst` - jexpstatus, jinvstatus", "ALTER TABLE `" & dbsName & "`.`svc_j4_jobcard_mst` ADD COLUMN `jexpstatus` VARCHAR(7) NOT NULL DEFAULT 'Pending' AFTER `mstatus`, " &
                         "ADD COLUMN `jinvstatus` VARCHAR(7) NOT NULL DEFAULT 'Pending' AFTER `jexpstatus`, " &
                         "ADD INDEX `ind_expstatus` USING BTREE (`jexpstatus` ASC), " &
                         "ADD INDEX `ind_invstatus` USING BTREE (`jinvstatus` ASC)")


            '**** Create table if not exists ****
            ra = execDbs("CREATE `svc_j1_jobcard_det`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j1_jobcard_det` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`dtno` varchar(15) NOT NULL DEFAULT 'J150-00000001', " &
                         "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`vexpl` text, " &
                         "`vdamt` varchar(15) NOT NULL DEFAULT '', " &
                         "`dispvsno` varchar(2) NOT NULL DEFAULT '', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`dtno`,`dsno`) " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Follows the common master layout, with vregistration, vmake, vmodel, vcolour,
            ' vderivative, vidno and vodometer inserted before the amounts, and each of them
            ' indexed. vodometer is text with a default of '0', so its index orders values as
            ' strings: '100' sorts before '20', and range filters compare characters, not numbers.
            ' The key and the 2020-01-01 partition split match the j4 master.
            ra = execDbs("CREATE `svc_j1_jobcard_mst`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j1_jobcard_mst` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`mtno` varchar(15) NOT NULL DEFAULT 'J150-00000001', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mddate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                         "`mbcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mccode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mscode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`mname1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mname2` varchar(45) NOT NULL DEFAULT '', " &
                         "`mname3` varchar(45) NOT NULL DEFAULT '', " &
                         "`mtel1` varchar(100) NOT NULL DEFAULT '', " &
                         "`mtel2` varchar(20) NOT NULL DEFAULT '', " &
                         "`mtel3` varchar(20) NOT NULL DEFAULT '', " &
                         "`vregistration` varchar(25) NOT NULL DEFAULT '', " &
                         "`vmake` varchar(25) NOT NULL DEFAULT '', " &
                         "`vmodel` varchar(25) NOT NULL DEFAULT '', " &
                         "`vcolour` varchar(25) NOT NULL DEFAULT '', " &
                         "`vderivative` varchar(25) NOT NULL DEFAULT '', " &
                         "`vidno` varchar(25) NOT NULL DEFAULT '', " &
                         "`vodometer` varchar(25) NOT NULL DEFAULT '0', " &
                         "`mamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mnamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mramt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mcamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mledger` char(2) NOT NULL DEFAULT '', " &
                         "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                         "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mprintflag` smallint(2) DEFAULT '0', " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`mstatus` varchar(6) NOT NULL DEFAULT 'Active', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`mtno`, `mdate`), " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_ddate` (`mddate`) USING BTREE, " &
                         "KEY `ind_scode` (`mscode`) USING BTREE, " &
                         "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                         "KEY `ind_vregistration` (`vregistration`) USING BTREE, " &
                         "KEY `ind_vmake` (`vmake`) USING BTREE, " &
                         "KEY `ind_vmodel` (`vmodel`) USING BTREE, " &
                         "KEY `ind_vcolour` (`vcolour`) USING BTREE, " &
                         "KEY `ind_vderivative` (`vderivative`) USING BTREE, " &
                         "KEY `ind_vidno` (`vidno`) USING BTREE, " &
                         "KEY `ind_vodometer` (`vodometer`) USING BTREE, " &
                         "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                         "KEY `ind_mstatus` (`mstatus`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")


            '**** Create table if not exists ****
            ra = execDbs("CREATE `svc_j2_jobexpense_det`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j2_jobexpense_det` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`dtno` varchar(15) NOT NULL DEFAULT 'J250-00000001', " &
                         "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`dispsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`dino` varchar(15) NOT NULL DEFAULT '', " &
                         "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`dtype` varchar(12) NOT NULL DEFAULT 'Accounts', " &
                         "`dlcode` varchar(12) NOT NULL DEFAULT '', " &
                         "`dledger` char(2) NOT NULL DEFAULT '', " &
                         "`decode` varchar(12) NOT NULL DEFAULT '', " &
                         "`dexpl` varchar(100) NOT NULL DEFAULT '', " &
                         "`dunit` char(3) NOT NULL DEFAULT 'NIL', " &
                         "`dtqty` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`dtamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`dtvatpercent` decimal(10,2) NOT NULL DEFAULT 0, " &
                         "`dtvatamount` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`dtnetamount` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`dtno`,`dsno`, `ddate`), " &
                         "KEY `ind_ddate` (`ddate`) USING BTREE, " &
                         "KEY `ind_dtype` (`dtype`) USING BTREE, " &
                         "KEY `ind_dlcode` (`dlcode`) USING BTREE, " &
                         "KEY `ind_decode` (`decode`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")


            '**** Create field if not exists ****
            ra = execDbs("ALTER `svc_j2_jobexpense_det` - dunit", "ALTER TABLE `" & dbsName & "`.`svc_j2_jobexpense_det` ADD COLUMN `dunit` CHAR(3) NOT NULL DEFAULT 'NIL' AFTER `dexpl`")


            '**** Create table if not exists ****
            ra = execDbs("CREATE `svc_j2_jobexpense_mst`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j2_jobexpense_mst` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`mtno` varchar(15) NOT NULL DEFAULT 'J250-00000001', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mnote` varchar(100) NOT NULL DEFAULT '', " &
                         "`mexpamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mexpvatamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mexpnetamt` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mtime` time NOT NULL DEFAULT '00:00:00', `wdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mprintflag` smallint(2) DEFAULT '0', " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`mtno`, `mdate`), " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_mpost` (`mpost`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")


            '****  Created table if not exixts *****
            ra = execDbs("CREATE `svc_J3_expense`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_J3_expense` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`fldexpenseid` varchar(12) NOT NULL DEFAULT 'J350-000001', " &
                         "`fldexpensename` varchar(50) NOT NULL DEFAULT '', " &
                         "`fldexpenseremark` varchar(100) NOT NULL DEFAULT '', " &
                         "`fldexpenseaccount` varchar(12) NOT NULL DEFAULT '0450-000001', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mstime` time NOT NULL DEFAULT '00:00:00', " &
                         "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`fldexpenseid`), " &
                         "FULLTEXT KEY `ind_name` (`fldexpensename`), " &
                         "KEY `ind_account` (`fldexpenseaccount`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' ON DUPLICATE KEY UPDATE sets fldexpenseid to itself, which changes nothing, so
            ' repeated runs neither fail on the primary key nor overwrite a seed row that has
            ' since been edited. The row is inserted only when 'J350-000001' is absent. mautono
            ' and the timestamp columns are not listed, so they take their column defaults, and
            ' msdate keeps the date of the first insert, not of later runs. The account value
            ' equals the column's own default.
            ra = execDbs("INSERT DEFAULT `svc_J3_expense`", "INSERT INTO `" & dbsName & "`.`svc_J3_expense` (`fldexpenseid`, `fldexpensename`, `fldexpenseremark`, `fldexpenseaccount`, `mcounter`, `muser`, `mstime`, `msdate`) VALUES ('J350-000001', 'General Expense', 'Job Expense', '0450-000001', '50', '0350-000001', '00:00:00', CURRENT_DATE()) ON DUPLICATE KEY UPDATE `fldexpenseid`=`fldexpenseid`")


            '****  Created table if not exixts *****
            ra = execDbs("CREATE `svc_J5_jobtype`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_J5_jobtype` (" &
                         "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`fldjobtypeid` varchar(12) NOT NULL DEFAULT 'J550-000001', " &
                         "`fldjobtypename` varchar(50) NOT NULL DEFAULT '', " &
                         "`fldjobtyperemark` varchar(100) NOT NULL DEFAULT '', " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`muser` varchar(12) NOT NULL DEFAULT '', " &
                         "`mstime` time NOT NULL DEFAULT '00:00:00', " &
                         "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`fldjobtypeid`), " &
                         "FULLTEXT KEY `ind_name` (`fldjobtypename`) " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Seeds the job type list the same way as the expense list. 'J550-000001' is inserted
            ' once, and on later runs the self-assignment on the key leaves the existing row as it
            ' is, including an edited fldjobtypename or the msdate from its first insert. The id
            ' also equals the fldjobtypeid column default, so any later insert that omits the id
            ' collides with this row on the primary key.
            ra = execDbs("INSERT DEFAULT `svc_J5_jobtype`", "INSERT INTO `" & dbsName & "`.`svc_J5_jobtype` (`fldjobtypeid`, `fldjobtypename`, `fldjobtyperemark`, `mcounter`, `muser`, `mstime`, `msdate`) VALUES ('J550-000001', 'General Job', 'Job Tpe', '50', '0350-000001', '00:00:00', CURRENT_DATE()) ON DUPLICATE KEY UPDATE `fldjobtypeid`=`fldjobtypeid`")

            '****  Created table if not exixts *****
            ra = execDbs("CREATE `svc_j0_voucher_acc`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j0_voucher_acc` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`mtno` varchar(15) NOT NULL DEFAULT '', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`msno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`mtype` char(2) NOT NULL DEFAULT '', " &
                         "`jsno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`jtno` varchar(15) NOT NULL DEFAULT '', " &
                         "`jino` varchar(15) NOT NULL DEFAULT '', " &
                         "`jdeb` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`jcrd` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`jexp` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`jdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`jtno`, `jsno`, `mtno`, `msno`, `mdate`), " &
                         "KEY `ind_jtno` (`jtno`) USING BTREE, " &
                         "KEY `ind_jino` (`jino`) USING BTREE, " &
                         "KEY `ind_mtno` (`mtno`) USING BTREE, " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_type` (`mtype`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")


            '****  Created table if not exixts *****
            ra = execDbs("CREATE `svc_j0_journal_acc`", "CREATE TABLE IF NOT EXISTS `" & dbsName & "`.`svc_j0_journal_acc` (" &
                         "`dautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                         "`jtno` varchar(15) NOT NULL DEFAULT '', " &
                         "`jino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mtno` varchar(15) NOT NULL DEFAULT '', " &
                         "`mino` varchar(15) NOT NULL DEFAULT '', " &
                         "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                         "`mtype` char(2) NOT NULL DEFAULT '', " &
                         "`msno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`sno` smallint(6) NOT NULL DEFAULT '1', " &
                         "`mdeb` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mcrd` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mexp` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mdisc` decimal(13,2) NOT NULL DEFAULT 0, " &
                         "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                         "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                         "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                         "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                         "PRIMARY KEY (`jtno`, `mtno`, `msno`, `sno`, `mdate`), " &
                         "KEY `ind_jtno` (`jtno`) USING BTREE, " &
                         "KEY `ind_jino` (`jino`) USING BTREE, " &
                         "KEY `ind_mtno` (`mtno`) USING BTREE, " &
                         "KEY `ind_mino` (`mino`) USING BTREE, " &
                         "KEY `ind_date` (`mdate`) USING BTREE, " &
                         "KEY `ind_type` (`mtype`) USING BTREE " &
                         ") ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
                         "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
                         "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")

            '****  Update flag *****
            CreateUpdateFlag(dbsName)
#End Region

        Catch ex As Exception
            ' Any exception raised during these steps lands here, whether it comes from a CREATE,
            ' the column count, an ALTER, a seed insert or CreateUpdateFlag. The handler receives
            ' only the exception object, not the label of the step that failed. The empty Finally
            ' block does no cleanup, so nothing is undone or retried.
            renriZa.renriZaVariables.talderexErrorHandler(ex)

        Finally

        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Every schema step goes through this single entry point, paired with a label such as "CREATE
    ''' `svc_j1_jobcard_mst`" or "ALTER `svc_j2_jobexpense_det` - dunit" that names the step.
    ''' svc_structure stores whatever String comes back in ra but never reads it, so within that
    ''' routine a failed step can stop the sequence only by throwing.
    ''' </summary>
    Private Function execDbs(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        ' Me(...) invokes this form's default member with the label first and the SQL text second,
        ' and returns its result unchanged.
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
