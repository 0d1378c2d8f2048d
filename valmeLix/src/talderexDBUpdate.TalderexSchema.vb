' Brings a MySQL schema up to the current table layout by running a fixed sequence of schema
' steps: create, rename, alter, seed and update. Each step passes a label and an SQL string to the
' form's default member and keeps the result in the shared field ra. The shared field countInt
' carries row counts between steps, and its last value also seeds the mautono numbering of the
' encrypted user defaults. Values from renriZa's galreniaDictionary are escaped before being
' embedded in SQL literals.
Imports MySql.Data.MySqlClient
Imports renriZa

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes a dictionary value usable inside a single-quoted SQL literal: Nothing becomes an empty
    ''' string, and anything else goes through MySqlHelper.EscapeString, so a value such as O'Neil
    ''' cannot end the literal early.
    ''' </summary>
    Private Shared Function EscapeStructureValue(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return MySqlHelper.EscapeString(value)
    End Function

    ''' <summary>
    ''' Runs the upgrade steps in a fixed order. An exception anywhere skips all later steps and
    ''' goes to talderexErrorHandler.
    ''' </summary>
    Private Sub talderex_structure()
        Try

            ' Every later statement builds its table names from this one schema name, sometimes
            ' wrapped in backticks and sometimes bare.
            Dim talderexDBAName As String = talderexGV.talderexDatabaseName("talderex", False, "")
            ra = Me("CREATE " & talderexDBAName, "CREATE SCHEMA IF NOT EXISTS " & talderexDBAName & "")

            ' The rename runs before the CREATE TABLE IF NOT EXISTS, so an older def_6500_defaults
            ' table keeps its rows under the new name. The create then only builds a fresh table
            ' when neither name existed.
            ra = Me("RENAME " & talderexDBAName & ".`def_6500_defaults`", "ALTER TABLE `" & talderexDBAName & "`.`def_6500_defaults` RENAME TO  `" & talderexDBAName & "`.`talderex_6500_defaults`")
            ra = Me("CREATE " & talderexDBAName & ".`talderex_6500_defaults`", "CREATE TABLE IF NOT EXISTS " & talderexDBAName & ".`talderex_6500_defaults` (`defgroup` VARCHAR(255) DEFAULT NULL, `defid` VARCHAR(255) DEFAULT NULL, `deftype` VARCHAR(255) DEFAULT NULL, `defdescription` VARCHAR(255) DEFAULT NULL, `defvalue` VARCHAR(255) DEFAULT NULL, `defautono` INT(11) NOT NULL AUTO_INCREMENT, `defcount` INT(11) DEFAULT NULL, PRIMARY KEY (`defautono`), UNIQUE KEY `defautono_UNIQUE` (`defautono`), KEY `ind_group` (`defgroup`) USING BTREE, KEY `ind_id` (`defid`) USING BTREE, KEY `ind_type` (`deftype`) USING BTREE, KEY `ind_description` (`defdescription`) USING BTREE, KEY `ind_value` (`defvalue`) USING BTREE )  ENGINE=INNODB DEFAULT CHARSET=UTF8")
            ra = Me("ALTER `talderex_6500_defaults`- `altcount`", "ALTER TABLE `" & talderexDBAName & "`.`talderex_6500_defaults` ADD COLUMN `altcount` INT(11) NULL DEFAULT 0 AFTER `defcount`, ADD COLUMN `sysvalue` VARCHAR(255) NULL AFTER `defvalue`")
            ra = Me("ALTER `talderex_6500_defaults`- ipversion`", "ALTER TABLE `" & talderexDBAName & "`.`talderex_6500_defaults` ADD COLUMN `ipversion` VARCHAR(255) NULL AFTER `sysvalue`")

            ' Counts the defaults rows whose defid already equals the escaped clientName. Null
            ' defid rows are filled with clientName only when that count is 0.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "talderex_6500_defaults", "`defid`= '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("clientName")) & "'", False).ToString)
            If countInt = 0 Then
                ra = Me("UPDATE `talderex_6500_defaults`- `fldgroup`", "UPDATE " & talderexDBAName & ".`talderex_6500_defaults` SET `defid`= '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("clientName")) & "' WHERE `defid` IS NULL")
            End If
            ' Rows without a sysvalue are stamped with the current local time as yyyy-MM-dd
            ' HH:mm:ss, and rows without an ipversion get the fixed literal on the next line.
            ra = Me("UPDATE `talderex_6500_defaults`- `sysvalue`", "UPDATE " & talderexDBAName & ".`talderex_6500_defaults` SET `sysvalue`= '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "' WHERE `sysvalue` IS NULL")
            ra = Me("UPDATE `talderex_6500_defaults`- `ipversion`", "UPDATE " & talderexDBAName & ".`talderex_6500_defaults` SET `ipversion`= '20220110' WHERE `ipversion` IS NULL")

            ra = Me("CREATE " & talderexDBAName & ".`talderex_6500_company`", "CREATE TABLE IF NOT EXISTS " & talderexDBAName & ".`talderex_6500_company` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' fldid carries the unique key ind_UNIQUE and receives companyId, so ON DUPLICATE KEY
            ' UPDATE mautono = mautono leaves an existing company row unchanged instead of
            ' failing.
            ra = Me("INSERT " & talderexDBAName & ".`talderex_6500_company`", "INSERT INTO " & talderexDBAName & ".`talderex_6500_company` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " & _
                      "('" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("versionName")) & "', 'Options', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyId")) & "', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("productId")) & "', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyName")) & "') " &
                      "ON DUPLICATE KEY UPDATE mautono = mautono")
            ' Refreshes the version name only where fldgroup has fewer than 2 characters. A NULL
            ' fldgroup has a NULL LENGTH, so such rows do not match.
            ra = Me("UPDATE `talderex_6500_company`- `fldgroup`", "UPDATE " & talderexDBAName & ".`talderex_6500_company` SET `fldgroup`= '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("versionName")) & "' WHERE `fldid`= '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyId")) & "' AND LENGTH(`fldgroup`) < 2")

            ra = Me("CREATE " & talderexDBAName & ".`talderex_6500_terminal`", "CREATE TABLE IF NOT EXISTS " & talderexDBAName & ".`talderex_6500_terminal` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `ind_UNIQUE` (`fldid`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' An empty WHERE counts every terminal row, and the seed row below is inserted only
            ' into an empty table.
            countInt = Val(talderexDbsTool.talderexScalarDataValue("COUNT(*)", "talderex_6500_terminal", "", False).ToString)
            If countInt = 0 Then
                ' The seed row's fldtype is companyId with "01" appended, so a companyId of AB
                ' gives AB01; its fldgroup is the fixed value 50.
                ra = Me("INSERT " & talderexDBAName & ".`talderex_6500_terminal`", "INSERT INTO " & talderexDBAName & ".`talderex_6500_terminal` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES " & _
                         "('50', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyId")) & "01', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("productId")) & "', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyId")) & "', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyName")) & "')")
            End If

            ' Looks in information_schema for def_0011_financialyear in the "def" database; the
            ' move below runs only when that table is found there.
            Dim tSQL As String = "SELECT table_name FROM information_schema.TABLES WHERE table_schema = '" & talderexGV.talderexDatabaseName("def", False, "") & "' AND table_name = 'def_0011_financialyear'"
            Dim dTables As DataTable = talderexDbsTool.GetListTable(tSQL, 1, False)
            If dTables IsNot Nothing AndAlso dTables.Rows.Count > 0 Then
                ' Clears any copy already in the target schema so that the RENAME TABLE below does
                ' not collide with an existing name.
                ra = Me("DROP `def_0011_financialyear`", "DROP TABLE IF EXISTS " & talderexDBAName & ".`def_0011_financialyear`")
                ' MySQL refuses to move a table that has triggers into another database, so the
                ' source table's triggers are collected here and dropped first.
                Dim dtStruct As DataTable = talderexDbsTool.GetListTable("SELECT TRIGGER_NAME  FROM  INFORMATION_SCHEMA.TRIGGERS WHERE EVENT_OBJECT_SCHEMA = '" & talderexGV.talderexDatabaseName("def", False, "") & "' AND EVENT_OBJECT_TABLE = 'def_0011_financialyear' ORDER BY EVENT_MANIPULATION", 1, False)

                If dtStruct IsNot Nothing AndAlso dtStruct.Rows.Count > 0 Then
                    For Each Row As DataRow In dtStruct.Rows
                        ra = Me("DROP TRIGGER - " & Row("TRIGGER_NAME"), "DROP TRIGGER " & talderexGV.talderexDatabaseName("def", False, "") & "." & Row("TRIGGER_NAME"))
                    Next
                End If

                ra = Me("RENAME `def_0011_financialyear`", "RENAME TABLE " & talderexGV.talderexDatabaseName("def", False, "") & ".def_0011_financialyear TO " & talderexDBAName & ".def_0011_financialyear")
            End If

            ' Runs whether or not a move happened, giving the financial year table its talderex_
            ' prefix inside the target schema.
            ra = Me("RENAME `def_0011_financialyear`", "RENAME TABLE " & talderexDBAName & ".def_0011_financialyear TO " & talderexDBAName & ".talderex_0011_financialyear")
            ra = Me("CREATE `talderex_0011_financialyear`", "CREATE TABLE IF NOT EXISTS " & talderexDBAName & ".`talderex_0011_financialyear` ( `fldgroup` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' The unique key spans (fldtype, fldvalue), so a second run with the same companyId
            ' and Current Year does not add a duplicate row.
            ra = Me("INSERT `talderex_0011_financialyear`", "INSERT INTO " & talderexDBAName & ".`talderex_0011_financialyear` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0011', '" & EscapeStructureValue(renriZa.renriZaVariables.galreniaDictionary.Item("companyId")) & "', 'talderex_curr', 'OPEN', 'Current Year') ON DUPLICATE KEY UPDATE mautono = mautono")
            ra = Me("ALTER `talderex_0011_financialyear`", "ALTER TABLE " & talderexDBAName & ".`talderex_0011_financialyear` CHANGE COLUMN `fldautono` `mautono` INT(11) NOT NULL AUTO_INCREMENT")
            ' Has no WHERE clause, so every financial year row ends with flddescription OPEN.
            ra = Me("UPDATE `talderex_0011_financialyear`- `flddescription`", "UPDATE " & talderexDBAName & ".`talderex_0011_financialyear` SET `flddescription`= 'OPEN'")

            ra = Me("RENAME " & talderexDBAName & ".`talderex_6500_user`", "ALTER TABLE `" & talderexDBAName & "`.`talderex_6500_user` RENAME TO  `" & talderexDBAName & "`.`talderex_0043_defaults`")
            ' Unlike the other tables, mautono here is a plain column defaulting to 0 with no
            ' auto-increment, so the insert below supplies it explicitly. The unique key is on
            ' fldgroup alone.
            ra = Me("CREATE " & talderexDBAName & ".`talderex_0043_defaults`", "CREATE TABLE IF NOT EXISTS " & talderexDBAName & ".`talderex_0043_defaults` (`fldgroup` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL DEFAULT 0, UNIQUE KEY `ind_UNIQUE` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' The encryptor's argument is looked up from renriZaVariables.dlistInfoplus, and every
            ' user field below is encrypted with it.
            Dim nEncrypt As New talderexCrypt(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))

            Dim listDefaults As List(Of talderexRAFiles) = Nothing
            ' The label's AccessibleDescription decides the source: "SC" reads the userlist file
            ' named from galreniaConfig, and anything else uses the in-memory mlistUsers.
            If lnklblStructure_Font_7.AccessibleDescription = "SC" Then
                listDefaults = talderexGV.talderexListObject(talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("userlist", 1, 2, "", renriZaVariables.galreniaDictionary.Item("galreniaConfig"))), "=", "list", "", "", "", "", "")
            Else
                listDefaults = talderexGV.talderexListObject(renriZaVariables.mlistUsers, "=", "list", "", "", "", "", "")
            End If
            Dim strValues As String = String.Empty
            For Each entItem As talderexRAFiles In listDefaults
                ' countInt is not reset, so numbering continues from the terminal row count read
                ' earlier. With 3 terminal rows, the first user row gets mautono 4.
                countInt += 1
                strValues &= "("
                strValues &= "'" & nEncrypt.EncryptData(entItem.fldGroup) & "', "
                strValues &= "'" & nEncrypt.EncryptData(entItem.fldType) & "', "
                strValues &= "'" & nEncrypt.EncryptData(entItem.fldId) & "', "
                strValues &= "'" & nEncrypt.EncryptData(entItem.fldDescription) & "', "
                strValues &= "'" & nEncrypt.EncryptData(entItem.fldValue) & "', "
                strValues &= "'" & countInt & "'), "
            Next
            ' Drops the trailing ", " left by the loop, so "(a), (b), " becomes "(a), (b)". ON
            ' DUPLICATE KEY follows with no space, which MySQL accepts after the closing
            ' parenthesis.
            strValues = strValues.Remove(strValues.Length - 2)
            ' Because fldgroup holds the unique key, a row whose encrypted group already exists is
            ' kept as it is. This only matches when EncryptData returns the same output for the
            ' same input.
            ra = Me("INSERT `talderex_0043_defaults`", "INSERT INTO " & talderexDBAName & ".`talderex_0043_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `mautono`) VALUES " & strValues & "ON DUPLICATE KEY UPDATE mautono = mautono")
            ' Locates the User row by encrypting "User" again and comparing it with the stored
            ' fldgroup, then overwrites that row's fldid with a fixed encoded literal.
            ra = Me("UPDATE `talderex_0043_defaults`- `User`", "UPDATE " & talderexDBAName & ".`talderex_0043_defaults` SET `fldid`= 'OFpjwve2xWMteZgR2lv4TQ==' WHERE fldgroup = '" & nEncrypt.EncryptData("User") & "'")
        Catch ex As Exception
            ' Statements that already ran stay applied; the exception goes to the shared handler,
            ' and nothing after the failing step runs.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
