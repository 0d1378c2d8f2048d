' Applies the "02_20220201" schema upgrade to the ledger (mjl), master (mst) and product (prd)
' databases. Each *_structure method takes a version tag and uses a Select Case to pick the
' upgrade routine for it; any other tag does nothing. Each upgrade routine resolves its schema
' name through talderexGV.talderexDatabaseName, runs DDL and seed statements through talderexDB,
' and stores each result in the shared field ra. Reruns are guarded by CREATE TABLE IF NOT EXISTS,
' INFORMATION_SCHEMA lookups or empty-table counts. Every routine ends with charFieldUpdate on its
' schema, and the mst and prd routines first call mbrtnoUpdate; an exception goes to
' talderexErrorHandler and skips the rest of that routine.
Partial Public Class galreniaDatabaseUpdate


    ''' <summary>
    ''' Creates three aging-entry tables with one shared column layout, range-partitions each by day
    ''' number of ddate using the same bounds as acc_40_paymentvoucher_mst, then widens deb and crd
    ''' to four decimal places in five ledger tables.
    ''' </summary>
    Private Sub mjl_02_20220201()
        Try
            Dim dSchema As String = talderexGV.talderexDatabaseName("mjl", False, "")
            Dim dcn As Integer = 0
            ' pno holds the partition count of each new table in turn; zero means the table is not
            ' yet partitioned.
            Dim pno As Integer = 0
            ' Despite its name, this receives the NUMERIC_SCALE of mjl_01_debtors.deb as text,
            ' which decides whether the widening step runs.
            Dim psalestypefield As String = String.Empty
            ' Copies the partition layout of the payment voucher master in the acc schema, so the
            ' aging tables split on the same day boundaries. For example, rows (p2020, 737790) and
            ' (pmax, MAXVALUE) give "PARTITION p2020 VALUES LESS THAN (737790), PARTITION pmax
            ' VALUES LESS THAN MAXVALUE".
            Dim gp = talderexDbsTool.GetListTable("SELECT PARTITION_NAME, PARTITION_DESCRIPTION FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & talderexGV.talderexDatabaseName("acc", False, "") & "' AND TABLE_NAME = 'acc_40_paymentvoucher_mst' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION", 1, False)
            Dim ipartition As String = String.Empty
            If Not gp Is Nothing Then
                If gp.Rows.Count > 0 Then
                    For Each rw As DataRow In gp.Rows
                        ipartition &= "PARTITION " & rw.Item("PARTITION_NAME") & " VALUES LESS THAN "
                        ' The source layout is read in ordinal order because RANGE partitions must
                        ' be listed in ascending order. Every bound except MAXVALUE is written as
                        ' "(value), ", and a separator left after the last partition is trimmed
                        ' once the loop ends. The comparison is done in lower case.
                        Select Case rw.Item("PARTITION_DESCRIPTION").ToString.ToLower
                            Case "MAXVALUE".ToLower
                                ipartition &= rw.Item("PARTITION_DESCRIPTION")
                            Case Else
                                ipartition &= "(" & rw.Item("PARTITION_DESCRIPTION") & "), "
                        End Select

                    Next
                    ipartition = ipartition.TrimEnd(","c, " "c)
                Else
                    ' With no source layout, either because the query returned Nothing or because
                    ' it returned zero rows, a fixed two-partition list is used: popening takes
                    ' day numbers below a fixed cutoff and pcurrent takes everything else.
                    ipartition &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                    ipartition &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
                End If
            Else
                ipartition &= "PARTITION popening VALUES LESS THAN (to_days('2020-01-01')),  "
                ipartition &= "PARTITION pcurrent VALUES LESS THAN MAXVALUE"
            End If

            ' The table has only non-unique keys. MySQL requires every unique key to include the
            ' partitioning column, so with none present the later PARTITION BY RANGE on ddate is
            ' accepted. ddate is NOT NULL with a default, so to_days(ddate) always yields a value.
            ra = talderexDB("CREATE `mjl_01_debtoragingentry`", "CREATE TABLE IF NOT EXISTS " & dSchema & ".`mjl_01_debtoragingentry` (`acode` varchar(12) DEFAULT NULL, `dtno` varchar(15) NOT NULL DEFAULT '', `ddate` date NOT NULL DEFAULT '2000-01-01', `dsno` smallint(6) NOT NULL DEFAULT '0', `atno` varchar(15) DEFAULT NULL, `aino` varchar(15) DEFAULT NULL, `adate` date DEFAULT NULL, `atsno` smallint(6) DEFAULT NULL, `ajno` varchar(15) DEFAULT NULL, `ajino` varchar(15) DEFAULT NULL, `ajdate` date DEFAULT NULL, `ajsno` smallint(6) DEFAULT NULL, `asno` smallint(6) DEFAULT NULL, `aexpl` varchar(150) DEFAULT NULL, `adeb` decimal(13,2) DEFAULT NULL, `acrd` decimal(13,2) DEFAULT NULL, `adisc` decimal(13,2) DEFAULT NULL, `abal` decimal(13,2) NOT NULL DEFAULT '0.00', `adorc` varchar(4) DEFAULT NULL, `apost` varchar(6) DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE, KEY `ind_tno` (`atno`,`atsno`) USING BTREE, KEY `ind_jno` (`ajno`,`ajsno`) USING BTREE, KEY `ind_dtno` (`dtno`,`dsno`,`ajno`,`ajsno`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' Counting existing partitions makes the ALTER below run only once per table; a rerun
            ' finds a count above zero and leaves the layout as it is.
            pno = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & dSchema & "' AND TABLE_NAME = 'mjl_01_debtoragingentry' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If pno = 0 Then
                ' Repartitioning rebuilds the table. The same ipartition string is reused for all
                ' three tables, so their boundaries stay identical.
                ra = talderexDB("ALTER `mjl_01_debtoragingentry` - partition", "ALTER TABLE `" & dSchema & "`.`mjl_01_debtoragingentry` PARTITION BY RANGE (to_days(ddate)) (" & ipartition & ")")
            End If
            ' The creditor aging table repeats the debtor layout and indexes exactly, so aging
            ' code can treat the three tables alike.
            ra = talderexDB("CREATE `mjl_02_creditoragingentry`", "CREATE TABLE IF NOT EXISTS " & dSchema & ".`mjl_02_creditoragingentry` (`acode` varchar(12) DEFAULT NULL, `dtno` varchar(15) NOT NULL DEFAULT '', `ddate` date NOT NULL DEFAULT '2000-01-01', `dsno` smallint(6) NOT NULL DEFAULT '0', `atno` varchar(15) DEFAULT NULL, `aino` varchar(15) DEFAULT NULL, `adate` date DEFAULT NULL, `atsno` smallint(6) DEFAULT NULL, `ajno` varchar(15) DEFAULT NULL, `ajino` varchar(15) DEFAULT NULL, `ajdate` date DEFAULT NULL, `ajsno` smallint(6) DEFAULT NULL, `asno` smallint(6) DEFAULT NULL, `aexpl` varchar(150) DEFAULT NULL, `adeb` decimal(13,2) DEFAULT NULL, `acrd` decimal(13,2) DEFAULT NULL, `adisc` decimal(13,2) DEFAULT NULL, `abal` decimal(13,2) NOT NULL DEFAULT '0.00', `adorc` varchar(4) DEFAULT NULL, `apost` varchar(6) DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE, KEY `ind_tno` (`atno`,`atsno`) USING BTREE, KEY `ind_jno` (`ajno`,`ajsno`) USING BTREE, KEY `ind_dtno` (`dtno`,`dsno`,`ajno`,`ajsno`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            pno = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & dSchema & "' AND TABLE_NAME = 'mjl_02_creditoragingentry' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If pno = 0 Then
                ra = talderexDB("ALTER `mjl_02_creditoragingentry` - partition", "ALTER TABLE `" & dSchema & "`.`mjl_02_creditoragingentry` PARTITION BY RANGE (to_days(ddate)) (" & ipartition & ")")
            End If
            ' The employee aging table repeats the debtor layout again and goes through the same
            ' partition check.
            ra = talderexDB("CREATE `mjl_03_employeeagingentry`", "CREATE TABLE IF NOT EXISTS " & dSchema & ".`mjl_03_employeeagingentry` (`acode` varchar(12) DEFAULT NULL, `dtno` varchar(15) NOT NULL DEFAULT '', `ddate` date NOT NULL DEFAULT '2000-01-01', `dsno` smallint(6) NOT NULL DEFAULT '0', `atno` varchar(15) DEFAULT NULL, `aino` varchar(15) DEFAULT NULL, `adate` date DEFAULT NULL, `atsno` smallint(6) DEFAULT NULL, `ajno` varchar(15) DEFAULT NULL, `ajino` varchar(15) DEFAULT NULL, `ajdate` date DEFAULT NULL, `ajsno` smallint(6) DEFAULT NULL, `asno` smallint(6) DEFAULT NULL, `aexpl` varchar(150) DEFAULT NULL, `adeb` decimal(13,2) DEFAULT NULL, `acrd` decimal(13,2) DEFAULT NULL, `adisc` decimal(13,2) DEFAULT NULL, `abal` decimal(13,2) NOT NULL DEFAULT '0.00', `adorc` varchar(4) DEFAULT NULL, `apost` varchar(6) DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, KEY `ind_code` (`acode`) USING BTREE, KEY `ind_date` (`adate`) USING BTREE, KEY `ind_jdate` (`ajdate`) USING BTREE, KEY `ind_tno` (`atno`,`atsno`) USING BTREE, KEY `ind_jno` (`ajno`,`ajsno`) USING BTREE, KEY `ind_dtno` (`dtno`,`dsno`,`ajno`,`ajsno`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            pno = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.PARTITIONS WHERE TABLE_SCHEMA = '" & dSchema & "' AND TABLE_NAME = 'mjl_03_employeeagingentry' AND partition_name IS NOT NULL ORDER BY PARTITION_ORDINAL_POSITION DESC", False)
            If pno = 0 Then
                ra = talderexDB("ALTER `mjl_03_employeeagingentry` - partition", "ALTER TABLE `" & dSchema & "`.`mjl_03_employeeagingentry` PARTITION BY RANGE (to_days(ddate)) (" & ipartition & ")")
            End If

            ' One column stands in for five tables: once mjl_01_debtors.deb reports scale 4, none
            ' of the five ALTERs below runs again.
            psalestypefield = talderexDbsTool.talderexScalarQueryValue("SELECT NUMERIC_SCALE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & dSchema & "' AND TABLE_NAME = 'mjl_01_debtors' AND COLUMN_NAME = 'deb'", False)
            If psalestypefield <> "4" Then
                ' CHANGE COLUMN keeps each column's name and sets DECIMAL(13,4), so four of the 13
                ' digits go to decimals and the largest storable magnitude is 999999999.9999.
                ra = talderexDB("ALTER `mjl_01_debtors` - deb, crd", "ALTER TABLE " & dSchema & ".`mjl_01_debtors` CHANGE COLUMN `deb` `deb` DECIMAL(13,4) NULL DEFAULT NULL, CHANGE COLUMN `crd` `crd` DECIMAL(13,4) NULL DEFAULT NULL")
                ra = talderexDB("ALTER `mjl_02_creditors` - deb, crd", "ALTER TABLE " & dSchema & ".`mjl_02_creditors` CHANGE COLUMN `deb` `deb` DECIMAL(13,4) NULL DEFAULT NULL, CHANGE COLUMN `crd` `crd` DECIMAL(13,4) NULL DEFAULT NULL")
                ra = talderexDB("ALTER `mjl_03_employees` - deb, crd", "ALTER TABLE " & dSchema & ".`mjl_03_employees` CHANGE COLUMN `deb` `deb` DECIMAL(13,4) NULL DEFAULT NULL, CHANGE COLUMN `crd` `crd` DECIMAL(13,4) NULL DEFAULT NULL")
                ra = talderexDB("ALTER `mjl_04_generalledger` - deb, crd", "ALTER TABLE " & dSchema & ".`mjl_04_generalledger` CHANGE COLUMN `deb` `deb` DECIMAL(13,4) NULL DEFAULT NULL, CHANGE COLUMN `crd` `crd` DECIMAL(13,4) NULL DEFAULT NULL")
                ra = talderexDB("ALTER `mjl_04_dateledger` - deb, crd", "ALTER TABLE " & dSchema & ".`mjl_04_dateledger` CHANGE COLUMN `deb` `deb` DECIMAL(13,4) NULL DEFAULT NULL, CHANGE COLUMN `crd` `crd` DECIMAL(13,4) NULL DEFAULT NULL")
            End If
            ' Runs after all structural changes to the mjl schema so that it acts on the final set
            ' of tables.
            charFieldUpdate(dSchema)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the "02_20220201" tag maps to an mst upgrade; any other tag falls through the Select
    ''' Case with no effect.
    ''' </summary>
    Private Sub mst_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201" : mst_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds mstatus to the master tables, adds sale type and credit days columns behind existence
    ''' checks, creates the branch and employee feature tables and seeds each when empty, then runs
    ''' the per-schema updates.
    ''' </summary>
    Private Sub mst_02_20220201()
        Try
            Dim mSchema As String = talderexGV.talderexDatabaseName("mst", False, "")
            ' cKount is reused for every existence or row-count check below; each check overwrites
            ' it before it is read.
            Dim cKount As Integer = 1
            Dim dt As DataTable

            ' Unlike the guarded additions below, the mstatus additions run without an
            ' INFORMATION_SCHEMA check. What happens on a rerun therefore depends on how
            ' talderexDB handles a duplicate-column error.
            ra = talderexDB("ALTER `mst_01_customer` - mstatus", "ALTER TABLE " & mSchema & ".`mst_01_customer` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")

            ' The result is 0 or 1 because a column name is unique within a table.
            cKount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & mSchema & "' AND TABLE_NAME = 'mst_01_customer' AND COLUMN_NAME = 'flddebtorsaletype'", False)
            If cKount = 0 Then
                ' The column and its index are added in one ALTER so that both exist together. The
                ' UPDATE after it explicitly sets every existing row to 'Retail'.
                ra = talderexDB("ALTER `mst_01_customer` - flddebtorsaletype", "ALTER TABLE " & mSchema & ".`mst_01_customer` ADD COLUMN `flddebtorsaletype` varchar(10) NOT NULL DEFAULT 'Retail' AFTER `flddebtorledgertype`,ADD INDEX `ind_saletype` USING BTREE (`flddebtorsaletype`)")
                ra = talderexDB("UPDATE `mst_01_customer` - flddebtorsaletype", "UPDATE " & mSchema & ".`mst_01_customer` SET `flddebtorsaletype` = 'Retail'")
            End If

            cKount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM  INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & mSchema & "' AND TABLE_NAME = 'mst_01_customer_feature' AND COLUMN_NAME = 'fldftrcreditdays'", False)
            If cKount = 0 Then
                ' The credit days column is created as INT NOT NULL with default 0, and every
                ' existing row is then set to 0.
                ra = talderexDB("ALTER `mst_01_customer_feature` - fldcreditdays", "ALTER TABLE " & mSchema & ".`mst_01_customer_feature` ADD COLUMN `fldftrcreditdays` INT NOT NULL DEFAULT 0 AFTER `fldftrcreditlimit`")
                ra = talderexDB("UPDATE `mst_01_customer_feature` - fldftrcreditdays", "UPDATE " & mSchema & ".`mst_01_customer_feature` SET `fldftrcreditdays` = 0")
            End If
            ' The supplier, employee, account, group and location tables get the same mstatus
            ' column, defaulting to 'Active' and placed after mcounter, as the customer table.
            ra = talderexDB("ALTER `mst_02_supplier` - mstatus", "ALTER TABLE " & mSchema & ".`mst_02_supplier` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `mst_03_employees` - mstatus", "ALTER TABLE " & mSchema & ".`mst_03_employees` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `mst_04_accounts` - mstatus", "ALTER TABLE " & mSchema & ".`mst_04_accounts` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `mst_06_group` - mstatus", "ALTER TABLE " & mSchema & ".`mst_06_group` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `mst_10_location` - mstatus", "ALTER TABLE " & mSchema & ".`mst_10_location` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ' mst_19_branch has no primary key, but mautono, fldbranchid and fldbranchvalue are
            ' each unique, so no two branches can share a value.
            ra = talderexDB("CREATE `mst_19_branch`", "CREATE TABLE IF NOT EXISTS " & mSchema & ".`mst_19_branch` ( `mautono` int(11) unsigned NOT NULL DEFAULT '0', `fldbranchid` varchar(12) NOT NULL, `fldbranchname` varchar(100) DEFAULT NULL, `fldbranchvalue` varchar(100) DEFAULT NULL, `mcounter` varchar(2) DEFAULT NULL, `muser` varchar(12) DEFAULT NULL, `msdate` date DEFAULT NULL, `mstime` time DEFAULT NULL, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `fldbranchid_UNIQUE` (`fldbranchid`) USING BTREE, UNIQUE KEY `fldbranchvalue_UNIQUE` (`fldbranchvalue`) USING BTREE, UNIQUE KEY `mautono_UNIQUE` (`mautono`) ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            cKount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM `" & mSchema & "`.`mst_19_branch`", False)
            ' The table is seeded only when it is empty, giving one MAIN BRANCH row with mautono 1
            ' and branch value '0101'; existing rows are never touched.
            If cKount = 0 Then ra = talderexDB("INSERT DEFAULT `mst_19_branch` ", "INSERT INTO  `" & mSchema & "`.`mst_19_branch` (`mautono`, `fldbranchid`, `fldbranchname`, `fldbranchvalue`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES ('1', '1950-000001', 'MAIN BRANCH', '0101', '50', '0350-000001', '2023-09-01', '10:10:10')")
            dt = talderexDbsTool.GetListTable("SELECT fldbranchvalue FROM `" & mSchema & "`.`mst_19_branch`", 1, False)
            For Each dw As DataRow In dt.Rows

            Next

            ' Each employee has at most one feature row, enforced by unique keys on both
            ' fldftremployeeid and dautono.
            ra = talderexDB("CREATE `mst_03_employees_feature`", "CREATE TABLE IF NOT EXISTS `" & mSchema & "`.`mst_03_employees_feature` ( `dautono` int(11) unsigned NOT NULL DEFAULT '0', `fldftremployeeid` varchar(12) NOT NULL, `fldftrsales` varchar(7) NOT NULL DEFAULT 'DISABLE', `fldftruser` varchar(7) NOT NULL DEFAULT 'DISABLE', `fldftrconfig` varchar(7) NOT NULL DEFAULT 'DISABLE', `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, UNIQUE KEY `id_unique` (`fldftremployeeid`) USING BTREE, UNIQUE KEY `dautono_UNIQUE` (`dautono`), KEY `ind_sales` (`fldftrsales`) USING BTREE, KEY `ind_user` (`fldftruser`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            cKount = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM `" & mSchema & "`.`mst_03_employees_feature`", False)
            ' Seeds one feature row per existing employee, copying mautono into dautono and
            ' enabling sales and user while config keeps its DISABLE default. The unique keys make
            ' the INSERT fail if mst_03_employees holds repeated ids.
            If cKount = 0 Then ra = talderexDB("INSERT DEFAULT `mst_03_employees_feature` ", "INSERT INTO  `" & mSchema & "`.`mst_03_employees_feature` (`dautono`, `fldftremployeeid`, `fldftrsales`, `fldftruser`) SELECT `mautono`, `fldemployeeid`, 'ENABLE', 'ENABLE' FROM `" & mSchema & "`.`mst_03_employees`")


            ' mbrtnoUpdate runs before charFieldUpdate, and both run after the new tables exist,
            ' so they see the full mst schema.
            mbrtnoUpdate(mSchema)
            charFieldUpdate(mSchema)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Same dispatch pattern as mst_structure: only "02_20220201" triggers work.
    ''' </summary>
    Private Sub prd_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201" : prd_02_20220201()
            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds mstatus, defaulting to 'Active', to the product, product group, store and brand tables,
    ''' and adds fldunitwprice as decimal(10,2) after fldunitprice. None of these ALTERs is guarded
    ''' by an existence check.
    ''' </summary>
    Private Sub prd_02_20220201()
        Try
            Dim pSchema As String = talderexGV.talderexDatabaseName("prd", False, "")
            ra = talderexDB("ALTER `prd_05_product` - mstatus", "ALTER TABLE " & pSchema & ".`prd_05_product` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `prd_05_product_unit` - fldunitwprice", "ALTER TABLE " & pSchema & ".`prd_05_product_unit` ADD COLUMN `fldunitwprice` decimal(10,2) NOT NULL DEFAULT '0' AFTER `fldunitprice`")
            ra = talderexDB("ALTER `prd_07_productgroup` - mstatus", "ALTER TABLE " & pSchema & ".`prd_07_productgroup` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `prd_08_stores` - mstatus", "ALTER TABLE " & pSchema & ".`prd_08_stores` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ra = talderexDB("ALTER `prd_09_productbrand` - mstatus", "ALTER TABLE " & pSchema & ".`prd_09_productbrand` ADD COLUMN `mstatus` varchar(8) NOT NULL DEFAULT 'Active' AFTER `mcounter`")
            ' These run only after the product tables have the new columns.
            mbrtnoUpdate(pSchema)
            charFieldUpdate(pSchema)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The Select Case has no cases, so every version tag passes through with no effect.
    ''' </summary>
    Private Sub pjl_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only the "02_20220201" tag is dispatched, to trd_02_20220201; any other tag does nothing.
    ''' </summary>
    Private Sub trd_structure(ByVal ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201" : trd_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try

    End Sub

End Class
