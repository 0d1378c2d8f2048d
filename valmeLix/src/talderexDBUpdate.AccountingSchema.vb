' Brings an accounting schema up to a newer layout by running a fixed sequence of SQL statements
' against the schema named by acc_db. It first reads the range-partition bounds of
' acc_40_paymentvoucher_mst and turns them into a partition clause. It then adds columns to sales
' voucher, debit note, credit note, voucher and pdc tables. Next it fills the new detail columns
' from their master rows, matching master mtno to detail dtno. It then creates helper and new
' voucher tables and partitions them with the clause captured at the start. Order matters: each
' fill reads columns added earlier, and every partition step reuses that first clause.
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Imports vallaDex

Partial Public Class talderexDBUpdate
    Inherits Form

    ''' <summary>
    ''' Runs every step in a fixed order with no return value; ra is assigned by each ExecSQL call
    ''' but never tested here, so a step that does not throw is followed by the next one whatever it
    ''' returned.
    ''' </summary>
    Private Sub acc_structure()
        ' One Try covers the whole method, so the first exception from any query, conversion or
        ' ExecSQL call skips every later step, including the partitioning and CreateUpdateFlag at
        ' the end.
        Try
            ' acc_db is concatenated straight into the SQL text as the schema qualifier; some
            ' statements wrap it in backticks and others do not, so it has to be an identifier
            ' that works both ways.
            Dim acc_db = talderexDatabaseName("acc", False, "")
            Dim physical_path = ""

            'PARTITION
            Dim pvalues As DataTable = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            ' parstr is built once here and reused later as the body of PARTITION BY RANGE for the
            ' new tables, so they get the same bounds as acc_40_paymentvoucher_mst.
            Dim parstr As String = String.Empty
            ' When the query gives Nothing or no rows, for example when that table is not
            ' partitioned, parstr stays empty and the later partition statements receive an empty
            ' list.
            If Not pvalues Is Nothing AndAlso pvalues.Rows.Count > 0 Then
                ' Rows arrive ordered by PARTITION_ORDINAL_POSITION, which keeps the ascending
                ' bounds in the order that range partitioning requires.
                For Each dr As DataRow In pvalues.Rows
                    parstr &= "PARTITION " & dr("PARTITION_NAME") & " VALUES LESS THAN "
                    ' PARTITION_DESCRIPTION holds the upper bound as text; it is lowercased only
                    ' for the comparison below, and the unchanged value is what gets appended.
                    Dim val As String = dr("PARTITION_DESCRIPTION").ToString.ToLower
                    ' MAXVALUE is matched without regard to case and written bare, with no
                    ' parentheses and no trailing separator, which fits because MySQL accepts it
                    ' only as the last range partition.
                    If val = "MAXVALUE".ToLower Then
                        parstr &= dr("PARTITION_DESCRIPTION")
                    Else
                        ' A numeric bound is wrapped in parentheses and always followed by ", "
                        ' for the next entry. A separator left after a final numeric bound is
                        ' trimmed once the loop ends. Example: rows (p1,
                        ' 738000) and (p2, MAXVALUE) give "PARTITION p1 VALUES LESS THAN (738000),
                        ' PARTITION p2 VALUES LESS THAN MAXVALUE".
                        parstr &= "(" & dr("PARTITION_DESCRIPTION") & "), "
                    End If
                Next dr
                parstr = parstr.TrimEnd(","c, " "c)
            End If
            '---------------------

            ra = ExecSQL("ALTER `acc_57_salesvoucher_mst` - `mnamt`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_mst` " & _
                "ADD COLUMN `mnamt` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mamt`")
            ' Placed after mvatpercent, so that column must already exist on the table; existing
            ' rows read 0 through the DEFAULT.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_mst` - `mvatitem`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_mst` " & _
                "ADD COLUMN `mvatitem` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mvatpercent`")
            ' With no AFTER clause the column is appended at the end of the table; existing rows
            ' read 'N'.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_mst` - `mvatinclusive`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_mst` " & _
                "ADD COLUMN `mvatinclusive` CHAR(1) NULL DEFAULT 'N'")
            ' vunit is added after vexpl here, and the CHANGE statement further down keeps it in
            ' that place.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_det` - `vunit`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_det` " & _
                "ADD COLUMN `vunit` VARCHAR(15) NULL AFTER `vexpl`")
            ' vqtyvatpercent first lands after dispvsno, and vqtyvatamt follows it on the next
            ' step; both are moved by the CHANGE statement below.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_det` - `vqtyvatpercent`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_det` " & _
                "ADD COLUMN `vqtyvatpercent` VARCHAR(15) NULL AFTER `dispvsno`")
            ra = ExecSQL("ALTER `acc_57_salesvoucher_det` - `vqtyvatamt`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_det` " & _
                "ADD COLUMN `vqtyvatamt` VARCHAR(15) NULL AFTER `vqtyvatpercent`")
            ' vgamt has to exist before the CHANGE statement below, because that statement places
            ' vqtyvatpercent directly after it.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_det` - `vgamt`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_det` " & _
                "ADD COLUMN `vgamt` VARCHAR(15) NULL DEFAULT NULL AFTER `vrate`")
            ' Reorders without changing the types. vunit stays after vexpl, vqtyvatpercent moves
            ' directly after vgamt, and vqtyvatamt follows it. That gives vrate, vgamt,
            ' vqtyvatpercent, vqtyvatamt in a row. It relies on the four additions just above
            ' having run.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_det` - CHANGE", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_det` " & _
                "CHANGE COLUMN `vunit` `vunit` VARCHAR(15) NULL DEFAULT NULL AFTER `vexpl`, " & _
                "CHANGE COLUMN `vqtyvatpercent` `vqtyvatpercent` VARCHAR(15) NULL DEFAULT NULL AFTER `vgamt`, " & _
                "CHANGE COLUMN `vqtyvatamt` `vqtyvatamt` VARCHAR(15) NULL DEFAULT NULL AFTER `vqtyvatpercent`")
            ' One ALTER adds both columns and their indexes, so MySQL applies all four clauses or
            ' none of them. The columns start as NULL, which the default-code fills further down
            ' depend on, since those fill only rows where the column is NULL.
            ra = ExecSQL("ALTER `acc_57_salesvoucher_mst` - `mccode`, `mbcode`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_mst` " & _
                "ADD COLUMN `mccode` VARCHAR(12) NULL AFTER `scode`, " &
                "ADD COLUMN `mbcode` VARCHAR(12) NULL AFTER `mccode`, " &
                "ADD INDEX `ind_mccode` (`mccode` ASC), " &
                "ADD INDEX `ind_mbcode` USING BTREE (`mbcode` ASC)")
            '-------------------------------------
            ra = ExecSQL("ALTER `acc_63_debitnote_mst` - `mvatitem`, `mvatinclusive`", "ALTER TABLE " & acc_db & ".`acc_63_debitnote_mst` " & _
                "ADD COLUMN `mvatitem` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mvatpercent`, " & _
                "ADD COLUMN `mvatinclusive` CHAR(1) NULL DEFAULT 'N'")
            ' The debit note detail gets vunit on its own, then the three VAT columns in one
            ' statement. Unlike the sales detail, no reordering step follows, so vqtyvatpercent
            ' stays after dispvsno.
            ra = ExecSQL("ALTER `acc_63_debitnote_det` - `vunit`", "ALTER TABLE " & acc_db & ".`acc_63_debitnote_det` " & _
                "ADD COLUMN `vunit` VARCHAR(15) NULL AFTER `vexpl`")
            ' MySQL works through the clauses of one ALTER in order, so vqtyvatamt can be placed
            ' after vqtyvatpercent, which is added earlier in the same statement.
            ra = ExecSQL("ALTER `acc_63_debitnote_det` - `vqtyvatpercent`, `vqtyvatamt`, `vgamt`", "ALTER TABLE " & acc_db & ".`acc_63_debitnote_det` " & _
                "ADD COLUMN `vqtyvatpercent` VARCHAR(15) NULL AFTER `dispvsno`, " & _
                "ADD COLUMN `vqtyvatamt` VARCHAR(15) NULL AFTER `vqtyvatpercent`, " & _
                "ADD COLUMN `vgamt` VARCHAR(15) NULL DEFAULT NULL AFTER `vrate`")
            '-------------------------------------
            ra = ExecSQL("ALTER `acc_64_creditnote_mst` - `mvatitem`, `mvatinclusive`", "ALTER TABLE " & acc_db & ".`acc_64_creditnote_mst` " & _
                "ADD COLUMN `mvatitem` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mvatpercent`, " & _
                "ADD COLUMN `mvatinclusive` CHAR(1) NULL DEFAULT 'N'")
            ' The credit note detail follows exactly the debit note pattern: vunit first, then
            ' vqtyvatpercent, vqtyvatamt and vgamt in a single ALTER.
            ra = ExecSQL("ALTER `acc_64_creditnote_det` - `vunit`", "ALTER TABLE " & acc_db & ".`acc_64_creditnote_det` " & _
                "ADD COLUMN `vunit` VARCHAR(15) NULL AFTER `vexpl`")
            ra = ExecSQL("ALTER `acc_64_creditnote_det` - `vqtyvatpercent`, `vqtyvatamt`, `vgamt`", "ALTER TABLE " & acc_db & ".`acc_64_creditnote_det` " & _
                "ADD COLUMN `vqtyvatpercent` VARCHAR(15) NULL AFTER `dispvsno`, " & _
                "ADD COLUMN `vqtyvatamt` VARCHAR(15) NULL AFTER `vqtyvatpercent`, " & _
                "ADD COLUMN `vgamt` VARCHAR(15) NULL DEFAULT NULL AFTER `vrate`")
            '--------------------------------------
            '-------------------------------------
            ra = ExecSQL("ALTER `acc_40_paymentvoucher_det` - `dino`, `ddate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_40_paymentvoucher_det` " & _
                "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " & _
                "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ' As with acc_40 just above, ddate is NOT NULL with DEFAULT '2000-01-01', so every
            ' existing row starts with that date. The count checks further down look for exactly
            ' that value before copying mdate from the master. dino and dpost start as NULL and
            ' are filled by the updates that follow.
            ra = ExecSQL("ALTER `acc_41_receiptvoucher_det` - `dino`, `ddate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_41_receiptvoucher_det` " & _
                "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " & _
                "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ' The journal voucher detail gets the same three columns in the same positions as the
            ' payment and receipt details.
            ra = ExecSQL("ALTER `acc_42_journalvoucher_det` - `dino`, `ddate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_42_journalvoucher_det` " & _
                "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " & _
                "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ' acc_43 gets dexpl and dpost but no dino or ddate, so it takes part only in the dpost
            ' fill and in the later dexpl fill.
            ra = ExecSQL("ALTER `acc_43_accountsopening_det` - `dexpl`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_43_accountsopening_det` " & _
                "ADD COLUMN `dexpl` VARCHAR(150) AFTER `dlcode`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")

            ' acc_44 and acc_45 get the same three columns as acc_40 to acc_42, so they join the
            ' dino, dpost and ddate fills below.
            ra = ExecSQL("ALTER `acc_44_oppdcpayment_det` - `dino`, `ddate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_44_oppdcpayment_det` " & _
                "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " & _
                "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_45_oppdcreceipt_det` - `dino`, `ddate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_45_oppdcreceipt_det` " & _
                "ADD COLUMN `dino` VARCHAR(15) AFTER `dsno`, " & _
                "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ' From acc_46 through acc_53 only dpost is added, after dispsno, so these tables take
            ' part only in the dpost fill.
            ra = ExecSQL("ALTER `acc_46_pdcpaiddeposit_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_46_pdcpaiddeposit_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_47_pdcpaidhold_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_47_pdcpaidhold_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_48_pdcpaidcancel_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_48_pdcpaidcancel_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_49_pdcpaidreturn_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_49_pdcpaidreturn_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_50_pdcrecddeposit_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_50_pdcrecddeposit_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_51_pdcrecdhold_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_51_pdcrecdhold_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_52_pdcrecdcancel_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_52_pdcrecdcancel_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ' This is the last of the dpost-only additions; each of these detail tables needs a
            ' dispsno column for the AFTER clause to succeed.
            ra = ExecSQL("ALTER `acc_53_pdcrecdreturn_det` - `dpost`", "ALTER TABLE " & acc_db & ".`acc_53_pdcrecdreturn_det` " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")

            ' acc_55 and acc_56 name the pair dmino and dmdate and place it after drno. The later
            ' fills take the values from mino and mdate of the matching master.
            ra = ExecSQL("ALTER `acc_55_paymentvoucher_det` - `dmino`, `dmdate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_55_paymentvoucher_det` " & _
                "ADD COLUMN `dmino` VARCHAR(15) AFTER `drno`, " & _
                "ADD COLUMN `dmdate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dmino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")
            ra = ExecSQL("ALTER `acc_56_receiptvoucher_det` - `dmino`, `dmdate`, `dpost`", "ALTER TABLE " & acc_db & ".`acc_56_receiptvoucher_det` " & _
                "ADD COLUMN `dmino` VARCHAR(15) AFTER `drno`, " & _
                "ADD COLUMN `dmdate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dmino`, " & _
                "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`")

            ' Fills dino from the master's mino, joining master mtno to detail dtno. Only rows
            ' where dino is NULL or empty change, so a rerun keeps values already set. The INNER
            ' JOIN leaves detail rows without a matching master untouched. Example: a detail row
            ' with dtno T1 and no dino takes the mino of the master whose mtno is T1.
            ra = ExecSQL("UPDATE `acc_40_paymentvoucher_det` - `dino`", "UPDATE " & acc_db & ".`acc_40_paymentvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_40_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dino = mst.mino " &
                "WHERE det.dino IS NULL OR det.dino = ''")
            ' Same fill for the receipt detail, relying on the dino column added to acc_41 above.
            ra = ExecSQL("UPDATE `acc_41_receiptvoucher_det` - `dino`", "UPDATE " & acc_db & ".`acc_41_receiptvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_41_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dino = mst.mino " &
                "WHERE det.dino IS NULL OR det.dino = ''")
            ra = ExecSQL("UPDATE `acc_42_journalvoucher_det` - `dino`", "UPDATE " & acc_db & ".`acc_42_journalvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_42_journalvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dino = mst.mino " &
                "WHERE det.dino IS NULL OR det.dino = ''")
            ' The acc_44 and acc_45 fills need the dino columns added to those tables earlier;
            ' without them MySQL rejects the statement as naming an unknown column.
            ra = ExecSQL("UPDATE `acc_44_oppdcpayment_det` - `dino`", "UPDATE " & acc_db & ".`acc_44_oppdcpayment_det` det " &
                "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_44_oppdcpayment_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dino = mst.mino " &
                "WHERE det.dino IS NULL OR det.dino = ''")
            ra = ExecSQL("UPDATE `acc_45_oppdcreceipt_det` - `dino`", "UPDATE " & acc_db & ".`acc_45_oppdcreceipt_det` det " &
                "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_45_oppdcreceipt_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dino = mst.mino " &
                "WHERE det.dino IS NULL OR det.dino = ''")

            ' Copies the master's mpost into dpost through the same join, again only where dpost
            ' is NULL or empty. A detail row that already has a dpost keeps it, even if its
            ' master's mpost differs.
            ra = ExecSQL("UPDATE `acc_40_paymentvoucher_det` - `dpost`", "UPDATE " & acc_db & ".`acc_40_paymentvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_40_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_41_receiptvoucher_det` - `dpost`", "UPDATE " & acc_db & ".`acc_41_receiptvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_41_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_42_journalvoucher_det` - `dpost`", "UPDATE " & acc_db & ".`acc_42_journalvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_42_journalvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ' This is the only dpost fill for acc_43; its dexpl is filled later, after the date
            ' fixes.
            ra = ExecSQL("UPDATE `acc_43_accountsopening_det` - `dpost`", "UPDATE " & acc_db & ".`acc_43_accountsopening_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_43_accountsopening_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")

            ' The acc_44 and acc_45 dpost fills use the same join and the same empty-only rule as
            ' the voucher tables above.
            ra = ExecSQL("UPDATE `acc_44_oppdcpayment_det` - `dpost`", "UPDATE " & acc_db & ".`acc_44_oppdcpayment_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_44_oppdcpayment_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_45_oppdcreceipt_det` - `dpost`", "UPDATE " & acc_db & ".`acc_45_oppdcreceipt_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_45_oppdcreceipt_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ' The pdc tables acc_46 to acc_53 repeat the pattern. Each needs a master table of the
            ' matching name with mtno and mpost columns.
            ra = ExecSQL("UPDATE `acc_46_pdcpaiddeposit_det` - `dpost`", "UPDATE " & acc_db & ".`acc_46_pdcpaiddeposit_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_46_pdcpaiddeposit_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_47_pdcpaidhold_det` - `dpost`", "UPDATE " & acc_db & ".`acc_47_pdcpaidhold_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_47_pdcpaidhold_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_48_pdcpaidcancel_det` - `dpost`", "UPDATE " & acc_db & ".`acc_48_pdcpaidcancel_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_48_pdcpaidcancel_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_49_pdcpaidreturn_det` - `dpost`", "UPDATE " & acc_db & ".`acc_49_pdcpaidreturn_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_49_pdcpaidreturn_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ' The received-side pdc tables from acc_50 onward follow the same join and rule as the
            ' paid-side ones before them.
            ra = ExecSQL("UPDATE `acc_50_pdcrecddeposit_det` - `dpost`", "UPDATE " & acc_db & ".`acc_50_pdcrecddeposit_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_50_pdcrecddeposit_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_51_pdcrecdhold_det` - `dpost`", "UPDATE " & acc_db & ".`acc_51_pdcrecdhold_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_51_pdcrecdhold_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_52_pdcrecdcancel_det` - `dpost`", "UPDATE " & acc_db & ".`acc_52_pdcrecdcancel_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_52_pdcrecdcancel_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_53_pdcrecdreturn_det` - `dpost`", "UPDATE " & acc_db & ".`acc_53_pdcrecdreturn_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_53_pdcrecdreturn_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")

            ' acc_55 and acc_56 take dpost by the same rule; their dmino is filled further down
            ' rather than in the dino group above.
            ra = ExecSQL("UPDATE `acc_55_paymentvoucher_det` - `dpost`", "UPDATE " & acc_db & ".`acc_55_paymentvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_55_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")
            ra = ExecSQL("UPDATE `acc_56_receiptvoucher_det` - `dpost`", "UPDATE " & acc_db & ".`acc_56_receiptvoucher_det` det " &
                "INNER JOIN (SELECT mtno, mpost FROM " & acc_db & ".`acc_56_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                "SET det.dpost = mst.mpost " &
                "WHERE det.dpost IS NULL OR det.dpost = ''")

            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_40_paymentvoucher_det", "ddate = '2000-01-01'", False).ToString)
            ' The count asks how many rows still hold the placeholder date given to ddate when it
            ' was added. Val turns the returned text into a number, and text that does not start
            ' with digits gives 0, which skips the update.
            If countInt > 0 Then
                ' This statement has no WHERE clause. Once any placeholder row exists, every
                ' detail row with a matching master has ddate overwritten with the master's mdate,
                ' not only the placeholder rows. Example: if 1 of 500 rows still reads 2000-01-01,
                ' all 500 joined rows are rewritten. A count of 0 leaves the table untouched.
                ra = ExecSQL("UPDATE `acc_40_paymentvoucher_det` - `ddate`", "UPDATE " & acc_db & ".`acc_40_paymentvoucher_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_40_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.ddate = mst.mdate")
            End If

            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_41_receiptvoucher_det", "ddate = '2000-01-01'", False).ToString)
            ' Same count-then-copy for the receipt detail, whose rows got the placeholder from the
            ' same ALTER pattern.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_41_receiptvoucher_det` - `ddate`", "UPDATE " & acc_db & ".`acc_41_receiptvoucher_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_41_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.ddate = mst.mdate")
            End If
            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_42_journalvoucher_det", "ddate = '2000-01-01'", False).ToString)
            ' Same step for the journal detail; rows whose dtno has no master keep the placeholder
            ' date because of the INNER JOIN.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_42_journalvoucher_det` - `ddate`", "UPDATE " & acc_db & ".`acc_42_journalvoucher_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_42_journalvoucher_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.ddate = mst.mdate")
            End If
            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_44_oppdcpayment_det", "ddate = '2000-01-01'", False).ToString)
            ' acc_44 uses the same rule; a rerun after all dates are fixed finds a count of 0 and
            ' does nothing.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_44_oppdcpayment_det` - `ddate`", "UPDATE " & acc_db & ".`acc_44_oppdcpayment_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_44_oppdcpayment_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.ddate = mst.mdate")
            End If
            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_45_oppdcreceipt_det", "ddate = '2000-01-01'", False).ToString)
            ' acc_45 finishes the ddate group; acc_43 and the pdc tables have no ddate and are not
            ' part of it.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_45_oppdcreceipt_det` - `ddate`", "UPDATE " & acc_db & ".`acc_45_oppdcreceipt_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_45_oppdcreceipt_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.ddate = mst.mdate")
            End If
            '--------------------------------------

            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_55_paymentvoucher_det", "dmdate = '2000-01-01'", False).ToString)
            ' For acc_55 the placeholder lives in dmdate, so that is the column counted and then
            ' copied from the master's mdate.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_55_paymentvoucher_det` - `dmdate`", "UPDATE " & acc_db & ".`acc_55_paymentvoucher_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_55_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.dmdate = mst.mdate")
            End If
            '--------------------------------------
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_56_receiptvoucher_det", "dmdate = '2000-01-01'", False).ToString)
            ' acc_56 follows the same dmdate rule, again rewriting every joined row once any
            ' placeholder row is found.
            If countInt > 0 Then
                ra = ExecSQL("UPDATE `acc_56_receiptvoucher_det` - `dmdate`", "UPDATE " & acc_db & ".`acc_56_receiptvoucher_det` det " &
                        "INNER JOIN (SELECT mtno, mdate FROM " & acc_db & ".`acc_56_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                        "SET det.dmdate = mst.mdate")
            End If
            '--------------------------------------

            ra = ExecSQL("UPDATE `acc_43_accountsopening_det` - `dexpl`", "UPDATE " & acc_db & ".`acc_43_accountsopening_det` det " &
                    "INNER JOIN (SELECT mtno, mexpl FROM " & acc_db & ".`acc_43_accountsopening_mst`) mst ON mst.mtno = det.dtno " &
                    "SET det.dexpl = mst.mexpl " & _
                    "WHERE det.dexpl IS NULL OR det.dexpl = ''")
            '--------------------------------------

            ra = ExecSQL("UPDATE `acc_55_paymentvoucher_det` - `dmino`", "UPDATE " & acc_db & ".`acc_55_paymentvoucher_det` det " &
                    "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_55_paymentvoucher_mst`) mst ON mst.mtno = det.dtno " &
                    "SET det.dmino = mst.mino " & _
                    "WHERE det.dmino IS NULL OR det.dmino = ''")
            ' Like the acc_43 dexpl fill and the acc_55 step just before, this fills only empty or
            ' NULL dmino values from the master's mino, so values already present survive a rerun.
            ra = ExecSQL("UPDATE `acc_56_receiptvoucher_det` - `dmino`", "UPDATE " & acc_db & ".`acc_56_receiptvoucher_det` det " &
                    "INNER JOIN (SELECT mtno, mino FROM " & acc_db & ".`acc_56_receiptvoucher_mst`) mst ON mst.mtno = det.dtno " &
                    "SET det.dmino = mst.mino " & _
                    "WHERE det.dmino IS NULL OR det.dmino = ''")
            '-----------------------------------------
            Dim lcode As String = String.Empty
            ' Reads the default code stored in def_0000_defaults under fldgroup 0014 with
            ' description Cash; an empty result skips the update.
            lcode = talderexDbsTool.talderexScalarDataValue("fldvalue", "def_0000_defaults", "fldgroup ='0014' AND flddescription = 'Cash'", False)
            If (lcode.Length > 0) Then
                ' Only rows whose mccode is NULL take the default; rows holding any value, even an
                ' empty string, keep it. EscapeString escapes quote and backslash characters so
                ' the code can sit inside the quoted literal.
                ra = ExecSQL("UPDATE `acc_57_salesvoucher_mst` - `mccode`", "UPDATE " & acc_db & ".`acc_57_salesvoucher_mst` " &
                "SET mccode = '" & MySqlHelper.EscapeString(lcode) & "' WHERE mccode IS NULL")
            End If

            '-------------------------------------
            lcode = talderexDbsTool.talderexScalarDataValue("fldvalue", "def_0000_defaults", "fldgroup ='0014' AND flddescription = 'Bank'", False)
            ' The same lookup with description Bank supplies the value for mbcode, and lcode is
            ' reused for it.
            If (lcode.Length > 0) Then
                ' Fills mbcode by the NULL-only rule used for mccode, so both columns added
                ' together above receive their defaults independently.
                ra = ExecSQL("UPDATE `acc_57_salesvoucher_mst` - `mbcode`", "UPDATE " & acc_db & ".`acc_57_salesvoucher_mst` " &
                        "SET mbcode = '" & MySqlHelper.EscapeString(lcode) & "' WHERE mbcode IS NULL")
            End If

            '---------------------

            ra = ExecSQL("ALTER `acc_57_salesvoucher_mst` - CHANGE `mlpono`", "ALTER TABLE " & acc_db & ".`acc_57_salesvoucher_mst` " & _
                    "CHANGE COLUMN `mlpono` `mlpono` VARCHAR(20) NULL DEFAULT NULL ")
            '---------------------
            Dim qry As String
            ' parCount is reassigned before each partition check below, so no value carries over
            ' from one table to the next.
            Dim parCount As Integer = 0
            ' cdate is part of both the primary key and the unique key, so one ctno can appear
            ' once per cdate. IF NOT EXISTS leaves a table from an earlier run, and its rows, as
            ' they are.
            qry = "CREATE TABLE IF NOT EXISTS `" & acc_db & "`.`acc_40_paymentvoucher_cst` ( " & _
                "`dautono` int(11) NOT NULL AUTO_INCREMENT, " & _
                "`ctno` varchar(15) NOT NULL, " & _
                "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`cvdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "PRIMARY KEY (`dautono`,`cdate`), " & _
                "UNIQUE KEY `cst_UNIQUE` (`ctno`,`cdate`), " & _
                "KEY `ind_cvdate` (`cvdate`) " & _
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ra = ExecSQL("CREATE `acc_40_paymentvoucher_cst`", qry)

            ' Seeding happens only while the table is empty, so a rerun never adds a second copy
            ' of the master rows. The count uses the same Val conversion as above.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_40_paymentvoucher_cst", "", False).ToString())
            If countInt = 0 Then
                ' Each master row gives one row: mtno becomes ctno, and mdate is copied into both
                ' cdate and cvdate, while dautono and updated_at come from their defaults.
                ' Example: a master row with mtno T1 and date D yields (T1, D, D).
                ra = ExecSQL("INSERT `acc_40_paymentvoucher_cst`", "INSERT INTO " & acc_db & ".`acc_40_paymentvoucher_cst` (`ctno`, `cdate`, `cvdate`) (SELECT mtno, mdate, mdate FROM " & acc_db & ".`acc_40_paymentvoucher_mst`)")
            End If
            '-------------------------------------

            qry = "CREATE TABLE IF NOT EXISTS " & acc_db & ".`acc_41_receiptvoucher_cst` ( " & _
                "`dautono` int(11) NOT NULL AUTO_INCREMENT, " & _
                "`ctno` varchar(15) NOT NULL, " & _
                "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`cvdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "PRIMARY KEY (`dautono`,`cdate`), " & _
                "UNIQUE KEY `cst_UNIQUE` (`ctno`,`cdate`), " & _
                "KEY `ind_cvdate` (`cvdate`) " & _
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Same layout for the receipt voucher, with the same keys and defaults as the payment
            ' table above.
            ra = ExecSQL("CREATE `acc_41_receiptvoucher_cst`", qry)

            ' Seeded from acc_41_receiptvoucher_mst only when empty, by the same rule as the
            ' payment table.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_41_receiptvoucher_cst", "", False).ToString())
            If countInt = 0 Then
                ra = ExecSQL("INSERT `acc_41_receiptvoucher_cst`", "INSERT INTO " & acc_db & ".`acc_41_receiptvoucher_cst` (`ctno`, `cdate`, `cvdate`) (SELECT mtno, mdate, mdate FROM " & acc_db & ".`acc_41_receiptvoucher_mst`)")
            End If
            '-------------------------------------

            qry = "CREATE TABLE IF NOT EXISTS " & acc_db & ".`acc_42_journalvoucher_cst` ( " & _
                "`dautono` int(11) NOT NULL AUTO_INCREMENT, " & _
                "`ctno` varchar(15) NOT NULL, " & _
                "`cdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`cvdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "PRIMARY KEY (`dautono`,`cdate`), " & _
                "UNIQUE KEY `cst_UNIQUE` (`ctno`,`cdate`), " & _
                "KEY `ind_cvdate` (`cvdate`) " & _
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Same layout for the journal voucher.
            ra = ExecSQL("CREATE `acc_42_journalvoucher_cst`", qry)

            ' The journal table is seeded from acc_42_journalvoucher_mst under the same empty-only
            ' condition.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "acc_42_journalvoucher_cst", "", False).ToString())
            If countInt = 0 Then
                ra = ExecSQL("INSERT `acc_42_journalvoucher_cst`", "INSERT INTO " & acc_db & ".`acc_42_journalvoucher_cst` (`ctno`, `cdate`, `cvdate`) (SELECT mtno, mdate, mdate FROM " & acc_db & ".`acc_42_journalvoucher_mst`)")
            End If

            '------------------------------------
            qry = "CREATE TABLE `" & acc_db & "`.`acc_95_quotation_det` ( " & _
                "`dautono` int(11) unsigned NOT NULL DEFAULT '1', " & _
                "`dtno` varchar(15) NOT NULL DEFAULT '9550-00000000', " & _
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                "`vexpl` text, " & _
                "`vunit` varchar(15) NOT NULL DEFAULT '', " & _
                "`vqty` varchar(15) NOT NULL DEFAULT '', " & _
                "`vrate` varchar(15) NOT NULL DEFAULT '', " & _
                "`vgamt` varchar(15) NOT NULL DEFAULT '', " & _
                "`vqtyvatpercent` varchar(15) NOT NULL DEFAULT '', " & _
                "`vqtyvatamt` varchar(15) NOT NULL DEFAULT '', " & _
                "`vamt` varchar(15) NOT NULL DEFAULT '', " & _
                "`dispvsno` varchar(2) NOT NULL DEFAULT '', " & _
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`) USING BTREE, " & _
                "UNIQUE KEY `dautono_UNIQUE` (`dautono`) " & _
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' The quotation detail is not partitioned here. Its unique keys are (dtno, dsno) and
            ' dautono alone, so it takes no part in the partition step that follows.
            ra = ExecSQL("CREATE `acc_95_quotation_det`", qry)
            '-----------------------------------
            qry = "CREATE TABLE `" & acc_db & "`.`acc_95_quotation_mst` ( " & _
                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " & _
                "`mtno` varchar(15) NOT NULL DEFAULT '9550-00000000', " & _
                "`mino` varchar(15) NOT NULL DEFAULT '', " & _
                "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`mcash` varchar(6) NOT NULL DEFAULT '', " & _
                "`mpost` varchar(6) NOT NULL DEFAULT '', " & _
                "`mcode` varchar(12) NOT NULL DEFAULT '', " & _
                "`scode` varchar(12) NOT NULL DEFAULT '', " & _
                "`mccode` varchar(12) NOT NULL DEFAULT '', " & _
                "`mbcode` varchar(12) NOT NULL DEFAULT '', " & _
                "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                "`mamt` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mnamt` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mdisc` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mramt` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mpamt` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mtime` time NOT NULL DEFAULT '00:00:00', " & _
                "`wdate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`mlpono` varchar(20) NOT NULL DEFAULT '', " & _
                "`mlpodate` date NOT NULL DEFAULT '2000-01-01', " & _
                "`mupdateflag` varchar(20) NOT NULL DEFAULT '', " & _
                "`mcounter` char(2) NOT NULL DEFAULT '50', " & _
                "`muser` varchar(12) NOT NULL DEFAULT '', " & _
                "`mledger` char(2) NOT NULL DEFAULT '', " & _
                "`mprintflag` smallint(2) NOT NULL DEFAULT '0', " & _
                "`mvatpercent` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mvatitem` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mvatamount` decimal(13,2) NOT NULL DEFAULT '0', " & _
                "`mvatinclusive` char(1) NOT NULL DEFAULT 'N', " & _
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " & _
                "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " & _
                "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " & _
                "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`), " & _
                "KEY `ind_cash` (`mcash`) USING BTREE, " & _
                "KEY `ind_time` (`mtime`) USING BTREE, " & _
                "KEY `ind_wdate` (`wdate`) USING BTREE, " & _
                "KEY `ind_counter` (`mcounter`) USING BTREE, " & _
                "KEY `ind_user` (`muser`) USING BTREE, " & _
                "KEY `ind_mino` (`mino`), " & _
                "KEY `ind_lpono` (`mlpono`) USING BTREE, " & _
                "KEY `ind_lpodate` (`mlpodate`) USING BTREE, " & _
                "KEY `ind_date` (`mdate`), " & _
                "KEY `ind_scode` (`scode`), " & _
                "KEY `ind_mcode` (`mcode`) USING BTREE, " & _
                "KEY `ind_mledger` (`mledger`) USING BTREE, " & _
                "KEY `ind_mpost` (`mpost`) USING BTREE, " & _
                "KEY `ind_mccode` (`mccode`), " & _
                "KEY `ind_mbcode` (`mbcode`) USING BTREE, " & _
                "KEY `ind_note` (`mnote`) USING BTREE " & _
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Every unique key of the quotation master includes mdate. MySQL requires each unique
            ' key on a partitioned table to include all columns of the partition expression, and
            ' that is what lets the to_days(mdate) partitioning below succeed.
            ra = ExecSQL("CREATE `acc_95_quotation_mst`", qry)

            ' Counts the named partitions of the new table; a nonzero count means it was
            ' partitioned on an earlier run.
            parCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" &
                                                acc_db & "' AND TABLE_NAME = 'acc_95_quotation_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            ' Partitioning only when none exist keeps a rerun from replacing bounds that are
            ' already set.
            If parCount = 0 Then
                ' Uses parstr from the start of the method, so the quotation master gets the same
                ' bounds as acc_40_paymentvoucher_mst. With the example rows in the comment near
                ' the top, a date whose to_days value is below 738000 goes to p1 and any later
                ' date to p2.
                ra = ExecSQL("ALTER `acc_95_quotation_mst` - partition", "ALTER TABLE `" & acc_db & "`.`acc_95_quotation_mst` PARTITION BY RANGE (to_days(mdate)) (" & parstr & ")")
            End If
            '------------------------------------

            qry = "CREATE TABLE IF NOT EXISTS `" & acc_db & "`.`acc_17_cash_mst` (" &
                "`mautono` int(10) unsigned NOT NULL DEFAULT 1, " &
                "`mtno` varchar(15) NOT NULL DEFAULT '1750-00000001', " &
                "`mino` varchar(15) NOT NULL DEFAULT '', " &
                "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                "`ecode` varchar(12) NOT NULL DEFAULT '', " &
                "`mnote` varchar(100) NOT NULL DEFAULT '', " & _
                "`d1` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d10` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d100` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d1000` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d20` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d200` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d5` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d50` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`d500` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`f10` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`f25` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`f5` smallint(6) unsigned NOT NULL DEFAULT 0, " &
                "`f50` smallint(6) unsigned NOT NULL DEFAULT 0, " & _
                "`cashamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`depamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`balamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                "`wdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                "`muser` varchar(12) NOT NULL DEFAULT '', " &
                "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " & _
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "PRIMARY KEY (`mtno`, `mdate`), " &
                "UNIQUE KEY `mautono_UNIQUE` (`mautono`, `mdate`) USING BTREE, " &
                "UNIQUE KEY `mino_UNIQUE` (`mino`, `mdate`) USING BTREE, " &
                "UNIQUE KEY `day_unique` (`mdate`, `mcode`, `mpost`) USING BTREE, " &
                "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                "KEY `ind_ecode` (`ecode`) USING BTREE, " &
                "KEY `ind_mpost` (`mpost`) USING BTREE " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' day_unique allows one row per combination of mdate, mcode and mpost; since mpost
            ' defaults to 'Post', two rows for the same date and code need different mpost values.
            ' The primary key and every unique key include mdate, which the partitioning that
            ' follows requires.
            ra = ExecSQL("CREATE `acc_17_cash_mst`", qry)

            ' Same partition count for the cash table, taken after its CREATE so the table is sure
            ' to exist.
            parCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" &
                                                acc_db & "' AND TABLE_NAME = 'acc_17_cash_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If parCount = 0 Then
                ' Gives the cash table the same range bounds from parstr, keyed on to_days(mdate).
                ra = ExecSQL("ALTER `acc_17_cash_mst` - partition", "ALTER TABLE `" & acc_db & "`.`acc_17_cash_mst` PARTITION BY RANGE (to_days(mdate)) (" & parstr & ")")
            End If
            '-----------------------------------
            ra = ExecSQL("CREATE `acc_c8_purchasevoucher_mst`", "CREATE TABLE IF NOT EXISTS " & acc_db & ".`acc_c8_purchasevoucher_mst` ( " &
                    "`mautono` int(11) unsigned NOT NULL, " &
                    "`mtno` varchar(15) NOT NULL DEFAULT '', " &
                    "`mino` varchar(15) NOT NULL DEFAULT '', " &
                    "`mdate` date NOT NULL DEFAULT '2000-01-01', " &
                    "`mcash` varchar(10) DEFAULT NULL, " &
                    "`mpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                    "`mcode` varchar(12) NOT NULL DEFAULT '', " &
                    "`mexpl` varchar(150) DEFAULT NULL, " &
                    "`mchequeno` varchar(15) DEFAULT NULL, " &
                    "`mchequedate` date DEFAULT NULL, " &
                    "`mchequedetail` varchar(100) DEFAULT NULL, " &
                    "`mamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                    "`mvatamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                    "`mnamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                    "`mramt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                    "`mtime` time NOT NULL DEFAULT '00:00:00', " &
                    "`mwdate` date NOT NULL DEFAULT '2000-01-01', " &
                    "`mcounter` char(2) NOT NULL DEFAULT '50', " &
                    "`muser` varchar(12) NOT NULL DEFAULT '', " &
                    "`mledger` char(2) DEFAULT NULL, " &
                    "`mprintflag` smallint(2) NOT NULL DEFAULT '0', " &
                    "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                    "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                    "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE, " &
                    "UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE, " &
                    "UNIQUE KEY `mautono_UNIQUE` (`mautono`,`mdate`) USING BTREE, " &
                    "KEY `ind_time` (`mtime`) USING BTREE, " &
                    "KEY `ind_wdate` (`mwdate`) USING BTREE, " &
                    "KEY `ind_counter` (`mcounter`) USING BTREE, " &
                    "KEY `ind_user` (`muser`) USING BTREE, " &
                    "KEY `ind_mcode` (`mcode`) USING BTREE, " &
                    "KEY `ind_mpost` (`mpost`) USING BTREE, " &
                    "KEY `ind_note` (`mexpl`) USING BTREE, " &
                    "KEY `ind_date` (`mdate`) USING BTREE " &
                    ") ENGINE=InnoDB DEFAULT CHARSET=utf8")
            '----------------------------------------
            ra = ExecSQL("CREATE `acc_c8_purchasevoucher_det`", "CREATE TABLE IF NOT EXISTS " & acc_db & ".`acc_c8_purchasevoucher_det` ( " &
                "`dautono` int(11) unsigned NOT NULL, " &
                "`dtno` varchar(15) NOT NULL DEFAULT '', " &
                "`dsno` smallint(6) NOT NULL DEFAULT '1', " &
                "`dino` varchar(15) NOT NULL DEFAULT '', " &
                "`ddate` date NOT NULL DEFAULT '2000-01-01', " &
                "`dxcode` varchar(12) NOT NULL DEFAULT '', " &
                "`dxname` varchar(100) NOT NULL DEFAULT '', " &
                "`dlcode` varchar(12) NOT NULL DEFAULT '', " & _
                "`dlname` varchar(100) NOT NULL DEFAULT '', " &
                "`dexpl` varchar(100) NOT NULL DEFAULT '', " &
                "`damt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`dvatpercent` decimal(10,2) NOT NULL DEFAULT '0.00', " &
                "`dvatamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`dnamt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`dramt` decimal(13,2) NOT NULL DEFAULT '0.00', " &
                "`dispsno` smallint(6) NOT NULL DEFAULT '0', " &
                "`dpost` varchar(6) NOT NULL DEFAULT 'Post', " &
                "`dmino` varchar(15) NOT NULL DEFAULT '', " &
                "`dmdate` date NOT NULL DEFAULT '2000-01-01', " &
                "`dledger` char(2) NOT NULL DEFAULT '',`dcash` varchar(10) NOT NULL DEFAULT 'Cash', " &
                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                "UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`,`dmdate`) USING BTREE, " &
                "UNIQUE KEY `dautono_UNIQUE` (`dautono`,`dmdate`) USING BTREE, " &
                "KEY `ind_dtno` (`dtno`) USING BTREE, " &
                "KEY `ind_dcode` (`dlcode`) USING BTREE, " &
                "KEY `ind_xcode` (`dxcode`) USING BTREE, " &
                "KEY `ind_cash` (`dcash`) USING BTREE, " &
                "KEY `ind_date` (`ddate`) " &
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Only the purchase master's partitions are counted, and that single answer decides
            ' both ALTERs below. If the master is already partitioned, neither table is altered,
            ' even when the detail is not.
            parCount = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" &
                                                acc_db & "' AND TABLE_NAME = 'acc_c8_purchasevoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False))
            If parCount = 0 Then
                ' The master is partitioned on mdate, matching the mdate that all three of its
                ' unique keys include.
                ra = ExecSQL("ALTER `acc_c8_purchasevoucher_mst` - partition", "ALTER TABLE `" & acc_db & "`.`acc_c8_purchasevoucher_mst` PARTITION BY RANGE (to_days(mdate)) (" & parstr & ")")
                ' The detail is partitioned on dmdate rather than ddate, which is why det_UNIQUE
                ' and dautono_UNIQUE both include dmdate. It takes the same parstr bounds as the
                ' master.
                ra = ExecSQL("ALTER `acc_c8_purchasevoucher_det` - partition", "ALTER TABLE `" & acc_db & "`.`acc_c8_purchasevoucher_det` PARTITION BY RANGE (to_days(dmdate)) (" & parstr & ")")
            End If

            ' Runs last, after every table above exists, and receives the same schema name used
            ' throughout.
            CreateUpdateFlag(acc_db)

        Catch ex As Exception
            ' Receives the first exception raised by any step. Nothing after the failing step
            ' runs, and the method returns once the handler finishes.
            talderexErrorHandler(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Sends each statement with its short label to this instance's default indexed member and
    ''' returns that result as a string; callers here store it in ra without checking it.
    ''' </summary>
    Private Function ExecSQL(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
