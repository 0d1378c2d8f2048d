' Brings the "mjl" schema up to a newer layout by running a fixed sequence of SQL statements. Each
' statement is passed, with a short label, to the form's default indexed member, and the result is
' kept in ra. Three discount tables with identical columns and a temporary general-ledger table
' are created if absent, and the discount tables are filled once from their aging counterparts.
' Four ledger tables then gain a vdat column, have it backfilled from dat, and get two new
' indexes. Everything runs inside one Try, so the first exception stops the remaining steps and
' skips the final update flag.
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' ra and countInt are not declared in this method, so their values are shared with code
    ''' outside it.
    ''' </summary>
    Private Sub mjl_structure()
        Try

            ' Every statement below qualifies its tables with this name, for example
            ' ipndbs.`mjl_04_generalledger`, so all changes land in the one schema it returns. The
            ' name is concatenated directly into each SQL string.
            Dim ipndbs As String = talderexGV.talderexDatabaseName("mjl", False, "")

            ' IF NOT EXISTS lets this run again on a database that already has the table. An
            ' existing table is left unchanged, even if its columns differ. Column count and order
            ' must match mjl_01_debtoraging, because the copy further down inserts SELECT * with
            ' no column list.
            ra = Me("CREATE `mjl_01_debtoragingdiscount`", "CREATE TABLE IF NOT EXISTS " + ipndbs + ".`mjl_01_debtoragingdiscount` ( " +
                                                   "`acode` VARCHAR(12) DEFAULT NULL, " +
                                                   "`atno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`aino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`adate` DATE DEFAULT NULL, " +
                                                   "`atsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`ajno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajdate` DATE DEFAULT NULL, " +
                                                   "`ajsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`asno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`aexpl` VARCHAR(150) DEFAULT NULL, " +
                                                   "`adeb` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`acrd` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adisc` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adorc` VARCHAR(4) DEFAULT NULL, " +
                                                   "`apost` VARCHAR(6) DEFAULT NULL, " +
                                                   "KEY `ind_code` (`acode`) USING BTREE, " +
                                                   "KEY `ind_date` (`adate`) USING BTREE, " +
                                                   "KEY `ind_tno` (`atno`) USING BTREE, " +
                                                   "KEY `ind_jno` (`ajno`) USING BTREE, " +
                                                   "KEY `ind_jdate` (`ajdate`) USING BTREE " +
                                                   ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' Same layout as the debtor discount table. A change to one layout must be made to all
            ' three discount tables and to the matching aging table, or the SELECT * copy stops
            ' lining up.
            ra = Me("CREATE `mjl_02_creditoragingdiscount`", "CREATE TABLE IF NOT EXISTS " + ipndbs + ".`mjl_02_creditoragingdiscount` ( " +
                                                   "`acode` VARCHAR(12) DEFAULT NULL, " +
                                                   "`atno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`aino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`adate` DATE DEFAULT NULL, " +
                                                   "`atsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`ajno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajdate` DATE DEFAULT NULL, " +
                                                   "`ajsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`asno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`aexpl` VARCHAR(150) DEFAULT NULL, " +
                                                   "`adeb` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`acrd` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adisc` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adorc` VARCHAR(4) DEFAULT NULL, " +
                                                   "`apost` VARCHAR(6) DEFAULT NULL, " +
                                                   "KEY `ind_code` (`acode`) USING BTREE, " +
                                                   "KEY `ind_date` (`adate`) USING BTREE, " +
                                                   "KEY `ind_tno` (`atno`) USING BTREE, " +
                                                   "KEY `ind_jno` (`ajno`) USING BTREE, " +
                                                   "KEY `ind_jdate` (`ajdate`) USING BTREE " +
                                                   ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' Employee counterpart, filled from mjl_03_employeeaging further down.
            ra = Me("CREATE `mjl_03_employeeagingdiscount`", "CREATE TABLE IF NOT EXISTS " + ipndbs + ".`mjl_03_employeeagingdiscount` ( " +
                                                   "`acode` VARCHAR(12) DEFAULT NULL, " +
                                                   "`atno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`aino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`adate` DATE DEFAULT NULL, " +
                                                   "`atsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`ajno` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`ajdate` DATE DEFAULT NULL, " +
                                                   "`ajsno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`asno` SMALLINT(6) DEFAULT NULL, " +
                                                   "`aexpl` VARCHAR(150) DEFAULT NULL, " +
                                                   "`adeb` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`acrd` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adisc` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`adorc` VARCHAR(4) DEFAULT NULL, " +
                                                   "`apost` VARCHAR(6) DEFAULT NULL, " +
                                                   "KEY `ind_code` (`acode`) USING BTREE, " +
                                                   "KEY `ind_date` (`adate`) USING BTREE, " +
                                                   "KEY `ind_tno` (`atno`) USING BTREE, " +
                                                   "KEY `ind_jno` (`ajno`) USING BTREE, " +
                                                   "KEY `ind_jdate` (`ajdate`) USING BTREE " +
                                                   ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' Unlike the discount tables, cod and tno are required here, and tsno becomes 1 when
            ' an insert omits it. With no primary key, duplicate rows are accepted. Nothing in
            ' this method puts rows into it.
            ra = Me("CREATE `mjl_04_generalledger_temp`", "CREATE TABLE IF NOT EXISTS " + ipndbs + ".`mjl_04_generalledger_temp` ( " +
                                                   "`cod` VARCHAR(12) NOT NULL, " +
                                                   "`tno` VARCHAR(15) NOT NULL, " +
                                                   "`tsno` SMALLINT(6) NOT NULL DEFAULT '1', " +
                                                   "`ino` VARCHAR(15) DEFAULT NULL, " +
                                                   "`dat` DATE DEFAULT NULL, " +
                                                   "`expl` VARCHAR(150) DEFAULT NULL, " +
                                                   "`deb` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`crd` DECIMAL(13 , 2 ) DEFAULT NULL, " +
                                                   "`post` VARCHAR(6) DEFAULT NULL, " +
                                                   "`mtrntype` VARCHAR(10) DEFAULT NULL, " +
                                                   "`mcounter` CHAR(2) DEFAULT NULL, " +
                                                   "KEY `ind_date` (`dat`) USING BTREE, " +
                                                   "KEY `ind_code` (`cod`) USING BTREE " +
                                                   ")  ENGINE=INNODB DEFAULT CHARSET=UTF8")

            ' COUNT(atno) counts only rows whose atno is not NULL, so a table holding only rows
            ' with NULL atno still reads as 0. The scalar result passes through ToString and Val
            ' before CInt, so a reply of "12" becomes 12.
            countInt = CInt(Val(talderexDbsTool.talderexScalarDataValue("COUNT(atno)", "mjl_01_debtoragingdiscount", "", False).ToString))
            ' Copies only into an empty table, so a repeated run does not duplicate rows copied
            ' earlier.
            If countInt = 0 Then
                ' Takes every aging row whose discount is nonzero, positive or negative. For
                ' example, adisc -5.00 is copied, while 0.00 is not. NULL is not copied either,
                ' because NULL <> 0 is unknown rather than true.
                ra = Me("INSERT `mjl_01_debtoragingdiscount`", "INSERT INTO " + ipndbs + ".`mjl_01_debtoragingdiscount` " +
                                                       "SELECT * FROM " + ipndbs + ".`mjl_01_debtoraging` tblaging " +
                                                       "WHERE tblaging.adisc <> 0")
            End If
            ' Same check-then-copy for the creditor tables; each target is counted separately, so
            ' one table can be filled while the others are skipped.
            countInt = CInt(Val(talderexDbsTool.talderexScalarDataValue("COUNT(atno)", "mjl_02_creditoragingdiscount", "", False).ToString))
            If countInt = 0 Then
                ra = Me("INSERT `mjl_02_creditoragingdiscount`", "INSERT INTO " + ipndbs + ".`mjl_02_creditoragingdiscount` " +
                                                       "SELECT * FROM " + ipndbs + ".`mjl_02_creditoraging` tblaging " +
                                                       "WHERE tblaging.adisc <> 0")
            End If
            ' Employee version of the same guarded copy.
            countInt = CInt(Val(talderexDbsTool.talderexScalarDataValue("COUNT(atno)", "mjl_03_employeeagingdiscount", "", False).ToString))
            If countInt = 0 Then
                ra = Me("INSERT `mjl_03_employeeagingdiscount`", "INSERT INTO " + ipndbs + ".`mjl_03_employeeagingdiscount` " +
                                                       "SELECT * FROM " + ipndbs + ".`mjl_03_employeeaging` tblaging " +
                                                       "WHERE tblaging.adisc <> 0")
            End If

            ' The new column starts as NULL in every existing row. The UPDATE steps below rely on
            ' this to find the rows they need to fill. It must be added before the backfill and
            ' the vdat index that use it.
            ra = Me("ALTER `mjl_01_debtors` - `vdat`", "ALTER TABLE " + ipndbs + ".`mjl_01_debtors` " +
                                                   "ADD COLUMN `vdat` DATE NULL DEFAULT NULL AFTER `dat`")

            ra = Me("ALTER  `mjl_02_creditors` - `vdat`", "ALTER TABLE " + ipndbs + ".`mjl_02_creditors` " +
                                                   "ADD COLUMN `vdat` DATE NULL DEFAULT NULL AFTER `dat`")

            ra = Me("ALTER  `mjl_03_employees` - `vdat`", "ALTER TABLE " + ipndbs + ".`mjl_03_employees` " +
                                                   "ADD COLUMN `vdat` DATE NULL DEFAULT NULL AFTER `dat`")

            ra = Me("ALTER  `mjl_04_generalledger` - `vdat`", "ALTER TABLE " + ipndbs + ".`mjl_04_generalledger` " +
                                                   "ADD COLUMN `vdat` DATE NULL DEFAULT NULL AFTER `dat`")

            ' A row with dat set and vdat NULL gets vdat equal to dat. Rows that already carry a
            ' vdat keep it, so a repeated run changes only rows still NULL. Rows whose dat is NULL
            ' stay NULL.
            ra = Me("UPDATE `mjl_01_debtors` - `vdat`", "UPDATE " + ipndbs + ".`mjl_01_debtors` " +
                                                   "SET `vdat` = `dat` WHERE vdat IS NULL")

            ' Same backfill for creditors; it needs the vdat column added above for this table.
            ra = Me("UPDATE `mjl_02_creditors` - `vdat`", "UPDATE " + ipndbs + ".`mjl_02_creditors` " +
                                                   "SET `vdat` = `dat` WHERE vdat IS NULL")

            ra = Me("UPDATE `mjl_03_employees` - `vdat`", "UPDATE " + ipndbs + ".`mjl_03_employees` " +
                                                   "SET `vdat` = `dat` WHERE vdat IS NULL")

            ' Last backfill; after it, any vdat still NULL comes from a NULL dat.
            ra = Me("UPDATE `mjl_04_generalledger` - `vdat`", "UPDATE " + ipndbs + ".`mjl_04_generalledger` " +
                                                   "SET `vdat` = `dat` WHERE vdat IS NULL")

            ' Built after the backfill, so the index covers the filled vdat values. The same pair
            ' of indexes follows for each of the four ledger tables.
            ra = Me("ALTER `mjl_01_debtors` - INDEX `ind_vdat`", "ALTER TABLE " + ipndbs + ".`mjl_01_debtors` " +
                                                   "ADD INDEX `ind_vdat` USING BTREE (`vdat` ASC)")

            ' Composite on (tno, tsno). It serves lookups by tno alone or by tno with tsno, but
            ' not by tsno alone, since an index is used from its leftmost column.
            ra = Me("ALTER `mjl_01_debtors` - INDEX `ind_tno`", "ALTER TABLE " + ipndbs + ".`mjl_01_debtors` " +
                                                   "ADD INDEX `ind_tno` USING BTREE (`tno` ASC, `tsno` ASC)")

            ra = Me("ALTER `mjl_02_creditors` - INDEX `ind_vdat`", "ALTER TABLE " + ipndbs + ".`mjl_02_creditors` " +
                                                   "ADD INDEX `ind_vdat` USING BTREE (`vdat` ASC)")

            ra = Me("ALTER `mjl_02_creditors` - INDEX `ind_tno`", "ALTER TABLE " + ipndbs + ".`mjl_02_creditors` " +
                                                   "ADD INDEX `ind_tno` USING BTREE (`tno` ASC, `tsno` ASC)")

            ra = Me("ALTER `mjl_03_employees` - INDEX `ind_vdat`", "ALTER TABLE " + ipndbs + ".`mjl_03_employees` " +
                                                   "ADD INDEX `ind_vdat` USING BTREE (`vdat` ASC)")

            ra = Me("ALTER `mjl_03_employees` - INDEX `ind_tno`", "ALTER TABLE " + ipndbs + ".`mjl_03_employees` " +
                                                   "ADD INDEX `ind_tno` USING BTREE (`tno` ASC, `tsno` ASC)")

            ra = Me("ALTER `mjl_04_generalledger` - INDEX `ind_vdat`", "ALTER TABLE " + ipndbs + ".`mjl_04_generalledger` " +
                                                   "ADD INDEX `ind_vdat` USING BTREE (`vdat` ASC)")

            ' Final index of the sequence; the flag below is only set after this one returns
            ' without an exception.
            ra = Me("ALTER `mjl_04_generalledger` - INDEX `ind_tno`", "ALTER TABLE " + ipndbs + ".`mjl_04_generalledger` " +
                                                   "ADD INDEX `ind_tno` USING BTREE (`tno` ASC, `tsno` ASC)")

            ' Reached only when no earlier step threw, so the flag is set only after the whole
            ' sequence has run. It receives the same schema name used by every statement.
            CreateUpdateFlag(ipndbs)
        Catch ex As Exception
            ' Any exception from a statement or from a count lookup ends the sequence here.
            ' Statements after the failing one are not attempted, and CreateUpdateFlag is skipped.
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


End Class
