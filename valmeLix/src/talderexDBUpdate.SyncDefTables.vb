' Rebuilds the list of tables recorded in def_0001_sync_tables of the defaults database when the
' sync link is clicked. The handler sets a server InnoDB option, drops two tables and makes sure
' three sync tables exist. It then builds the list of databases that apply to the running version,
' chosen by versionName. It empties def_0001_sync_tables and adds the schema and name of each
' table found in those databases, unless the table is on a skip list. The form's shared SQLCon and
' cmd carry every statement, two progress bars track databases and tables, and any exception
' closes the connection and goes to talderexErrorHandler.
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    Private Sub lnklblSyncDefTbl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblSyncDefTbl_Font_7.LinkClicked

        Try

            ' The link's Name up to its first underscore is kept in the shared linkClickedStr and
            ' passed to tcSet before any database work; for example, lnklblSyncDefTbl_Font_7 gives
            ' lnklblSyncDefTbl.
            linkClickedStr = CType(sender, LinkLabel).Name.Split("_")(0)
            tcSet(linkClickedStr)

            ' This name is joined into the SQL text of every statement below by concatenation, so
            ' it goes into the statements exactly as returned.
            Dim defDbName As String = talderexGV.talderexDatabaseName("def")
            Dim intres As Integer = 0
            Dim select_qry As String = ""
            Dim use_qry As String = ""
            ' The array starts with no elements, so UBound is -1 and the first ReDim Preserve
            ' below creates index 0; each later one grows the array by one and fills the new last
            ' slot.
            Dim db_array() As String = New String() {}
            Dim tableDataTable As DataTable
            Dim i As Integer

            ' The first connection only runs SET GLOBAL, which changes a server-wide setting for
            ' all sessions and needs an administrative privilege in MySQL; if the server refuses,
            ' the exception ends the handler before any table is touched.
            SQLCon = talderexGV.talderexDbsConnection
            SQLCon.Open()
            ' A command of its own, as Update Database I and II make theirs: each of them (and this
            ' job) leaves cmd Nothing at its end.
            cmd = New MySql.Data.MySqlClient.MySqlCommand
            cmd.Connection = SQLCon
            cmd.CommandType = CommandType.Text
            cmd.CommandText = ""
            cmd.CommandText = "SET GLOBAL innodb_lru_scan_depth=256"
            intres = cmd.ExecuteNonQuery()
            SQLCon.Close()

            SQLCon.Open()

            ' Each call gives the form's default member a label and a statement and keeps its
            ' Integer result in intres. The dropped names differ from the created ones below:
            ' def_0002_syncdefaults against def_0002_sync_defaults, and def_0001_delete against
            ' def_0003_sync_delete.
            intres = Me("DROP `def_0001_delete`", "DROP TABLE IF EXISTS `" & defDbName & "`.`def_0001_delete`")
            intres = Me("DROP `def_0002_syncdefaults`", "DROP TABLE IF EXISTS `" & defDbName & "`.`def_0002_syncdefaults`")
            ' IF NOT EXISTS leaves an existing table as it is, so editing a column or key here
            ' changes nothing in a database that already has the table. The unique key on
            ' fldtblname allows one row per table name across all databases, so the same table
            ' name in two listed databases makes the second insert raise a duplicate-key error,
            ' which ends the run in the Catch.
            intres = Me("CREATE `def_0001_sync_tables`", "CREATE TABLE IF NOT EXISTS " & defDbName & ".`def_0001_sync_tables` ( `mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldtblname`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Rows are unique per (fldid, fldgroup) pair; this handler creates the table but never
            ' writes to it.
            intres = Me("CREATE `def_0002_sync_defaults`", "CREATE TABLE IF NOT EXISTS " & defDbName & ".`def_0002_sync_defaults` ( `mautono` int(11) unsigned NOT NULL DEFAULT '1', `fldgroup` varchar(50) DEFAULT NULL, `fldid` varchar(50) DEFAULT NULL, `fldtype` varchar(50) DEFAULT NULL, `flddescription` varchar(100) DEFAULT NULL, `fldvalue` varchar(50) DEFAULT NULL, `updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`,`fldgroup`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' Rows are unique per fldwhere; like def_0002_sync_defaults, this table is only
            ' created here, not filled.
            intres = Me("CREATE `def_0003_sync_delete`", "CREATE TABLE IF NOT EXISTS " & defDbName & ".`def_0003_sync_delete` ( `mautono` int(11) NOT NULL DEFAULT '1', `flddbname` varchar(100) DEFAULT NULL, `fldtblname` varchar(100) DEFAULT NULL, `fldid` varchar(25) DEFAULT NULL,`fldwhere` varchar(255) DEFAULT NULL,`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, `update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, UNIQUE KEY `mautono_UNIQUE` (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldwhere`) USING BTREE, KEY `ind_dbname` (`flddbname`) USING BTREE, KEY `ind_tblname` (`fldtblname`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The defaults database is always first. For example, versionName OP gives def, acc,
            ' mst, mjl, prd, trd, opt (7 names). ST gives def, acc, mst, mjl (4), because ST is
            ' absent from the second and third lists. AM gives def and svc (2), and a value in no
            ' list gives def alone.
            ReDim Preserve db_array(UBound(db_array) + 1)
            db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("def")
            ' The three Select Case blocks run one after another and each appends to db_array, so
            ' one version can add names in all three; XX takes every name the blocks offer.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("acc")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("mst")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("mjl")
                Case "XX"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("acc")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("mst")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("mjl")
            End Select

            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("prd")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("trd")
                Case "XX"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("prd")
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("trd")
            End Select

            ' Each listed version adds one more database here; XX adds all twelve.
            Select Case renriZa.renriZaVariables.galreniaDictionary("versionName")
                Case "AM", "SV"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("svc")
                Case "CC"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("clc")
                Case "DC"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("doc")
                Case "DN"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("del")
                Case "MC"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("ctv")
                Case "OP"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("opt")
                Case "RT"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("rst")
                Case "SR"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("srl")
                Case "TL"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("cnt")
                Case "TT"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("tpt")
                Case "TX"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("txt")
                Case "ZB"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("13616")
                Case "XX"
                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("clc")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("cnt")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("ctv")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("doc")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("del")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("opt")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("rst")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("srl")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("svc")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("tpt")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("txt")

                    ReDim Preserve db_array(UBound(db_array) + 1)
                    db_array(UBound(db_array)) = talderexGV.talderexDatabaseName("13616")
            End Select

            ' Emptying the table first means it holds only what this run finds. In MySQL, TRUNCATE
            ' commits implicitly and cannot be rolled back.
            select_qry = "TRUNCATE " & defDbName & ".def_0001_sync_tables"
            cmd.CommandText = select_qry
            intres = cmd.ExecuteNonQuery()

            pb1.Value = 0
            ' pb1 counts databases, so its maximum is the number of names gathered above.
            pb1.Maximum = db_array.Length

            For i = 0 To db_array.Length - 1

                ' The rows are read below by their TABLE_SCHEMA and TABLE_NAME columns, which hold
                ' the database and table name of each entry.
                tableDataTable = dbsUtil.schema_table(db_array(i), "tables")
                pb2.Maximum = tableDataTable.Rows.Count
                pb2.Value = 0

                For Each row As DataRow In tableDataTable.Rows
                    ' The bar moves before the skip checks, so skipped tables still count and pb2
                    ' reaches its maximum.
                    pb2.Value = pb2.Value + 1

                    ' Only the row values need lowercasing, since the literals are already lower
                    ' case, so matching ignores the case of stored names. In the one schema named
                    ' here, only the six aging tables are skipped. In every other schema, only the
                    ' ten names in the Case Else list are skipped, so those ten are kept if they
                    ' appear in the named schema.
                    Select Case row.Item("TABLE_SCHEMA").ToString.ToLower
                        Case "srv_01_mjl_talderex_curr_jnl".ToLower
                            Select Case row.Item("TABLE_NAME").ToString.ToLower
                                Case "mjl_01_debtoraging".ToLower, "mjl_01_debtoragingdiscount".ToLower, "mjl_02_creditoraging".ToLower, "mjl_02_creditoragingdiscount".ToLower, "mjl_03_employeeaging".ToLower, "mjl_03_employeeagingdiscount".ToLower
                                    ' Continue For moves on to the next row of the inner For Each
                                    ' without inserting.
                                    Continue For
                            End Select
                        Case Else
                            Select Case row.Item("TABLE_NAME").ToString.ToLower
                                Case "trd_24h_posinvoicehold_det".ToLower, "trd_24h_posinvoicehold_mst".ToLower, "def_0001_sync_tables".ToLower, "def_0002_sync_defaults".ToLower, "mst_01_customer_balance".ToLower, "mst_02_supplier_balance".ToLower, "mst_03_employees_balance".ToLower, "mst_04_accounts_balance".ToLower, "prd_05_product_balance".ToLower, "prd_08_stores_balance".ToLower
                                    Continue For
                            End Select
                    End Select

                    ' The schema and table names go in as parameters, not as SQL text. Only these
                    ' two columns are given, so updated_at and update_flag take their defaults of
                    ' the current time.
                    select_qry = "INSERT INTO " & talderexGV.talderexDatabaseName("def") & ".def_0001_sync_tables (`flddbname`, `fldtblname`) " & "VALUES (@flddbname, @fldtblname)"
                    cmd.CommandText = select_qry
                    ' Clearing before and after keeps parameters from one statement off the next:
                    ' the UPDATE below and the following row's insert.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@flddbname", row.Item("TABLE_SCHEMA"))
                    cmd.Parameters.AddWithValue("@fldtblname", row.Item("TABLE_NAME"))
                    intres = cmd.ExecuteNonQuery()
                    cmd.Parameters.Clear()

                    ' This runs after every insert and has no WHERE clause, so each pass sets
                    ' update_flag equal to updated_at on every row already in the table.
                    select_qry = "UPDATE `" & defDbName & "`.def_0001_sync_tables SET update_flag = updated_at"
                    cmd.CommandText = select_qry
                    intres = cmd.ExecuteNonQuery()

                Next
                ' pb1 moves once, after all tables of one database have been handled.
                pb1.Value = pb1.Value + 1


            Next

            cmd.Dispose()
            cmd = Nothing

            SQLCon.Close()

        Catch ex As Exception
            ' SQLCon is checked before Close because it may be Nothing, if the shared connection
            ' was never assigned, or already closed; the exception is then handed to
            ' talderexErrorHandler.
            If SQLCon IsNot Nothing AndAlso SQLCon.State <> ConnectionState.Closed Then SQLCon.Close()
            talderexErrorHandler(ex)
        End Try
    End Sub

End Class
