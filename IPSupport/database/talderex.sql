-- Database of IPSupport: the MariaDB user and the schemas and settings tables that the start, the
-- main window and the support tools read, with the plainest rows they need. Run as MariaDB root on
-- an empty server (mysql -uroot < talderex.sql); every statement may run again.
--
-- Schema names follow renriZaVariables.talderexDatabaseName with the prefixes of the shipped
-- initialize settings: srv (talderexDbsHost, this machine's database) and web (databaseHost, the
-- remote set, kept on the same server here), company 01:
--   <p>_talderex_6500, <p>_01_<module>, <p>_tmp, <p>_<local|remote|lsync|rsync|lsyncdel|rsyncdel>_tables.
-- Table names are those of the settings registries (infoplusT2 / generalT2): TableSettings,
-- TableCompany, TableTerminal, TableFinancialYear, TableUser, TableDefaults, TablePartition,
-- TableAutoNumber, TableLogDefault, TableLogTables, and the sync tables of def.
-- The module tables that Update Database I alters are in talderex_base.sql.

-- The user of the shipped host settings (talderexDbsUser / talderexDbsPassword), with every
-- privilege: the tools run SET GLOBAL, CREATE SCHEMA, triggers and procedures.
CREATE USER IF NOT EXISTS 'talderex'@'localhost' IDENTIFIED BY 'talderex';
CREATE USER IF NOT EXISTS 'talderex'@'127.0.0.1' IDENTIFIED BY 'talderex';
GRANT ALL PRIVILEGES ON *.* TO 'talderex'@'localhost' WITH GRANT OPTION;
GRANT ALL PRIVILEGES ON *.* TO 'talderex'@'127.0.0.1' WITH GRANT OPTION;


-- ---------------------------------------------------------------- srv set

CREATE SCHEMA IF NOT EXISTS `srv_talderex_6500` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_def` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_acc` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_mst` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_prd` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_trd` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_txt` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_tpt` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_log` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_mjl` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_cst` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_svc` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_ctv` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_rst` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_clc` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_doc` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_del` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_opt` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_srl` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_cnt` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_pjl` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_web` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_01_13616` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_tmp` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_local_tables` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_remote_tables` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_lsync_tables` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_rsync_tables` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_lsyncdel_tables` DEFAULT CHARACTER SET utf8;
CREATE SCHEMA IF NOT EXISTS `srv_rsyncdel_tables` DEFAULT CHARACTER SET utf8;

