' Brings the textile tables of one database schema to a newer layout and fills in the new columns,
' using a fixed sequence of MySQL statements inside txt_structure. Each statement goes with a
' short label to talderexUpdateDataStr, and its result is stored in ra. Order matters: a column is
' added or renamed before any UPDATE or index that uses it, and detail rows (*_det) copy dino,
' dpost and ddate from their master rows (*_mst), matched on det.dtno = mst.mtno. Two steps depend
' on reads first: a row count decides whether ddate is copied, and an information_schema lookup
' decides whether mnamt is rebuilt. CreateUpdateFlag gets the same schema name at the end, and any
' exception goes to talderexErrorHandler.
Imports System.Data.SqlClient
Imports renriZa
Imports renriZa.renriZaVariables
Imports renriZa.talderexConstants
Imports renriZa.renriZaImplementation
Imports renriZa.talderexUserImplementation
Imports renriZa.talderexDatabaseTools
Imports renriZa.User
Imports talderexEncrypt.ConversionTable
Imports talderexEncrypt.DES
Imports talderexMain
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Runs every textile schema change and backfill in one pass, in a fixed order. Many steps
    ''' refer to columns created by earlier steps, so moving an UPDATE or ADD INDEX above the ALTER
    ''' that creates its column makes that step refer to a column that may not exist yet.
    ''' </summary>
    Private Sub txt_structure()

        ' An exception that escapes any call below skips all the remaining steps, including
        ' CreateUpdateFlag, and goes straight to the Catch.
        Try

            ' sqlStr and dt are used only by the information_schema check on mnamt near the end.
            Dim sqlStr, shopCode As String
            Dim dt As DataTable

            ' shopCode is the schema name that qualifies every table below. It is joined into the
            ' SQL text without backticks in the early statements and inside backticks from the
            ' mnamt steps on, and as a quoted string literal in the information_schema query.
            shopCode = talderexGV.talderexDatabaseName("txt", False, "")

            ' ddate is NOT NULL with the default '2000-01-01', so existing rows get that date. The
            ' COUNT checks further down rely on it to find rows that still need the real date from
            ' the master table. dpost is added here but only filled by the later dpost UPDATEs.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_det` - `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_det` " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`," &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' Adds dino, ddate and dpost to the delivery details in one statement. ddate is placed
            ' AFTER dino, so dino has to come first in the same ALTER.
            ra = talderexUpdateDataStr("ALTER `txt_69_delivery_det` - `dino`, `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_69_delivery_det` " &
                               "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`," &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' dbag defaults to 0, so existing delivery and booking detail rows start with 0 bags
            ' without needing an UPDATE.
            ra = talderexUpdateDataStr("ALTER `txt_69_delivery_det` - `dbag`",
                               "ALTER TABLE " & shopCode & ".`txt_69_delivery_det` " &
                               "ADD COLUMN `dbag` SMALLINT(6) DEFAULT '0' AFTER `dpcode`")

            ra = talderexUpdateDataStr("ALTER `txt_68_booking_prd` - `dbag`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_prd` " &
                               "ADD COLUMN `dbag` SMALLINT(6) DEFAULT '0' AFTER `dpcode`")

            ' Same ddate/dpost layout as the booking and delivery details, so the later
            ' sentinel-date count works the same way for packing.
            ra = talderexUpdateDataStr("ALTER `txt_89_packing_det` - `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_89_packing_det` " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' dino is added in its own statement here, separate from the ddate/dpost ALTER above,
            ' and gets its own ind_dino index.
            ra = talderexUpdateDataStr("ALTER `txt_89_packing_det` - `dino`",
                               "ALTER TABLE " & shopCode & ".`txt_89_packing_det` " &
                               "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
                               "ADD INDEX `ind_dino` (`dino` ASC)")

            ' Copies the master's mino into det.dino, matched on mtno = dtno. Because of the INNER
            ' JOIN, detail rows with no master row are left as they are. The WHERE limits the copy
            ' to rows that are NULL or empty, so values already set are kept. For example, a
            ' detail row with dtno 12 and dino '' takes mino from the master row with mtno 12.
            ra = talderexUpdateDataStr("UPDATE `txt_89_packing_det` - `dino`", "UPDATE " & shopCode & ".`txt_89_packing_det` det" &
                      " INNER JOIN (SELECT mtno, mino FROM " & shopCode & ".`txt_89_packing_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dino = mst.mino" &
                      " WHERE det.dino IS NULL OR det.dino = ''")

            ' Material details get the same ddate/dpost/ind_date layout as the other detail
            ' tables.
            ra = talderexUpdateDataStr("ALTER `txt_90_material_det` - `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_90_material_det` " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' Adds the dino column and index, which the material backfill on the next statement
            ' fills.
            ra = talderexUpdateDataStr("ALTER `txt_90_material_det` - `dino`",
                               "ALTER TABLE " & shopCode & ".`txt_90_material_det` " &
                               "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
                               "ADD INDEX `ind_dino` (`dino` ASC)")

            ' Same mino-to-dino copy as for packing, only touching rows whose dino is NULL or
            ' empty.
            ra = talderexUpdateDataStr("UPDATE `txt_90_material_det` - `dino`", "UPDATE " & shopCode & ".`txt_90_material_det` det" &
                      " INNER JOIN (SELECT mtno, mino FROM " & shopCode & ".`txt_90_material_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dino = mst.mino" &
                      " WHERE det.dino IS NULL OR det.dino = ''")

            ' Master details get dino before their ddate/dpost columns, which is the reverse of
            ' the order used for the other tables. Each statement is independent, so this order
            ' works.
            ra = talderexUpdateDataStr("ALTER `txt_91_master_det` - `dino`",
                               "ALTER TABLE " & shopCode & ".`txt_91_master_det` " &
                               "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
                               "ADD INDEX `ind_dino` (`dino` ASC)")

            ' Fills the new master-detail dino from txt_91_master_mst.mino for rows that are still
            ' blank.
            ra = talderexUpdateDataStr("UPDATE `txt_91_master_det` - `dino`", "UPDATE " & shopCode & ".`txt_91_master_det` det" &
                      " INNER JOIN (SELECT mtno, mino FROM " & shopCode & ".`txt_91_master_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dino = mst.mino" &
                      " WHERE det.dino IS NULL OR det.dino = ''")

            ' ddate is added AFTER dsno, and dino was also placed AFTER dsno in the earlier
            ' statement, so ddate ends up directly after dsno, ahead of dino.
            ra = talderexUpdateDataStr("ALTER `txt_91_master_det` - `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_91_master_det` " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' Tailor details get the same ddate/dpost layout, which the later sentinel count for
            ' tailor relies on.
            ra = talderexUpdateDataStr("ALTER `txt_92_tailor_det` - `ddate`, `dpost`",
                               "ALTER TABLE " & shopCode & ".`txt_92_tailor_det` " &
                               "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                               "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                               "ADD INDEX `ind_date` (`ddate` ASC)")

            ' Adds dino and ind_dino to tailor details before the backfill on the next statement.
            ra = talderexUpdateDataStr("ALTER `txt_92_tailor_det` - `dino`",
                               "ALTER TABLE " & shopCode & ".`txt_92_tailor_det` " &
                               "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " &
                               "ADD INDEX `ind_dino` (`dino` ASC)")

            ' Copies tailor master mino into blank detail dino values.
            ra = talderexUpdateDataStr("UPDATE `txt_92_tailor_det` - `dino`", "UPDATE " & shopCode & ".`txt_92_tailor_det` det" &
                      " INNER JOIN (SELECT mtno, mino FROM " & shopCode & ".`txt_92_tailor_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dino = mst.mino" &
                      " WHERE det.dino IS NULL OR det.dino = ''")

            ' Delivery dino was added in the combined ALTER near the top and is filled here. A
            ' LEFT JOIN pass further down fills it again, but only where it is still NULL.
            ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_det` - `dino`", "UPDATE " & shopCode & ".`txt_69_delivery_det` det" &
                 " INNER JOIN (SELECT mtno, mino FROM " & shopCode & ".`txt_69_delivery_mst`) mst ON mst.mtno = det.dtno" &
                 " SET det.dino = mst.mino" &
                 " WHERE det.dino IS NULL OR det.dino = ''")

            ' The dpost backfills copy mst.mpost into detail rows whose dpost is NULL or empty,
            ' one statement per module. The column was added without a default, so all existing
            ' rows start as NULL and qualify.
            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_det` - `dpost`", "UPDATE " & shopCode & ".`txt_68_booking_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_68_booking_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Delivery version of the mpost-to-dpost copy.
            ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_det` - `dpost`", "UPDATE " & shopCode & ".`txt_69_delivery_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_69_delivery_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Packing version of the mpost-to-dpost copy.
            ra = talderexUpdateDataStr("UPDATE `txt_89_packing_det` - `dpost`", "UPDATE " & shopCode & ".`txt_89_packing_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_89_packing_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Material version of the mpost-to-dpost copy.
            ra = talderexUpdateDataStr("UPDATE `txt_90_material_det` - `dpost`", "UPDATE " & shopCode & ".`txt_90_material_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_90_material_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Master version of the mpost-to-dpost copy.
            ra = talderexUpdateDataStr("UPDATE `txt_91_master_det` - `dpost`", "UPDATE " & shopCode & ".`txt_91_master_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_91_master_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Tailor version of the mpost-to-dpost copy. This is the last dpost backfill.
            ra = talderexUpdateDataStr("UPDATE `txt_92_tailor_det` - `dpost`", "UPDATE " & shopCode & ".`txt_92_tailor_det` det" &
                      " INNER JOIN (SELECT mtno, mpost FROM " & shopCode & ".`txt_92_tailor_mst`) mst ON mst.mtno = det.dtno" &
                      " SET det.dpost = mst.mpost" &
                      " WHERE det.dpost IS NULL OR det.dpost = ''")

            ' Counts booking detail rows that still carry the '2000-01-01' default. Val turns the
            ' scalar into a number and gives 0 for a non-numeric string, and 0 skips the copy
            ' below.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_68_booking_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            ' The UPDATE inside this block has no WHERE. If even one row still has the sentinel,
            ' every detail row with a matching master gets its ddate overwritten with mst.mdate.
            ' For example, if 1 row out of 500 has '2000-01-01', all 500 rows that join are
            ' rewritten. Rows with no master keep their date.
            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_68_booking_det` - `ddate`", "UPDATE " & shopCode & ".`txt_68_booking_det` det" &
                                  " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_68_booking_mst`) mst ON mst.mtno = det.dtno" &
                                  " SET det.ddate = mst.mdate")
            End If

            ' Same sentinel-date check for delivery details. countInt is reused, so each check
            ' must run directly before its own If.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_69_delivery_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_det` - `ddate`", "UPDATE " & shopCode & ".`txt_69_delivery_det` det" &
                          " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_69_delivery_mst`) mst ON mst.mtno = det.dtno" &
                          " SET det.ddate = mst.mdate")
            End If


            ' Packing version of the sentinel-date check and the full ddate copy.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_89_packing_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_89_packing_det` - `ddate`", "UPDATE " & shopCode & ".`txt_89_packing_det` det" &
                          " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_89_packing_mst`) mst ON mst.mtno = det.dtno" &
                          " SET det.ddate = mst.mdate")
            End If


            ' Material version of the sentinel-date check and the full ddate copy.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_90_material_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_90_material_det` - `ddate`", "UPDATE " & shopCode & ".`txt_90_material_det` det" &
                          " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_90_material_mst`) mst ON mst.mtno = det.dtno" &
                          " SET det.ddate = mst.mdate")
            End If


            ' Master version of the sentinel-date check and the full ddate copy.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_91_master_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_91_master_det` - `ddate`", "UPDATE " & shopCode & ".`txt_91_master_det` det" &
                          " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_91_master_mst`) mst ON mst.mtno = det.dtno" &
                          " SET det.ddate = mst.mdate")
            End If

            ' Tailor version, and the last of the sentinel-date checks.
            countInt = Val((talderexDbsTool.talderexScalarDataValue("COUNT(*)", "txt_92_tailor_det",
                                         "ddate = '2000-01-01'", False)).ToString)


            If countInt > 0 Then
                ra = talderexUpdateDataStr("UPDATE `txt_92_tailor_det` - `ddate`", "UPDATE " & shopCode & ".`txt_92_tailor_det` det" &
                          " INNER JOIN (SELECT mtno, mdate FROM " & shopCode & ".`txt_92_tailor_mst`) mst ON mst.mtno = det.dtno" &
                          " SET det.ddate = mst.mdate")
            End If


            ' Redefines mtype as CHAR(2), NOT NULL, with the default '68'.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_acc` - CHANGE `mtype`", "ALTER TABLE " & shopCode & ".`txt_68_booking_acc` " &
              "CHANGE COLUMN `mtype` `mtype` CHAR(2) NOT NULL DEFAULT '68' ")


            ' Renames mname and mtel to mname1 and mtel1. The next ALTER uses AFTER mname1 and
            ' AFTER mtel1, and the ind_name1 and ind_tel1 indexes below point at the new names, so
            ' this rename has to run first.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - CHANGE `mname`, `mtel`", "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
              "CHANGE COLUMN `mname` `mname1` VARCHAR(100) NULL DEFAULT NULL, " &
              "CHANGE COLUMN `mtel` `mtel1` VARCHAR(100) NULL DEFAULT NULL ")


            ' Each extra name and phone column is placed next to its sibling, giving the order
            ' mname1..3 and mtel1..3. They allow NULL, and the UPDATEs below turn the NULLs into
            ' empty strings.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `mname2`, `mname3`, `mtel2`, `mtel3`", "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
              "ADD COLUMN `mname2` VARCHAR(45) NULL AFTER `mname1`, " &
              "ADD COLUMN `mname3` VARCHAR(45) NULL AFTER `mname2`, " &
              "ADD COLUMN `mtel2` VARCHAR(20) NULL AFTER `mtel1`, " &
              "ADD COLUMN `mtel3` VARCHAR(20) NULL AFTER `mtel2`")


            ' mnamt is added as a plain DECIMAL(13,2) that starts as NULL. The UPDATE after next
            ' fills it.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - mnamt ADD",
                                       "ALTER TABLE `" & shopCode & "`.`txt_68_booking_mst` " &
                                       "ADD COLUMN `mnamt` DECIMAL(13,2) NULL DEFAULT NULL AFTER `mamt`")


            ' Existing rows get 'D' in mvatinclusive from the default. Only 'Y' chooses the
            ' VAT-inclusive branch of the mnamt formula, so these rows use the other branch.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - mvatinclusive ADD",
                                       "ALTER TABLE `" & shopCode & "`.`txt_68_booking_mst` " &
                                       "ADD COLUMN `mvatinclusive` CHAR(1) NULL DEFAULT 'D' AFTER `mvatitem`")

            ' Net amount: if mvatinclusive is 'Y', mnamt = mamt - mdisc; otherwise VAT is added on
            ' top. For example, with mamt 100, mdisc 10 and mvatamount 5, 'Y' gives 90 and 'D'
            ' gives 95. If any of these operands is NULL, the result is NULL. WHERE mnamt IS NULL
            ' leaves amounts that are already set unchanged.
            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - mnamt",
                                       "UPDATE `" & shopCode & "`.`txt_68_booking_mst` " &
                                       "SET mnamt = IF((`mvatinclusive` = 'Y'),(`mamt` - `mdisc`),((`mamt` - `mdisc`) + `mvatamount`)) " &
                                       "WHERE mnamt IS NULL")

            ' The four UPDATEs here replace NULL with '' in the new name and phone columns.
            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mname2`",
                               "UPDATE " & shopCode & ".`txt_68_booking_mst` " &
                               " SET mname2 = '' WHERE mname2 IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mname3`",
                               "UPDATE " & shopCode & ".`txt_68_booking_mst` " &
                               " SET mname3 = '' WHERE mname3 IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mtel2`",
                               "UPDATE " & shopCode & ".`txt_68_booking_mst` " &
                               " SET mtel2 = '' WHERE mtel2 IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mtel3`",
                               "UPDATE " & shopCode & ".`txt_68_booking_mst` " &
                               " SET mtel3 = '' WHERE mtel3 IS NULL")


            ' DROP and ADD are in one ALTER, so if ind_date does not exist, MySQL rejects the
            ' whole statement and the index is not rebuilt.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_date`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "DROP INDEX `ind_date`, " &
                               "ADD INDEX `ind_date` USING BTREE (`mdate` ASC)")

            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_note`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "DROP INDEX `ind_note`, " &
                               "ADD INDEX `ind_note` USING BTREE (`mnote` ASC)")

            ' Drops the old ind_name and creates ind_name1 on the renamed mname1 column. A missing
            ' ind_name makes the statement fail as a whole.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_name1`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "DROP INDEX `ind_name`, " &
                               "ADD INDEX `ind_name1` USING BTREE (`mname1` ASC)")

            ' ind_name2 and ind_name3 are only added, with no drop first.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_name2`",
                             "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                             "ADD INDEX `ind_name2` USING BTREE (`mname2` ASC)")

            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_name3`",
                             "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                             "ADD INDEX `ind_name3` USING BTREE (`mname3` ASC)")

            ' Drops the old ind_tel and indexes mtel1 as ind_tel1, the same way as for the name
            ' index.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_tel1`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "DROP INDEX `ind_tel`, " &
                               "ADD INDEX `ind_tel1` USING BTREE (`mtel1` ASC)")

            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_tel2`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "ADD INDEX `ind_tel2` USING BTREE (`mtel2` ASC)")

            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `ind_tel3`",
                               "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                               "ADD INDEX `ind_tel3` USING BTREE (`mtel3` ASC)")

            ' Makes delivery dino explicitly nullable with a NULL default, so the LEFT JOIN pass
            ' below can pick out the rows still missing a value using IS NULL.
            ra = talderexUpdateDataStr("ALTER `txt_69_delivery_det` - CHANGE `dino`",
                               "ALTER TABLE " & shopCode & ".`txt_69_delivery_det` " &
                               "CHANGE COLUMN `dino` `dino` VARCHAR(15) NULL DEFAULT NULL")

            ' With a LEFT JOIN, a detail row that has no master gets mst.mino as NULL and so stays
            ' NULL. Only rows whose dino is NULL are touched, so '' values are kept.
            ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_det` - `dino`",
                                          "UPDATE " & shopCode & ".txt_69_delivery_det det LEFT JOIN ( " &
                                          "SELECT mtno, mino FROM(" & shopCode & ".txt_69_delivery_mst) ) mst ON mst.mtno = det.dtno " &
                                          "SET det.dino = mst.mino " &
                                          "WHERE det.dino IS NULL")

            ' Removes ind_mledger from the booking master. The next statement does the same for
            ' the delivery master.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - DROP INDEX `ind_mledger`",
                                           "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                                           "DROP INDEX `ind_mledger`")

            ra = talderexUpdateDataStr("ALTER `txt_69_delivery_mst` - DROP INDEX `ind_mledger`",
                                           "ALTER TABLE " & shopCode & ".`txt_69_delivery_mst` " &
                                           "DROP INDEX `ind_mledger`")

            ' Adds the card number and auth columns and their indexes to booking masters in one
            ' ALTER.
            ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - `mcardno`, `mauth`",
                                          "ALTER TABLE " & shopCode & ".`txt_68_booking_mst` " &
                                          "ADD COLUMN `mcardno` VARCHAR(16) NULL DEFAULT NULL AFTER `mddate`, " &
                                          "ADD COLUMN `mauth` VARCHAR(16) NULL DEFAULT NULL AFTER `mcardno`, " &
                                          "ADD INDEX `ind_cardno` USING BTREE (`mcardno` ASC), " &
                                          "ADD INDEX `ind_auth` USING BTREE (`mauth` ASC)")

            ' Delivery masters get the same two columns, but placed after mcamt instead of mddate.
            ra = talderexUpdateDataStr("ALTER `txt_69_delivery_mst` - `mcardno`, `mauth`",
                                          "ALTER TABLE " & shopCode & ".`txt_69_delivery_mst` " &
                                          "ADD COLUMN `mcardno` VARCHAR(16) NULL DEFAULT NULL AFTER `mcamt`, " &
                                          "ADD COLUMN `mauth` VARCHAR(16) NULL DEFAULT NULL AFTER `mcardno`, " &
                                          "ADD INDEX `ind_cardno` USING BTREE (`mcardno` ASC), " &
                                          "ADD INDEX `ind_auth` USING BTREE (`mauth` ASC)")

            ' The four UPDATEs here turn NULL card and auth values into '' for both masters.
            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mcardno`",
                               "UPDATE `" & shopCode & "`.`txt_68_booking_mst` " &
                               "SET mcardno = '' WHERE mcardno IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - `mauth`",
                               "UPDATE `" & shopCode & "`.`txt_68_booking_mst` " &
                               "SET mauth = '' WHERE mauth IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_mst` - `mcardno`",
                               "UPDATE `" & shopCode & "`.`txt_69_delivery_mst` " &
                               "SET mcardno = '' WHERE mcardno IS NULL")

            ra = talderexUpdateDataStr("UPDATE `txt_69_delivery_mst` - `mauth`",
                               "UPDATE `" & shopCode & "`.`txt_69_delivery_mst` " &
                               "SET mauth = '' WHERE mauth IS NULL")

            ' Reads the EXTRA attribute of mnamt from information_schema, matching table_schema
            ' against shopCode as a string literal.
            sqlStr = "SELECT EXTRA FROM information_schema.COLUMNS WHERE " &
                     "table_schema = '" & shopCode & "' " &
                     "AND table_name = 'txt_68_booking_mst' AND COLUMN_NAME = 'mnamt'"

            dt = talderexDbsTool.GetListTable(sqlStr, 1, False)

            ' A Nothing table counts as zero rows, so the rebuild below only runs when the column
            ' was found.
            If If(dt Is Nothing, 0, dt.Rows.Count) <> 0 Then
                ' Both sides are lowercased, so the comparison ignores case. Only a column
                ' reported as VIRTUAL GENERATED is rebuilt.
                If dt.Rows(0)("EXTRA").ToString.ToLower = "VIRTUAL GENERATED".ToLower Then

                    ' Drops the generated column so that it can be added again as a stored DECIMAL
                    ' with the same name and position.
                    ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - mnamt DROP",
                                          "ALTER TABLE `" & shopCode & "`.`txt_68_booking_mst` " &
                                          "DROP COLUMN `mnamt`")

                    ra = talderexUpdateDataStr("ALTER `txt_68_booking_mst` - mnamt ADD",
                                               "ALTER TABLE `" & shopCode & "`.`txt_68_booking_mst` " &
                                               "ADD COLUMN `mnamt` DECIMAL(13,2) NULL DEFAULT NULL AFTER `mamt`")

                    ' This recalculation has no WHERE: after the re-add every row is NULL, so all
                    ' rows get the same VAT formula used earlier.
                    ra = talderexUpdateDataStr("UPDATE `txt_68_booking_mst` - mnamt",
                                               "UPDATE `" & shopCode & "`.`txt_68_booking_mst` " &
                                               "SET mnamt = IF((`mvatinclusive` = 'Y'),(`mamt` - `mdisc`),((`mamt` - `mdisc`) + `mvatamount`))")
                End If
            End If

            ' Adds mpost to txt_68_voucher_acc, placed after updated_at.
            ra = talderexUpdateDataStr("ALTER `txt_68_voucher_acc` - `mpost` ADD",
                                          "ALTER TABLE `" & shopCode & "`.`txt_68_voucher_acc` " &
                                          "ADD COLUMN `mpost` VARCHAR(6) NULL AFTER `updated_at`")

            ' Only reached when no earlier step let an exception escape. It gets the same schema
            ' name used by every statement above.
            CreateUpdateFlag(shopCode)


        Catch ex As Exception
            ' Every exception from the sequence ends up here, so no later step runs after a
            ' failure.
            talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Forwards the label and the SQL text to the form's default member and returns that member's
    ''' result. Every step in txt_structure goes through this one call.
    ''' </summary>
    Private Function talderexUpdateDataStr(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
