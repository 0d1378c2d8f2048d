' Creates and migrates the tourism package database in MySQL: a route list, an expense list and a
' transport master/detail pair. Every statement is sent through the form's default member with a
' label and the SQL text, and its result is kept in ra. Tables are first created if absent and two
' default rows are inserted. A fixed series of ALTER and UPDATE statements then reshapes tables
' that already existed, since CREATE TABLE IF NOT EXISTS leaves an existing table untouched.
' Columns are renamed and added before the backfill updates that read or write them, and the
' update-flag step runs last.
Imports renriZa
Imports vallaDex
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Imports renriZa.LibFunctions
Partial Public Class talderexDBUpdate  'this part contains all TPT procedures and functions
  Inherits Form
  '########################## TALDEREX TOURISM PACKAGE TPT  ############################
  Private Sub tpt_structure()
    Try
      ' The database name is obtained once and spliced into every statement between backticks, so
      ' every table below lives in that one database.
      Dim tptDbs As String = talderexGV.talderexDatabaseName("tpt", False, "")
      ra = Me(("CREATE `" & tptDbs & "`"),
              "CREATE DATABASE IF NOT EXISTS `" & tptDbs & "`")
      ' The route table starts with its primary key on fldrouteid and a separate unique key on
      ' mautono; an ALTER further down moves the primary key to mautono. The FULLTEXT key allows
      ' word searches on the route name.
      ra = Me("CREATE `tpt_14_route`",
              "CREATE TABLE IF NOT EXISTS `" & tptDbs & "`.`tpt_14_route` (" &
              "`mautono` int(11) unsigned NOT NULL DEFAULT 1, " &
              "`fldrouteid` varchar(12) NOT NULL DEFAULT '1450-000001', " &
              "`fldroutename` varchar(25) NOT NULL DEFAULT '', " &
              "`fldrouteremark` varchar(100) NOT NULL DEFAULT '', " &
              "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
              "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
              "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
              "`mstime` time NOT NULL DEFAULT '00:00:00', " &
              "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
              "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
              "PRIMARY KEY `fldmasterid_UNIQUE` (`fldrouteid`), " &
              "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
              "FULLTEXT KEY `ind_name` (`fldroutename`) " &
              ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
      ' ON DUPLICATE KEY UPDATE assigns the id to itself, so rerunning this insert when a row with
      ' the same value in any primary or unique key already exists leaves that row unchanged
      ' instead of failing or overwriting it.
      ra = Me("INSERT DEFAULT `tpt_14_route`",
              "INSERT INTO `" & tptDbs & "`.`tpt_14_route` " &
              "(`mautono`, `fldrouteid`, `fldroutename`, `fldrouteremark`, `mcounter`, `muser`, `msdate`, `mstime`) " &
              "VALUES ('1', '1450-000001', 'General Route', 'Route', '50', '0350-000001', '2020-01-01', '10:10:10') " &
              "ON DUPLICATE KEY UPDATE `fldrouteid` = `fldrouteid`")
      ' Same layout and keys as the route table, with expense columns in place of route columns.
      ra = Me("CREATE `tpt_15_expense`",
              "CREATE TABLE IF NOT EXISTS `" & tptDbs & "`.`tpt_15_expense` (" &
              "`mautono` int(11) unsigned NOT NULL DEFAULT 1, " &
              "`fldexpenseid` varchar(12) NOT NULL DEFAULT '1550-000001', " &
              "`fldexpensename` varchar(25) NOT NULL DEFAULT '', " &
              "`fldexpenseremark` varchar(100) NOT NULL DEFAULT '', " &
              "`mcounter` varchar(2) NOT NULL DEFAULT '50', " &
              "`muser` varchar(12) NOT NULL DEFAULT '0350-000001', " &
              "`msdate` date NOT NULL DEFAULT '2000-01-01', " &
              "`mstime` time NOT NULL DEFAULT '00:00:00', " &
              "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
              "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
              " PRIMARY KEY `fldmasterid_UNIQUE` (`fldexpenseid`), " &
              "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
              "FULLTEXT KEY `ind_name` (`fldexpensename`) " &
              ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
      ' Seeds the general expense row with the same rerunnable insert pattern as the route row.
      ra = Me("INSERT DEFAULT `tpt_15_expense`",
              "INSERT INTO `" & tptDbs & "`.`tpt_15_expense` " &
              "(`mautono`, `fldexpenseid`, `fldexpensename`, `fldexpenseremark`, `mcounter`, `muser`, `msdate`, `mstime`) " &
              "VALUES ('1', '1550-000001', 'General Expense', 'Expense', '50', '0350-000001', '2020-01-01', '10:10:10') " &
              " ON DUPLICATE KEY UPDATE `fldexpenseid` = `fldexpenseid`")
      ' The detail table is range-partitioned on ddate inside a MySQL versioned comment, so a
      ' server below that version skips the partition clause. Rows dated before 2020-01-01 go to
      ' popening and later rows to pcurrent: 2019-12-31 lands in popening, 2020-01-01 in pcurrent,
      ' and the placeholder default 2000-01-01 also lands in popening. MySQL requires every unique
      ' key of a partitioned table to include the partitioning column, which is why both the
      ' primary key and the dautono key carry ddate.
      ra = Me("CREATE `tpt_71_transport_det`",
              "CREATE TABLE IF NOT EXISTS `" & tptDbs & "`.`tpt_71_transport_det` (" &
              "`dautono` int(11) unsigned NOT NULL DEFAULT 1," &
              "`dtno` varchar(15) NOT NULL DEFAULT '7150-000001'," &
              "`dsno` smallint(6) NOT NULL DEFAULT '1'," &
              "`ddate` date NOT NULL DEFAULT '2000-01-01'," &
              "`dino` varchar(15) NOT NULL DEFAULT ''," &
              "`dtype` char(3) NOT NULL DEFAULT 'ACC'," &
              "`dlcode` varchar(12) NOT NULL DEFAULT ''," &
              "`decode` varchar(22) NOT NULL DEFAULT ''," &
              "`dexpl` varchar(100) NOT NULL DEFAULT ''," &
              "`dtqty` decimal(10,2) NOT NULL DEFAULT 0," &
              "`dtamt` decimal(13,2) NOT NULL DEFAULT 0," &
              "`dtvatpercent` decimal(10,2) NOT NULL DEFAULT 0," &
              "`dtvatamount` decimal(10,2) NOT NULL DEFAULT 0," &
              "`dispsno` smallint(6) NOT NULL DEFAULT '1'," &
              "`dpost` varchar(6) NOT NULL DEFAULT 'Post'," &
              "`dledger` char(2) NOT NULL DEFAULT ''," &
              "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," &
              "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," &
              "PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE," &
              "UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`), " &
              "KEY `ind_dtno` (`dtno`) USING BTREE," &
              "KEY `ind_pcode` (`decode`) USING BTREE," &
              "KEY `ind_date` (`ddate`) USING BTREE," &
              "KEY `ind_dlcode` (`dlcode`) USING BTREE" &
              ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
              " /*!50100 PARTITION BY RANGE (to_days(ddate)) " &
              "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
              "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")
      ' The master table has no primary key, only unique keys, and each of them includes mdate
      ' because the table is partitioned on mdate. The column created here as ddate is renamed to
      ' tdate right after, so code reading the master table should use tdate.
      ra = Me("CREATE `tpt_71_transport_mst`",
              "CREATE TABLE IF NOT EXISTS `" & tptDbs & "`.`tpt_71_transport_mst` (" &
              "`mautono` int(11) unsigned NOT NULL DEFAULT 1," &
              "`mtno` varchar(15) NOT NULL DEFAULT '7150-000001'," &
              "`mino` varchar(15) NOT NULL DEFAULT ''," &
              "`mdate` date NOT NULL DEFAULT '2000-01-01'," &
              "`mnote` varchar(100) NOT NULL DEFAULT ''," &
              "`ddate` date NOT NULL DEFAULT '2000-01-01'," &
              "`vehicle` varchar(25) NOT NULL DEFAULT ''," &
              "`dcode` varchar(12) NOT NULL DEFAULT ''," &
              "`commision` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`unit` varchar(3) NOT NULL DEFAULT ''," &
              "`qty` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`rcode` varchar(12) NOT NULL DEFAULT ''," &
              "`ccode` varchar(12) NOT NULL DEFAULT ''," &
              "`vcode` varchar(12) NOT NULL DEFAULT ''," &
              "`crate` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`vrate` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`camt` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`vamt` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`cvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00'," &
              "`vvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00'," &
              "`cvatamount` decimal(10,2) NOT NULL DEFAULT '0.00'," &
              "`vvatamount` decimal(10,2) NOT NULL DEFAULT '0.00'," &
              "`mexpamt` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`mexpvatamt` decimal(13,2) NOT NULL DEFAULT '0.00'," &
              "`mtime` time NOT NULL DEFAULT '00:00:00'," &
              "`wdate` date NOT NULL DEFAULT '2000-01-01'," &
              "`mupdateflag` varchar(20) NOT NULL DEFAULT ''," &
              "`mcounter` char(2) NOT NULL DEFAULT '50'," &
              "`muser` varchar(12) NOT NULL DEFAULT '0350-000001'," &
              "`mprintflag` smallint(2) DEFAULT '0'," &
              "`mpost` varchar(6) NOT NULL DEFAULT 'Post'," &
              "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP," &
              "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP," &
              "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE," &
              "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE," &
              "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`), " &
              "KEY `ind_mino` (`mino`) USING BTREE," &
              "KEY `ind_date` (`mdate`) USING BTREE," &
              "KEY `ind_rcode` (`rcode`) USING BTREE," &
              "KEY `ind_ccode` (`ccode`) USING BTREE," &
              "KEY `ind_vcode` (`vcode`) USING BTREE," &
              "KEY `ind_dcode` (`dcode`) USING BTREE," &
              "KEY `ind_mpost` (`mpost`) USING BTREE," &
              "KEY `ind_vehicle` (`vehicle`) USING BTREE" &
              ") ENGINE=InnoDB DEFAULT CHARSET=utf8" &
              " /*!50100 PARTITION BY RANGE (to_days(mdate)) " &
              "(PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, " &
              "PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */")
      ' Must run before the dtdate backfill below, which selects tdate from the master table.
      ra = Me("ALTER `tpt_71_transport_mst` - `ddate` - `tdate`",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` " &
              "CHANGE COLUMN `ddate` `tdate` DATE NOT NULL DEFAULT '2000-01-01'")

      ' Adds the document number, date and post columns to detail tables that lack them; on a
      ' table just created above, these columns already exist.
      ra = Me("ALTER `tpt_71_transport_det` - `dino`, `ddate`, `dpost`",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
              "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
              "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`," &
              "ADD INDEX `ind_date` (`ddate` ASC)")
      ' dtdate defaults to 2000-01-01, a placeholder that the count check further down treats as
      ' not yet filled.
      ra = Me("ALTER `tpt_71_transport_det` - `dtdate`",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "ADD COLUMN `dtdate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `ddate`, " &
              "ADD INDEX `ind_dtdate` (`dtdate` ASC)")
      ' Detail rows are matched to their master by transport number (dtno to mtno), and only empty
      ' or NULL dino values are filled, so existing values survive reruns.
      ra = Me("UPDATE `tpt_71_transport_det` - `dino`",
              "UPDATE `" & tptDbs & "`.`tpt_71_transport_det` det " &
              "INNER JOIN (SELECT mtno, mino FROM `" & tptDbs & "`.`tpt_71_transport_mst`) mst ON mst.mtno = det.dtno " &
              "SET det.dino = mst.mino " &
              "WHERE det.dino IS NULL OR det.dino = ''")
      ' Same backfill for the post status, copied from mpost.
      ra = Me("UPDATE `tpt_71_transport_det` - `dpost`",
              "UPDATE `" & tptDbs & "`.`tpt_71_transport_det` det " &
              "INNER JOIN (SELECT mtno, mpost FROM `" & tptDbs & "`.`tpt_71_transport_mst`) mst ON mst.mtno = det.dtno " &
              "SET det.dpost = mst.mpost " &
              "WHERE det.dpost IS NULL OR det.dpost = ''")
      ' Val turns the scalar COUNT result into a number, giving 0 if it is empty or not numeric,
      ' so the copy below runs only when at least one detail row still holds the placeholder date.
      countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "tpt_71_transport_det", "ddate = '2000-01-01'", False).ToString())
      If countInt > 0 Then
        ' This update has no WHERE clause, so once triggered it sets ddate from the master's mdate
        ' on every detail row that has a matching master, not only on placeholder rows.
        ra = Me("UPDATE `tpt_71_transport_det` - `ddate`",
                "UPDATE `" & tptDbs & "`.`tpt_71_transport_det` det " &
                "INNER JOIN (SELECT mtno, mdate FROM `" & tptDbs & "`.`tpt_71_transport_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.ddate = mst.mdate")
      End If
      ' Same placeholder check for dtdate, which is copied from the master's tdate column produced
      ' by the rename above.
      countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "tpt_71_transport_det", "dtdate = '2000-01-01'", False).ToString())
      If countInt > 0 Then
        ra = Me("UPDATE `tpt_71_transport_det` - `dtdate`",
                "UPDATE `" & tptDbs & "`.`tpt_71_transport_det` det " &
                "INNER JOIN (SELECT mtno, tdate FROM `" & tptDbs & "`.`tpt_71_transport_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dtdate = mst.tdate")
      End If
      ' After this, mautono is the primary key and fldrouteid no longer has a uniqueness
      ' constraint of its own.
      ra = Me("ALTER `tpt_14_route` - CHANGE PRIMARY KEY",
              "ALTER TABLE `" & tptDbs & "`.`tpt_14_route` DROP PRIMARY KEY, ADD PRIMARY KEY (`mautono`)")
      ra = Me("ALTER `tpt_14_route` - updated_at",
              "ALTER TABLE `" & tptDbs & "`.`tpt_14_route` " &
              "ADD COLUMN `updated_at` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP " &
              "AFTER `mstime`")
      ra = Me("ALTER `tpt_15_expense` - updated_at",
              "ALTER TABLE `" & tptDbs & "`.`tpt_15_expense` " &
              "ADD COLUMN `updated_at` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP " &
              "AFTER `mstime`")
      ' dautono is added as AUTO_INCREMENT and made the leading column of the new primary key,
      ' which MySQL needs for an auto-increment column; ddate stays in the key because of the
      ' partitioning.
      ra = Me("ALTER `tpt_71_transport_det` - CHANGE PRIMARY KEY",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "ADD COLUMN `dautono` INT NOT NULL AUTO_INCREMENT, DROP PRIMARY KEY, " &
              "ADD PRIMARY KEY (`dautono`,`ddate`)")
      ' Matches the ind_dlcode index in the CREATE statement, for detail tables that were created
      ' without it.
      ra = Me("ALTER `tpt_71_transport_det` - ADD ind_dlcode",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` ADD INDEX `ind_dlcode` USING BTREE (`dlcode` ASC)")
      ra = Me("ALTER `tpt_71_transport_det` - TIMESTAMP",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "ADD COLUMN updated_at TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP")
      ' Reasserts NOT NULL with the 2000-01-01 default, which the placeholder counts above and the
      ' partition ranges rely on.
      ra = Me("ALTER `tpt_71_transport_det` - ddate DATE DEFAULT '2000-01-01'",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "CHANGE COLUMN `ddate` `ddate` DATE NOT NULL DEFAULT '2000-01-01'")
      ra = Me("ALTER `tpt_71_transport_det` - updated_at",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_det` " &
              "ADD COLUMN `updated_at` TIMESTAMP NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP " &
              "AFTER `mstime`")
      ' The transport number is unique only together with mdate; the index is rebuilt to include
      ' mdate, as partitioning on mdate requires.
      ra = Me("ALTER `tpt_71_transport_mst` - ALTER mtno_UNIQUE",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` DROP INDEX `mtno_UNIQUE`, " &
              "ADD UNIQUE INDEX `mtno_UNIQUE` USING BTREE (`mtno` ASC, `mdate` ASC)")
      ' The document number gets the same per-date uniqueness as the transport number.
      ra = Me("ALTER `tpt_71_transport_mst` - ADD mino_UNIQUE",
              "ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` ADD UNIQUE INDEX `mino_UNIQUE` USING BTREE (`mino` ASC, `mdate` ASC)")
      ' ind_notefull is not in the CREATE definition above, so this only affects master tables
      ' that still carry it.
      ra = Me("ALTER `tpt_71_transport_mst` - DROP ind_notefull",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` DROP INDEX `ind_notefull`")
      ra = Me("ALTER `tpt_71_transport_mst` - TIMESTAMP",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` " &
              "ADD COLUMN updated_at TIMESTAMP DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP")
      ' Keeps mdate NOT NULL with the placeholder default, since the partition ranges are computed
      ' from it.
      ra = Me("ALTER `tpt_71_transport_mst` - mdate DATE DEFAULT '2000-01-01'",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` " &
              "CHANGE COLUMN `mdate` `mdate` DATE NOT NULL DEFAULT '2000-01-01'")
      ' Gives the renamed tdate column the same NOT NULL placeholder default that the dtdate
      ' backfill copies from.
      ra = Me("ALTER `tpt_71_transport_mst` - ddate DATE DEFAULT '2000-01-01'",
              " ALTER TABLE `" & tptDbs & "`.`tpt_71_transport_mst` " &
              "CHANGE COLUMN `tdate` `tdate` DATE NOT NULL DEFAULT '2000-01-01'")
      ' Runs last, with the same database name, once every table and column above is in place.
      CreateUpdateFlag(tptDbs)
    Catch ex As Exception
      ' Because every step sits in one Try, an exception from any of them skips all later steps
      ' and is passed to this handler.
      talderexErrorHandler(ex)
    Finally
    End Try
  End Sub
End Class