-- TableSettings (0000 Internal). No row ships: its rows come with a client's activation
-- (Data Operations' initialize company), and internalCheck reads them.
CREATE TABLE IF NOT EXISTS `srv_talderex_6500`.`talderex_6500_defaults` (`defgroup` varchar(255) DEFAULT NULL, `defid` varchar(255) DEFAULT NULL, `deftype` varchar(255) DEFAULT NULL, `defdescription` varchar(255) DEFAULT NULL, `defvalue` varchar(255) DEFAULT NULL, `sysvalue` varchar(255) DEFAULT NULL, `ipversion` varchar(255) DEFAULT NULL, `defautono` int(11) NOT NULL AUTO_INCREMENT, `defcount` int(11) DEFAULT NULL, `altcount` int(11) DEFAULT 0, PRIMARY KEY (`defautono`), KEY `ind_group` (`defgroup`) USING BTREE, KEY `ind_id` (`defid`) USING BTREE, KEY `ind_type` (`deftype`) USING BTREE, KEY `ind_description` (`defdescription`) USING BTREE, KEY `ind_value` (`defvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- TableCompany (0010 Company): edition, company id, product id, company name.
CREATE TABLE IF NOT EXISTS `srv_talderex_6500`.`talderex_6500_company` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_talderex_6500`.`talderex_6500_company` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('SC', 'Options', '01', '', 'Stand-in Company') ON DUPLICATE KEY UPDATE mautono = mautono;

-- TableTerminal (0010 Company): terminal (CounterNo 50), edition, product id, company id, company
-- name, as Terminal Defaults (9605) writes them (the edition is what choosing the company reads).
CREATE TABLE IF NOT EXISTS `srv_talderex_6500`.`talderex_6500_terminal` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_talderex_6500`.`talderex_6500_terminal` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('50', 'SC', '', '01', 'Stand-in Company') ON DUPLICATE KEY UPDATE mautono = mautono;

-- TableFinancialYear (0011): the current year of company 01, OPEN (the tools mark it SYNC while they run).
CREATE TABLE IF NOT EXISTS `srv_talderex_6500`.`talderex_0011_financialyear` (`fldgroup` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_talderex_6500`.`talderex_0011_financialyear` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0011', '01', 'talderex_curr', 'OPEN', 'Current Year') ON DUPLICATE KEY UPDATE mautono = mautono;

-- TableUser (0043 UserManage): user records encrypted with the CKValue key; the user setup tool writes them.
-- The users of the shipped user list (userlistT1), as Update Database I writes them: each field
-- encrypted with talderexCrypt and the shipped CKValue, numbered after the one terminal row, and
-- the User row's fldid set to the value that step gives it.
CREATE TABLE IF NOT EXISTS `srv_talderex_6500`.`talderex_0043_defaults` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL DEFAULT 0, UNIQUE KEY `ind_UNIQUE` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_talderex_6500`.`talderex_0043_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `mautono`) VALUES
('WV2Bfd9p7wsCkD/hmFGpO5OTa/EArAYtEB7+kC2hE04=', 'WV2Bfd9p7wsCkD/hmFGpO5OTa/EArAYtEB7+kC2hE04=', 'iqZcx7D02AO9mIIjIm3lCg==', 'pqnsDe47arIToxEOE3+XpA==', 'XacZ0nZnAsejnRQCLDrN9cc6YiqBSeRMnHpcpbANk7tELr0fV1MKRA==', 2),
('uj/6dQ6yY0gEN7BRJ9Hur0oOLzrpA5BQ', 'uj/6dQ6yY0gEN7BRJ9Hur0oOLzrpA5BQ', 'YBWmFlYD5bLxc0vr+Sm7cA==', 'tJvZay/7Dxg//meM1V4kBg==', 'XacZ0nZnAscc+i97j1jdwOVaZz5+vd7H1SX6YuYfR1c=', 3),
('XacZ0nZnAscr+HYuc+FuCA==', 'XacZ0nZnAscr+HYuc+FuCA==', 'OFpjwve2xWMteZgR2lv4TQ==', 'W7V2DH10BgTGVJSyAlAQew==', 'XacZ0nZnAscEUeHfIEkG+wgUBeQgu3Th', 4)
ON DUPLICATE KEY UPDATE mautono = mautono;

-- TableDefaults (0012-0016, 0034, 0040, 0041, 3600, 6800, 7000, 7100, J600): the main window's defaultTbl.
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0000_defaults` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, `update_flag` timestamp NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldgroup`,`fldid`,`flddescription`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- The rows that Update Database I seeds for company 01 (group 0012, the company details, under
-- branchNo, which is empty, as the main window reads them and the settings editor writes them).
INSERT INTO `srv_01_def`.`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES
  ('0012', 'Text', '', 'Company Name', 'Stand-in Company'),
  ('0012', 'Text', '', 'Address 1', ''),
  ('0012', 'Text', '', 'Address 2', ''),
  ('0012', 'Text', '', 'Address 3', ''),
  ('0012', 'Text', '', 'Telephone1', ''),
  ('0012', 'Text', '', 'Telephone2', ''),
  ('0012', 'Text', '', 'Email', ''),
  ('0012', 'Options', '', 'Emirate', ''),
  ('0013', 'Period', '01', 'Default Period', '01/01/2019 to 31/12/2020'),
  ('0013', 'Period', '01', 'Financial Year', '01/01/2019 to 31/12/2020'),
  ('0013', 'Date', '01', 'Closing Date', '31/12/2018'),
  ('0014', '04', '01', 'Inventory', '0450-000023'),
  ('0014', '04', '01', 'Retained Earnings', '0450-000059'),
  ('05', 'Boolean', '01', 'PurchaseUpdateUnits', 'DISABLE'),
  ('0015', 'Text', '01', 'TRN', ''),
  ('0015', 'Boolean', '01', 'Period Check', 'ENABLE'),
  ('0015', 'Text', '01', 'Input VAT %', '5'),
  ('0015', 'Text', '01', 'Output VAT %', '5'),
  ('0015', 'Boolean', '01', 'VAT', 'ENABLE'),
  ('0015', 'Text', '01', 'Item Input VAT %', '5'),
  ('0015', 'Text', '01', 'Item Output VAT %', '5'),
  ('0015', 'Boolean', '01', 'Inventory Item VAT', 'ENABLE'),
  ('0015', 'Options', '01', 'Inventory System', 'Periodic'),
  ('0016', '04', '01', 'Inventory Over and Short', '0450-000001'),
  ('0016', '04', '01', 'Cost of Goods Sold', '0450-000002'),
  ('0034', 'Boolean', '01', 'Accounts Bulk Post SP', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Include Opening Entries for Aging', 'ENABLE'),
  ('0034', 'Boolean', '01', 'Inventory Bulk Post SP', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Inventory Store Post SP', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Online Post Accounts', 'ENABLE'),
  ('0034', 'Boolean', '01', 'Online Post Inventory', 'ENABLE'),
  ('0034', 'Boolean', '01', 'Pending Inventory Post', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Pending Journal', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Post Cash Invoice', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Post Value Date', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Trial Balance Post SP', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Trigger Post Accounts', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Trigger Post Inventory', 'DISABLE'),
  ('0034', 'Boolean', '01', 'Last Transaction Edit', 'DISABLE'),
  ('0040', 'Boolean', '01', '20', 'ENABLE'),
  ('0040', 'Boolean', '01', '21', 'ENABLE'),
  ('0040', 'Boolean', '01', '22', 'ENABLE'),
  ('0040', 'Boolean', '01', '23', 'ENABLE'),
  ('0040', 'Boolean', '01', '24', 'ENABLE'),
  ('0040', 'Boolean', '01', '40', 'ENABLE'),
  ('0040', 'Boolean', '01', '41', 'ENABLE'),
  ('0040', 'Boolean', '01', '42', 'ENABLE'),
  ('0040', 'Boolean', '01', '43', 'ENABLE'),
  ('0040', 'Boolean', '01', '44', 'ENABLE'),
  ('0040', 'Boolean', '01', '45', 'ENABLE'),
  ('0040', 'Boolean', '01', '46', 'ENABLE'),
  ('0040', 'Boolean', '01', '47', 'ENABLE'),
  ('0040', 'Boolean', '01', '48', 'ENABLE'),
  ('0040', 'Boolean', '01', '49', 'ENABLE'),
  ('0040', 'Boolean', '01', '50', 'ENABLE'),
  ('0040', 'Boolean', '01', '52', 'ENABLE'),
  ('0040', 'Boolean', '01', '53', 'ENABLE'),
  ('0040', 'Boolean', '01', '55', 'ENABLE'),
  ('0040', 'Boolean', '01', '56', 'ENABLE'),
  ('0040', 'Boolean', '01', '57', 'ENABLE'),
  ('0040', 'Boolean', '01', '58', 'ENABLE'),
  ('0040', 'Boolean', '01', '59', 'ENABLE'),
  ('0040', 'Boolean', '01', '63', 'ENABLE'),
  ('0040', 'Boolean', '01', '64', 'ENABLE'),
  ('0040', 'Boolean', '01', '73', 'ENABLE'),
  ('0040', 'Boolean', '01', '75', 'ENABLE'),
  ('0040', 'Boolean', '01', '76', 'ENABLE'),
  ('0040', 'Boolean', '01', '77', 'ENABLE'),
  ('0040', 'Boolean', '01', '78', 'ENABLE'),
  ('0040', 'Boolean', '01', '88', 'ENABLE'),
  ('0040', 'Boolean', '01', 'B8', 'ENABLE'),
  ('0040', 'Boolean', '01', 'C8', 'ENABLE'),
  ('0040', 'Boolean', '01', 'J7', 'ENABLE'),
  ('0040', 'Boolean', '01', '70', 'ENABLE'),
  ('0040', 'Boolean', '01', '97', 'ENABLE'),
  ('0040', 'Boolean', '01', 'J1', 'ENABLE'),
  ('0040', 'Boolean', '01', 'J2', 'ENABLE'),
  ('0040', 'Boolean', '01', 'J4', 'ENABLE'),
  ('0040', 'Boolean', '01', '36', 'ENABLE'),
  ('0040', 'Boolean', '01', '71', 'ENABLE'),
  ('0040', 'Boolean', '01', '68', 'ENABLE'),
  ('0040', 'Boolean', '01', '69', 'ENABLE'),
  ('0040', 'Boolean', '01', '91', 'ENABLE'),
  ('0040', 'Boolean', '01', '92', 'ENABLE'),
  ('0041', 'Boolean', '01', '20', 'ENABLE'),
  ('0041', 'Boolean', '01', '21', 'ENABLE'),
  ('0041', 'Boolean', '01', '22', 'ENABLE'),
  ('0041', 'Boolean', '01', '23', 'ENABLE'),
  ('0041', 'Boolean', '01', '24', 'ENABLE'),
  ('0041', 'Boolean', '01', '30', 'ENABLE'),
  ('0041', 'Boolean', '01', '31', 'ENABLE'),
  ('0041', 'Boolean', '01', '32', 'ENABLE'),
  ('0041', 'Boolean', '01', '75', 'ENABLE'),
  ('0041', 'Boolean', '01', '76', 'ENABLE'),
  ('0041', 'Boolean', '01', '77', 'ENABLE'),
  ('0041', 'Boolean', '01', '78', 'ENABLE'),
  ('0041', 'Boolean', '01', 'B8', 'ENABLE'),
  ('0041', 'Boolean', '01', 'J2', 'ENABLE'),
  ('0041', 'Boolean', '01', '70', 'ENABLE'),
  ('0041', 'Boolean', '01', '71', 'ENABLE'),
  ('0041', 'Boolean', '01', '68', 'ENABLE'),
  ('0041', 'Boolean', '01', '90', 'ENABLE'),
  ('7000', '04', '01', 'Optical Income', '0450-000024'),
  ('7000', '04', '01', 'Optical Receivable', '0450-000025'),
  ('7000', '04', '01', 'Optical Default Cash', '0450-000001'),
  ('7000', '04', '01', 'Optical Default Bank', '0450-000002'),
  ('7000', '08', '01', 'Optical Default Store', '0850-000001'),
  ('3600', '04', '01', 'Ticket Gain', ''),
  ('7100', '04', '01', 'Transport Expense', '0450-000024'),
  ('7100', '04', '01', 'Transport Expense Payable', '0450-000024'),
  ('7100', '04', '01', 'Commision Expense', '0450-000024'),
  ('6800', '06', '01', 'Cutting Master', '0650-000018'),
  ('6800', '06', '01', 'Tailor', '0650-000019'),
  ('6800', 'Boolean', '01', 'Online Post Textiles', 'ENABLE'),
  ('6800', 'Boolean', '01', 'Trigger Post Textiles', 'ENABLE'),
  ('J600', '04', '01', 'Exchange Gain/Loss Account', '0450-000001'),
  ('J600', '04', '01', 'Currency Control Account', '0450-000001'),
  ('J600', 'Text', '01', 'Currency', 'Toman'),
  ('J600', 'Text', '01', 'Currency Conversion Rate', '0.0009000000'),
  ('6800', '04', '01', 'Booking Expense', ''),
  ('5X00', 'Boolean', '01', 'Aging Entry', 'ENABLE'),
  ('5X00', 'Date', '01', 'Aging Entry Date', '2023-01-01'),
  ('0040', 'Boolean', '01', 'T1', 'ENABLE'),
  ('0041', 'Boolean', '01', 'T1', 'ENABLE'),
  ('0014', '04', '01', 'Cash', ''),
  ('0014', '04', '01', 'Bank', '')
ON DUPLICATE KEY UPDATE mautono = mautono;

-- Control Accounts (0014) are read under branchNo, which is empty in this program.
INSERT INTO `srv_01_def`.`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES
  ('0014', '04', '', 'Inventory', '0450-000023'),
  ('0014', '04', '', 'Retained Earnings', '0450-000059'),
  ('0014', '04', '', 'Cash', ''),
  ('0014', '04', '', 'Bank', '')
ON DUPLICATE KEY UPDATE mautono = mautono;

-- Sync tables of def (Create Sync Default Tables), with this terminal's sync state, the last push
-- and the terminal's sync type (activate productid: Synchronise, Upload or Download).
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0001_sync_tables` (`mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldtblname`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0002_sync_defaults` (`mautono` int(11) unsigned NOT NULL DEFAULT '1', `fldgroup` varchar(50) DEFAULT NULL, `fldid` varchar(50) DEFAULT NULL, `fldtype` varchar(50) DEFAULT NULL, `flddescription` varchar(100) DEFAULT NULL, `fldvalue` varchar(50) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`,`fldgroup`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_01_def`.`def_0002_sync_defaults` (`mautono`, `fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue`) VALUES
  (1, 'syncdate', 'startdate', 'Date', '', '2024-01-01 00:00:00'),
  (2, 'syncdate', 'activeCounters', 'Text', '', '1'),
  (3, 'syncdate', '50', 'counterFlag', 'ENABLE', '0'),
  (4, 'lastCounterPush', '50', 'Date', 'ENABLE', '2024-01-01 00:00:00'),
  (5, 'pushStatus', 'Status', 'Text', 'Current Push Status', 'Completed'),
  (6, 'pushStatus', 'Counter', 'Text', '', '50'),
  (7, 'pushStatus', 'Date', 'Date', '', '2024-01-01 00:00:00'),
  (8, 'lastPush', 'Counter', 'Text', '', '50'),
  (9, 'lastPush', 'Date', 'Date', '', '2024-01-01 00:00:00'),
  (10, 'activate', '50', 'productid', 'Synchronise', '')
ON DUPLICATE KEY UPDATE mautono = mautono;
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0003_sync_delete` (`mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `fldid` varchar(25) DEFAULT NULL, `fldwhere` varchar(255) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldwhere`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE, KEY `ind_tblname` (`fldtblname`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
-- The sync tool's working copies of the delete list (as Create Sync Databases makes them; the
-- lsync/rsync copies carry cud_status), read by Merge Deleted Records.
CREATE TABLE IF NOT EXISTS `srv_local_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
CREATE TABLE IF NOT EXISTS `srv_remote_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
CREATE TABLE IF NOT EXISTS `srv_lsync_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
CREATE TABLE IF NOT EXISTS `srv_rsync_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
CREATE TABLE IF NOT EXISTS `srv_lsyncdel_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
CREATE TABLE IF NOT EXISTS `srv_rsyncdel_tables`.`def_0003_sync_delete` LIKE `srv_01_def`.`def_0003_sync_delete`;
ALTER TABLE `srv_lsync_tables`.`def_0003_sync_delete` ADD COLUMN IF NOT EXISTS `cud_status` varchar(10) NOT NULL DEFAULT 'NIL';
ALTER TABLE `srv_rsync_tables`.`def_0003_sync_delete` ADD COLUMN IF NOT EXISTS `cud_status` varchar(10) NOT NULL DEFAULT 'NIL';

-- TablePartition (0000) and TableAutoNumber (0019).
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0018_partition` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, `update_flag` timestamp NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
INSERT INTO `srv_01_def`.`def_0018_partition` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0018', '01', 'pcurrent', 'Partition', 'CURRENT') ON DUPLICATE KEY UPDATE mautono = mautono;
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0019_autonumber` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, `update_flag` timestamp NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;

-- TableLogDefault and TableLogTables (0044), and the log delete list.
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0044_log_default` (`mautono` int(11) unsigned NOT NULL DEFAULT '1', `logdb` varchar(255) NOT NULL DEFAULT '', `logflag` int(1) unsigned NOT NULL DEFAULT '0', `logtimestamp` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `logclose` date NOT NULL DEFAULT '2000-01-01', `logdelete` int(1) unsigned NOT NULL DEFAULT '0', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`logdb`) USING BTREE, KEY `ind_flag` (`logflag`) USING BTREE, KEY `ind_timestamp` (`logtimestamp`) USING BTREE, KEY `ind_close` (`logclose`) USING BTREE, KEY `ind_delete` (`logdelete`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0044_log_delete` (`mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `fldid` varchar(25) DEFAULT NULL, `fldwhere` varchar(255) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldwhere`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE, KEY `ind_tblname` (`fldtblname`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
CREATE TABLE IF NOT EXISTS `srv_01_def`.`def_0044_log_tables` (`mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldtblname`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE) ENGINE=InnoDB DEFAULT CHARSET=utf8;
