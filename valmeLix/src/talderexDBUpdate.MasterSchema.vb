Imports renriZa
Imports vallaDex
Imports MySqlBackup
Imports MySql.Data
Imports MySql.Data.MySqlClient

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates or upgrades the master database and its reference tables, then runs the balance and
    ''' update-flag steps. The database must exist before any table, and every table must exist
    ''' before mst_balance and CreateUpdateFlag run. All steps share one Try, so an exception stops
    ''' every step after it, including those last two.
    ''' </summary>
    Private Sub mst_structure()
        ' Each statement is built by concatenating msdbname into the SQL text and is sent through
        ' tblUtils one at a time. No transaction wraps them, and MySQL commits each CREATE and
        ' ALTER on its own, so whatever ran before an exception stays in place. The order matters
        ' in two places. The database comes first, because every later statement qualifies its
        ' table with msdbname. The country keys are rebuilt before the country seed, so repeated
        ' ids are caught by fldcountryid_UNIQUE. The Finally block is empty, so nothing is reset
        ' here when a step fails.
        Try
            ' The master database name is resolved once here and prefixed to every table below, so
            ' all tables land in the same database.
            Dim msdbname As String = talderexGV.talderexDatabaseName("mst", False, "")

            ' IF NOT EXISTS makes this a no-op on an existing database, so the whole routine can
            ' run again on an installed system.
            ra = tblUtils("CREATE `" + msdbname + "`", "CREATE DATABASE IF NOT EXISTS `" + msdbname + "`")

            '--- CREATE COUNTRY ----------------------------------
            Dim sql As String = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_00_country` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldcountryid` varchar(12) NOT NULL, " +
                                "`fldcountryname` varchar(100) DEFAULT NULL, " +
                                "`fldcountryremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldcountryid_UNIQUE` (`fldcountryid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' On an existing database this leaves the table exactly as it is, keys included, which
            ' is why the version block below rebuilds them.
            ra = tblUtils("CREATE `mst_00_country`", sql)

            ' Only databases at dbVersion 0 or below get their country keys rebuilt. CREATE TABLE
            ' IF NOT EXISTS leaves an existing table's old keys untouched, so they have to be
            ' corrected here.
            If dbVersion <= 0 Then
                Dim ky As String
                Dim kn As String

                ' Dropping and re-adding the primary key in one ALTER keeps the AUTO_INCREMENT
                ' column indexed throughout. MySQL refuses a table whose AUTO_INCREMENT column has
                ' no key, so a separate DROP PRIMARY KEY would fail.
                sql = "ALTER TABLE " + msdbname + ".`mst_00_country` DROP PRIMARY KEY, ADD PRIMARY KEY (`mautono`)"
                ' On a table whose primary key is already on mautono, as a freshly created one is,
                ' this rebuilds the same key and the layout ends up unchanged, though MySQL still
                ' rebuilds the table to do it. Existing mautono values are kept, because the
                ' column itself is not altered. If an older table held repeated mautono values,
                ' the new primary key is rejected. MySQL applies both clauses of one ALTER
                ' together, so in that case the old key also stays.
                ra = tblUtils("ALTER `mst_00_country` - PRIMARY KEY", sql)

                ' Restores the unique id index on older country tables so that the seed insert
                ' below can treat a repeated fldcountryid as a duplicate. MySQL rejects this when
                ' an index of that name already exists, as it does on a table freshly created
                ' above. It is also rejected if the table already holds two rows with the same
                ' fldcountryid.
                sql = "ALTER TABLE " + msdbname + ".`mst_00_country` ADD UNIQUE INDEX `fldcountryid_UNIQUE` USING BTREE (`fldcountryid` ASC)"
                ' This must run before the seed insert below. That insert supplies no mautono, so
                ' without this index no seeded row could clash with an existing one and ON
                ' DUPLICATE KEY would never fire. Each run would then add another 197 country rows
                ' with fresh mautono values. With the index, a rerun that meets 0050-000001
                ' already present leaves that row alone and moves on to the next value. Databases
                ' above dbVersion 0 skip this block and rely on the index the CREATE put there.
                ra = tblUtils("ALTER `mst_00_country` - `fldcountryid_UNIQUE`", sql)
            End If

            ' Seeds 197 countries with ids 0050-000001 to 0050-000197 (11 characters, within
            ' varchar(12)). A clash on fldcountryid_UNIQUE turns into the no-op update mautono =
            ' mautono, so a rerun neither fails nor changes existing rows. Two things follow.
            ' Editing a name here does not reach databases that already hold that id. A seeded
            ' country that a user deleted comes back on the next run. Any error other than a
            ' duplicate rejects the whole multi-row statement.
            sql = "INSERT INTO " + msdbname + ".`mst_00_country` (`fldcountryid`, `fldcountryname`, `fldcountryremark`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES " +
                                "('0050-000001', 'Afghanistan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000002', 'Albania', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000003', 'Algeria', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000004', 'Andorra', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000005', 'Angola', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000006', 'Antigua Barbuda', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000007', 'Argentina', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000008', 'Armenia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000009', 'Australia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000010', 'Austria', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000011', 'Azerbaijan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000012', 'Bahamas', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000013', 'Bahrain', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000014', 'Bangladesh', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000015', 'Barbados', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000016', 'Belarus', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000017', 'Belgium', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000018', 'Belize', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000019', 'Benin', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000020', 'Bhutan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000021', 'Bolivia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000022', 'Bosnia Herzegovina', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000023', 'Botswana', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000024', 'Brazil', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000025', 'Brunei', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000026', 'Bulgaria', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000027', 'Burkina', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000028', 'Burundi', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000029', 'Cambodia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000030', 'Cameroon', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000031', 'Canada', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000032', 'Cape Verde', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000033', 'Central African Republic', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000034', 'Chad', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000035', 'Chile', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000036', 'China', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000037', 'Colombia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000038', 'Comoros', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000039', 'Congo', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000040', 'Costa Rica', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000041', 'Croatia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000042', 'Cuba', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000043', 'Cyprus', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000044', 'Czech Republic', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000045', 'Denmark', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000046', 'Djibouti', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000047', 'Dominica', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000048', 'Dominican Republic', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000049', 'East Timor', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000050', 'Ecuador', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000051', 'Egypt', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000052', 'El Salvador', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000053', 'Equatorial Guinea', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000054', 'Eritrea', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000055', 'Estonia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000056', 'Ethiopia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000057', 'Fiji', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000058', 'Finland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000059', 'France', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000060', 'Gabon', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000061', 'Gambia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000062', 'Georgia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000063', 'Germany', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000064', 'Ghana', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000065', 'Greece', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000066', 'Grenada', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000067', 'Guatemala', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000068', 'Guinea', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000069', 'Guinea-Bissau', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000070', 'Guyana', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000071', 'Haiti', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000072', 'Honduras', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000073', 'Hungary', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000074', 'Iceland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000075', 'India', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000076', 'Indonesia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000077', 'Iran', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000078', 'Iraq', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000079', 'Ireland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000080', 'Israel', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000081', 'Italy', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000082', 'Ivory Coast', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000083', 'Jamaica', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000084', 'Japan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000085', 'Jordan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000086', 'Kazakhstan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000087', 'Kenya', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000088', 'Kiribati', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000089', 'Korea North', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000090', 'Korea South', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000091', 'Kosovo', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000092', 'Kuwait', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000093', 'Kyrgyzstan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000094', 'Laos', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000095', 'Latvia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000096', 'Lebanon', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000097', 'Lesotho', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000098', 'Liberia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000099', 'Libya', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000100', 'Liechtenstein', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000101', 'Lithuania', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000102', 'Luxembourg', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000103', 'Macedonia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000104', 'Madagascar', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000105', 'Malawi', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000106', 'Malaysia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000107', 'Maldives', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000108', 'Mali', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000109', 'Malta', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000110', 'Marshall Islands', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000111', 'Mauritania', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000112', 'Mauritius', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000113', 'Mexico', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000114', 'Micronesia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000115', 'Moldova', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000116', 'Monaco', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000117', 'Mongolia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000118', 'Montenegro', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000119', 'Morocco', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000120', 'Mozambique', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000121', 'Myanmar (Burma)', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000122', 'Namibia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000123', 'Nauru', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000124', 'Nepal', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000125', 'Netherlands', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000126', 'New Zealand', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000127', 'Nicaragua', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000128', 'Niger', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000129', 'Nigeria', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000130', 'Norway', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000131', 'Oman', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000132', 'Pakistan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000133', 'Palau', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000134', 'Panama', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000135', 'Papua New Guinea', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000136', 'Paraguay', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000137', 'Peru', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000138', 'Philippines', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000139', 'Poland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000140', 'Portugal', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000141', 'Qatar', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000142', 'Romania', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000143', 'Russian Federation', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000144', 'Rwanda', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000145', 'St Kitts & Nevis', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000146', 'St Lucia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000147', 'Saint Vincent & the Grenadines', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000148', 'Samoa', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000149', 'San Marino', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000150', 'Sao Tome & Principe', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000151', 'Saudi Arabia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000152', 'Senegal', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000153', 'Serbia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000154', 'Seychelles', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000155', 'Sierra Leone', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000156', 'Singapore', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000157', 'Slovakia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000158', 'Slovenia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000159', 'Solomon Islands', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000160', 'Somalia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000161', 'South Africa', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000162', 'South Sudan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000163', 'Spain', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000164', 'Sri Lanka', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000165', 'Sudan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000166', 'Suriname', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000167', 'Swaziland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000168', 'Sweden', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000169', 'Switzerland', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000170', 'Syria', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000171', 'Taiwan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000172', 'Tajikistan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000173', 'Tanzania', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000174', 'Thailand', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000175', 'Togo', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000176', 'Tonga', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000177', 'Trinidad & Tobago', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000178', 'Tunisia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000179', 'Turkey', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000180', 'Turkmenistan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000181', 'Tuvalu', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000182', 'Uganda', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000183', 'Ukraine', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000184', 'United Arab Emirates', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000185', 'United Kingdom', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000186', 'United States', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000187', 'Uruguay', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000188', 'Uzbekistan', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000189', 'Vanuatu', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000190', 'Vatican City', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000191', 'Venezuela', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000192', 'Vietnam', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000193', 'Yemen', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000194', 'Zaire', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000195', 'Zambia', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000196', 'Zimbabwe', '', '50', '0350-000001', '2018-01-01', '00:00:00'), " +
                                "('0050-000197', 'Palestine', '', '50', '0350-000001', '2018-01-01', '00:00:00') " +
                                "ON DUPLICATE KEY UPDATE mautono = mautono"
            ' The label passed first is the step name given to tblUtils; the second argument is
            ' the statement it runs.
            ra = tblUtils("INSERT `mst_00_country`", sql)

            ' The unnamed UNIQUE key takes its name from its column, fldstaffgroupid. Group ids
            ' must be unique, while names and classifications may repeat and are only indexed for
            ' lookup.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_00_staffgroup` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldstaffgroupid` varchar(12) NOT NULL, " +
                                "`fldstaffgroupname` varchar(100) DEFAULT NULL, " +
                                "`fldstaffclassify` varchar(20) DEFAULT NULL, " +
                                "`fldstaffgroupremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE (`fldstaffgroupid`), " +
                                "KEY `ind_name` (`fldstaffgroupname`), " +
                                "KEY `ind_classify` (`fldstaffclassify`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Unlike the country table, staff groups get no seed rows and no upgrade block. On an
            ' installed database this CREATE therefore changes nothing, and an older table keeps
            ' whatever columns and keys it had. ind_name and ind_classify exist only where this
            ' statement built the table. The classify column is 20 characters, wider than the 12
            ' used for the group id. Every table in this routine uses MySQL's utf8 at up to three
            ' bytes per character, so a 100-character name can take up to 300 bytes.
            ra = tblUtils("CREATE `mst_00_staffgroup`", sql)

            ' Group ids must be unique. ind_grpname is part of the CREATE here, which the upgrade
            ' block below relies on for new tables.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_02_employee_grp` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldemployeegrpid` varchar(12) NOT NULL, " +
                                "`fldemployeegrpname` varchar(100) DEFAULT NULL, " +
                                "`fldemployeegrpremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE (`fldemployeegrpid`), " +
                                "KEY `ind_grpname` (`fldemployeegrpname`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' This CREATE runs before the upgrade block, so it is the one that builds a missing
            ' table, and its unnamed UNIQUE key is named fldemployeegrpid after its column. The
            ' upgrade CREATE below names the same key fldemployeegrpid_UNIQUE, so the key name on
            ' a given database depends on which statement built the table. ind_grpname is not
            ' unique. Groups 001 and 002 may share a name, while a second group with id 001 is
            ' rejected.
            ra = tblUtils("CREATE `mst_02_employee_grp`", sql)

            ' Upgrade path for the employee group table on databases at dbVersion 0 or below.
            If dbVersion <= 0 Then
                Dim ky As String
                Dim kn As String

                ' This only takes effect if the table is still missing after the CREATE above.
                ' Otherwise IF NOT EXISTS leaves the existing layout, including its key names, as
                ' it is.
                sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_02_employee_grp` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldemployeegrpid` varchar(12) NOT NULL, " +
                                "`fldemployeegrpname` varchar(100) DEFAULT NULL, " +
                                "`fldemployeegrpremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldemployeegrpid_UNIQUE` (`fldemployeegrpid`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
                ' Once the CREATE above has run, this statement finds the table and does nothing,
                ' so the fldemployeegrpid_UNIQUE name only appears on a table that was still
                ' missing at this point. Its column list matches the earlier CREATE. The keys
                ' differ: this one has no ind_grpname, so on a table it builds, the ALTER that
                ' follows adds the name index without a name clash.
                ra = tblUtils("CREATE `mst_02_employee_grp`", sql)

                ' Adds the name index to tables built before ind_grpname was part of the CREATE.
                ' On a table just created above, the index already exists and MySQL rejects a
                ' second index with the same name. Whether the remaining steps still run then
                ' depends on tblUtils not throwing.
                ra = tblUtils("ALTER `mst_02_employee_grp` - `fldemployeegrpname`", "ALTER TABLE " + msdbname + ".`mst_02_employee_grp` ADD INDEX `ind_grpname` USING BTREE (`fldemployeegrpname` ASC)")
            End If

            ' The key is not AUTO_INCREMENT and defaults to 1, so every insert must supply a
            ' distinct value. A second row that omits it also gets 1 and is rejected by
            ' mautono_UNIQUE. With no PRIMARY KEY declared, InnoDB clusters the table on a UNIQUE
            ' index over NOT NULL columns. update_flag is stamped only on insert, while updated_at
            ' changes on every update. The InnoDB FULLTEXT index on the name needs MySQL 5.6 or
            ' later, or the whole CREATE fails.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_03_employees` ( " +
                                "`mautono` int(11) unsigned NOT NULL DEFAULT '1', " +
                                "`fldemployeeid` varchar(12) NOT NULL, " +
                                "`fldemployeename` varchar(100) DEFAULT NULL, " +
                                "`fldemployeeremark` varchar(100) DEFAULT NULL, " +
                                "`fldemployeegroup` varchar(12) DEFAULT NULL, " +
                                "`fldemployeeadd1` varchar(100) DEFAULT NULL, " +
                                "`fldemployeeadd2` varchar(100) DEFAULT NULL, " +
                                "`fldemployeeadd3` varchar(100) DEFAULT NULL, " +
                                "`fldemployeetel` varchar(15) DEFAULT NULL, " +
                                "`fldemployeemobile` varchar(15) DEFAULT NULL, " +
                                "`fldemployeeemail` varchar(100) DEFAULT NULL, " +
                                "`fldemployeeledgertype` varchar(10) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "`update_flag` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP, " +
                                "`updated_at` timestamp NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP, " +
                                "UNIQUE KEY `id_unique` (`fldemployeeid`) USING BTREE, " +
                                "UNIQUE KEY `mautono_UNIQUE` (`mautono`), " +
                                "KEY `ind_group` (`fldemployeegroup`) USING BTREE, " +
                                "KEY `ind_tel` (`fldemployeetel`) USING BTREE, " +
                                "KEY `ind_mob` (`fldemployeemobile`) USING BTREE, " +
                                "KEY `ind_ledgertype` (`fldemployeeledgertype`) USING BTREE, " +
                                "KEY `ind_counter` (`mcounter`) USING BTREE, " +
                                "KEY `ind_user` (`muser`) USING BTREE, " +
                                "KEY `ind_sdate` (`msdate`) USING BTREE, " +
                                "KEY `ind_stime` (`mstime`) USING BTREE, " +
                                "KEY `ind_remark` (`fldemployeeremark`) USING BTREE, " +
                                "FULLTEXT KEY `ind_name` (`fldemployeename`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' fldemployeegroup is 12 characters wide, the same as fldemployeegrpid in
            ' mst_02_employee_grp, but no foreign key is declared. MySQL therefore accepts a group
            ' id that has no row in that table and keeps employees whose group is deleted;
            ' ind_group only speeds lookups by group. The FULLTEXT index serves MATCH ... AGAINST
            ' searches on the name. There is no ordinary BTREE index on fldemployeename, so an
            ' equality or LIKE filter on the name cannot use an index. mautono is unsigned, so it
            ' ranges from 0 to 4294967295.
            ra = tblUtils("CREATE `mst_03_employees`", sql)

            ' This runs on every upgrade, regardless of dbVersion, to add ind_remark to older
            ' employee tables. When the CREATE above has just made the table, ind_remark is
            ' already there and MySQL rejects the duplicate index name. Later steps run only if
            ' tblUtils does not throw on that.
            ra = tblUtils("ALTER TABLE  `mst_03_employees` - Index Remark",
                          "ALTER TABLE `" + msdbname + "`.`mst_03_employees` ADD INDEX `ind_remark` USING BTREE (`fldemployeeremark` ASC)")

            '----------------------------------------------------------------------------------------------------------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_05_department` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`flddepartid` varchar(12) NOT NULL, " +
                                "`flddepartname` varchar(100) DEFAULT NULL, " +
                                "`flddepartremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `flddepartid_UNIQUE` (`flddepartid`) USING BTREE, " +
                                "KEY `ind_departname` (`flddepartname`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Department ids must be unique, while names are indexed but may repeat, so
            ' departments D01 and D02 may share a name. mst_22_location stores a flddepartid of
            ' the same 12-character width, but nothing here links the two tables. Deleting or
            ' renumbering a department therefore leaves location rows holding the old id. No
            ' upgrade step touches this table, so an older layout on an installed database is kept
            ' as it is.
            ra = tblUtils("CREATE `mst_05_department`", sql)

            ''----------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_06_position` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldpositionid` varchar(12) NOT NULL, " +
                                "`fldpositionname` varchar(100) DEFAULT NULL, " +
                                "`fldpositionremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldpositionid_UNIQUE` (`fldpositionid`) USING BTREE, " +
                                "KEY `ind_positionname` USING BTREE (`fldpositionname`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' mst_20_posmenurights stores fldpositionid at the same 12-character width and also
            ' keeps its own copy of fldpositionname. No trigger or foreign key in this routine
            ' ties the two tables, so renaming a position here leaves the old name in existing
            ' rights rows. The name index is not unique. Its USING BTREE clause sits before the
            ' column list, a form MySQL accepts alongside the one used elsewhere in this routine.
            ra = tblUtils("CREATE `mst_06_position`", sql)

            '--- CREATE Marital Status ----------------------------------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_00_maritalstatus` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldmrtlcode` varchar(12) NOT NULL, " +
                                "`fldmrtlname` varchar(100) DEFAULT NULL, " +
                                "`fldmrtlremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldmrtlcode_UNIQUE` (`fldmrtlcode`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' The unique key is on fldmrtlcode. This table calls its identifier a code, where most
            ' other tables here use an id column, so any query written against the common pattern
            ' must use this column name. fldmrtlname has no index, so a lookup by name reads the
            ' whole table. Like every table created after the country table, it gets no seed rows
            ' here and starts empty on a new database.
            ra = tblUtils("CREATE `mst_00_maritalstatus`", sql)

            ' mst_07_reason follows the layout shared by most master tables in this routine. It
            ' has an AUTO_INCREMENT mautono primary key, a unique 12-character identifier, a
            ' 100-character name and remark, then mcounter (2 characters), muser (12 characters),
            ' msdate and mstime. In the country seed those last four columns carry fixed values.
            ' Nothing else in this routine fills them, and their defaults are NULL.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_07_reason` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldreasonid` varchar(12) NOT NULL, " +
                                "`fldreasonname` varchar(100) DEFAULT NULL, " +
                                "`fldreasonremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldreasonid_UNIQUE` (`fldreasonid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Only the reason id is indexed, so reason names may repeat and a search by name has
            ' no index to use. Like every CREATE here without an upgrade step, an existing
            ' mst_07_reason keeps its current structure. A column added to this statement
            ' therefore reaches only new databases, and an installed one needs a separate ALTER
            ' like those used for the country and employee tables.
            ra = tblUtils("CREATE `mst_07_reason`", sql)

            '----------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_08_nationality` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldnationalityid` varchar(12) NOT NULL, " +
                                "`fldnationalityname` varchar(100) DEFAULT NULL, " +
                                "`fldnationalityremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldnationalityid_UNIQUE` (`fldnationalityid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Nationalities live in their own table and are neither derived from nor linked to the
            ' seeded country table. A new database therefore has 197 countries and no
            ' nationalities. The id column is 12 characters wide, so an id in the 11-character
            ' form of the country seed, such as 0050-000001, fits with one character to spare.
            ra = tblUtils("CREATE `mst_08_nationality`", sql)

            '----------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_09_race` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldraceid` varchar(12) NOT NULL, " +
                                "`fldracename` varchar(100) DEFAULT NULL, " +
                                "`fldraceremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldraceid_UNIQUE` (`fldraceid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Race ids must be unique, while names may repeat and have no index. Its columns
            ' differ from those of the nationality and religion tables only in their fldrace
            ' prefix, so all three hold the same kinds of values.
            ra = tblUtils("CREATE `mst_09_race`", sql)

            '----------------------------------------------------------------------------------------------------------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_10_transportstyle` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldtransportstyle` varchar(12) NOT NULL, " +
                                "`fldtransportstylename` varchar(100) DEFAULT NULL, " +
                                "`fldtransportstyleremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldtransportstyle_UNIQUE` (`fldtransportstyle`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Here the unique code column is fldtransportstyle itself, without the id suffix the
            ' other tables use, and the name column is fldtransportstylename. Code and name
            ' therefore differ only by that suffix. An insert that repeats a transport style code
            ' is rejected by fldtransportstyle_UNIQUE unless the statement handles duplicates, as
            ' the country seed does with ON DUPLICATE KEY UPDATE.
            ra = tblUtils("CREATE `mst_10_transportstyle`", sql)

            '----------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_11_specification` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldspecificationid` varchar(12) NOT NULL, " +
                                "`fldspecificationname` varchar(100) DEFAULT NULL, " +
                                "`fldspecificationremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldspecificationid_UNIQUE` (`fldspecificationid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Specification ids must be unique, and names are free text of up to 100 characters
            ' with no index. Because utf8 here is MySQL's three-byte encoding, characters outside
            ' the Basic Multilingual Plane, such as most emoji, cannot be stored in any text
            ' column of this table. Under a strict sql_mode such an insert fails.
            ra = tblUtils("CREATE `mst_11_specification`", sql)

            '----------------------------------------------------------------------------------------------------------
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_12_qualification` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldqualificationid` varchar(12) NOT NULL, " +
                                "`fldqualificationname` varchar(100) DEFAULT NULL, " +
                                "`fldqualificationremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldqualificationid_UNIQUE` (`fldqualificationid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Qualification ids must be unique and are at most 12 characters. Under a strict
            ' sql_mode a longer id is rejected. Otherwise MySQL cuts it to 12 characters with a
            ' warning, so QUAL-0000001A and QUAL-0000001B (13 characters each) would both become
            ' QUAL-0000001, and the second is then refused by fldqualificationid_UNIQUE.
            ra = tblUtils("CREATE `mst_12_qualification`", sql)

            ' It has the same layout as the reason table: a unique 12-character religion id, a
            ' 100-character name and remark, and the four columns mcounter, muser, msdate and
            ' mstime, all defaulting to NULL.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_13_religion` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldreligionid` varchar(12) NOT NULL, " +
                                "`fldreligionname` varchar(100) DEFAULT NULL, " +
                                "`fldreligionremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldreligionid_UNIQUE` (`fldreligionid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Religion ids must be unique, and there is no name index. The employee table created
            ' above has no religion column, so nothing in this routine links the two.
            ra = tblUtils("CREATE `mst_13_religion`", sql)

            ' Bank ids must be unique across all banks. The table holds only the id, name and
            ' remark, with no account or branch columns.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_14_bank` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldbankid` varchar(12) NOT NULL, " +
                                "`fldbankname` varchar(100) DEFAULT NULL, " +
                                "`fldbankremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldbankid_UNIQUE` (`fldbankid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' No column of mst_03_employees refers to a bank, so within this routine this table
            ' stands on its own, with only its unique id key to guard it.
            ra = tblUtils("CREATE `mst_14_bank`", sql)

            ' Subject ids must be unique. Names and remarks are free text of up to 100 characters,
            ' and the same four NULL-default columns follow.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_18_subject` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldsubjectid` varchar(12) NOT NULL, " +
                                "`fldsubjectname` varchar(100) DEFAULT NULL, " +
                                "`fldsubjectremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldsubjectid_UNIQUE` (`fldsubjectid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Like the other plain reference tables, the subject table gets no seed rows and no
            ' upgrade step, so it starts empty and keeps an older layout where it already exists.
            ra = tblUtils("CREATE `mst_18_subject`", sql)

            ' Flight codes must be unique. Start and end dates are optional, and nothing here
            ' checks that the end is not before the start.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_19_flight` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldflightcode` varchar(12) NOT NULL, " +
                                "`fldflightname` varchar(100) DEFAULT NULL, " +
                                "`fldflightstart` date DEFAULT NULL, " +
                                "`fldflightend` date DEFAULT NULL, " +
                                "`fldflightremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldflightcode_UNIQUE` (`fldflightcode`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Besides msdate, this table carries two date columns of its own. As DATE values they
            ' hold no time of day. The flight name has no index, so searching by name reads the
            ' whole table.
            ra = tblUtils("CREATE `mst_19_flight`", sql)

            ' One row per position, rights group and menu right. Assigning the same right to the
            ' same position twice is rejected by fldunique. The key columns allow NULL, and MySQL
            ' lets rows whose key includes a NULL repeat.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_20_posmenurights` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldformname` varchar(100) DEFAULT NULL, " +
                                "`fldmenurights` varchar(45) DEFAULT NULL, " +
                                "`fldpositionid` varchar(12) DEFAULT NULL, " +
                                "`fldpositionname` varchar(100) DEFAULT NULL, " +
                                "`fldrightsgroup` varchar(45) DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldunique` USING BTREE (`fldpositionid`,`fldrightsgroup`,`fldmenurights`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' fldformname is not part of fldunique. The same position, rights group and menu right
            ' therefore cannot be stored twice even under two different form names. For example,
            ' P1, G1, R1 on form A followed by P1, G1, R1 on form B is rejected. This table has
            ' none of the mcounter, muser, msdate or mstime columns that most master tables carry.
            ra = tblUtils("CREATE `mst_20_posmenurights`", sql)

            ' Location ids must be unique. The department id and prefix are optional and carry no
            ' index.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_22_location` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldlocationid` varchar(12) NOT NULL, " +
                                "`fldlocationname` varchar(100) DEFAULT NULL, " +
                                "`fldlocationprefix` varchar(12) DEFAULT NULL, " +
                                "`flddepartid` varchar(12) DEFAULT NULL, " +
                                "`fldlocationremark` varchar(100) DEFAULT NULL, " +
                                "`mcounter` varchar(2) DEFAULT NULL, " +
                                "`muser` varchar(12) DEFAULT NULL, " +
                                "`msdate` date DEFAULT NULL, " +
                                "`mstime` time DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `fldlocationid_UNIQUE` (`fldlocationid`) USING BTREE " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' The prefix is 12 characters, as wide as the location id. flddepartid has no index,
            ' so finding all locations of one department reads the whole table. Nothing checks
            ' that the department exists in mst_05_department.
            ra = tblUtils("CREATE `mst_22_location`", sql)


            ' One row per hostname and customer pair; a second row for the same pair is rejected
            ' by the `id` key. The end_date default of '0000-00-00' needs a server sql_mode that
            ' accepts zero dates. Under strict mode with NO_ZERO_DATE, MySQL rejects the default
            ' and the table is not created.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`registration_serial` ( " +
                                "`mautono` int(11) unsigned NOT NULL AUTO_INCREMENT, " +
                                "`hostname` varchar(45) NOT NULL DEFAULT '', " +
                                "`customer` varchar(100) NOT NULL DEFAULT '', " +
                                "`end_date` date NOT NULL DEFAULT '0000-00-00', " +
                                "`users` int(5) NOT NULL DEFAULT '0', " +
                                "`serial1` varbinary(255) NOT NULL DEFAULT 'AA==', " +
                                "`serial2` varchar(45) NOT NULL DEFAULT '', " +
                                "`serial3` varchar(45) NOT NULL DEFAULT '', " +
                                "`trials` int(2) NOT NULL DEFAULT '0', " +
                                "PRIMARY KEY (`mautono`), " +
                                "UNIQUE KEY `id` (`hostname`,`customer`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' The id key covers hostname (45 characters) and customer (100 characters). In utf8 at
            ' three bytes per character that is 135 + 300 = 435 bytes, within InnoDB's 767-byte
            ' key limit on the older row formats, so the CREATE does not fail on key length. Both
            ' columns default to an empty string, so rows that omit them share the pair ('', '')
            ' and only one such row is allowed. The numbers in int(5) and int(2) are display
            ' widths and do not limit the range of users or trials.
            ra = tblUtils("CREATE `registration_serial`", sql)

            ' Flow codes allow up to 20 characters, more than the 12 used by the other master ids.
            ' The four INT settings default to 0 when omitted.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_256_dataflow` ( " +
                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                "`fldflowcode` varchar(20) NOT NULL, " +
                "`fldflowname` varchar(100) DEFAULT NULL, " +
                "`fldselfdefine` INT NULL DEFAULT 0, " +
                "`fldstart` INT NULL DEFAULT 0, " +
                "`flddocseries` INT NULL DEFAULT 0, " +
                "`fldend` INT NULL DEFAULT 0, " +
                "`fldstageremark` varchar(255) DEFAULT NULL, " +
                "`fldflowremark` varchar(255) DEFAULT NULL, " +
                "`mcounter` varchar(2) DEFAULT NULL, " +
                "`muser` varchar(12) DEFAULT NULL, " +
                "`msdate` date DEFAULT NULL, " +
                "`mstime` time DEFAULT NULL, " +
                "PRIMARY KEY (`mautono`), " +
                "UNIQUE KEY `fldflowcode_UNIQUE` (`fldflowcode`) USING BTREE " +
                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' fldselfdefine, fldstart, flddocseries and fldend are nullable INT columns. An insert
            ' can store NULL in them explicitly, which reads differently from the 0 an omitted
            ' value gets. The two remark columns allow 255 characters, more than the 100 used
            ' elsewhere. Flow codes are unique, so two flows with the same name must still differ
            ' in code.
            ra = tblUtils("CREATE `mst_256_dataflow`", sql)

            '----------------------------------------------------------------------------------------------------------

            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_02_employee_sgrp` ( " +
                                "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                "`fldemployeegrpid` varchar(12) NOT NULL, " +
                                "`fldemployeesgrpid` varchar(12) DEFAULT NULL, " +
                                "`fldemployeesgrpname` varchar(100) DEFAULT NULL, " +
                                "`fldemployeesgrpremark` varchar(100) DEFAULT NULL, " +
                                "PRIMARY KEY (`mautono`), " +
                                "KEY `ind_sub` (`fldemployeesgrpid`) " +
                                ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Only mautono is unique here. The same sub-group id can be stored twice, under one
            ' group or two, so group G1 with sub-group S1 and group G2 with sub-group S1 are both
            ' accepted. fldemployeegrpid is required but has no index, so listing the sub-groups
            ' of one group reads the whole table, while ind_sub serves lookups by sub-group id.
            ' Unlike the group table, this one has no mcounter, muser, msdate or mstime columns.
            ra = tblUtils("CREATE `mst_02_employee_sgrp`", sql)

            ' Class ids are unique across all groups and sub-groups, not per group. Rows with a
            ' NULL class id may repeat, since MySQL allows several NULLs in a UNIQUE key.
            sql = "CREATE TABLE IF NOT EXISTS " + msdbname + ".`mst_02_employee_gcls` ( " +
                                 "`mautono` int(11) NOT NULL AUTO_INCREMENT, " +
                                 "`fldemployeegrpid` varchar(12) NOT NULL, " +
                                 "`fldemployeesgrpid` varchar(12) DEFAULT NULL, " +
                                 "`fldemployeeclassid` varchar(12) DEFAULT NULL, " +
                                 "`fldemployeeclassname` varchar(100) DEFAULT NULL, " +
                                 "`fldemployeeclassremark` varchar(100) DEFAULT NULL, " +
                                 "PRIMARY KEY (`mautono`), " +
                                 "UNIQUE KEY `index_primarykey_class` (`fldemployeeclassid`) " +
                                 ") ENGINE=InnoDB DEFAULT CHARSET=utf8"
            ' Because the key covers fldemployeeclassid alone, class C1 under group G1 and class
            ' C1 under group G2 cannot both exist. fldemployeegrpid is required while
            ' fldemployeesgrpid may be NULL, so a class can sit directly under a group with no
            ' sub-group. Neither column is indexed, and no foreign key checks them against
            ' mst_02_employee_grp or mst_02_employee_sgrp.
            ra = tblUtils("CREATE `mst_02_employee_gcls`", sql)

            ' The version name is read from the shared dictionary and decides whether the balance
            ' step runs below.
            Dim defaultVersionName As String = renriZaVariables.galreniaDictionary.Item("versionName")

            ' The balance step is skipped when the version name is "CC". It runs only after every
            ' master table above has been created.
            If defaultVersionName <> "CC" Then
                ' The balance step gets the same msdbname as the tables above, so whatever it
                ' addresses lies in the master database. If the dictionary returns Nothing for
                ' versionName, Visual Basic compares Nothing as an empty string, which is not
                ' "CC", so the step runs. The comparison follows the project's Option Compare
                ' setting. Under the default binary setting, "cc" in lower case does not skip the
                ' step.
                mst_balance(msdbname)
            End If

            ' The update flag is set up for every version name, and always after the balance step
            ' when that step runs.
            CreateUpdateFlag(msdbname)
        Catch ex As Exception
            ' Errors go to the shared handler and are not rethrown, so the caller gets no signal
            ' that part of the structure was left unbuilt. A rerun is the way to complete it,
            ' since the CREATE statements are IF NOT EXISTS and the seed insert ignores
            ' duplicates.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Every statement in mst_structure passes through here as a step label and an SQL string, in
    ''' that order. The function hands both strings, unchanged and in the same order, to the form's
    ''' default indexed member through Me(...), and returns that member's String result as it is.
    ''' </summary>
    Private Function tblUtils(ByVal descriptionStr As String, ByVal sqlStr As String) As String
        ' Called with arguments, Me(...) reaches the class's default property, so tblUtils adds no
        ' logic of its own. Any change to how a statement is run or reported takes effect through
        ' that member for every call in mst_structure.
        Return Me(descriptionStr, sqlStr)
    End Function
End Class
