Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Brings the trading tables to the current layout in a fixed order: widen quantity columns,
    ''' add the new detail and header columns, fill them from the headers, create the delivery
    ''' tables, rebuild the held POS tables, fill taxable amounts, and only then write the update
    ''' flag. Each fill step comes after the ALTER that adds its column, because the UPDATE names
    ''' that column.
    ''' </summary>
    Private Sub trd_structure()
        ' All steps share one Try, so the first exception that escapes a step ends the sequence.
        ' Every later step, including CreateUpdateFlag, is then skipped.
        Try
            ' amountDec holds the sum read before each fill guard for mitemdisc and mtaxable.
            ' Every guard assigns it again from Val just before its If, so a sum from one table
            ' never decides whether another table is filled.
            Dim amountDec As Decimal
            ' The "trd" database name is resolved once and joined into every ALTER, CREATE and
            ' UPDATE below, so all of those steps qualify their tables with this one schema. The
            ' count and sum helpers further down receive bare table names and do not use dbName.
            Dim dbName As String = talderexGV.talderexDatabaseName("trd", False, "")

            ' Clearing the value here has no effect on any branch, because the first read, at the
            ' sales invoice mitemdisc guard, follows its own assignment.
            amountDec = 0

            ' DECIMAL(10,4) holds up to 999999.9999 and DECIMAL(13,4) up to 999999999.9999, so the
            ' line amount has three more integer digits than the quantity and the VAT amount. NOT
            ' NULL DEFAULT 0 means rows inserted later without these values get 0.
            ra = Me("ALTER `trd_20_salesinvoice_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Sales returns get the same three widths as sales invoices. CHANGE COLUMN gives each
            ' column the same name as its old one, so only the type, nullability and default
            ' change. A quantity of 2.5 is then held as 2.5000.
            ra = Me("ALTER `trd_21_salesreturn_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Purchase invoice details get the same widths. The three CHANGE COLUMN clauses form a
            ' single statement, so MySQL changes all three columns of this table or none of them.
            ra = Me("ALTER `trd_22_purchaseinvoice_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_22_purchaseinvoice_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Purchase return details follow the same layout. The statement sets the type even
            ' when it already matches, so repeating it on a later run leaves the column
            ' definitions as they were.
            ra = Me("ALTER `trd_23_purchasereturn_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_23_purchasereturn_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' POS invoice details end up with the same precision and scale as the held POS detail
            ' table that is recreated further down. That table keeps these columns nullable with
            ' DEFAULT NULL, while here they become NOT NULL DEFAULT 0.
            ra = Me("ALTER `trd_24_posinvoice_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_24_posinvoice_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' The held POS detail table is widened here, but it is dropped and recreated further
            ' down with the same widths. This change does not outlast the run.
            ra = Me("ALTER `trd_24h_posinvoicehold_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_24h_posinvoicehold_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Quotation details keep four decimal places on both quantity and line amount, while
            ' header amounts added later in this method, such as mitemdisc and mtaxable, use two.
            ra = Me("ALTER `trd_25_quotation_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_25_quotation_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Order confirmation details: because of NOT NULL DEFAULT 0, an insert that omits
            ' dqtyvatamt leaves a line with no VAT. The taxable fills on the invoice tables
            ' further down treat such a line the same way.
            ra = Me("ALTER `trd_26_orderconfirm_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_26_orderconfirm_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' The trd_27 delivery note details are widened here. They are separate from the trd_93
            ' delivery tables created further down, whose line amounts are stored as VARCHAR text.
            ra = Me("ALTER `trd_27_deliverynote_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_27_deliverynote_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' This table gets only dqty and dqtyamt; no dqtyvatamt is changed here.
            ra = Me("ALTER `trd_28_quotationrequest_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_28_quotationrequest_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Purchase order details are the last table in the widening block. All widening runs
            ' before any ADD COLUMN step, so the later ALTERs in this method meet the new column
            ' types.
            ra = Me("ALTER `trd_29_purchaseorder_det` - `dqtyvatamt`, `dqtyamt`", "ALTER TABLE " & dbName & ".`trd_29_purchaseorder_det` " &
                             "CHANGE COLUMN `dqty` `dqty` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyvatamt` `dqtyvatamt` DECIMAL(10,4) NOT NULL DEFAULT 0, " &
                             "CHANGE COLUMN `dqtyamt` `dqtyamt` DECIMAL(13,4) NOT NULL DEFAULT 0")
            ' Every existing row starts with the column's default date for ddate. The count steps
            ' below use that value to find rows not yet copied from the header. dpost is nullable
            ' with no default, so existing rows start as NULL and are filled from mpost further
            ' down.
            ra = Me("ALTER `trd_20_salesinvoice_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Existing headers all take 'Invoice' from the default. mtype is added only to the
            ' sales invoice, sales return, purchase invoice and purchase return headers.
            ra = Me("ALTER `trd_20_salesinvoice_mst` - `mtype`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_mst` " &
                             "ADD COLUMN `mtype` VARCHAR(8) NOT NULL DEFAULT 'Invoice' AFTER `mcash`, " &
                             "ADD INDEX `ind_type` (`mtype` ASC)")
            ' Nullable with default 0, so existing headers read 0 until the fill below runs.
            ra = Me("ALTER `trd_20_salesinvoice_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' Val turns text with no leading number into 0. An empty or zero sum therefore counts
            ' as "not yet filled".
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_20_salesinvoice_mst", "", False).ToString())
            ' The fill runs only while the column sums to 0, so a second run keeps values already
            ' filled or edited. A table where every document really has zero item discount is
            ' recomputed on each run.
            If amountDec = 0 Then
                ' Each header gets the sum of ddiscount over its detail rows; lines of 2.50 and
                ' 1.50 give 4.00. Because of the LEFT JOIN, a header with no detail rows gets
                ' NULL, which the nullable column accepts.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_20_salesinvoice_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_20_salesinvoice_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' mtrack is added only to the sales invoice and sales return headers. Existing rows
            ' get an empty string, not NULL.
            ra = Me("ALTER `trd_20_salesinvoice_mst` - `mtrack`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_mst` " &
                             "ADD COLUMN `mtrack` VARCHAR(20) NOT NULL DEFAULT '' AFTER `mtype`, " &
                             "ADD INDEX `ind_track` (`mtrack` ASC)")
            ' Sales return details get the same ddate and dpost layout. ADD COLUMN and ADD INDEX
            ' share one ALTER, so MySQL applies both or neither; if ddate already exists, this
            ' statement does not add ind_date either.
            ra = Me("ALTER `trd_21_salesreturn_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Sales return headers also default to 'Invoice'. VARCHAR(8) leaves room for one
            ' character more than 'Invoice', and ind_type is built on mtype in the same statement.
            ra = Me("ALTER `trd_21_salesreturn_mst` - `mtype`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_mst` " &
                             "ADD COLUMN `mtype` VARCHAR(8) NOT NULL DEFAULT 'Invoice' AFTER `mcash`, " &
                             "ADD INDEX `ind_type` (`mtype` ASC)")
            ' mitemdisc is placed after mdisc, so mdisc must already exist in this header table.
            ' If it does not, the AFTER clause makes MySQL reject the whole statement.
            ra = Me("ALTER `trd_21_salesreturn_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' SUM nets the column across all headers. Discounts of 5.00 and -5.00 add to 0, so the
            ' guard lets the fill run again as if nothing had been filled.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_21_salesreturn_mst", "", False).ToString())
            ' Only the whole-table sum decides; no per-row test narrows the fill. When it runs,
            ' every sales return header is overwritten, and headers without matching detail rows
            ' become NULL.
            If amountDec = 0 Then
                ' The label names only the database and the column, so it reads the same for every
                ' header table in this block; only the statement text tells the tables apart.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_21_salesreturn_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_21_salesreturn_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' mtrack is placed after mtype, so this ALTER depends on the sales return mtype step
            ' above. In the opposite order, MySQL would reject it because it names an unknown
            ' column.
            ra = Me("ALTER `trd_21_salesreturn_mst` - `mtrack`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_mst` " &
                             "ADD COLUMN `mtrack` VARCHAR(20) NOT NULL DEFAULT '' AFTER `mtype`, " &
                             "ADD INDEX `ind_track` (`mtrack` ASC)")
            ' Purchase invoice details: ddate goes after dsno and dpost after dispsno, so both of
            ' those columns must already be in the table for the statement to succeed.
            ra = Me("ALTER `trd_22_purchaseinvoice_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_22_purchaseinvoice_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' As on the sales headers, ind_type is a single-column index on mtype, added in the
            ' same statement as the column.
            ra = Me("ALTER `trd_22_purchaseinvoice_mst` - `mtype`", "ALTER TABLE " & dbName & ".`trd_22_purchaseinvoice_mst` " &
                             "ADD COLUMN `mtype` VARCHAR(8) NOT NULL DEFAULT 'Invoice' AFTER `mcash`, " &
                             "ADD INDEX `ind_type` (`mtype` ASC)")
            ' Existing purchase invoice headers read 0 here until the fill below runs. Rows
            ' inserted later without the column also get 0, since the default applies to them too.
            ra = Me("ALTER `trd_22_purchaseinvoice_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_22_purchaseinvoice_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' Same guard and fill as for sales invoices. Purchase invoice headers get mitemdisc
            ' but no mtrack.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_22_purchaseinvoice_mst", "", False).ToString())
            ' The guard reads the whole purchase invoice header table, so one header with a
            ' non-zero mitemdisc is enough to skip the fill for all of them.
            If amountDec = 0 Then
                ' Detail discounts are grouped per document number and joined on det.dtno =
                ' mst.mtno. A line whose ddiscount is NULL adds nothing to SUM, and a header whose
                ' lines are all NULL gets NULL.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_22_purchaseinvoice_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_22_purchaseinvoice_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Purchase return details: on a run where ddate already exists, MySQL rejects this
            ' ALTER for a duplicate column, so neither the columns nor ind_date are added a second
            ' time.
            ra = Me("ALTER `trd_23_purchasereturn_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_23_purchasereturn_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Purchase return headers are the last of the four header tables that receive mtype
            ' with the 'Invoice' default.
            ra = Me("ALTER `trd_23_purchasereturn_mst` - `mtype`", "ALTER TABLE " & dbName & ".`trd_23_purchasereturn_mst` " &
                             "ADD COLUMN `mtype` VARCHAR(8) NOT NULL DEFAULT 'Invoice' AFTER `mcash`, " &
                             "ADD INDEX `ind_type` (`mtype` ASC)")
            ' mitemdisc on purchase return headers is nullable, so the NULL that the LEFT JOIN
            ' fill gives to a header with no lines is accepted.
            ra = Me("ALTER `trd_23_purchasereturn_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_23_purchasereturn_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' Val reads the text form of the scalar. A sum of 12.50 gives 12.5, which skips the
            ' fill below for every purchase return header.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_23_purchasereturn_mst", "", False).ToString())
            If amountDec = 0 Then
                ' Purchase return lines with ddiscount 1.00, 0.75 and 0.25 give their header a
                ' mitemdisc of 2.00.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_23_purchasereturn_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_23_purchasereturn_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' POS invoice details get ddate and dpost. The held POS detail table recreated further
            ' down is defined with neither column.
            ra = Me("ALTER `trd_24_posinvoice_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_24_posinvoice_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' POS invoice headers get mitemdisc but neither mtype nor mtrack.
            ra = Me("ALTER `trd_24_posinvoice_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_24_posinvoice_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' The sum is read from trd_24_posinvoice_mst, not from the held POS master, whose
            ' recreated definition has no mitemdisc column.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_24_posinvoice_mst", "", False).ToString())
            ' Skipped when any POS header already carries a non-zero total, so discounts entered
            ' since an earlier fill are left alone.
            If amountDec = 0 Then
                ' Each POS header gets the discount total of its own lines, matched on det.dtno =
                ' mst.mtno. Lines of 0.50 and 0.50 give 1.00.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_24_posinvoice_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_24_posinvoice_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Quotation details are the first table in this block whose header gets neither mtype
            ' nor mtrack, only mitemdisc.
            ra = Me("ALTER `trd_25_quotation_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_25_quotation_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Quotation headers receive mitemdisc after mdisc, nullable with default 0, like the
            ' other headers here.
            ra = Me("ALTER `trd_25_quotation_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_25_quotation_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' Quotation discounts are summed over the whole header table; an empty table gives a
            ' sum that Val reads as 0, which runs the fill against no rows.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_25_quotation_mst", "", False).ToString())
            If amountDec = 0 Then
                ' Quotation lines of 3.00 and 2.00 give their header a mitemdisc of 5.00.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_25_quotation_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_25_quotation_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Order confirmation details get the same date and posting columns as the invoice and
            ' quotation tables.
            ra = Me("ALTER `trd_26_orderconfirm_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_26_orderconfirm_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Order confirmation headers get mitemdisc but no mtaxable; the taxable fills further
            ' down cover only the invoice, return and POS headers.
            ra = Me("ALTER `trd_26_orderconfirm_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_26_orderconfirm_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' The guard works as above, and an order confirmation table whose discounts net to 0
            ' is filled again on each run.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_26_orderconfirm_mst", "", False).ToString())
            If amountDec = 0 Then
                ' Order confirmation lines of 4.25 and 0.75 give 5.00. A header with no lines at
                ' all gets NULL rather than 0.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_26_orderconfirm_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_26_orderconfirm_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Delivery note details get ddate and dpost here; the trd_93 delivery tables created
            ' later have neither column.
            ra = Me("ALTER `trd_27_deliverynote_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_27_deliverynote_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Delivery note headers receive mitemdisc after mdisc, so mdisc must already exist in
            ' that table.
            ra = Me("ALTER `trd_27_deliverynote_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_27_deliverynote_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' The sum is read per table, so this delivery note guard is independent of the order
            ' confirmation guard just above.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_27_deliverynote_mst", "", False).ToString())
            If amountDec = 0 Then
                ' Delivery note lines with ddiscount 1.20 and 0.30 give their header 1.50.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_27_deliverynote_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_27_deliverynote_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Quotation request details get ddate and dpost, but their header gets no mitemdisc in
            ' this method.
            ra = Me("ALTER `trd_28_quotationrequest_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_28_quotationrequest_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Purchase order details are given the same two columns and the ind_date index as the
            ' other detail tables.
            ra = Me("ALTER `trd_29_purchaseorder_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_29_purchaseorder_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Purchase order headers are the last to receive mitemdisc in this method.
            ra = Me("ALTER `trd_29_purchaseorder_mst` - `mitemdisc`", "ALTER TABLE " & dbName & ".`trd_29_purchaseorder_mst` " &
                             "ADD COLUMN `mitemdisc` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mdisc`")
            ' If every purchase order header has a mitemdisc of 0 or NULL, the sum reads as 0 and
            ' the fill runs.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mitemdisc)", "trd_29_purchaseorder_mst", "", False).ToString())
            If amountDec = 0 Then
                ' Purchase order lines of 6.00 and 4.00 give their header 10.00; every header is
                ' rewritten each time the fill runs.
                ra = Me("UPDATE `" & dbName & "` - `mitemdisc`", "UPDATE `" & dbName & "`.`trd_29_purchaseorder_mst` mst " &
                                 "LEFT JOIN (SELECT dtno, SUM(ddiscount) ddisc FROM `" & dbName & "`.`trd_29_purchaseorder_det` GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                 "SET mst.mitemdisc = det.ddisc")
            End If
            ' Stock transfer, stock update and stock opening get only the detail columns; their
            ' headers are not altered.
            ra = Me("ALTER `trd_30_stocktransfer_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_30_stocktransfer_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Stock update details receive ddate, dpost and ind_date in one statement, the same as
            ' stock transfers.
            ra = Me("ALTER `trd_31_stockupdate_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_31_stockupdate_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Stock opening details are the last table given ddate and dpost; the dpost copy block
            ' starts right after this step.
            ra = Me("ALTER `trd_32_stockopening_det` - `ddate`, `dpost`", "ALTER TABLE " & dbName & ".`trd_32_stockopening_det` " &
                             "ADD COLUMN `ddate` DATE NOT NULL DEFAULT '2000-01-01' AFTER `dsno`, " &
                             "ADD COLUMN `dpost` VARCHAR(6) AFTER `dispsno`, " &
                             "ADD INDEX `ind_date` (`ddate` ASC)")
            ' Copies the header's posting value to its detail rows only where dpost is still NULL
            ' or empty, so values already set survive a rerun. With the INNER JOIN, detail rows
            ' that have no matching header keep their dpost. This block must stay after every
            ' ALTER that adds dpost.
            ra = Me("UPDATE `trd_20_salesinvoice_det` - `dpost`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_20_salesinvoice_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Sales return details with a non-empty dpost keep it, even when it differs from their
            ' header's mpost.
            ra = Me("UPDATE `trd_21_salesreturn_det` - `dpost`", "UPDATE " & dbName & ".`trd_21_salesreturn_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_21_salesreturn_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' The WHERE covers NULL, which is the state of rows that existed when dpost was added,
            ' as well as the empty string.
            ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `dpost`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_22_purchaseinvoice_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Purchase return details take mpost from the header whose mtno equals their dtno.
            ra = Me("UPDATE `trd_23_purchasereturn_det` - `dpost`", "UPDATE " & dbName & ".`trd_23_purchasereturn_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_23_purchasereturn_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Only the POS invoice tables are joined here; the held POS tables are recreated
            ' further down and get no dpost copy.
            ra = Me("UPDATE `trd_24_posinvoice_det` - `dpost`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_24_posinvoice_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Quotation details take the posting value of their quotation header.
            ra = Me("UPDATE `trd_25_quotation_det` - `dpost`", "UPDATE " & dbName & ".`trd_25_quotation_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_25_quotation_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Order confirmation details are filled the same way, one statement for the whole
            ' table.
            ra = Me("UPDATE `trd_26_orderconfirm_det` - `dpost`", "UPDATE " & dbName & ".`trd_26_orderconfirm_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_26_orderconfirm_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Delivery note details take mpost from the trd_27 header, not from the trd_93
            ' delivery master.
            ra = Me("UPDATE `trd_27_deliverynote_det` - `dpost`", "UPDATE " & dbName & ".`trd_27_deliverynote_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_27_deliverynote_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' The quotation request header is read for mpost even though this method adds no
            ' column to it; the copy relies on that column already being there.
            ra = Me("UPDATE `trd_28_quotationrequest_det` - `dpost`", "UPDATE " & dbName & ".`trd_28_quotationrequest_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_28_quotationrequest_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Purchase order details get their header's mpost where theirs is still NULL or empty.
            ra = Me("UPDATE `trd_29_purchaseorder_det` - `dpost`", "UPDATE " & dbName & ".`trd_29_purchaseorder_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_29_purchaseorder_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Stock transfer headers are not altered in this method, so this copy relies on their
            ' existing mpost column.
            ra = Me("UPDATE `trd_30_stocktransfer_det` - `dpost`", "UPDATE " & dbName & ".`trd_30_stocktransfer_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_30_stocktransfer_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Stock update details take mpost from their header under the same rule.
            ra = Me("UPDATE `trd_31_stockupdate_det` - `dpost`", "UPDATE " & dbName & ".`trd_31_stockupdate_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_31_stockupdate_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Stock opening details are the last dpost copy. The ddate copies follow, each gated
            ' by its own count.
            ra = Me("UPDATE `trd_32_stockopening_det` - `dpost`", "UPDATE " & dbName & ".`trd_32_stockopening_det` det " &
                             "INNER JOIN (SELECT mtno, mpost FROM " & dbName & ".`trd_32_stockopening_mst`) mst ON mst.mtno = det.dtno " &
                             "SET det.dpost = mst.mpost WHERE det.dpost IS NULL OR det.dpost = ''")
            ' Counts detail rows still at the default ddate; the copy runs only when at least one
            ' exists. The copy is not limited to those rows, though: every detail row of a header
            ' in range is set to that header's date.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_20_salesinvoice_det", "ddate = '2000-01-01'", False).ToString())
            ' A header whose own mdate is 2000-01-01 passes that date on to its details. Those
            ' details still match the count on the next run, so the whole range set runs again
            ' then.
            If countInt > 0 Then
                ' Header dates are split into ranges. The first covers everything up to the first
                ' cut, then each range spans three months, and the last covers everything after
                ' the final cut. The ranges meet without overlapping, and BETWEEN includes both
                ' ends, so each header falls into exactly one statement. Each statement then
                ' updates only that slice of headers. A changed range must keep this full
                ' coverage, or detail rows of headers in a gap keep the default date.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate <= '2017-12-31') mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
                ' A header dated 2018-01-01 is the first one this statement catches, one day after
                ' the cut of the statement above, so the two ranges neither overlap nor leave a
                ' gap.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2018-01-01' AND '2018-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET  det.ddate = mst.mdate")
                ' BETWEEN includes both ends: a header dated 2018-06-30 is updated here, and one
                ' dated 2018-07-01 is left for the next statement.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2018-04-01' AND '2018-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2018. The range ends on 2018-09-30, the last day of September,
                ' and the next range starts on 2018-10-01.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2018-07-01' AND '2018-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Fourth quarter of 2018. December has 31 days, so 2018-12-31 is the upper bound
                ' and no date in 2018 falls outside the quarterly ranges.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate, mpost FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2018-10-01' AND '2018-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")

                ' 2019 starts a new run of four quarterly statements, with the same month bounds
                ' as 2018.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2019-01-01' AND '2019-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Second quarter of 2019. June has 30 days, so 2019-06-30 closes the quarter.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2019-04-01' AND '2019-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2019. A header dated 2019-08-15 updates its details only in
                ' this statement.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2019-07-01' AND '2019-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Each statement joins only the headers in its slice, so a detail row is updated
                ' by at most one of them: the one that covers its header's date.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2019-10-01' AND '2019-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")

                ' First quarter of 2020. Its upper bound of 2020-03-31 is the last fixed cut in
                ' the split.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate BETWEEN '2020-01-01' AND '2020-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' This range has no upper bound, so it takes every header from 2020-04-01 onward,
                ' including any future date, and the split needs no new range to cover them.
                ra = Me("UPDATE `trd_20_salesinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_20_salesinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_20_salesinvoice_mst` WHERE mdate >= '2020-04-01') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
            End If

            ' countInt is reassigned before each gate, so one table's count never opens another
            ' table's copy.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_21_salesreturn_det", "ddate = '2000-01-01'", False).ToString())
            ' Sales return details without a matching header keep 2000-01-01. They keep this count
            ' above 0, so the copy runs again on each later call.
            If countInt > 0 Then
                ' Sales return details are copied in a single statement over all headers, without
                ' date ranges.
                ra = Me("UPDATE `trd_21_salesreturn_det` - `ddate`", "UPDATE " & dbName & ".`trd_21_salesreturn_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_21_salesreturn_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' The purchase invoice count uses the same default-date test as the sales invoice
            ' count.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_22_purchaseinvoice_det", "ddate = '2000-01-01'", False).ToString())
            ' The purchase invoice copy uses the sales invoice split, statement for statement,
            ' with the same cut dates.
            If countInt > 0 Then
                ' Same range split as for sales invoice details; each header falls into exactly
                ' one statement.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate <= '2017-12-31') mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
                ' Purchase invoice headers from 2018-01-01 to 2018-03-31. A header dated
                ' 2018-02-14 updates its details only here.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2018-01-01' AND '2018-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Second quarter of 2018; 2018-06-30 falls here and 2018-07-01 in the next range.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2018-04-01' AND '2018-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2018, from 2018-07-01 through 2018-09-30 inclusive.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2018-07-01' AND '2018-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Fourth quarter of 2018, ending on 2018-12-31.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate, mpost FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2018-10-01' AND '2018-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' First quarter of 2019. A header dated 2019-03-31 is caught here because BETWEEN
                ' includes the end date.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2019-01-01' AND '2019-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Second quarter of 2019, from 2019-04-01 through 2019-06-30.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2019-04-01' AND '2019-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2019, from 2019-07-01 through 2019-09-30.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2019-07-01' AND '2019-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Fourth quarter of 2019, from 2019-10-01 through 2019-12-31.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2019-10-01' AND '2019-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' First quarter of 2020, the last range with a fixed upper bound.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate BETWEEN '2020-01-01' AND '2020-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Every purchase invoice header dated 2020-04-01 or later falls into this final
                ' open range.
                ra = Me("UPDATE `trd_22_purchaseinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_22_purchaseinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_22_purchaseinvoice_mst` WHERE mdate >= '2020-04-01') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
            End If

            ' The purchase return count gates a single statement over all headers.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_23_purchasereturn_det", "ddate = '2000-01-01'", False).ToString())
            ' Purchase return details with no header stay at the default date and keep this gate
            ' open on later runs.
            If countInt > 0 Then
                ' Single statement over all purchase return headers.
                ra = Me("UPDATE `trd_23_purchasereturn_det` - `ddate`", "UPDATE " & dbName & ".`trd_23_purchasereturn_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_23_purchasereturn_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' The POS invoice count reads trd_24_posinvoice_det only; the held POS details are not
            ' counted.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_24_posinvoice_det", "ddate = '2000-01-01'", False).ToString())
            ' POS invoice details use the same quarterly split as the sales and purchase invoice
            ' details.
            If countInt > 0 Then
                ' Same range split as for sales invoice details; each header falls into exactly
                ' one statement.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate <= '2017-12-31') mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
                ' First quarter of 2018 for POS headers. A header dated 2018-01-01 lands here, not
                ' in the range above.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2018-01-01' AND '2018-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Second quarter of 2018, from 2018-04-01 through 2018-06-30.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2018-04-01' AND '2018-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2018. A header dated 2018-09-30 is updated here.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2018-07-01' AND '2018-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Fourth quarter of 2018, from 2018-10-01 through 2018-12-31.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate, mpost FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2018-10-01' AND '2018-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' First quarter of 2019, from 2019-01-01 through 2019-03-31.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2019-01-01' AND '2019-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Second quarter of 2019, from 2019-04-01 through 2019-06-30.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2019-04-01' AND '2019-06-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Third quarter of 2019, from 2019-07-01 through 2019-09-30.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2019-07-01' AND '2019-09-30') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' Fourth quarter of 2019, from 2019-10-01 through 2019-12-31.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2019-10-01' AND '2019-12-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' First quarter of 2020, from 2020-01-01 through 2020-03-31.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate BETWEEN '2020-01-01' AND '2020-03-31') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
                ' All POS headers from 2020-04-01 on fall into this open range, so every date
                ' after the first cut is covered.
                ra = Me("UPDATE `trd_24_posinvoice_det` - `ddate`", "UPDATE " & dbName & ".`trd_24_posinvoice_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_24_posinvoice_mst` WHERE mdate >= '2020-04-01') mst ON mst.mtno = det.dtno " &
                                 " SET det.ddate = mst.mdate")
            End If

            ' The quotation count decides only the quotation copy; the other tables are counted
            ' separately below.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_25_quotation_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' The remaining tables are copied in a single statement each, gated by the same
                ' count of default-dated rows.
                ra = Me("UPDATE `trd_25_quotation_det` - `ddate`", "UPDATE " & dbName & ".`trd_25_quotation_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_25_quotation_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_26_orderconfirm_det", "ddate = '2000-01-01'", False).ToString())
            ' Order confirmation details with a header dated 2021-02-10 get 2021-02-10; details
            ' without a header stay at 2000-01-01.
            If countInt > 0 Then
                ' Unlike the split tables, this copy joins all order confirmation headers in one
                ' statement.
                ra = Me("UPDATE `trd_26_orderconfirm_det` - `ddate`", "UPDATE " & dbName & ".`trd_26_orderconfirm_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_26_orderconfirm_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' Delivery note details are counted on the trd_27 table, not on the trd_93 delivery
            ' detail table.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_27_deliverynote_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' Each delivery note detail takes the mdate of the header whose mtno equals its
                ' dtno.
                ra = Me("UPDATE `trd_27_deliverynote_det` - `ddate`", "UPDATE " & dbName & ".`trd_27_deliverynote_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_27_deliverynote_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' Quotation request details get their date from their header, even though that header
            ' receives no mitemdisc in this method.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_28_quotationrequest_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' Quotation request details are copied in one statement over all headers.
                ra = Me("UPDATE `trd_28_quotationrequest_det` - `ddate`", "UPDATE " & dbName & ".`trd_28_quotationrequest_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_28_quotationrequest_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' The purchase order count only decides whether the copy runs; the copy itself is not
            ' limited to the counted rows.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_29_purchaseorder_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' Purchase order details take their header's date; a header dated 2000-01-01
                ' leaves its details at that value.
                ra = Me("UPDATE `trd_29_purchaseorder_det` - `ddate`", "UPDATE " & dbName & ".`trd_29_purchaseorder_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_29_purchaseorder_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' Stock transfer details are counted and copied even though their header table is not
            ' altered in this method.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_30_stocktransfer_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' The copy reads mdate from the stock transfer header, so that column must already
                ' exist there.
                ra = Me("UPDATE `trd_30_stocktransfer_det` - `ddate`", "UPDATE " & dbName & ".`trd_30_stocktransfer_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_30_stocktransfer_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' Stock update details follow the same count-then-copy rule.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_31_stockupdate_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' Each stock update detail takes the date of its header.
                ra = Me("UPDATE `trd_31_stockupdate_det` - `ddate`", "UPDATE " & dbName & ".`trd_31_stockupdate_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_31_stockupdate_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If

            ' Stock opening details are the last ddate copy. The delivery tables are created next.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "trd_32_stockopening_det", "ddate = '2000-01-01'", False).ToString())
            If countInt > 0 Then
                ' After this copy, only details with no matching header, or whose header is dated
                ' 2000-01-01, keep the default date.
                ra = Me("UPDATE `trd_32_stockopening_det` - `ddate`", "UPDATE " & dbName & ".`trd_32_stockopening_det` det " &
                                 "INNER JOIN (SELECT mtno, mdate FROM " & dbName & ".`trd_32_stockopening_mst`) mst ON mst.mtno = det.dtno " &
                                 "SET det.ddate = mst.mdate")
            End If
            ' IF NOT EXISTS leaves an existing table untouched, even if its columns differ from
            ' this definition. The amount columns here are VARCHAR, not DECIMAL. The unique key
            ' allows one row per (dtno, dsno). Since dsno defaults to 1, a second line for the
            ' same document needs an explicit dsno.
            ra = Me("CREATE `trd_93_delivery_det`", "CREATE TABLE IF NOT EXISTS " & dbName & ".`trd_93_delivery_det` " & _
                             "( `dtno` VARCHAR(15) NOT NULL," & _
                             " `dsno` SMALLINT(6) NOT NULL DEFAULT '1'," & _
                             " `vexpl` TEXT," & _
                             " `vunit` VARCHAR(15) DEFAULT NULL," & _
                             " `vqty` VARCHAR(15) DEFAULT NULL," & _
                             " `vrate` VARCHAR(15) DEFAULT NULL," & _
                             " `vgamt` VARCHAR(15) DEFAULT NULL," & _
                             " `vqtyvatpercent` VARCHAR(15) DEFAULT NULL," & _
                             " `vqtyvatamt` VARCHAR(15) DEFAULT NULL," & _
                             " `vamt` VARCHAR(15) DEFAULT NULL," & _
                             " `dispvsno` VARCHAR(2) DEFAULT NULL," & _
                             " `dautono` int(11) NOT NULL AUTO_INCREMENT," & _
                             " PRIMARY KEY (`dautono`)," & _
                             " UNIQUE KEY `det_UNIQUE` (`dtno`,`dsno`)) " & _
                             " ENGINE=INNODB DEFAULT CHARSET=UTF8")
            ' The primary key and both unique keys include mdate. The same mtno or mino may
            ' therefore appear on different dates, but not twice on one date.
            ra = Me("CREATE `trd_93_delivery_mst`", "CREATE TABLE IF NOT EXISTS " & dbName & ".`trd_93_delivery_mst` " & _
                             "( `mautono` INT(11) NOT NULL AUTO_INCREMENT," & _
                             " `mtno` VARCHAR(15) NOT NULL," & _
                             " `mino` VARCHAR(15) NOT NULL," & _
                             " `mdate` DATE NOT NULL DEFAULT '2000-01-01'," & _
                             " `mcash` VARCHAR(6) DEFAULT NULL," & _
                             " `mpost` VARCHAR(6) DEFAULT NULL," & _
                             " `mcode` VARCHAR(12) DEFAULT NULL," & _
                             " `scode` VARCHAR(12) DEFAULT NULL," & _
                             " `mnote` VARCHAR(100) DEFAULT NULL," & _
                             " `mamt` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mnamt` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mdisc` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mramt` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mtime` TIME DEFAULT NULL," & _
                             " `wdate` DATE DEFAULT NULL," & _
                             " `mlpono` VARCHAR(15) DEFAULT NULL," & _
                             " `mlpodate` DATE DEFAULT NULL," & _
                             " `mupdateflag` VARCHAR(20) DEFAULT NULL," & _
                             " `mcounter` CHAR(2) DEFAULT NULL," & _
                             " `muser` VARCHAR(12) DEFAULT NULL," & _
                             " `mledger` CHAR(2) DEFAULT NULL," & _
                             " `mprintflag` SMALLINT(2) DEFAULT '0'," & _
                             " `mvatpercent` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mvatitem` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mvatamount` DECIMAL(13 , 2 ) DEFAULT NULL," & _
                             " `mvatinclusive` CHAR(1) DEFAULT 'N'," & _
                             " PRIMARY KEY (`mautono`,`mdate`)," & _
                             " UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE," & _
                             " UNIQUE KEY `mino_UNIQUE` (`mino`,`mdate`) USING BTREE," & _
                             " KEY `ind_cash` (`mcash`)," & _
                             " KEY `ind_time` (`mtime`)," & _
                             " KEY `ind_wdate` (`wdate`)," & _
                             " KEY `ind_counter` (`mcounter`)," & _
                             " KEY `ind_user` (`muser`)," & _
                             " KEY `ind_mino` (`mino`)," & _
                             " KEY `ind_lpono` (`mlpono`)," & _
                             " KEY `ind_lpodate` (`mlpodate`)," & _
                             " KEY `ind_date` (`mdate`)," & _
                             " KEY `ind_scode` (`scode`)," & _
                             " KEY `ind_mcode` (`mcode`)," & _
                             " KEY `ind_mledger` (`mledger`), " & _
                             " KEY `ind_mpost` (`mpost`) ) " & _
                             " ENGINE=INNODB DEFAULT CHARSET=UTF8")
            ' One note row per nTno; each note is capped at 100 characters.
            ra = Me("CREATE `trd_93_delivery_not`", "CREATE TABLE IF NOT EXISTS " & dbName & ".`trd_93_delivery_not` " & _
                             "( `nTno` VARCHAR(15) NOT NULL," & _
                             " `note1` VARCHAR(100) DEFAULT NULL," & _
                             " `note2` VARCHAR(100) DEFAULT NULL," & _
                             " `note3` VARCHAR(100) DEFAULT NULL," & _
                             " `nPrint` VARCHAR(1) DEFAULT NULL," & _
                             " `dautono` int(11) NOT NULL AUTO_INCREMENT," & _
                             " PRIMARY KEY (`dautono`)," & _
                             " UNIQUE KEY `ntno_UNIQUE` (`nTno`) USING BTREE ) " & _
                             " ENGINE=INNODB DEFAULT CHARSET=UTF8")
            ' Dropping and recreating the held POS tables discards every held invoice each time
            ' this method runs. It also replaces the widened columns set on this table earlier in
            ' the run.
            ra = Me("DROP `trd_24h_posinvoicehold_det`", "DROP TABLE IF EXISTS " & dbName & ".`trd_24h_posinvoicehold_det`")
            ' The primary key leads with the auto-increment dautono, so it does not prevent two
            ' rows with the same dtno and dsno.
            ra = Me("CREATE `trd_24h_posinvoicehold_det`", "CREATE TABLE IF NOT EXISTS " & dbName & ".`trd_24h_posinvoicehold_det` " & _
                             "( `dtno` varchar(15) NOT NULL, " & _
                             "`dsno` smallint(6) NOT NULL DEFAULT '1', " & _
                             "`dstore` varchar(12) DEFAULT NULL, " & _
                             "`dpcode` varchar(22) NOT NULL, " & _
                             "`dpname` varchar(100) DEFAULT NULL, " & _
                             "`dunit` varchar(3) DEFAULT NULL, " & _
                             "`dqty` decimal(10,4) DEFAULT NULL, " & _
                             "`dqtyrate` decimal(10,2) DEFAULT NULL, " & _
                             "`dqtyamt` decimal(13,4) DEFAULT NULL, " & _
                             "`drefrate` decimal(10,2) DEFAULT NULL, " & _
                             "`ddiscount` decimal(10,2) DEFAULT NULL, " & _
                             "`dcodtype` varchar(3) NOT NULL, " & _
                             "`dispsno` smallint(6) DEFAULT NULL, " & _
                             "`dbcode` varchar(22) DEFAULT NULL, " & _
                             "`dqtyvatpercent` decimal(10,2) DEFAULT NULL, " & _
                             "`dqtyvatamt` decimal(10,4) DEFAULT NULL, " & _
                             "`dautono` int(11) NOT NULL AUTO_INCREMENT, " & _
                             "PRIMARY KEY (`dautono`,`dtno`,`dsno`) ) " & _
                             "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' IF EXISTS keeps this drop from failing on a database that does not yet have the held
            ' master. Neither held definition declares a foreign key, so the order of the two
            ' drops does not matter to the CREATE statements.
            ra = Me("DROP `trd_24h_posinvoicehold_mst`", "DROP TABLE IF EXISTS " & dbName & ".`trd_24h_posinvoicehold_mst`")
            ' mtno is unique only together with mdate. For new rows, mpostflag defaults to
            ' 'CURRENT' and mprintflag to 0.
            ra = Me("CREATE `trd_24h_posinvoicehold_mst`", "CREATE TABLE IF NOT EXISTS " & dbName & ".`trd_24h_posinvoicehold_mst` " & _
                             "( `mautono` int(11) NOT NULL AUTO_INCREMENT, " & _
                             "`mtno` varchar(15) NOT NULL, " & _
                             "`mino` varchar(15) DEFAULT NULL, " & _
                             "`mdate` date NOT NULL DEFAULT '2000-01-01', " & _
                             "`mcash` varchar(6) DEFAULT NULL, " & _
                             "`mpost` varchar(6) DEFAULT NULL, " & _
                             "`mcode` varchar(12) DEFAULT NULL, " & _
                             "`scode` varchar(12) DEFAULT NULL, " & _
                             "`mnote` varchar(100) DEFAULT NULL, " & _
                             "`mamt` decimal(13,2) DEFAULT NULL, " & _
                             "`mnamt` decimal(13,2) DEFAULT NULL, " & _
                             "`mdisc` decimal(13,2) DEFAULT NULL, " & _
                             "`mramt` decimal(13,2) DEFAULT NULL, " & _
                             "`mpamt` decimal(13,2) DEFAULT NULL, " & _
                             "`mtime` time DEFAULT NULL, " & _
                             "`wdate` date DEFAULT NULL, " & _
                             "`mlpono` varchar(15) DEFAULT NULL, " & _
                             "`mlpodate` date DEFAULT NULL, " & _
                             "`mupdateflag` varchar(20) DEFAULT NULL, " & _
                             "`mcounter` char(2) DEFAULT NULL, " & _
                             "`muser` varchar(12) DEFAULT NULL, " & _
                             "`mledger` char(2) DEFAULT NULL, " & _
                             "`mprintflag` smallint(2) DEFAULT '0', " & _
                             "`mcardamt` decimal(13,2) DEFAULT NULL, " & _
                             "`mccode` varchar(12) DEFAULT NULL, " & _
                             "`mbcode` varchar(12) DEFAULT NULL, " & _
                             "`mvatpercent` decimal(13,2) DEFAULT NULL, " & _
                             "`mvatamount` decimal(13,2) DEFAULT NULL, " & _
                             "`mcollected` decimal(13,2) DEFAULT NULL, " & _
                             "`mvatitem` decimal(13,2) DEFAULT NULL, " & _
                             "`mvatinclusive` char(1) DEFAULT 'N', " & _
                             "`mpostflag` varchar(15) NOT NULL DEFAULT 'CURRENT', " & _
                             "PRIMARY KEY (`mautono`, `mdate`), " & _
                             "UNIQUE KEY `mtno_UNIQUE` (`mtno`,`mdate`) USING BTREE ) " & _
                             "ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Adds mautono as the first column and replaces the primary key with one on mautono
            ' alone. MySQL needs an AUTO_INCREMENT column to be the first column of some index,
            ' which is why DROP PRIMARY KEY and ADD PRIMARY KEY sit in one statement with the
            ' column. MySQL applies the three clauses together or not at all, so afterwards the
            ' key is either (mautono) or still the (mautono, mdate) key from the CREATE above.
            ra = Me("ALTER ``trd_24h_posinvoicehold_mst`` - PRIMARY KEY", "ALTER TABLE " & dbName & ".`trd_24h_posinvoicehold_mst` " & _
                             "ADD COLUMN `mautono` INT NOT NULL AUTO_INCREMENT FIRST, " & _
                             "DROP PRIMARY KEY, " & _
                             "ADD PRIMARY KEY (`mautono`)")
            ' Aligns every sales invoice detail date with its header, whether or not it was filled
            ' above. This step is not gated by a count, so it runs on every call. A detail with no
            ' header gets NULL for mdate; the comparison is then not true, and the row keeps its
            ' date.
            ra = Me("UPDATE `" & dbName & "` - `ddate` <> `mdate`", "UPDATE `" & dbName & "`.`trd_20_salesinvoice_det` det " &
                             "LEFT JOIN `" & dbName & "`.`trd_20_salesinvoice_mst` mst ON mst.mtno = det.dtno " &
                             "SET ddate = mdate WHERE ddate <> mdate")
            ' Added after mnamt, nullable with default 0. Only the sales invoice, sales return,
            ' purchase invoice, purchase return and POS invoice headers get mtaxable.
            ra = Me("ALTER `trd_20_salesinvoice_mst` - `mtaxable`", "ALTER TABLE " & dbName & ".`trd_20_salesinvoice_mst` " &
                             "ADD COLUMN `mtaxable` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mnamt`")
            ' Same guard as for mitemdisc: the fill runs only while the column sums to 0, so a
            ' rerun keeps filled values.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mtaxable)", "trd_20_salesinvoice_mst", "", False).ToString())
            If amountDec = 0 Then
                ' 'D' headers count the whole mamt as taxable when they carry any VAT amount, and
                ' 0 otherwise.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'D'", "UPDATE `" & dbName & "`.`trd_20_salesinvoice_mst` SET mtaxable = IF(mvatamount > 0, mamt, 0) WHERE mvatinclusive = 'D'")
                ' 'Y' headers count mamt less the item VAT: mamt 115.00 with mvatitem 15.00 gives
                ' 100.00. A header with no item VAT gives 0.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'Y'", "UPDATE `" & dbName & "`.`trd_20_salesinvoice_mst` SET mtaxable = IF(mvatitem > 0, mamt - mvatitem, 0) WHERE mvatinclusive = 'Y'")
                ' 'I' and 'V' headers take the sum of dqtyamt - dqtyvatamt over their lines. A
                ' header with no matching line gets NULL from the join, and the outer IF turns
                ' that into 0, as it does a negative sum. As in the tables that follow, only
                ' lines with dqtyvatamt > 0 count.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'I, V'", "UPDATE `" & dbName & "`.`trd_20_salesinvoice_mst` mst " &
                                     "LEFT JOIN (SELECT dtno, IF(dqtyvatamt > 0, SUM(dqtyamt - dqtyvatamt), 0) dtaxable " &
                                     "FROM `" & dbName & "`.`trd_20_salesinvoice_det` WHERE dqtyvatamt > 0 GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                     "SET mst.mtaxable = IF(det.dtaxable > 0, det.dtaxable, 0) WHERE mst.mvatinclusive IN ('I', 'V')")
            End If
            ' Sales return headers get mtaxable right after mnamt, as the sales invoice headers
            ' did above, so mnamt must already exist in this table.
            ra = Me("ALTER `trd_21_salesreturn_mst` - `mtaxable`", "ALTER TABLE " & dbName & ".`trd_21_salesreturn_mst` " &
                             "ADD COLUMN `mtaxable` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mnamt`")
            ' The guard sums mtaxable over every sales return header. A single header at 80.00
            ' skips all three fills below.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mtaxable)", "trd_21_salesreturn_mst", "", False).ToString())
            If amountDec = 0 Then
                ' A 'D' return with mamt 50.00 and mvatamount 2.50 gets 50.00. A NULL or zero
                ' mvatamount gives 0, because NULL > 0 is not true.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'D'", "UPDATE `" & dbName & "`.`trd_21_salesreturn_mst` SET mtaxable = IF(mvatamount > 0, mamt, 0) WHERE mvatinclusive = 'D'")
                ' A 'Y' return with mamt 230.00 and mvatitem 30.00 gets 200.00. No lower bound is
                ' applied, so an mvatitem larger than mamt gives a negative result.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'Y'", "UPDATE `" & dbName & "`.`trd_21_salesreturn_mst` SET mtaxable = IF(mvatitem > 0, mamt - mvatitem, 0) WHERE mvatinclusive = 'Y'")
                ' Only lines with dqtyvatamt > 0 count. Lines (110.00, 10.00) and (55.00, 5.00),
                ' plus a 40.00 line without VAT, give 150.00. A header with no VAT-bearing line
                ' gets 0 through the outer IF.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'I, V'", "UPDATE `" & dbName & "`.`trd_21_salesreturn_mst` mst " &
                                     "LEFT JOIN (SELECT dtno, IF(dqtyvatamt > 0, SUM(dqtyamt - dqtyvatamt), 0) dtaxable " &
                                     "FROM `" & dbName & "`.`trd_21_salesreturn_det` WHERE dqtyvatamt > 0 GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                     "SET mst.mtaxable = IF(det.dtaxable > 0, det.dtaxable, 0) WHERE mst.mvatinclusive IN ('I', 'V')")
            End If
            ' Purchase invoice headers get mtaxable after mnamt, nullable with default 0.
            ra = Me("ALTER `trd_22_purchaseinvoice_mst` - `mtaxable`", "ALTER TABLE " & dbName & ".`trd_22_purchaseinvoice_mst` " &
                             "ADD COLUMN `mtaxable` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mnamt`")
            ' The purchase invoice guard is read on its own, so filled sales returns above do not
            ' affect it.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mtaxable)", "trd_22_purchaseinvoice_mst", "", False).ToString())
            ' In the 'I, V' statement, the WHERE keeps only lines with dqtyvatamt > 0, so the
            ' inner IF's test holds in every group and dtaxable equals the plain SUM.
            If amountDec = 0 Then
                ' 'D' purchase invoices with any VAT amount count their full mamt as taxable.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'D'", "UPDATE `" & dbName & "`.`trd_22_purchaseinvoice_mst` SET mtaxable = IF(mvatamount > 0, mamt, 0) WHERE mvatinclusive = 'D'")
                ' A 'Y' purchase invoice with mamt 115.00 and no item VAT gets 0, not 115.00,
                ' since the IF requires mvatitem > 0.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'Y'", "UPDATE `" & dbName & "`.`trd_22_purchaseinvoice_mst` SET mtaxable = IF(mvatitem > 0, mamt - mvatitem, 0) WHERE mvatinclusive = 'Y'")
                ' Same three rules as for sales returns, applied to purchase invoices.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'I, V'", "UPDATE `" & dbName & "`.`trd_22_purchaseinvoice_mst` mst " &
                                     "LEFT JOIN (SELECT dtno, IF(dqtyvatamt > 0, SUM(dqtyamt - dqtyvatamt), 0) dtaxable " &
                                     "FROM `" & dbName & "`.`trd_22_purchaseinvoice_det` WHERE dqtyvatamt > 0 GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                     "SET mst.mtaxable = IF(det.dtaxable > 0, det.dtaxable, 0) WHERE mst.mvatinclusive IN ('I', 'V')")
            End If
            ' Purchase return headers receive mtaxable in the same position, after mnamt.
            ra = Me("ALTER `trd_23_purchasereturn_mst` - `mtaxable`", "ALTER TABLE " & dbName & ".`trd_23_purchasereturn_mst` " &
                             "ADD COLUMN `mtaxable` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mnamt`")
            ' One non-zero mtaxable among the purchase return headers is enough to skip every fill
            ' for that table.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mtaxable)", "trd_23_purchasereturn_mst", "", False).ToString())
            If amountDec = 0 Then
                ' 'D' purchase returns: mamt 40.00 with mvatamount 0 gives 0.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'D'", "UPDATE `" & dbName & "`.`trd_23_purchasereturn_mst` SET mtaxable = IF(mvatamount > 0, mamt, 0) WHERE mvatinclusive = 'D'")
                ' 'Y' purchase returns: mamt 57.50 with mvatitem 7.50 gives 50.00.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'Y'", "UPDATE `" & dbName & "`.`trd_23_purchasereturn_mst` SET mtaxable = IF(mvatitem > 0, mamt - mvatitem, 0) WHERE mvatinclusive = 'Y'")
                ' Same three rules, applied to purchase returns.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'I, V'", "UPDATE `" & dbName & "`.`trd_23_purchasereturn_mst` mst " &
                                     "LEFT JOIN (SELECT dtno, IF(dqtyvatamt > 0, SUM(dqtyamt - dqtyvatamt), 0) dtaxable " &
                                     "FROM `" & dbName & "`.`trd_23_purchasereturn_det` WHERE dqtyvatamt > 0 GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                     "SET mst.mtaxable = IF(det.dtaxable > 0, det.dtaxable, 0) WHERE mst.mvatinclusive IN ('I', 'V')")
            End If
            ' POS invoice headers are the last table to get mtaxable; the held POS master is not
            ' given it.
            ra = Me("ALTER `trd_24_posinvoice_mst` - `mtaxable`", "ALTER TABLE " & dbName & ".`trd_24_posinvoice_mst` " &
                             "ADD COLUMN `mtaxable` DECIMAL(13,2) NULL DEFAULT 0 AFTER `mnamt`")
            ' The POS guard reads trd_24_posinvoice_mst, the table just altered.
            amountDec = Val(talderexDbsTool.talderexScalarDataValue("SUM(mtaxable)", "trd_24_posinvoice_mst", "", False).ToString())
            If amountDec = 0 Then
                ' 'D' POS invoices: mamt 20.00 with mvatamount 1.00 gives 20.00.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'D'", "UPDATE `" & dbName & "`.`trd_24_posinvoice_mst` SET mtaxable = IF(mvatamount > 0, mamt, 0) WHERE mvatinclusive = 'D'")
                ' 'Y' POS invoices: mamt 105.00 with mvatitem 5.00 gives 100.00. After the 'I, V'
                ' fill that follows, only the update flag remains.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'Y'", "UPDATE `" & dbName & "`.`trd_24_posinvoice_mst` SET mtaxable = IF(mvatitem > 0, mamt - mvatitem, 0) WHERE mvatinclusive = 'Y'")
                ' Same three rules, applied to POS invoices.
                ra = Me("UPDATE `" & dbName & "` - `mtaxable` - 'I, V'", "UPDATE `" & dbName & "`.`trd_24_posinvoice_mst` mst " &
                                     "LEFT JOIN (SELECT dtno, IF(dqtyvatamt > 0, SUM(dqtyamt - dqtyvatamt), 0) dtaxable " &
                                     "FROM `" & dbName & "`.`trd_24_posinvoice_det` WHERE dqtyvatamt > 0 GROUP BY dtno) det ON det.dtno = mst.mtno " &
                                     "SET mst.mtaxable = IF(det.dtaxable > 0, det.dtaxable, 0) WHERE mst.mvatinclusive IN ('I', 'V')")
            End If
            ' Reached only when no exception escaped an earlier step, so the flag is written only
            ' after every statement above has been issued.
            Call CreateUpdateFlag(dbName)

        Catch ex As Exception
            ' The Catch does not rethrow, so the method returns normally even when the sequence
            ' stopped partway. Steps already done stay in place.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
