-- Base schema of the module tables that Update Database I (valmeLix talderexDBUpdate) alters,
-- fills or reads but creates nowhere, in the plainest form that lets its steps and the tools run:
-- every column a step changes, drops, adds after or updates, and the popening/pcurrent partitions
-- on the date column that Verify Balance reads. Columns that a step adds are already here, so
-- those steps answer "Duplicate column", which the tool logs as no error. Run after talderex.sql
-- (mysql -uroot < talderex_base.sql); every statement may run again. The tables are written for
-- the srv set (this machine's database); the web set (the remote one) is copied from it at the end.
-- A table of the same form as one before it is made LIKE that one.

-- ---------------------------------------------------------------- srv set

CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_40_paymentvoucher_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dledger` varchar(100) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_41_receiptvoucher_det` LIKE `srv_01_acc`.`acc_40_paymentvoucher_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_42_journalvoucher_det` LIKE `srv_01_acc`.`acc_40_paymentvoucher_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_43_accountsopening_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_44_oppdcpayment_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_45_oppdcreceipt_det` LIKE `srv_01_acc`.`acc_44_oppdcpayment_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_46_pdcpaiddeposit_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_47_pdcpaidhold_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_48_pdcpaidcancel_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_49_pdcpaidreturn_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_50_pdcrecddeposit_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_51_pdcrecdhold_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_52_pdcrecdcancel_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_53_pdcrecdreturn_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_55_paymentvoucher_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dmino` varchar(20) NOT NULL DEFAULT '',
  `dmdate` date NOT NULL DEFAULT '2000-01-01',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `drno` varchar(100) NOT NULL DEFAULT '',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_56_receiptvoucher_det` LIKE `srv_01_acc`.`acc_55_paymentvoucher_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_57_salesvoucher_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `vunit` varchar(100) NOT NULL DEFAULT '',
  `vexpl` varchar(100) NOT NULL DEFAULT '',
  `vqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dispvsno` smallint(6) NOT NULL DEFAULT 0,
  `vqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `vgamt` decimal(13,4) NOT NULL DEFAULT 0,
  `vrate` decimal(13,4) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_57_salesvoucher_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mccode` varchar(100) NOT NULL DEFAULT '',
  `mbcode` varchar(100) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_63_debitnote_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `vunit` varchar(100) NOT NULL DEFAULT '',
  `vexpl` varchar(100) NOT NULL DEFAULT '',
  `vqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `vqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `vgamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dispvsno` smallint(6) NOT NULL DEFAULT 0,
  `vrate` decimal(13,4) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_63_debitnote_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_64_creditnote_det` LIKE `srv_01_acc`.`acc_63_debitnote_det`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_64_creditnote_mst` LIKE `srv_01_acc`.`acc_63_debitnote_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_doc`.`doc_79_payment_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `macc` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_doc`.`doc_80_receipt_mst` LIKE `srv_01_doc`.`doc_79_payment_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_01_debtors` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `vdat` varchar(100) NOT NULL DEFAULT '',
  `dat` varchar(100) NOT NULL DEFAULT '',
  `tno` varchar(20) NOT NULL DEFAULT '',
  `tsno` smallint(6) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_02_creditors` LIKE `srv_01_mjl`.`mjl_01_debtors`;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_03_employees` LIKE `srv_01_mjl`.`mjl_01_debtors`;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_04_dateledger` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_04_generalledger` LIKE `srv_01_mjl`.`mjl_01_debtors`;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_01_customer` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `flddebtorsaletype` varchar(100) NOT NULL DEFAULT '',
  `flddebtorledgertype` varchar(100) NOT NULL DEFAULT '',
  `flddebtorid` varchar(100) NOT NULL DEFAULT '',
  `flddebtordtbal` decimal(13,4) NOT NULL DEFAULT 0,
  `flddebtorclbal` decimal(13,4) NOT NULL DEFAULT 0,
  `flddebtorname` varchar(100) NOT NULL DEFAULT '',
  `fldtel` varchar(100) NOT NULL DEFAULT '',
  `fldmobile` varchar(100) NOT NULL DEFAULT '',
  `fldremark` varchar(100) NOT NULL DEFAULT '',
  `flddebtorremark` varchar(100) NOT NULL DEFAULT '',
  `flddebtorgroup` varchar(100) NOT NULL DEFAULT '',
  `flddebtoradd1` varchar(100) NOT NULL DEFAULT '',
  `flddebtoradd2` varchar(100) NOT NULL DEFAULT '',
  `flddebtoradd3` varchar(100) NOT NULL DEFAULT '',
  `flddebtortel` varchar(100) NOT NULL DEFAULT '',
  `flddebtormobile` varchar(100) NOT NULL DEFAULT '',
  `flddebtoremail` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`flddebtorid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_01_customer_feature` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldftrcreditdays` smallint(6) NOT NULL DEFAULT 0,
  `fldftrcreditlimit` varchar(100) NOT NULL DEFAULT '',
  `fldftrdebtorid` varchar(100) NOT NULL DEFAULT '',
  `fldftrsalesmanid` varchar(100) NOT NULL DEFAULT '',
  `fldftrlocation` varchar(100) NOT NULL DEFAULT '',
  `fldvatregno` varchar(100) NOT NULL DEFAULT '',
  `fldemirate` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldftrdebtorid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_02_supplier` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldcreditorid` varchar(100) NOT NULL DEFAULT '',
  `fldcreditordtbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldcreditorclbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldcreditorname` varchar(100) NOT NULL DEFAULT '',
  `fldtel` varchar(100) NOT NULL DEFAULT '',
  `fldmobile` varchar(100) NOT NULL DEFAULT '',
  `fldremark` varchar(100) NOT NULL DEFAULT '',
  `fldcreditorremark` varchar(100) NOT NULL DEFAULT '',
  `fldcreditorgroup` varchar(100) NOT NULL DEFAULT '',
  `fldcreditoradd1` varchar(100) NOT NULL DEFAULT '',
  `fldcreditoradd2` varchar(100) NOT NULL DEFAULT '',
  `fldcreditoradd3` varchar(100) NOT NULL DEFAULT '',
  `fldcreditortel` varchar(100) NOT NULL DEFAULT '',
  `fldcreditormobile` varchar(100) NOT NULL DEFAULT '',
  `fldcreditoremail` varchar(100) NOT NULL DEFAULT '',
  `fldcreditorledgertype` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldcreditorid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_04_accounts` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldaccountid` varchar(100) NOT NULL DEFAULT '',
  `fldaccountdtbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldaccountclbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldaccountname` varchar(100) NOT NULL DEFAULT '',
  `fldaccounttype` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupnature` varchar(100) NOT NULL DEFAULT '',
  `fldaccountremark` varchar(100) NOT NULL DEFAULT '',
  `fldaccountgroup` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldaccountid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_06_group` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldaccgroupid` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupname` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupremark` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupunder` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupnature` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupgroupof` varchar(100) NOT NULL DEFAULT '',
  `fldaccgroupgroup` varchar(100) NOT NULL DEFAULT '',
  `fldaccgrouptype` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_10_location` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldlocationid` varchar(100) NOT NULL DEFAULT '',
  `fldlocationname` varchar(100) NOT NULL DEFAULT '',
  `fldlocationremark` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldproductid` varchar(100) NOT NULL DEFAULT '',
  `fldproductdtbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldproductclbal` decimal(13,4) NOT NULL DEFAULT 0,
  `fldstoreid` varchar(100) NOT NULL DEFAULT '',
  `fldproductname` varchar(100) NOT NULL DEFAULT '',
  `fldproductgroup` varchar(100) NOT NULL DEFAULT '',
  `fldproductbrand` varchar(100) NOT NULL DEFAULT '',
  `fldproductremark` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `fldclbal` decimal(13,4) NOT NULL DEFAULT 0,
  `flddtbal` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldproductid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product_unit` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldunitwprice` decimal(13,4) NOT NULL DEFAULT 0,
  `fldunitprice` decimal(13,4) NOT NULL DEFAULT 0,
  `fldunitproductid` varchar(100) NOT NULL DEFAULT '',
  `fldunitproductunit` varchar(100) NOT NULL DEFAULT '',
  `fldunitcost` decimal(13,4) NOT NULL DEFAULT 0,
  `fldunitdefault` varchar(100) NOT NULL DEFAULT '',
  `fldunitdsno` smallint(6) NOT NULL DEFAULT 0,
  `fldunitrelation` decimal(13,4) NOT NULL DEFAULT 0,
  `fldunitcode` varchar(100) NOT NULL DEFAULT '',
  `fldunitdispsno` smallint(6) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_07_productgroup` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldprdgroupid` varchar(100) NOT NULL DEFAULT '',
  `fldprdgroupname` varchar(100) NOT NULL DEFAULT '',
  `fldprdgroupremark` varchar(100) NOT NULL DEFAULT '',
  `fldprdgroupunder` varchar(100) NOT NULL DEFAULT '',
  `fldprdgroupgroup` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_08_stores` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldstoreid` varchar(100) NOT NULL DEFAULT '',
  `fldstorename` varchar(100) NOT NULL DEFAULT '',
  `fldstoreremark` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_09_productbrand` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `fldbrandid` varchar(100) NOT NULL DEFAULT '',
  `fldbrandname` varchar(100) NOT NULL DEFAULT '',
  `fldbrandremark` varchar(100) NOT NULL DEFAULT '',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_rst`.`rst_75_invoice_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dktno` varchar(20) NOT NULL DEFAULT '',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `ddiscpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyrate` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `drefrate` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_rst`.`rst_75_invoice_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mdiscpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
-- Job types under the name Update Database I gives the table (svc_J5_jobtype), with the columns of its default row.
CREATE TABLE IF NOT EXISTS `srv_01_svc`.`svc_J5_jobtype` (
  `mautono` int(10) unsigned NOT NULL DEFAULT 1,
  `fldjobtypeid` varchar(12) NOT NULL DEFAULT 'J550-000001',
  `fldjobtypename` varchar(50) NOT NULL DEFAULT '',
  `fldjobtyperemark` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `muser` varchar(12) NOT NULL DEFAULT '',
  `mstime` time NOT NULL DEFAULT '00:00:00',
  `msdate` date NOT NULL DEFAULT '2000-01-01',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY (`fldjobtypeid`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_20_salesinvoice_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `ttno` varchar(20) NOT NULL DEFAULT '',
  `tsno` smallint(6) NOT NULL DEFAULT 0,
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_20_salesinvoice_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mdays` smallint(6) NOT NULL DEFAULT 0,
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mtrack` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mtaxable` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_21_salesreturn_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_21_salesreturn_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mtrack` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mtaxable` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_22_purchaseinvoice_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `drefwrate` decimal(13,4) NOT NULL DEFAULT 0,
  `drefrate` decimal(13,4) NOT NULL DEFAULT 0,
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_22_purchaseinvoice_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mtaxable` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_23_purchasereturn_det` LIKE `srv_01_trd`.`trd_21_salesreturn_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_23_purchasereturn_mst` LIKE `srv_01_trd`.`trd_22_purchaseinvoice_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_24_posinvoice_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dpacking` varchar(100) NOT NULL DEFAULT '',
  `ttno` varchar(20) NOT NULL DEFAULT '',
  `tsno` smallint(6) NOT NULL DEFAULT 0,
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_24_posinvoice_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mtaxable` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_25_quotation_det` LIKE `srv_01_trd`.`trd_24_posinvoice_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_25_quotation_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mitemdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_26_orderconfirm_det` LIKE `srv_01_trd`.`trd_24_posinvoice_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_26_orderconfirm_mst` LIKE `srv_01_trd`.`trd_25_quotation_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_27_deliverynote_det` LIKE `srv_01_trd`.`trd_24_posinvoice_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_27_deliverynote_mst` LIKE `srv_01_trd`.`trd_25_quotation_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_28_quotationrequest_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_29_purchaseorder_det` LIKE `srv_01_trd`.`trd_21_salesreturn_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_29_purchaseorder_mst` LIKE `srv_01_trd`.`trd_25_quotation_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_30_stocktransfer_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_31_stockupdate_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_32_stockopening_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_68_booking_acc` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_68_booking_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_68_booking_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mname` varchar(100) NOT NULL DEFAULT '',
  `mtel` varchar(100) NOT NULL DEFAULT '',
  `mname2` varchar(100) NOT NULL DEFAULT '',
  `mname3` varchar(100) NOT NULL DEFAULT '',
  `mtel2` varchar(100) NOT NULL DEFAULT '',
  `mtel3` varchar(100) NOT NULL DEFAULT '',
  `mname1` varchar(100) NOT NULL DEFAULT '',
  `mtel1` varchar(100) NOT NULL DEFAULT '',
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcardno` varchar(100) NOT NULL DEFAULT '',
  `mauth` varchar(100) NOT NULL DEFAULT '',
  `mddate` date NOT NULL DEFAULT '2000-01-01',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE,
  KEY `ind_note` (`mtno`) USING BTREE,
  KEY `ind_name` (`mtno`) USING BTREE,
  KEY `ind_tel` (`mtno`) USING BTREE,
  KEY `ind_mledger` (`mtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_68_booking_prd` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dbag` varchar(100) NOT NULL DEFAULT '',
  `dpcode` varchar(100) NOT NULL DEFAULT '',
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_69_delivery_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dbag` varchar(100) NOT NULL DEFAULT '',
  `dpcode` varchar(100) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_69_delivery_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mcardno` varchar(100) NOT NULL DEFAULT '',
  `mauth` varchar(100) NOT NULL DEFAULT '',
  `mcamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE,
  KEY `ind_mledger` (`mtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_89_packing_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_90_material_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_91_master_det` LIKE `srv_01_acc`.`acc_44_oppdcpayment_det`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_92_tailor_det` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_det`;
CREATE TABLE IF NOT EXISTS `srv_01_13616`.`13616_72_delivery_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE,
  KEY `ind_notefull` (`mtno`) USING BTREE,
  KEY `ind_delnofull` (`mtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_13616`.`13616_73_invoice_mst` LIKE `srv_01_13616`.`13616_72_delivery_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_13616`.`13616_74_quotation_mst` LIKE `srv_01_13616`.`13616_72_delivery_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_24h_posinvoicehold_det` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_02_supplier_feature` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldftrcreditorid` varchar(100) NOT NULL DEFAULT '',
  `fldftrlocation` varchar(100) NOT NULL DEFAULT '',
  `fldvatregno` varchar(100) NOT NULL DEFAULT '',
  `fldemirate` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldftrcreditorid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_40_paymentvoucher_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_41_receiptvoucher_mst` LIKE `srv_01_acc`.`acc_40_paymentvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_42_journalvoucher_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_43_accountsopening_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mexpl` varchar(100) NOT NULL DEFAULT '',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_44_oppdcpayment_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_45_oppdcreceipt_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_46_pdcpaiddeposit_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_47_pdcpaidhold_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_48_pdcpaidcancel_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_49_pdcpaidreturn_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_50_pdcrecddeposit_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_51_pdcrecdhold_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_52_pdcrecdcancel_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_53_pdcrecdreturn_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_55_paymentvoucher_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(20) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mcash` varchar(100) NOT NULL DEFAULT '',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `mino` varchar(20) NOT NULL DEFAULT '',
  `mamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mdisc` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatamount` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatitem` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `mramt` decimal(13,4) NOT NULL DEFAULT 0,
  `mnamt` decimal(13,4) NOT NULL DEFAULT 0,
  `mvatinclusive` varchar(100) NOT NULL DEFAULT '',
  `mtype` varchar(100) NOT NULL DEFAULT '',
  `mnote` varchar(100) NOT NULL DEFAULT '',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `muser` varchar(100) NOT NULL DEFAULT '',
  `mcode` varchar(100) NOT NULL DEFAULT '',
  `mlpono` varchar(20) NOT NULL DEFAULT '',
  `scode` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_56_receiptvoucher_mst` LIKE `srv_01_acc`.`acc_55_paymentvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_89_packing_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_90_material_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_91_master_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_92_tailor_mst` LIKE `srv_01_acc`.`acc_42_journalvoucher_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_28_quotationrequest_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_30_stocktransfer_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_31_stockupdate_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_32_stockopening_mst` LIKE `srv_01_acc`.`acc_46_pdcpaiddeposit_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_txt`.`txt_68_voucher_acc` (
  `dautono` int(11) unsigned NOT NULL DEFAULT 1,
  `dtno` varchar(20) NOT NULL DEFAULT '',
  `dsno` smallint(6) NOT NULL DEFAULT 0,
  `ddate` date NOT NULL DEFAULT '2000-01-01',
  `mpost` varchar(6) NOT NULL DEFAULT 'Post',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `dino` varchar(20) NOT NULL DEFAULT '',
  `dlcode` varchar(100) NOT NULL DEFAULT '',
  `decode` varchar(100) NOT NULL DEFAULT '',
  `dexpl` varchar(100) NOT NULL DEFAULT '',
  `dunit` varchar(100) NOT NULL DEFAULT '',
  `dqty` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyamt` decimal(13,4) NOT NULL DEFAULT 0,
  `ddiscount` smallint(6) NOT NULL DEFAULT 0,
  `dqtyvatpercent` decimal(13,4) NOT NULL DEFAULT 0,
  `dqtyvatamt` decimal(13,4) NOT NULL DEFAULT 0,
  `damt` decimal(13,4) NOT NULL DEFAULT 0,
  `deb` decimal(13,4) NOT NULL DEFAULT 0,
  `crd` decimal(13,4) NOT NULL DEFAULT 0,
  `dispsno` smallint(6) NOT NULL DEFAULT 0,
  `dpost` varchar(6) NOT NULL DEFAULT 'Post',
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,
  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),
  KEY `ind_dtno` (`dtno`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product_feature` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldftrproductid` varchar(100) NOT NULL DEFAULT '',
  `fldftrpacking` varchar(100) NOT NULL DEFAULT '',
  `fldftrinputvat` decimal(13,4) NOT NULL DEFAULT 0,
  `fldftroutputvat` decimal(13,4) NOT NULL DEFAULT 0,
  `fldftrsupplierid` varchar(100) NOT NULL DEFAULT '',
  `fldftrlocation` varchar(100) NOT NULL DEFAULT '',
  `fldftrstocklevel` decimal(13,4) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`),
  UNIQUE KEY `ind_UNIQUE` (`fldftrproductid`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product_barcode` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldbcodeproductid` varchar(100) NOT NULL DEFAULT '',
  `fldbarcode` varchar(100) NOT NULL DEFAULT '',
  `fldbcodeunit` varchar(100) NOT NULL DEFAULT '',
  `fldbcodedsno` smallint(6) NOT NULL DEFAULT 0,
  `fldbcodedefault` char(1) NOT NULL DEFAULT 'N',
  `fldbcodedispsno` smallint(6) NOT NULL DEFAULT 0,
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product_partno` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `fldpartnoproductid` varchar(100) NOT NULL DEFAULT '',
  `fldpartnoid` varchar(100) NOT NULL DEFAULT '',
  `fldpartnounder` varchar(100) NOT NULL DEFAULT '',
  `fldpartnosuperid` varchar(100) NOT NULL DEFAULT '',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`)
) ENGINE=InnoDB DEFAULT CHARSET=utf8;
-- The aging tables carry the tracking columns that Update Database I adds to the journal
-- (update_flag, updated_at), and so do their discount copies, which it fills from them by
-- position (INSERT ... SELECT *).
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_01_debtoraging` (`acode` VARCHAR(12) DEFAULT NULL, `atno` VARCHAR(15) DEFAULT NULL, `aino` VARCHAR(15) DEFAULT NULL, `adate` DATE DEFAULT NULL, `atsno` SMALLINT(6) DEFAULT NULL, `ajno` VARCHAR(15) DEFAULT NULL, `ajino` VARCHAR(15) DEFAULT NULL, `ajdate` DATE DEFAULT NULL, `ajsno` SMALLINT(6) DEFAULT NULL, `asno` SMALLINT(6) DEFAULT NULL, `aexpl` VARCHAR(150) DEFAULT NULL, `adeb` DECIMAL(13,2) DEFAULT NULL, `acrd` DECIMAL(13,2) DEFAULT NULL, `adisc` DECIMAL(13,2) DEFAULT NULL, `adorc` VARCHAR(4) DEFAULT NULL, `apost` VARCHAR(6) DEFAULT NULL, `update_flag` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_tno` (`atno`) USING BTREE, KEY `ind_jno` (`ajno`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_02_creditoraging` (`acode` VARCHAR(12) DEFAULT NULL, `atno` VARCHAR(15) DEFAULT NULL, `aino` VARCHAR(15) DEFAULT NULL, `adate` DATE DEFAULT NULL, `atsno` SMALLINT(6) DEFAULT NULL, `ajno` VARCHAR(15) DEFAULT NULL, `ajino` VARCHAR(15) DEFAULT NULL, `ajdate` DATE DEFAULT NULL, `ajsno` SMALLINT(6) DEFAULT NULL, `asno` SMALLINT(6) DEFAULT NULL, `aexpl` VARCHAR(150) DEFAULT NULL, `adeb` DECIMAL(13,2) DEFAULT NULL, `acrd` DECIMAL(13,2) DEFAULT NULL, `adisc` DECIMAL(13,2) DEFAULT NULL, `adorc` VARCHAR(4) DEFAULT NULL, `apost` VARCHAR(6) DEFAULT NULL, `update_flag` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_tno` (`atno`) USING BTREE, KEY `ind_jno` (`ajno`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_03_employeeaging` (`acode` VARCHAR(12) DEFAULT NULL, `atno` VARCHAR(15) DEFAULT NULL, `aino` VARCHAR(15) DEFAULT NULL, `adate` DATE DEFAULT NULL, `atsno` SMALLINT(6) DEFAULT NULL, `ajno` VARCHAR(15) DEFAULT NULL, `ajino` VARCHAR(15) DEFAULT NULL, `ajdate` DATE DEFAULT NULL, `ajsno` SMALLINT(6) DEFAULT NULL, `asno` SMALLINT(6) DEFAULT NULL, `aexpl` VARCHAR(150) DEFAULT NULL, `adeb` DECIMAL(13,2) DEFAULT NULL, `acrd` DECIMAL(13,2) DEFAULT NULL, `adisc` DECIMAL(13,2) DEFAULT NULL, `adorc` VARCHAR(4) DEFAULT NULL, `apost` VARCHAR(6) DEFAULT NULL, `update_flag` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` TIMESTAMP NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_tno` (`atno`) USING BTREE, KEY `ind_jno` (`ajno`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_01_debtoragingdiscount` LIKE `srv_01_mjl`.`mjl_01_debtoraging`;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_02_creditoragingdiscount` LIKE `srv_01_mjl`.`mjl_02_creditoraging`;
CREATE TABLE IF NOT EXISTS `srv_01_mjl`.`mjl_03_employeeagingdiscount` LIKE `srv_01_mjl`.`mjl_03_employeeaging`;

-- ---------------------------------------------------------------- tables the steps create and then upgrade
-- Update Database I creates these (CREATE TABLE IF NOT EXISTS) in their newer form and then runs
-- the upgrade steps of the older one on them; shipped here in the older form that those steps
-- change: the balance columns of mst_03_employees, fldpatientname of clc_38_patient, the primary
-- key of cnt_a9_airways, dautono, payable and ind_name of cnt_36_ticket_det, the ind_notefull
-- indexes of cnt_36_ticket_mst and tpt_71_transport_mst, mstime of tpt_71_transport_det.
CREATE SCHEMA IF NOT EXISTS `srv_01_clc` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_cnt` DEFAULT CHARACTER SET utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_03_employees` ( `mautono` int(11) unsigned NOT NULL DEFAULT '1', `fldemployeeid` varchar(12) NOT NULL, `fldemployeename` varchar(100) DEFAULT NULL, `fldemployeeremark` varchar(100) DEFAULT NULL, `fldemployeegroup` varchar(12) DEFAULT NULL, `fldemployeeadd1` varchar(100) DEFAULT NULL, `fldemployeeadd2` varchar(100) DEFAULT NULL, `fldemployeeadd3` varchar(100) DEFAULT NULL, `fldemployeetel` varchar(15) DEFAULT NULL, `fldemployeemobile` varchar(15) DEFAULT NULL, `fldemployeeemail` varchar(100) DEFAULT NULL, `fldemployeeledgertype` varchar(10) DEFAULT NULL, `mcounter` varchar(2) DEFAULT NULL, `muser` varchar(12) DEFAULT NULL, `msdate` date DEFAULT NULL, `mstime` time DEFAULT NULL, `mstatus` varchar(8) NOT NULL DEFAULT 'Active', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `fldemployeedtbal` decimal(13,4) NOT NULL DEFAULT 0, `fldemployeeclbal` decimal(13,4) NOT NULL DEFAULT 0, UNIQUE KEY `id_unique` (`fldemployeeid`) USING BTREE, UNIQUE KEY `mautono_UNIQUE` (`mautono`), KEY `ind_group` (`fldemployeegroup`) USING BTREE, KEY `ind_tel` (`fldemployeetel`) USING BTREE, KEY `ind_mob` (`fldemployeemobile`) USING BTREE, KEY `ind_ledgertype` (`fldemployeeledgertype`) USING BTREE, KEY `ind_counter` (`mcounter`) USING BTREE, KEY `ind_user` (`muser`) USING BTREE, KEY `ind_sdate` (`msdate`) USING BTREE, KEY `ind_stime` (`mstime`) USING BTREE, KEY `ind_remark` (`fldemployeeremark`) USING BTREE, FULLTEXT KEY `ind_name` (`fldemployeename`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_clc`.`clc_38_patient` (`mautono` int(10) unsigned NOT NULL DEFAULT 1, `fldpatientid` varchar(12) NOT NULL DEFAULT '3850-000001', `fldpatientregno` varchar(15) NOT NULL DEFAULT '', `fldpatientname` varchar(100) NOT NULL DEFAULT '', `fldpatientname2` varchar(50) NOT NULL DEFAULT '', `fldpatientname3` varchar(50) NOT NULL DEFAULT '', `fldpatientremark` varchar(100) NOT NULL DEFAULT '', `flddob` date NOT NULL DEFAULT '2000-01-01', `fldgender` varchar(11) NOT NULL DEFAULT 'Other', `fldnationality` varchar(12) NOT NULL DEFAULT '0050-000001', `fldeid` varchar(15) NOT NULL DEFAULT '', `fldcontact1` varchar(50) NOT NULL DEFAULT '', `fldcontact2` varchar(50) NOT NULL DEFAULT '', `fldcontact3` varchar(50) NOT NULL DEFAULT '', `flddiabetic` smallint(6) NOT NULL DEFAULT 0, `fldhighbp` smallint(6) NOT NULL DEFAULT 0, `fldheart` smallint(6) NOT NULL DEFAULT 0, `fldallergy` smallint(6) NOT NULL DEFAULT 0, `fldgastric` smallint(6) NOT NULL DEFAULT 0, `fldpregnant` smallint(6) NOT NULL DEFAULT 0, `fldmedication` smallint(6) NOT NULL DEFAULT 0, `fldother` smallint(6) NOT NULL DEFAULT 0, `fldotherdet` varchar(100) NOT NULL DEFAULT '', `mcounter` varchar(2) NOT NULL DEFAULT '50', `muser` varchar(12) NOT NULL DEFAULT '0350-000001', `msdate` date NOT NULL DEFAULT '2000-01-01', `mstime` time NOT NULL DEFAULT '00:00:00', `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`fldpatientid`), UNIQUE KEY `fldpatientregno_UNIQUE` (`fldpatientregno`), FULLTEXT KEY `fldpatientname1_FULLTEXT` (`fldpatientname`), FULLTEXT KEY `fldpatientname2_FULLTEXT` (`fldpatientname2`), FULLTEXT KEY `fldpatientname3_FULLTEXT` (`fldpatientname3`), FULLTEXT KEY `fldcontact1_FULLTEXT` (`fldcontact1`), FULLTEXT KEY `fldcontact2_FULLTEXT` (`fldcontact2`), FULLTEXT KEY `fldcontact3_FULLTEXT` (`fldcontact3`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_cnt`.`cnt_a9_airways` (`mautono` int(10) unsigned NOT NULL DEFAULT 1, `fldairwaysid` varchar(12) NOT NULL DEFAULT 'A950-000001', `fldairwaysname` varchar(100) NOT NULL DEFAULT '', `fldairwaysremark` varchar(100) NOT NULL DEFAULT '', `mcounter` varchar(2) NOT NULL DEFAULT '50', `muser` varchar(12) NOT NULL DEFAULT '0350-000001', `msdate` date NOT NULL DEFAULT '2000-01-01', `mstime` time NOT NULL DEFAULT '00:00:00', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`mautono`), UNIQUE KEY `fldmasterid_UNIQUE` (`fldairwaysid`), UNIQUE KEY `mautono_UNIQUE` (`mautono`), KEY `ind_counter` (`mcounter`) USING BTREE, KEY `ind_user` (`muser`) USING BTREE, KEY `ind_sdate` (`msdate`) USING BTREE, KEY `ind_stime` (`mstime`) USING BTREE, FULLTEXT KEY `ind_name` (`fldairwaysname`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_cnt`.`cnt_36_ticket_det` (`dtno` varchar(15) NOT NULL DEFAULT '3650-00000001', `dsno` smallint(6) NOT NULL DEFAULT '1', `dino` varchar(15) NOT NULL DEFAULT '', `ddate` date NOT NULL DEFAULT '2000-01-01', `dtktno` varchar(20) NOT NULL DEFAULT '', `dname` varchar(100) NOT NULL DEFAULT '', `droute` varchar(100) NOT NULL DEFAULT '', `dnote` varchar(100) NOT NULL DEFAULT '', `dtktdate` date NOT NULL DEFAULT '2000-01-01', `drptdate` date NOT NULL DEFAULT '2000-01-01', `dpamt` decimal(13,2) NOT NULL DEFAULT 0, `dtax1` decimal(13,2) NOT NULL DEFAULT '0.00', `dtax2` decimal(13,2) NOT NULL DEFAULT '0.00', `dtamt` decimal(13,2) NOT NULL DEFAULT 0, `dacode` varchar(12) NOT NULL DEFAULT '', `dscode` varchar(12) NOT NULL DEFAULT '', `dvcode` varchar(12) NOT NULL DEFAULT '', `dispsno` smallint(6) NOT NULL DEFAULT '1', `dpost` varchar(6) NOT NULL DEFAULT 'Post', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `dautono` int(11) unsigned NOT NULL DEFAULT 1, `payable` decimal(13,2) NOT NULL DEFAULT 0, PRIMARY KEY (`dtno`,`dsno`,`ddate`), KEY `ind_dtno` (`dtno`) USING BTREE, KEY `ind_tktno` (`dtktno`) USING BTREE, KEY `ind_route` (`droute`) USING BTREE, KEY `ind_tktdate` (`dtktdate`) USING BTREE, KEY `ind_rptdate` (`drptdate`) USING BTREE, KEY `ind_acode` (`dacode`) USING BTREE, KEY `ind_scode` (`dscode`) USING BTREE, KEY `ind_vcode` (`dvcode`) USING BTREE, KEY `ind_name` (`dname`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */;
CREATE TABLE IF NOT EXISTS `srv_01_cnt`.`cnt_36_ticket_mst` (`mtno` varchar(15) NOT NULL DEFAULT '3650-00000001', `mino` varchar(15) NOT NULL DEFAULT '', `mdate` date NOT NULL DEFAULT '2000-01-01', `mcash` varchar(6) NOT NULL DEFAULT 'Cash', `mpost` varchar(6) NOT NULL DEFAULT 'Post', `mcode` varchar(12) NOT NULL DEFAULT '', `mtype` varchar(6) NOT NULL DEFAULT 'Issue', `mnote` varchar(100) NOT NULL DEFAULT '', `mamt` decimal(13,2) NOT NULL DEFAULT 0, `mnamt` decimal(13,2) NOT NULL DEFAULT 0, `mdisc` decimal(13,2) NOT NULL DEFAULT 0, `mtime` time NOT NULL DEFAULT '00:00:00', `wdate` date NOT NULL DEFAULT '2000-01-01', `mupdateflag` varchar(20) NOT NULL DEFAULT '', `mcounter` char(2) NOT NULL DEFAULT '50', `muser` varchar(12) NOT NULL DEFAULT '0350-000001', `mledger` char(2) NOT NULL DEFAULT '', `mprintflag` smallint(2) DEFAULT '0', `mvatpercent` decimal(13,2) NOT NULL DEFAULT 0, `mvatamount` decimal(13,2) NOT NULL DEFAULT 0, `mautono` int(11) unsigned NOT NULL DEFAULT '1', `mccode` varchar(12) NOT NULL DEFAULT '', `mbcode` varchar(12) NOT NULL DEFAULT '', `mpostflag` varchar(15) NOT NULL DEFAULT 'CURRENT', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`), UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`), UNIQUE KEY `mautono_UNIQUE` (`mino`,`mdate`), KEY `ind_cash` (`mcash`) USING BTREE, KEY `ind_time` (`mtime`) USING BTREE, KEY `ind_wdate` (`wdate`) USING BTREE, KEY `ind_counter` (`mcounter`) USING BTREE, KEY `ind_user` (`muser`) USING BTREE, KEY `ind_mino` (`mino`), KEY `ind_date` (`mdate`), KEY `ind_mcode` (`mcode`) USING BTREE, KEY `ind_mledger` (`mledger`) USING BTREE, KEY `ind_mpost` (`mpost`) USING BTREE, KEY `ind_note` (`mnote`) USING BTREE, KEY `ind_mccode` (`mccode`), KEY `ind_mbcode` (`mbcode`) USING BTREE, KEY `ind_type` (`mtype`), KEY `ind_notefull` (`mnote`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */;
CREATE TABLE IF NOT EXISTS `srv_01_tpt`.`tpt_71_transport_det` (`dautono` int(11) unsigned NOT NULL DEFAULT 1,`dtno` varchar(15) NOT NULL DEFAULT '7150-000001',`dsno` smallint(6) NOT NULL DEFAULT '1',`ddate` date NOT NULL DEFAULT '2000-01-01',`dino` varchar(15) NOT NULL DEFAULT '',`dtype` char(3) NOT NULL DEFAULT 'ACC',`dlcode` varchar(12) NOT NULL DEFAULT '',`decode` varchar(22) NOT NULL DEFAULT '',`dexpl` varchar(100) NOT NULL DEFAULT '',`dtqty` decimal(10,2) NOT NULL DEFAULT 0,`dtamt` decimal(13,2) NOT NULL DEFAULT 0,`dtvatpercent` decimal(10,2) NOT NULL DEFAULT 0,`dtvatamount` decimal(10,2) NOT NULL DEFAULT 0,`dispsno` smallint(6) NOT NULL DEFAULT '1',`dpost` varchar(6) NOT NULL DEFAULT 'Post',`dledger` char(2) NOT NULL DEFAULT '',`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `mstime` time NOT NULL DEFAULT '00:00:00',PRIMARY KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`), KEY `ind_dtno` (`dtno`) USING BTREE,KEY `ind_pcode` (`decode`) USING BTREE,KEY `ind_date` (`ddate`) USING BTREE,KEY `ind_dlcode` (`dlcode`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(ddate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */;
CREATE TABLE IF NOT EXISTS `srv_01_tpt`.`tpt_71_transport_mst` (`mautono` int(11) unsigned NOT NULL DEFAULT 1,`mtno` varchar(15) NOT NULL DEFAULT '7150-000001',`mino` varchar(15) NOT NULL DEFAULT '',`mdate` date NOT NULL DEFAULT '2000-01-01',`mnote` varchar(100) NOT NULL DEFAULT '',`ddate` date NOT NULL DEFAULT '2000-01-01',`vehicle` varchar(25) NOT NULL DEFAULT '',`dcode` varchar(12) NOT NULL DEFAULT '',`commision` decimal(13,2) NOT NULL DEFAULT '0.00',`unit` varchar(3) NOT NULL DEFAULT '',`qty` decimal(13,2) NOT NULL DEFAULT '0.00',`rcode` varchar(12) NOT NULL DEFAULT '',`ccode` varchar(12) NOT NULL DEFAULT '',`vcode` varchar(12) NOT NULL DEFAULT '',`crate` decimal(13,2) NOT NULL DEFAULT '0.00',`vrate` decimal(13,2) NOT NULL DEFAULT '0.00',`camt` decimal(13,2) NOT NULL DEFAULT '0.00',`vamt` decimal(13,2) NOT NULL DEFAULT '0.00',`cvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00',`vvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00',`cvatamount` decimal(10,2) NOT NULL DEFAULT '0.00',`vvatamount` decimal(10,2) NOT NULL DEFAULT '0.00',`mexpamt` decimal(13,2) NOT NULL DEFAULT '0.00',`mexpvatamt` decimal(13,2) NOT NULL DEFAULT '0.00',`mtime` time NOT NULL DEFAULT '00:00:00',`wdate` date NOT NULL DEFAULT '2000-01-01',`mupdateflag` varchar(20) NOT NULL DEFAULT '',`mcounter` char(2) NOT NULL DEFAULT '50',`muser` varchar(12) NOT NULL DEFAULT '0350-000001',`mprintflag` smallint(2) DEFAULT '0',`mpost` varchar(6) NOT NULL DEFAULT 'Post',`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE,UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`), KEY `ind_mino` (`mino`) USING BTREE,KEY `ind_date` (`mdate`) USING BTREE,KEY `ind_rcode` (`rcode`) USING BTREE,KEY `ind_ccode` (`ccode`) USING BTREE,KEY `ind_vcode` (`vcode`) USING BTREE,KEY `ind_dcode` (`dcode`) USING BTREE,KEY `ind_mpost` (`mpost`) USING BTREE,KEY `ind_vehicle` (`vehicle`) USING BTREE, KEY `ind_notefull` (`mnote`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8 /*!50100 PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')) ENGINE = InnoDB, PARTITION pcurrent VALUES LESS THAN MAXVALUE ENGINE = InnoDB) */;

-- ---------------------------------------------------------------- balance tables (TableBalance 01-05)
-- The balances that Verify Balance sums (fldclbal), that Client Initialize zeroes and that the
-- ledger triggers update by fldid (flddtbal, fldclbal).
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_01_customer_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT 1, `fldid` varchar(100) NOT NULL DEFAULT '', `flddtbal` decimal(13,4) DEFAULT 0, `fldclbal` decimal(13,4) DEFAULT 0, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_02_supplier_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT 1, `fldid` varchar(100) NOT NULL DEFAULT '', `flddtbal` decimal(13,4) DEFAULT 0, `fldclbal` decimal(13,4) DEFAULT 0, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_03_employees_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT 1, `fldid` varchar(100) NOT NULL DEFAULT '', `flddtbal` decimal(13,4) DEFAULT 0, `fldclbal` decimal(13,4) DEFAULT 0, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_04_accounts_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT 1, `fldid` varchar(100) NOT NULL DEFAULT '', `flddtbal` decimal(13,4) DEFAULT 0, `fldclbal` decimal(13,4) DEFAULT 0, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_05_product_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT 1, `fldid` varchar(100) NOT NULL DEFAULT '', `flddtbal` decimal(13,4) DEFAULT 0, `fldclbal` decimal(13,4) DEFAULT 0, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- ---------------------------------------------------------------- tables Update Database II reads before it creates them
-- The opening aging detail that the 02_20220201 acc step counts, then drops and rebuilds while it is empty.
CREATE TABLE IF NOT EXISTS srv_01_acc.`acc_94_agingopening_det` (  `dtno` varchar(15) NOT NULL DEFAULT '9450-00000001',  `ddate` date NOT NULL DEFAULT '2000-01-01',  `dsno` smallint(6) NOT NULL DEFAULT '0',  `dispsno` smallint(6) NOT NULL DEFAULT '0',  `dpost` varchar(6) NOT NULL DEFAULT '',  `acode` varchar(12) NOT NULL DEFAULT '',  `ajno` varchar(15) NOT NULL DEFAULT '',  `ajino` varchar(15) NOT NULL DEFAULT '',  `ajdate` date NOT NULL DEFAULT '2000-01-01',  `ajsno` smallint(6) NOT NULL DEFAULT '0',  `aexpl` varchar(150) NOT NULL DEFAULT '',  `adeb` decimal(13,2) NOT NULL DEFAULT '0.00',  `acrd` decimal(13,2) NOT NULL DEFAULT '0.00',  `adorc` varchar(4) NOT NULL DEFAULT '',  `dautono` int(10) unsigned NOT NULL DEFAULT 1,  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,  UNIQUE KEY `ajno_UNIQUE` (`ajno`, `ajsno`, `ddate`) USING BTREE,  UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`ddate`) USING BTREE,  UNIQUE KEY `dautono_UNIQUE` (`dautono`,`ddate`),  KEY `ind_acode` (`acode`) USING BTREE,  KEY `ind_ajno` (`ajno`) USING BTREE,  KEY `ind_ajino` (`ajino`) USING BTREE,  KEY `ind_ajdate` (`ajdate`) USING BTREE,  KEY `ind_adorc` (`adorc`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
-- The sales invoice notes that the 02_20220201 trd step copies (LIKE) into trd_20h_salesinvoice_not,
-- in the form of the step's own notes table (trd_t1_salesinvoice_not).
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_20_salesinvoice_not` (`nTno` char(15) NOT NULL, `note1` varchar(100) DEFAULT NULL, `note2` varchar(100) DEFAULT NULL, `note3` varchar(100) DEFAULT NULL, `nPrint` char(1) DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `dautono` int(11) unsigned NOT NULL DEFAULT '1', UNIQUE KEY `dautono_UNIQUE` (`dautono`), UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- The employees' feature rows (user and sales rights) that the 02_20220201 mst step creates and
-- that the code lookup and the user setup read with the employees.
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_03_employees_feature` ( `dautono` int(11) unsigned NOT NULL DEFAULT '0', `fldftremployeeid` varchar(12) NOT NULL, `fldftrsales` varchar(7) NOT NULL DEFAULT 'DISABLE', `fldftruser` varchar(7) NOT NULL DEFAULT 'DISABLE', `fldftrconfig` varchar(7) NOT NULL DEFAULT 'DISABLE', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `id_unique` (`fldftremployeeid`) USING BTREE, UNIQUE KEY `dautono_UNIQUE` (`dautono`), KEY `ind_sales` (`fldftrsales`) USING BTREE, KEY `ind_user` (`fldftruser`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- ---------------------------------------------------------------- tables the workbench and Client Status read
-- The branches (TableMaster 19) that the workbench's branch control accounts read, as Update
-- Database II makes the table, with its main branch (0101: company 01's branch 01).
CREATE TABLE IF NOT EXISTS `srv_01_mst`.`mst_19_branch` ( `mautono` int(11) unsigned NOT NULL DEFAULT '0', `fldbranchid` varchar(12) NOT NULL, `fldbranchname` varchar(100) DEFAULT NULL, `fldbranchvalue` varchar(100) DEFAULT NULL, `mcounter` varchar(2) DEFAULT NULL, `muser` varchar(12) DEFAULT NULL, `msdate` date DEFAULT NULL, `mstime` time DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `fldbranchid_UNIQUE` (`fldbranchid`) USING BTREE, UNIQUE KEY `fldbranchvalue_UNIQUE` (`fldbranchvalue`) USING BTREE, UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_01_mst`.`mst_19_branch` (`mautono`, `fldbranchid`, `fldbranchname`, `fldbranchvalue`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES (1, '1950-000001', 'MAIN BRANCH', '0101', '50', '0350-000001', '2023-09-01', '10:10:10') ON DUPLICATE KEY UPDATE mautono = mautono;
-- The store balances (TableBalance 08) that the workbench's masters scripts empty, as Update
-- Database I makes them.
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_08_stores_balance` (`mautono` int(11) unsigned NOT NULL DEFAULT '1', `fldstorid` varchar(12) NOT NULL, `fldprodid` varchar(12) NOT NULL, `popening` decimal(13,2) NOT NULL DEFAULT '0.00', `pcurrent` decimal(13,2) NOT NULL DEFAULT '0.00', `fldclbal` decimal(13,2) NOT NULL DEFAULT '0.00', `flddtbal` decimal(13,2) NOT NULL DEFAULT '0.00', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`fldprodid`, `fldstorid`), UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8;
-- The transaction masters (TableMaster 95, 97, J1, J2, J4, T1, T4) whose rows since a date
-- Client Status counts for the service editions (AM, SV), with the mstatus after which Update
-- Database I adds the job card's status columns.
CREATE TABLE IF NOT EXISTS `srv_01_svc`.`svc_97_jobcard_mst` (
  `mautono` int(11) unsigned NOT NULL DEFAULT 1,
  `mtno` varchar(15) NOT NULL DEFAULT '',
  `mdate` date NOT NULL DEFAULT '2000-01-01',
  `mcounter` char(2) NOT NULL DEFAULT '50',
  `mstatus` varchar(8) NOT NULL DEFAULT 'Active',
  `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP,
  `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP,
  UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE,
  UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`),
  KEY `ind_date` (`mdate`) USING BTREE
) ENGINE=InnoDB DEFAULT CHARSET=utf8
PARTITION BY RANGE (to_days(mdate)) (PARTITION popening VALUES LESS THAN (to_days('2020-01-01')), PARTITION pcurrent VALUES LESS THAN MAXVALUE);
CREATE TABLE IF NOT EXISTS `srv_01_svc`.`svc_j1_jobcard_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_svc`.`svc_j2_jobexpense_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_svc`.`svc_j4_jobcard_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_acc`.`acc_95_quotation_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_t1_salesinvoice_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;
CREATE TABLE IF NOT EXISTS `srv_01_trd`.`trd_t4_salesreturn_mst` LIKE `srv_01_svc`.`svc_97_jobcard_mst`;

-- ---------------------------------------------------------------- tables Refresh reads
-- The work units (TableMaster 00) whose links (ftno, ttno, dtno, jtno, ctno: another unit's mtno,
-- NULL for none) Refresh checks, once, in the product database that the table's name gives (the
-- builders take each table of an edition's databases by its name alone); dated as the transaction
-- masters are (Update Database II numbers every table with an mtno by branch and date).
CREATE TABLE IF NOT EXISTS `srv_01_prd`.`prd_00_workunit` (`mtno` varchar(15) NOT NULL, `mdate` date NOT NULL DEFAULT '2000-01-01', `ftno` varchar(15) DEFAULT NULL, `ttno` varchar(15) DEFAULT NULL, `dtno` varchar(15) DEFAULT NULL, `jtno` varchar(15) DEFAULT NULL, `ctno` varchar(15) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, PRIMARY KEY (`mtno`)) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- ---------------------------------------------------------------- web set
-- The remote set (prefix web, databaseHost) is kept on this server in the form of the srv set:
-- each srv table that has no web copy yet is made LIKE it, with its rows (the settings seeds of
-- talderex.sql). Both scripts must have run before.
DELIMITER $$
CREATE OR REPLACE PROCEDURE `srv_tmp`.`web_set`()
BEGIN
  CREATE OR REPLACE TEMPORARY TABLE web_missing AS SELECT s.table_schema AS src, s.table_name AS tbl
    FROM information_schema.tables s WHERE s.table_schema LIKE 'srv\_%' AND s.table_type = 'BASE TABLE'
      AND NOT EXISTS (SELECT 1 FROM information_schema.tables w
        WHERE w.table_schema = CONCAT('web', SUBSTRING(s.table_schema, 4)) AND w.table_name = s.table_name);
  FOR m IN (SELECT schema_name FROM information_schema.schemata WHERE schema_name LIKE 'srv\_%') DO
    EXECUTE IMMEDIATE CONCAT('CREATE SCHEMA IF NOT EXISTS `web', SUBSTRING(m.schema_name, 4), '` DEFAULT CHARACTER SET utf8');
  END FOR;
  FOR m IN (SELECT CONCAT('`web', SUBSTRING(src, 4), '`') AS web, src, tbl FROM web_missing) DO
    EXECUTE IMMEDIATE CONCAT('CREATE TABLE ', m.web, '.`', m.tbl, '` LIKE `', m.src, '`.`', m.tbl, '`');
    EXECUTE IMMEDIATE CONCAT('INSERT INTO ', m.web, '.`', m.tbl, '` SELECT * FROM `', m.src, '`.`', m.tbl, '`');
  END FOR;
  DROP TEMPORARY TABLE web_missing;
END$$
DELIMITER ;
CALL `srv_tmp`.`web_set`();
DROP PROCEDURE `srv_tmp`.`web_set`;

-- ---------------------------------------------------------------- autono triggers
-- The program inserts rows without mautono (or dautono) and leaves the number to a trigger: the
-- one that the database update tool's Trigger Autono script writes (the next number, 1 in an
-- empty table), here on every table of the company's schemas in both sets that has such a column
-- (the first of the two in a table that has both), as that script gives it.
DELIMITER $$
CREATE OR REPLACE PROCEDURE `srv_tmp`.`autono_triggers`()
BEGIN
  CREATE OR REPLACE TEMPORARY TABLE autono_tables AS SELECT c.table_schema AS db, c.table_name AS tbl,
      SUBSTRING_INDEX(GROUP_CONCAT(c.column_name ORDER BY c.ordinal_position), ',', 1) AS col
    FROM information_schema.columns c JOIN information_schema.tables t USING (table_schema, table_name)
    WHERE (c.table_schema LIKE 'srv\_01\_%' OR c.table_schema LIKE 'web\_01\_%') AND t.table_type = 'BASE TABLE'
      AND c.column_name IN ('mautono', 'dautono')
    GROUP BY c.table_schema, c.table_name;
  FOR m IN (SELECT db, tbl, col FROM autono_tables) DO
    EXECUTE IMMEDIATE CONCAT('CREATE OR REPLACE DEFINER = CURRENT_USER TRIGGER `', m.db, '`.`', m.tbl, '_bi_autono` BEFORE INSERT ON `', m.db, '`.`', m.tbl, '` FOR EACH ROW ',
      'BEGIN DECLARE newautono INT; SELECT COALESCE(MAX(', m.col, '), 0) + 1 INTO newautono FROM `', m.tbl, '`; SET NEW.', m.col, ' = newautono; END');
  END FOR;
  DROP TEMPORARY TABLE autono_tables;
END$$
DELIMITER ;
CALL `srv_tmp`.`autono_triggers`();
DROP PROCEDURE `srv_tmp`.`autono_triggers`;
