' Brings a MySQL settings database up to a current layout and seeds its default rows, all inside
' def_structure. The method first creates two tables if they are absent. It then drops, re-adds
' and renames indexes and the auto-increment column, re-keys the group 0012 rows, and issues a
' long run of INSERT ... ON DUPLICATE KEY UPDATE statements. Each statement goes to the form's
' default member together with a label, and the result overwrites ra each time. Which optional
' rows are seeded depends on galreniaDictionary("versionName"), and CreateUpdateFlag closes a run
' that reaches the end.
Imports renriZa
Imports renriZa.renriZaVariables

Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

#Region "talderexDBUpdate"

    ''' <summary>
    ''' The steps run in a fixed order. Tables are created first so that the later ALTERs have a
    ''' target. The index and column changes come before the inserts, because ON DUPLICATE KEY
    ''' UPDATE only skips existing rows once the unique keys exist. The re-keying UPDATE for group
    ''' 0012 precedes the 0012 insert. Every statement is built by string concatenation, and only
    ''' the company name and the pCustomList values pass through MySqlHelper.EscapeString.
    ''' </summary>
    Private Sub def_structure()
        Try


            ' The returned text is placed directly before each `.`table`` below, so it must
            ' already be something MySQL accepts as a schema qualifier.
            Dim pDBName As String = talderexGV.talderexDatabaseName("def", False, "")


            ' The type is resolved at run time. If it comes back Nothing, CreateInstance throws;
            ' if talderexDefaultSet is not found, the Invoke call throws NullReferenceException. In
            ' both cases the Catch below skips every remaining step.
            Dim pRefTypeD As Type = talderexGV.galreniaReflection({"6516", "galreniaToolsMethods"})
            Dim pRefObjectD As Object = Activator.CreateInstance(pRefTypeD)
            Dim pTalderexDefObj As Boolean = pRefTypeD.GetMethod("talderexDefaultSet").Invoke(pRefObjectD, New Object() {})

            ' CREATE TABLE IF NOT EXISTS leaves an existing table untouched, so on an older
            ' database these statements do nothing and the ALTERs below align its layout. The
            ' unique key named fldid_UNIQUE covers fldtype and fldvalue, not fldid. Every column
            ' except mautono defaults to NULL, and MySQL lets rows whose key includes NULL share
            ' that key.
            ra = Me("CREATE `def_0018_partition`", "CREATE TABLE IF NOT EXISTS " & pDBName & ".`def_0018_partition` ( `fldgroup` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")
            ' This table has the same layout as def_0018_partition, and below it only gets its
            ' counter column renamed.
            ra = Me("CREATE `def_0019_autonumber`", "CREATE TABLE IF NOT EXISTS " & pDBName & ".`def_0019_autonumber` ( `fldgroup` varchar(255) DEFAULT NULL, `fldid` varchar(255) DEFAULT NULL, `fldtype` varchar(255) DEFAULT NULL, `flddescription` varchar(255) DEFAULT NULL, `fldvalue` varchar(255) DEFAULT NULL, `mautono` int(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`mautono`), UNIQUE KEY `fldid_UNIQUE` (`fldtype`,`fldvalue`) USING BTREE, KEY `ind_group` (`fldgroup`) USING BTREE, KEY `ind_id` (`fldid`) USING BTREE, KEY `ind_type` (`fldtype`) USING BTREE, KEY `ind_description` (`flddescription`) USING BTREE, KEY `ind_value` (`fldvalue`) USING BTREE ) ENGINE=InnoDB DEFAULT CHARSET=utf8")

            ' MySQL rejects DROP INDEX for an index that does not exist, so on an already updated
            ' database these statements fail. What that failure leads to is decided by the default
            ' member that runs the SQL.
            ra = Me("ALTER `def_0000_defaults` - fldautono_UNIQUE", "ALTER TABLE " & pDBName & ".`def_0000_defaults` DROP INDEX `fldautono_UNIQUE` ")
            ra = Me("ALTER `def_0000_defaults` - ind_description", "ALTER TABLE " & pDBName & ".`def_0000_defaults` DROP INDEX `ind_description` ")
            ra = Me("ALTER `def_0000_defaults` - ind_UNIQUE", "ALTER TABLE " & pDBName & ".`def_0000_defaults` DROP INDEX `ind_UNIQUE` ")
            ' ind_UNIQUE is dropped first because MySQL refuses a second index with the same name.
            ' After this, (fldgroup, fldid, flddescription) is unique, which is what lets the
            ' inserts below skip rows. For example, inserting ('0013', companyId, 'Default
            ' Period') when that row already exists sets mautono to itself, so the stored fldvalue
            ' is kept.
            ra = Me("ALTER `def_0000_defaults` - ind_UNIQUE", "ALTER TABLE " & pDBName & ".`def_0000_defaults` ADD UNIQUE INDEX `ind_UNIQUE` USING BTREE (`fldgroup`, `fldid`, `flddescription`)")
            ' This renames the counter to mautono, the name used by the CREATE statements and by
            ' every ON DUPLICATE KEY UPDATE clause. Once the column is renamed, a repeat run finds
            ' no fldautono column and MySQL rejects the statement.
            ra = Me("ALTER `def_0000_defaults`", "ALTER TABLE " & pDBName & ".`def_0000_defaults` CHANGE COLUMN `fldautono` `mautono` INT(11) NOT NULL AUTO_INCREMENT")

            ' This statement and the next each drop an old index from the partition table, under
            ' two differently spelled names. Tables made by the CREATE above carry neither index.
            ra = Me("ALTER `def_0018_partition` - `fldautono_UNIQUE`", "ALTER TABLE " & pDBName & ".`def_0018_partition` DROP INDEX `fldautono_UNIQUE` ")

            ra = Me("ALTER `def_0018_partition` - `fldautono_UNIQUE`", "ALTER TABLE " & pDBName & ".`def_0018_partition` DROP INDEX `fldutono_UNIQUE` ")

            ' This is the same rename as on def_0000_defaults. Tables created above already have
            ' mautono, so it only changes tables that still carry fldautono.
            ra = Me("ALTER `def_0018_partition`", "ALTER TABLE " & pDBName & ".`def_0018_partition` CHANGE COLUMN `fldautono` `mautono` INT(11) NOT NULL AUTO_INCREMENT")


            ' This gives older tables the (fldtype, fldvalue) key that the CREATE defines. On a
            ' table that already has fldid_UNIQUE, MySQL refuses the duplicate name.
            ra = Me("ALTER `def_0018_partition` - `fldid_UNIQUE`", "ALTER TABLE " & pDBName & ".`def_0018_partition` ADD UNIQUE INDEX `fldid_UNIQUE` USING BTREE (`fldtype` ASC, `fldvalue` ASC)")

            ' This brings the counter column of def_0019_autonumber to the mautono name that the
            ' CREATE uses.
            ra = Me("ALTER `def_0019_autonumber`", "ALTER TABLE " & pDBName & ".`def_0019_autonumber` CHANGE COLUMN `fldautono` `mautono` INT(11) NOT NULL AUTO_INCREMENT")

            ' Re-keys group 0012 rows from companyId to branchNo, and must run before the 0012
            ' insert. For example, with companyId 'C1' and branchNo 'B1', a row ('0012', 'C1',
            ' 'Email') becomes ('0012', 'B1', 'Email'). The insert's matching row then hits
            ' ind_UNIQUE and the stored email stays, instead of a second row being added. If a
            ' 'B1' row with the same description already exists, the UPDATE breaks ind_UNIQUE and
            ' MySQL rejects the statement.
            ra = Me("UPDATE `def_0000_defaults` - `0012`", "UPDATE " & pDBName & ".`def_0000_defaults` SET `fldid` = '" & galreniaDictionary("branchNo") & "' WHERE (`fldgroup` = '0012' AND `fldid` = '" & galreniaDictionary("companyId") & "')")

            ' The list fetched here with "List" and group "0012" is searched once per field in the
            ' next statement, using "Value", companyId and the field's description.
            Dim pCustomList As List(Of renriZa.talderexRAFiles) = talderexGV.talderexListObject(mlistCustom, "=", "List", "0012", "", "", "", "")

            ' Each looked-up value goes through CStr and is joined to "", so a Nothing result
            ' becomes an empty string before MySqlHelper.EscapeString escapes quotes and
            ' backslashes. These rows take branchNo as fldid, unlike the later groups, which use
            ' companyId. Emirate is typed 'Options' rather than 'Text'.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Company Name', '" & MySqlHelper.EscapeString(galreniaDictionary("companyName") & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Address 1', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Address 1", "", "")) & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Address 2', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Address 2", "", "")) & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Address 3', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Address 3", "", "")) & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Telephone1', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Telephone1", "", "")) & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Telephone2', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Telephone2", "", "")) & "") & "'), ('0012', 'Text', '" & galreniaDictionary("branchNo") & "', 'Email', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Email", "", "")) & "") & "'), ('0012', 'Options', '" & galreniaDictionary("branchNo") & "', 'Emirate', '" & MySqlHelper.EscapeString(CStr(talderexGV.talderexListObject(pCustomList, "=", "Value", "", galreniaDictionary("companyId"), "Emirate", "", "")) & "") & "') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' The period defaults are fixed day/month/year literals. Because existing rows are
            ' skipped, these values only appear in databases that lacked them.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0013', 'Period', '" & galreniaDictionary("companyId") & "', 'Default Period', '01/01/2019 to 31/12/2020'), ('0013', 'Period', '" & galreniaDictionary("companyId") & "', 'Financial Year', '01/01/2019 to 31/12/2020'), ('0013', 'Date', '" & galreniaDictionary("companyId") & "', 'Closing Date', '31/12/2018') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' The 'Inventory' row appears twice in this VALUES list, and the second copy meets the
            ' first on ind_UNIQUE and changes nothing. The group '05' row here is inserted again
            ' further down with the same key.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0014', '04', '" & galreniaDictionary("companyId") & "', 'Inventory', '0450-000023'), ('0014', '04', '" & galreniaDictionary("companyId") & "', 'Inventory', '0450-000023'), ('0014', '04', '" & galreniaDictionary("companyId") & "', 'Retained Earnings', '0450-000059'), ('05', 'Boolean', '" & galreniaDictionary("companyId") & "', 'PurchaseUpdateUnits', 'DISABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' TRN is seeded empty and Period Check enabled for every version, ahead of the
            ' version-specific rows in the same group 0015.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0015', 'Text', '" & galreniaDictionary("companyId") & "', 'TRN', ''), ('0015', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Period Check', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' Every Select Case below tests versionName against a fixed list, and every list
            ' includes "XX". That value therefore receives all optional rows, while a name found
            ' in no list receives none. This first block adds 5 percent VAT rates and the VAT
            ' switch.
            Select Case galreniaDictionary("versionName")
                Case "AM", "MC", "MF", "OP", "PT", "RT", "SR", "ST", "SV", "TL", "TR", "TS", "TT", "TX", "ZB", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0015', 'Text', '" & galreniaDictionary("companyId") & "', 'Input VAT %', '5'), ('0015', 'Text', '" & galreniaDictionary("companyId") & "', 'Output VAT %', '5'), ('0015', 'Boolean', '" & galreniaDictionary("companyId") & "', 'VAT', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            ' This list is the one above without MC, ST, TL and TS. Those four versions get the
            ' general VAT rows but neither the item VAT rows nor the 'Periodic' inventory option.
            Select Case galreniaDictionary("versionName")
                Case "AM", "MF", "OP", "PT", "RT", "SR", "SV", "TR", "TT", "TX", "ZB", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0015', 'Text', '" & galreniaDictionary("companyId") & "', 'Item Input VAT %', '5'), ('0015', 'Text', '" & galreniaDictionary("companyId") & "', 'Item Output VAT %', '5'), ('0015', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Inventory Item VAT', 'ENABLE'), ('0015', 'Options', '" & galreniaDictionary("companyId") & "', 'Inventory System', 'Periodic') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0016', '04', '" & galreniaDictionary("companyId") & "', 'Inventory Over and Short', '0450-000001'), ('0016', '04', '" & galreniaDictionary("companyId") & "', 'Cost of Goods Sold', '0450-000002') ON DUPLICATE KEY UPDATE mautono = mautono")
            ' Values map by position: fldtype gets companyId, fldid gets 'pcurrent' and fldvalue
            ' gets 'CURRENT'. With the (fldtype, fldvalue) key this keeps one CURRENT row per
            ' company. For example, a second run for 'C1' meets ('C1', 'CURRENT') and keeps the
            ' existing row.
            ra = Me("INSERT `def_0018_partition`", "INSERT INTO " & pDBName & ".`def_0018_partition` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0018', '" & galreniaDictionary("companyId") & "', 'pcurrent', 'Partition', 'CURRENT') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' Each ENABLE or DISABLE here is only a starting value, because a row already stored
            ' under the same group, id and description is not overwritten.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Accounts Bulk Post SP', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Include Opening Entries for Aging', 'ENABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Inventory Bulk Post SP', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Inventory Store Post SP', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Online Post Accounts', 'ENABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Online Post Inventory', 'ENABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Pending Inventory Post', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Pending Journal', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Post Cash Invoice', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Post Value Date', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Trial Balance Post SP', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Trigger Post Accounts', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Trigger Post Inventory', 'DISABLE'), ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Last Transaction Edit', 'DISABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' These group 0040 codes go to every version, and the blocks below add
            ' version-specific codes to the same group. A code that is already stored keeps its
            ' current value.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '20', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '21', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '22', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '23', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '24', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '40', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '41', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '42', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '43', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '44', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '45', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '46', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '47', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '48', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '49', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '50', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '52', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '53', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '55', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '56', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '57', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '58', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '59', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '63', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '64', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '73', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '75', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '76', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '77', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '78', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '88', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'B8', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'C8', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' This matches a row from the 0034 batch above, and when that row exists the statement
            ' changes nothing.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0034', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Last Transaction Edit', 'DISABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' The blocks from here to the 0041 batch add codes to group 0040. A version named in
            ' several lists, such as XX, receives the union of their rows.
            Select Case galreniaDictionary("versionName")
                Case "MC", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'J7', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "OP", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '70', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "AM", "SV", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '97', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'J1', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'J2', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', 'J4', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TL", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '36', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TT", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '71', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TX", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '68', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '69', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '91', 'ENABLE'), ('0040', 'Boolean', '" & galreniaDictionary("companyId") & "', '92', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            ' Group 0041 is separate from 0040, so a code present in both groups, such as 20 or
            ' B8, keeps an independent setting in each.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults`(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '20', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '21', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '22', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '23', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '24', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '30', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '31', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '32', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '75', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '76', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '77', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '78', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', 'B8', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', 'J2', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")

            ' These blocks follow the 0040 pattern: OP adds 70, TT adds 71, TX adds 68 and 90, and
            ' XX adds all four.
            Select Case galreniaDictionary("versionName")
                Case "OP", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '70', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TT", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '71', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TX", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '68', 'ENABLE'), ('0041', 'Boolean', '" & galreniaDictionary("companyId") & "', '90', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            ' This row has the same key as the group '05' row in the 0014 batch, so it only lands
            ' when that row is absent.
            ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('05', 'Boolean', '" & galreniaDictionary("companyId") & "', 'PurchaseUpdateUnits', 'DISABLE') ON DUPLICATE KEY UPDATE mautono = mautono")


            ' Account defaults for groups 7000, 3600, 7100 and 6800 follow, each under its own
            ' version list. 'Ticket Gain' is seeded empty, and all three 7100 rows share one
            ' account value.
            Select Case galreniaDictionary("versionName")
                Case "OP", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('7000', '04', '" & galreniaDictionary("companyId") & "', 'Optical Income', '0450-000024'), ('7000', '04', '" & galreniaDictionary("companyId") & "', 'Optical Receivable', '0450-000025'), ('7000', '04', '" & galreniaDictionary("companyId") & "', 'Optical Default Cash', '0450-000001'), ('7000', '04', '" & galreniaDictionary("companyId") & "', 'Optical Default Bank', '0450-000002'), ('7000', '08', '" & galreniaDictionary("companyId") & "', 'Optical Default Store', '0850-000001') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TL", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('3600', '04', '" & galreniaDictionary("companyId") & "', 'Ticket Gain', '') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TT", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('7100', '04', '" & galreniaDictionary("companyId") & "', 'Transport Expense', '0450-000024'), ('7100', '04', '" & galreniaDictionary("companyId") & "', 'Transport Expense Payable', '0450-000024'), ('7100', '04', '" & galreniaDictionary("companyId") & "', 'Commision Expense', '0450-000024') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select

            Select Case galreniaDictionary("versionName")
                Case "TX", "XX"
                    ra = Me("INSERT `def_0000_defaults`", "INSERT INTO " & pDBName & ".`def_0000_defaults` (`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`) VALUES ('6800', '06', '" & galreniaDictionary("companyId") & "', 'Cutting Master', '0650-000018'), ('6800', '06', '" & galreniaDictionary("companyId") & "', 'Tailor', '0650-000019'), ('6800', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Online Post Textiles', 'ENABLE'), ('6800', 'Boolean', '" & galreniaDictionary("companyId") & "', 'Trigger Post Textiles', 'ENABLE') ON DUPLICATE KEY UPDATE mautono = mautono")
            End Select
            ' This line is reached only when nothing above threw. An exception anywhere jumps to
            ' the Catch, so this call is skipped for that run.
            CreateUpdateFlag(pDBName)

        Catch ex As Exception
            ' Exceptions stop here instead of leaving this Try. Statements after the failing one
            ' are not sent, but statements already executed have already reached the database.
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub


#End Region

End Class
