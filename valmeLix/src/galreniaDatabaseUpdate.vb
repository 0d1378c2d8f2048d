' Applies schema and default-data changes to several MySQL databases for a given update version.
' updateDB finds the open talderexDBUpdate form, and for version 02_20220201 updateVersion runs
' per-database steps in a fixed order: steps shared by every installation first, then steps chosen
' by the versionName and clientName entries of galreniaDictionary. Each step sends SQL through the
' form's default member with a label, runs existence checks through talderexDbsTool, and keeps the
' returned string in ra. Every method shown catches its own exceptions and passes them to
' talderexErrorHandler, so a failure inside talderex_02_20220201 or def_02_20220201 ends only that
' method, and updateVersion still goes on to the next step.
Option Explicit On
Imports MySql.Data.MySqlClient

Partial Public Class galreniaDatabaseUpdate
    ''' <summary>
    ''' Supplies the database names (talderexDatabaseName) and the list lookup used to find the
    ''' terminal table.
    ''' </summary>
    Dim talderexGV As New renriZa.renriZaVariables
    ''' <summary>
    ''' Runs the scalar COUNT checks and the list query that decide which statements are sent.
    ''' </summary>
    Private WithEvents talderexDbsTool As New renriZa.talderexDatabaseTools
    ''' <summary>
    ''' Holds the string returned by the latest statement call; each call overwrites it.
    ''' </summary>
    Private ra As String = String.Empty
    ''' <summary>
    ''' Set on each updateDB call from the open forms; every statement in the class is sent by
    ''' calling this form with a label and the SQL text.
    ''' </summary>
    Private WithEvents talderexDB As talderexDBUpdate
    Dim cmd As New MySqlCommand
    Dim SQLCon As MySqlConnection
    ''' <summary>
    ''' Only the version string 02_20220201 leads to any work; any other value finds the form and
    ''' returns. Exceptions are handed to talderexErrorHandler and not rethrown, so the caller never
    ''' sees them.
    ''' </summary>
    Friend Sub updateDB(ipVersionOf As String)
        Try
            Dim talderexDBForm As System.Windows.Forms.Form = Nothing
            ' The statements run through the open talderexDBUpdate form; if no form with that name
            ' is open, talderexDB is left as Nothing.
            talderexDBForm = Application.OpenForms().Item("talderexDBUpdate")
            ' If an open form has this name but is not a talderexDBUpdate, CType throws and the
            ' handler at the catch takes it, so no update runs.
            talderexDB = CType(talderexDBForm, talderexDBUpdate)

            Select Case ipVersionOf
                Case "02_20220201"
                    updateVersion(ipVersionOf)
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Order matters: the shared steps for talderex, cst, def and client run first, then the
    ''' versionName groups, then the per-version extras, then the clientName extra. For example
    ''' versionName MC runs acc, mjl and mst, skips the second group, then ctv; XX runs every step
    ''' listed here.
    ''' </summary>
    Private Sub updateVersion(ipVersionOf As String)
        Try
            talderex_structure(ipVersionOf)
            cst_structure(ipVersionOf)
            def_structure(ipVersionOf)
            client_structure(ipVersionOf)

            ' Accounting-style steps: most versions get acc, mjl and mst, while CC and DN get only
            ' mst; a versionName in no list, such as DC, skips this block.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV",
                         "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    acc_structure(ipVersionOf)
                    mjl_structure(ipVersionOf)
                    mst_structure(ipVersionOf)
                Case "CC", "DN"

                    mst_structure(ipVersionOf)
            End Select

            ' A narrower set of versions also gets the prd, pjl and trd steps; MC, ST, TL, TS, CC,
            ' DN and DC are not in this list.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "MF", "OP", "PT", "RT", "SR", "SV",
                     "TR", "TT", "TX", "ZB", "XX"
                    prd_structure(ipVersionOf)
                    pjl_structure(ipVersionOf)
                    trd_structure(ipVersionOf)
            End Select

            ' One extra step per versionName, with XX running all of them; AM and SV share
            ' svc_structure.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "SV"
                    svc_structure(ipVersionOf)
                Case "CC"
                    clc_structure(ipVersionOf)
                Case "DC"
                    doc_structure(ipVersionOf)
                Case "DN"
                    del_structure(ipVersionOf)
                Case "MC"
                    ctv_structure(ipVersionOf)
                Case "OP"
                    opt_structure(ipVersionOf)
                Case "RT"
                    rst_structure(ipVersionOf)
                Case "SR"
                    srl_structure(ipVersionOf)
                Case "TL"
                    cnt_structure(ipVersionOf)
                Case "TT"
                    tpt_structure(ipVersionOf)
                Case "TX"
                    txt_structure(ipVersionOf)
                Case "ZB"
                    _13616_structure(ipVersionOf)
                Case "XX"
                    clc_structure(ipVersionOf)
                    cnt_structure(ipVersionOf)
                    ctv_structure(ipVersionOf)
                    doc_structure(ipVersionOf)
                    del_structure(ipVersionOf)
                    opt_structure(ipVersionOf)
                    rst_structure(ipVersionOf)
                    srl_structure(ipVersionOf)
                    svc_structure(ipVersionOf)
                    tpt_structure(ipVersionOf)
                    txt_structure(ipVersionOf)
                    _13616_structure(ipVersionOf)
            End Select

            ' Chosen by clientName, independently of versionName, so it can repeat a step already
            ' run above, for example ctv_structure for versionName MC with clientName 13480.
            Select Case renriZa.renriZaVariables.galreniaDictionary("clientName")
                Case "13480"
                    ctv_structure(ipVersionOf)

            End Select

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub talderex_structure(ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    talderex_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the status, system, validate and pending columns to the terminal table in the talderex
    ''' database, then runs the two shared follow-up steps on that database.
    ''' </summary>
    Private Sub talderex_02_20220201()
        Try
            Dim dbname As String = talderexGV.talderexDatabaseName("talderex", False)
            Dim iExist As Integer = 0

            ra = talderexDB("ALTER `talderex_6500_terminal`- fldstatus`", "ALTER TABLE `" & dbname & "`.`talderex_6500_terminal` " &
                "ADD COLUMN `fldstatus` VARCHAR(255) NOT NULL DEFAULT 'UPDATED' AFTER `fldvalue`")

            ' COUNT(*) on INFORMATION_SCHEMA.COLUMNS gives 1 when the column exists and 0 when it
            ' does not, so each guarded ALTER is sent only once across repeated runs.
            iExist = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                "FROM  INFORMATION_SCHEMA.COLUMNS " &
                "WHERE TABLE_SCHEMA = '" & dbname & "' " &
                "AND TABLE_NAME = 'talderex_6500_terminal' " &
                "AND COLUMN_NAME = 'fldsystem'"))

            If iExist = 0 Then
                ra = talderexDB("ALTER `talderex_6500_terminal`- fldsystem`", "ALTER TABLE `" & dbname & "`.`talderex_6500_terminal` " &
                    "ADD COLUMN `fldsystem` VARCHAR(255) NOT NULL DEFAULT 'CLIENT' AFTER `fldid`")


                ' The LEFT JOIN plus IS NOT NULL keeps only terminals whose fldid matches a
                ' company flddescription; those become SERVER and the rest keep the CLIENT
                ' default. This runs only in the same pass that adds the column, so later manual
                ' values are never overwritten.
                ra = talderexDB("UPDATE `talderex_6500_terminal` - `fldsystem`", "UPDATE `" & dbname & "`.`talderex_6500_terminal`tml " &
                    "LEFT JOIN (SELECT flddescription FROM `" & dbname & "`.`talderex_6500_company`) cmp ON cmp.flddescription = tml.fldid " &
                    "SET `fldsystem` = 'SERVER' " &
                    "WHERE cmp.flddescription IS NOT NULL")
            End If

            iExist = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                "FROM  INFORMATION_SCHEMA.COLUMNS " &
                "WHERE TABLE_SCHEMA = '" & dbname & "' " &
                "AND TABLE_NAME = 'talderex_6500_terminal' " &
                "AND COLUMN_NAME = 'fldvalidate'"))

            If iExist = 0 Then
                ' Placed after fldvalue as fldstatus was, so it lands between them: when all
                ' columns are added in one run the order becomes fldvalue, fldvalidate, fldstatus,
                ' fldpending.
                ra = talderexDB("ALTER `talderex_6500_terminal`- fldvalidate`", "ALTER TABLE `" & dbname & "`.`talderex_6500_terminal` " &
                    "ADD COLUMN `fldvalidate` VARCHAR(255) NOT NULL DEFAULT 'TRUE' AFTER `fldvalue`")
            End If

            iExist = CInt(talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) " &
                "FROM  INFORMATION_SCHEMA.COLUMNS " &
                "WHERE TABLE_SCHEMA = '" & dbname & "' " &
                "AND TABLE_NAME = 'talderex_6500_terminal' " &
                "AND COLUMN_NAME = 'fldpending'"))

            If iExist = 0 Then
                ' Uses AFTER fldstatus, so it depends on the fldstatus column added earlier in
                ' this method being present.
                ra = talderexDB("ALTER `talderex_6500_terminal`- fldpending`", "ALTER TABLE `" & dbname & "`.`talderex_6500_terminal` " &
                    "ADD COLUMN `fldpending` VARCHAR(255) NOT NULL DEFAULT 'UPDATED' " &
                    "COMMENT 'PARKED | OPTIONAL_TMLN_1,2 | FORCE_TMLY_FULL | UPDATED' " &
                    "AFTER `fldstatus`")
            End If

            mbrtnoUpdate(dbname)
            charFieldUpdate(dbname)

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub cst_structure(ipVersionOf As String)
        Try
            Select Case ipVersionOf

            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub def_structure(ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    def_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds default rows and log tables in the def database; the inserts end with ON DUPLICATE KEY
    ''' UPDATE mautono = mautono, which in MySQL turns a unique-key clash into a no-op, so repeated
    ''' runs keep existing rows and their fldvalue unchanged.
    ''' </summary>
    Private Sub def_02_20220201()
        Try

            Dim dbname As String = talderexGV.talderexDatabaseName("def", False)

            Dim cmpName As String = String.Empty
            ' Looks up the terminal table name from dlistRalviria, using the entry whose Value is
            ' 0010 and reading its TableTerminal field.
            cmpName = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistRalviria, "=", "Value", "0010", , "TableTerminal")
            ' The text before the first underscore picks the database, giving database.table; for
            ' a value such as talderex_6500_terminal the prefix talderex is passed to
            ' talderexDatabaseName.
            cmpName = talderexGV.talderexDatabaseName(cmpName.Split("_")(0), False) & "." & cmpName

            Dim dtTble As DataTable = talderexDbsTool.GetListTable("SELECT fldgroup FROM " & cmpName)

            ' One INSERT per row read, so a group that appears on several rows is sent again and
            ' absorbed by the duplicate-key clause; an empty table sends nothing.
            For Each row As DataRow In dtTble.Rows
                ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " &
                               "('05', 'Boolean', '" & row("fldgroup") & "', 'PurchasePriceUpdate', 'DISABLE') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")
            Next

            ' CREATE TABLE IF NOT EXISTS leaves an existing table exactly as it is, so changing
            ' this definition has no effect on databases that already have the table.
            ra = talderexDB("CREATE `def_0044_log_default`", "CREATE TABLE IF NOT EXISTS `" & dbname & "`.`def_0044_log_default` " &
                               "(`mautono` int(11) unsigned NOT NULL DEFAULT '1', " &
                               "`logdb` varchar(255) NOT NULL DEFAULT '', " &
                               "`logflag` int(1) unsigned NOT NULL DEFAULT '0', " &
                               "`logtimestamp` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                               "`logclose` date NOT NULL DEFAULT '2000-01-01', " &
                               "`logdelete` int(1) unsigned NOT NULL DEFAULT '0', " &
                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                               "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
                               "UNIQUE KEY `ind_UNIQUE` (`logdb`) USING BTREE, " &
                               "KEY `ind_flag` (`logflag`) USING BTREE, " &
                               "KEY `ind_timestamp` (`logtimestamp`) USING BTREE, " &
                               "KEY `ind_close` (`logclose`) USING BTREE, " &
                               "KEY `ind_delete` (`logdelete`) USING BTREE ) " &
                               "ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ra = talderexDB("CREATE `def_0044_log_delete`", "CREATE TABLE IF NOT EXISTS `" & dbname & "`.`def_0044_log_delete` " &
                               "(`mautono` int(11) NOT NULL DEFAULT '1', " &
                               "`flddbname` varchar(100) DEFAULT NULL, " &
                               "`fldtblname` varchar(100) DEFAULT NULL, " &
                               "`fldid` varchar(25) DEFAULT NULL, " &
                               "`fldwhere` varchar(255) DEFAULT NULL, " &
                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                               "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
                               "UNIQUE KEY `ind_UNIQUE` (`fldwhere`) USING BTREE, " &
                               "KEY `ind_dbname` (`flddbname`) USING BTREE, " &
                               "KEY `ind_tblname` (`fldtblname`) USING BTREE, " &
                               "KEY `ind_id` (`fldid`) USING BTREE ) " &
                               "ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " &
                               "('6800', '04', '01', 'Booking Expense', '') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ' The column list here puts fldid before fldtype, unlike the statement above; each
            ' value list follows its own column list, so Boolean still lands in fldtype.
            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue`) VALUES " &
                               "('5X00', '01', 'Boolean', 'Aging Entry', 'ENABLE'), " &
                               "('5X00', '01', 'Date', 'Aging Entry Date', '2023-01-01') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ' fldid comes from the companyId entry of galreniaDictionary, so this row is keyed to
            ' the current company.
            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " &
                               "('0015', 'Boolean', '" & renriZa.renriZaVariables.galreniaDictionary("companyId") &
                               "', 'Weighing Scale Value', 'Price') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " &
                               "('0034', 'Boolean', '" & renriZa.renriZaVariables.galreniaDictionary("companyId") &
                               "', 'Branch Transaction Number', 'DISABLE') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ra = talderexDB("CREATE `def_0044_log_tables`", "CREATE TABLE IF NOT EXISTS `" & dbname & "`.`def_0044_log_tables` " &
                               "(`mautono` int(11) NOT NULL DEFAULT '1', " &
                               "`flddbname` varchar(100) DEFAULT NULL, " &
                               "`fldtblname` varchar(100) DEFAULT NULL, " &
                               "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " &
                               "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " &
                               "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " &
                               "KEY `ind_dbname` (`flddbname`) USING BTREE, " &
                               "KEY `ind_tblname` (`fldtblname`) USING BTREE ) " &
                               "ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue`) VALUES " &
                               "('0040', '01', 'Boolean', 'T1', 'ENABLE'), " &
                               "('0041', '01', 'Boolean', 'T1', 'ENABLE') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ' Runs after the inserts that used fldid 01 and before those that use 0101, so every
            ' 01 row, including Aging Entry and the 0040 and 0041 T1 rows just inserted, is
            ' renamed to 0101. Moving this line would change which rows keep 01.
            ra = talderexDB("UPDATE `def_0000_defaults`", "UPDATE " & dbname & ".`def_0000_defaults` " &
                               "SET `fldid` = '0101' " &
                               "WHERE `fldid` = '01'")

            ' These rows already use 0101, so the rename above does not touch them.
            ra = talderexDB("INSERT `def_0000_defaults`", "INSERT INTO " & dbname & ".`def_0000_defaults` " &
                               "(`fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue`) VALUES " &
                               "('0014', '0101', '04', 'Cash Transfer Sales', ''), " &
                               "('0014', '0101', '04', 'Credit Transfer Sales', ''), " &
                               "('0014', '0101', '04', 'Cash Transfer Sales Return', ''), " &
                               "('0014', '0101', '04', 'Credit Transfer Sales Return', '') " &
                               "ON DUPLICATE KEY UPDATE mautono = mautono")

            ' The same follow-up steps run for the talderex database; here they run against the
            ' def database.
            mbrtnoUpdate(dbname)
            charFieldUpdate(dbname)
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Same dispatch shape as the other structure steps: only version 02_20220201 calls a body, and
    ''' its errors go to the same handler.
    ''' </summary>
    Private Sub client_structure(ipVersionOf As String)
        Try
            Select Case ipVersionOf
                Case "02_20220201"
                    client_02_20220201()
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
