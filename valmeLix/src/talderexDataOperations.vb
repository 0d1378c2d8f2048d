' Generates MySQL scripts that reset or seed company, master, barcode and branch data. Each public
' method works out a Scripts folder under the configured tools path and writes statements line by
' line through a StreamWriter into a text file there. It then loads that file into rtbQuery as
' plain text and, in most methods, deletes the file again. Table and database names come from
' talderexGV list lookups and talderexDatabaseName, and SELECTs through talderexDbsTool decide
' which statements are written, such as whether a balance table exists or which branches are
' present. Every method returns Nothing and sends exceptions to talderexErrorHandler, so results
' show only on the form.
Imports renriZa.renriZaVariables
Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports System.Windows.Forms


''' <summary>
''' Builds MySQL scripts and shows them in rtbQuery of the open talderexDBUpdate form. The generated
''' statements are only written, never run here; the only queries run are lookups that decide what
''' to write.
''' </summary>
Public Class talderexDataOperations

    ''' <summary>
    ''' Supplies the list lookups (talderexListObject), the database names (talderexDatabaseName)
    ''' and the galreniaDictionary values used to build paths, table names and SQL text.
    ''' </summary>
    Private talderexGV As New renriZa.renriZaVariables
    ''' <summary>
    ''' Bound when the object is created, so the talderexDBUpdate form must already be open.
    ''' Otherwise talderexDB is Nothing, and every method fails when it touches lblMessage_SubHead
    ''' or rtbQuery.
    ''' </summary>
    Dim talderexFrm As Form = Application.OpenForms.Item("talderexDBUpdate")
    Private WithEvents talderexDB As talderexDBUpdate = talderexFrm
    ''' <summary>
    ''' Runs the SELECT lookups. The count from talderexScalarQueryValue is compared with zero, and
    ''' the rows from GetListTable are checked for Nothing and emptiness before use.
    ''' </summary>
    Private WithEvents talderexDbsTool As New renriZa.talderexDatabaseTools


    ''' <summary>
    ''' Builds the company setup script from client details fetched over the web. The settings,
    ''' terminal, company and user tables are truncated and refilled, then default company fields in
    ''' the def database are overwritten with placeholder text. The label is cleared first so that a
    ''' message from an earlier run does not remain.
    ''' </summary>
    Public Function initializeCompany()
        'CLEAR THE MESSAGE
        talderexDB.lblMessage_SubHead.Text = ""

        'CREATE DEFAULT VALUES
        Try

            'GET VALUES FROM WEBSERVER
            Dim objCPanelData As New DataTable()
            ' Two string columns hold the key/value pairs from the web reply, so that later Select
            ' calls can look a value up by its Description.
            objCPanelData.Columns.Add("Description", GetType(String))
            objCPanelData.Columns.Add("Value", GetType(String))

            Dim srtBackupFileUrl As String = ""
            Dim srtBackupFileCpanelResult As String
            Dim arrKeyValue As String()

            ' BEGIN CPANEL SECTION
            'GET ACTIVE RECORDS
            srtBackupFileUrl = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "activateFolder")
            srtBackupFileUrl = srtBackupFileUrl & "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateDetail")
            srtBackupFileUrl = srtBackupFileUrl & "?"
            srtBackupFileUrl = srtBackupFileUrl & "prodNo=" & talderexGV.galreniaDictionary("productId")

            Dim objCpanel As New vallaDex.cPanelClass
            srtBackupFileCpanelResult = objCpanel.isaisrunWebFile(srtBackupFileUrl, "<CPANEL_KEY>")

            ' Only the text before the first '#' counts, and it is split on commas into key=value
            ' pieces. A reply 'sysTNo=5,clientName=ABC#extra' yields two pieces. An empty reply
            ' gives one empty piece, which the length check skips, so the table stays empty.
            arrKeyValue = srtBackupFileCpanelResult.Split("#")(0).Split(",")

            For g As Integer = 0 To arrKeyValue.Length - 1
                If arrKeyValue(g).Length > 0 Then
                    ' Each piece must contain '=', otherwise index 1 throws and the run ends in
                    ' talderexErrorHandler. Anything after a second '=' is dropped. Example:
                    ' "clientName=ABC" becomes the row ("clientName", "ABC").
                    objCPanelData.Rows.Add(arrKeyValue(g).Split("=")(0), arrKeyValue(g).Split("=")(1))
                End If
            Next
            ' END CPANEL SECTION


            'STOP IF NO RECORDS
            If objCPanelData.Rows.Count = 0 Then
                ' Reached when the reply held no non-empty pieces. Nothing is written, and
                ' rtbQuery keeps its previous text.
                talderexDB.lblMessage_SubHead.Text = "No Active Records!"
                Exit Function
            End If

            'GET TABLE DETAILS
            Dim strTableName As String = Nothing
            Dim strPathTools As String = String.Empty
            Dim strPathFile As String = String.Empty
            ' Unlike generateBarcode and the master methods, this method does not create the
            ' Scripts folder. If the folder is missing, File.Open below throws and the error
            ' handler takes over.
            strPathTools = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            strPathFile = My.Computer.FileSystem.CombinePath(strPathTools, "initialize_company.txt")

            ' OpenOrCreate opens the file if it exists and creates it otherwise, and writing
            ' starts at offset zero.
            Dim sw As New StreamWriter(System.IO.File.Open(strPathFile, IO.FileMode.OpenOrCreate))
            Dim s32 As Int32 = 0
            Dim str32 As String = String.Empty
            Dim dtList As DataTable = Nothing

            ' Using disposes the writer and its file stream when the block ends or an exception
            ' leaves it. After an exception the partly written file stays on disk, because the
            ' load and delete steps are skipped.
            Using sw
                'CHANGE DATABASE
                sw.WriteLine("USE `" & talderexGV.talderexDatabaseName("talderex") & "`;")
                sw.WriteLine(" ")

                'SETTINGS TABLE
                strTableName = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0000", "Internal", "TableSettings")

                'delete
                sw.WriteLine("TRUNCATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "`;")

                'insert
                sw.WriteLine("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "` ")
                sw.WriteLine("(`defgroup`, `deftype`, `defid`, `defdescription`, `defvalue`, `defcount`) VALUES ")
                sw.WriteLine("('0000', ")
                ' Each FirstOrDefault lookup needs its key in the reply. A missing key returns
                ' Nothing, the indexer then throws, and the whole method ends in
                ' talderexErrorHandler. MySqlHelper.EscapeString escapes quotes before the value
                ' is placed inside the single-quoted literal.
                sw.WriteLine("'" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'sysTNo'").FirstOrDefault()("Value").ToString()) & "', ")
                ' clientId carries several ';'-separated parts, and defid takes the first. For
                ' 'A;B;C;D' it is 'A'.
                sw.WriteLine("'" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'clientId'").FirstOrDefault()("Value").ToString().Split(";")(0)) & "', ")
                ' The description is a fixed literal written as is, and defcount is fixed at '50'.
                sw.WriteLine("'0x8000838C', '" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'sysLNo'").FirstOrDefault()("Value").ToString()) & "', '50');")
                sw.WriteLine(" ")

                'COMPANY TABLE
                strTableName = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0010", "Company", "TableTerminal")

                'delete
                sw.WriteLine("TRUNCATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "`;")

                'insert
                sw.WriteLine("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "` ")
                sw.WriteLine("(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `mautono`) VALUES ")
                ' The product id from galreniaDictionary goes in as is, and mautono is fixed at 1
                ' for the single row.
                sw.WriteLine("('50', '0101', '" & renriZa.renriZaVariables.galreniaDictionary("productId") & "', '01', ")
                sw.WriteLine("'" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'clientName'").FirstOrDefault()("Value").ToString()) & "', '1');")
                sw.WriteLine(" ")

                'COMPANY DETAILS
                strTableName = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0010", "Company", "TableCompany")

                'delete
                sw.WriteLine("TRUNCATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "`;")

                'insert
                sw.WriteLine("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "` ")
                sw.WriteLine("(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `mautono`) VALUES ")
                ' fldgroup takes the fourth ';' part of clientId, so clientId needs at least four
                ' parts. For 'A;B;C;D' it is 'D'. For 'A;B' the index throws
                ' IndexOutOfRangeException and the method ends in the error handler.
                sw.WriteLine("('" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'clientId'").FirstOrDefault()("Value").ToString().Split(";")(3)) & "', 'Options', '01', ")
                sw.WriteLine("'" & renriZa.renriZaVariables.galreniaDictionary("productId") & "', '" & MySqlHelper.EscapeString(objCPanelData.Select("Description = 'clientName'").FirstOrDefault()("Value").ToString()) & "', '1');")
                sw.WriteLine(" ")

                'USER TABLE
                strTableName = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0043", "UserManage", "TableUser")

                'delete
                sw.WriteLine("TRUNCATE `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "`;")

                'insert
                sw.WriteLine("INSERT INTO `" & talderexGV.talderexDatabaseName("talderex") & "`.`" & strTableName & "` ")
                sw.WriteLine("(`fldgroup`, `fldtype`, `fldid`, `flddescription`, `fldvalue`, `mautono`) VALUES ")
                ' The four user rows are fixed encoded literals written verbatim and numbered 1 to
                ' 4 by mautono. Nothing from the web reply goes into them.
                sw.WriteLine("('tXL1M5SRvA5hUKM3Gh7e28jLglLLk1e/f2PwlFfGJRs=', 'tXL1M5SRvA5hUKM3Gh7e28jLglLLk1e/uEd1nSd/x0NvdjCGawGWegZgkYRqJ7l+7rE1n2+FTC0=', ")
                sw.WriteLine("'plc7IsFdNySFNXwRDqZS5OGuURsipP9A', 'ZRDV+McUgUZcbs+iZYvye58JZplX/9rD', 'zK2SXhJNFXC1Kf2u4eOyGQ==', '1'), ")
                sw.WriteLine("('2OXIY/CoDTukl/EBh8O/X5HqAuYTa3+n', '2OXIY/CoDTukl/EBh8O/X7+7tsJIT79BGVMLWaQzUJqp+duooo+SeBLZZfNNbLv0', ")
                sw.WriteLine("'plc7IsFdNySFNXwRDqZS5OGuURsipP9A', 'ZRDV+McUgUZcbs+iZYvye58JZplX/9rD', 'zK2SXhJNFXBWfVhca6CYBg==', '2'), ")
                sw.WriteLine("('bm6LrhhUHAYflc7A27pcVA==', 'bm6LrhhUHAbbMB74+QxYUIYMlwNHzJy0', 'L7xedsNRN59tTGZz6xbFJ32EFREjUrzE', ")
                sw.WriteLine("'ZRDV+McUgUZcbs+iZYvye58JZplX/9rD', 'zK2SXhJNFXA9dBIv02f3hQ==', '3'), ")
                sw.WriteLine("('AFauZlFXr9k7fThP03Z8Bg==', 'tXL1M5SRvA5hUKM3Gh7e28jLglLLk1e/uEd1nSd/x0NvdjCGawGWegZgkYRqJ7l+7rE1n2+FTC0=', ")
                sw.WriteLine("'AFauZlFXr9k7fThP03Z8Bg==', 'ZRDV+McUgUZcbs+iZYvye58JZplX/9rD', 'kGXSrb9SSyAtsQmaFNUCVYxddDbSOF/HFTY7kM3I7eg=', '4');")
                sw.WriteLine(" ")

                'DEFAULT VALUES
                strTableName = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0012", "CompanyDetails", "TableDefaults")
                ' These UPDATEs target the def database rather than talderex. They change only
                ' rows that already exist with group '0012', id '0101' and the given description;
                ' a missing row is not created, and its statement affects nothing.
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'New Company' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Company Name');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'P. O. Box XXXX' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Address 1');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'Street' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Address 2');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'Ras Al Khaimah, UAE' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Address 3');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = '+971 7 XXX XXXX' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Telephone1');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = '+971 5X XXX XXXX' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Telephone2');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'email@provider.com' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Email');")
                sw.WriteLine("UPDATE `" & talderexGV.talderexDatabaseName("def") & "`.`" & strTableName & "` ")
                sw.WriteLine("SET `fldvalue` = 'Ras Al Khaimah' WHERE (`fldgroup` = '0012' AND `fldid` = '0101' AND `flddescription` = 'Emirate');")

            End Using

            ' The Using block has already disposed the writer. The file must be closed before
            ' LoadFile opens it for reading.
            sw.Close()

            'END SCRIPT
            talderexDB.rtbQuery.LoadFile(strPathFile, RichTextBoxStreamType.PlainText)

            'DELETE SCRIPT
            System.IO.File.Delete(strPathFile)
            ' File.Delete does not throw for a path that is already gone, so the label reports
            ' only the case where the file is still there after the call.
            If My.Computer.FileSystem.FileExists((strPathFile)) = True Then
                talderexDB.lblMessage_SubHead.Text = "File Clear Error!"
            End If

            ' The return value is always Nothing. Results go to rtbQuery, lblMessage_SubHead or
            ' talderexErrorHandler.
            Return Nothing

        Catch ex As Exception
            ' Any failure goes here: the web call, a missing key, file access or a lookup. The
            ' label and rtbQuery stay as they were when the failure happened.
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes a script that gives every unit of every product a barcode with a check digit, in the
    ''' prd database. The statements must run in the order written. The base barcode is inserted, a
    ''' copy table is made, a temporary column gets the digit from the copy, the digit is appended,
    ''' and then the column and the copy are dropped.
    ''' </summary>
    Public Function generateBarcode()
        'GENERATE BARCODE
        Try

            Dim strPathTools As String = String.Empty
            Dim strPathFile As String = String.Empty
            Dim s32 As Int32 = 0
            Dim str32 As String = String.Empty
            Dim dtList As DataTable = Nothing
            'CREATE DIRECTORY AND TEXT FILE
            Dim strMstDb As String = String.Empty

            strPathTools = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            strPathFile = My.Computer.FileSystem.CombinePath(strPathTools, "generate_barcode.txt")

            ' Creating the folder first lets File.Create below succeed on a fresh tools path.
            If System.IO.Directory.Exists(strPathTools) = False Then
                System.IO.Directory.CreateDirectory(strPathTools)
            End If

            ' A leftover file from an earlier run is removed so that the script starts from an
            ' empty file.
            If System.IO.File.Exists(strPathFile) = True Then
                System.IO.File.Delete(strPathFile)
            End If

            ' Dispose releases the stream that File.Create returns. Without it, File.Open below
            ' would fail because the file would still be held open.
            System.IO.File.Create(strPathFile).Dispose()

            Dim sw As New StreamWriter(System.IO.File.Open(strPathFile, IO.FileMode.OpenOrCreate))

            Using sw
                strMstDb = talderexGV.talderexDatabaseName("prd")
                sw.WriteLine("USE `" & strMstDb & "`;")
                sw.WriteLine(" ")


                ' One barcode row is inserted for each row of prd_05_product_unit, with dsno and
                ' display order 1 and default 'Y'. The table is not truncated first, so rows
                ' already there stay, and the later UPDATEs append a digit to them as well.
                sw.WriteLine("INSERT INTO `prd_05_product_barcode`")
                sw.WriteLine("(`fldbcodeproductid`,`fldbcodedsno`,`fldbcodeunit`,`fldbarcode`,`fldbcodedefault`,`fldbcodedispsno`)")
                sw.WriteLine("(SELECT `fldunitproductid`,1,`fldunitproductunit`, ")
                ' The base is the unit dsno, then characters 2 to 4 of the product id, then the
                ' part from character 6 left-padded with zeros to 8. For product '0550-000001'
                ' with dsno 1 this is '1' + '550' + '00000001' = '155000000001'. LPAD also cuts a
                ' longer tail to 8, and a dsno with two digits makes the base longer than 12,
                ' while the digit formula still reads only the first 12 characters.
                sw.WriteLine("CONCAT(`fldunitdsno`, SUBSTRING(`fldunitproductid`, 2, 3), LPAD(SUBSTRING(`fldunitproductid`, 6), 8, '0')),")
                sw.WriteLine(" 'Y',1 FROM `prd_05_product_unit`);")

                ' MySQL does not allow an UPDATE to read its own target table in a subquery, so
                ' the digit is computed from this copy. CREATE TABLE ... LIKE copies the
                ' structure, and the INSERT copies the rows.
                sw.WriteLine("CREATE TABLE `prd_05_product_barcode_copy` LIKE `prd_05_product_barcode`;")
                sw.WriteLine("INSERT INTO `prd_05_product_barcode_copy` SELECT * FROM `prd_05_product_barcode`;")


                ' The nullable temporary column holds the digit until it is appended. The barcode
                ' itself stays unchanged while it is still the key that matches rows in the copy.
                sw.WriteLine("ALTER TABLE `prd_05_product_barcode` ")
                sw.WriteLine("ADD COLUMN `fldcheckdigit` CHAR(1) NULL AFTER `fldbcodedispsno`;")

                sw.WriteLine("UPDATE `prd_05_product_barcode` ")
                sw.WriteLine("SET `fldcheckdigit` = (")
                sw.WriteLine("SELECT ")
                ' The digit follows the EAN-13 scheme: characters 2, 4, ..., 12 are summed and
                ' tripled, characters 1, 3, ..., 11 are added, and the digit is 10 minus the total
                ' mod 10. For '155000000001', the even places give 5+0+0+0+0+1 = 6, times 3 = 18.
                ' The odd places give 1+5+0+0+0+0 = 6. The total is 24, 24 MOD 10 = 4, and 10 - 4
                ' = 6.
                sw.WriteLine("SUBSTRING((10 - ((((")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 2 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 4 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 6 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 8 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 10 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 12 FOR 1)  ")
                sw.WriteLine(")*3) + (")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 1 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 3 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 5 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 7 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 9 FOR 1) +")
                sw.WriteLine("SUBSTRING(`prd_05_product_barcode_copy`.`fldbarcode` FROM 11 FOR 1)")
                sw.WriteLine(")) MOD 10)) ")
                ' Taking the last character of the difference turns 10, which occurs when the
                ' total is a multiple of 10, into '0'. Every other result is already one digit.
                sw.WriteLine("FROM -1 FOR 1) ")
                sw.WriteLine("FROM `prd_05_product_barcode_copy` ")
                ' The subquery matches on the barcode itself, so each base barcode must be unique
                ' in the table. A subquery that returns more than one row is an error in MySQL.
                sw.WriteLine("WHERE `prd_05_product_barcode_copy`.`fldbarcode` = `prd_05_product_barcode`.`fldbarcode`);")

                sw.WriteLine("UPDATE `prd_05_product_barcode` ")
                ' After this statement '155000000001' becomes '1550000000016'. A NULL digit would
                ' make CONCAT return NULL for that row.
                sw.WriteLine("SET `fldbarcode` = CONCAT(`fldbarcode`, `fldcheckdigit`);")

                sw.WriteLine("ALTER TABLE `prd_05_product_barcode` ")
                sw.WriteLine("DROP COLUMN `fldcheckdigit`;")

                ' Dropping the copy last lets the script run again, since the CREATE TABLE at its
                ' start would fail if the copy still existed.
                sw.WriteLine("DROP TABLE `prd_05_product_barcode_copy`;")

            End Using

            sw.Close()

            'END SCRIPT
            talderexDB.rtbQuery.LoadFile(strPathFile, RichTextBoxStreamType.PlainText)

            'DELETE SCRIPT
            System.IO.File.Delete(strPathFile)
            If My.Computer.FileSystem.FileExists((strPathFile)) = True Then
                talderexDB.lblMessage_SubHead.Text = "File Clear Error!"
            End If

            Return Nothing

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes a script that sets stored balances in the mst and prd databases to zero and keeps the
    ''' master rows. Each table is checked in INFORMATION_SCHEMA first, so statements are written
    ''' only for tables and columns present in the live schema when the script is built.
    ''' </summary>
    Public Function initializeMasters()
        'MASTER DEFAULT VALUES
        Try
            'CREATE DIRECTORY AND TEXT FILE
            Dim strPathTools As String = String.Empty
            Dim strPathFile As String = String.Empty
            Dim strMstDb As String = String.Empty

            strPathTools = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            ' This file name is shared with createDefaultMasters. Each of the two methods deletes
            ' and recreates the file before writing, and this one deletes it again after loading.
            strPathFile = My.Computer.FileSystem.CombinePath(strPathTools, "insert_default_masters.txt")

            If System.IO.Directory.Exists(strPathTools) = False Then
                System.IO.Directory.CreateDirectory(strPathTools)
            End If

            If System.IO.File.Exists(strPathFile) = True Then
                System.IO.File.Delete(strPathFile)
            End If

            System.IO.File.Create(strPathFile).Dispose()

            Dim sw As New StreamWriter(System.IO.File.Open(strPathFile, IO.FileMode.OpenOrCreate))

            Dim s32 As Int32 = 0
            Dim str32 As String = String.Empty
            Dim dtList As DataTable = Nothing

            Using sw
                ' The mst database name is looked up once and reused in each INFORMATION_SCHEMA
                ' filter until it is replaced by the prd name further down.
                strMstDb = talderexGV.talderexDatabaseName("mst")
                sw.WriteLine("USE `" & strMstDb & "`;")
                sw.WriteLine(" ")

                ' A count above zero means the clbal column exists, and only then is the fixed
                ' UPDATE written. The dtbal column in the same statement is not checked.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_01_customer'  AND COLUMN_NAME = 'flddebtorclbal'")
                If s32 > 0 Then
                    sw.WriteLine("UPDATE `mst_01_customer` SET `flddebtorclbal` = 0, `flddebtordtbal` = 0;")
                End If

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_01_customer_balance'")
                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_01_customer_balance';"
                ' Lists the table's columns. For a table that does not exist the query returns no
                ' rows, and no statement is written.
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE mst_01_customer_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        ' Key, id and bookkeeping columns are skipped, and every other column is
                        ' set to 0. For columns mautono, fldid, fldopen and fldclose the result is
                        ' 'UPDATE mst_01_customer_balance SET `fldopen` = 0, `fldclose` = 0;'.
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    ' Remove cuts the trailing ', ' left by the last column, and then the
                    ' semicolon is added.
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

                ' Suppliers follow the customer pattern: the clbal check decides the fixed UPDATE,
                ' and the balance table's column list drives the generated one.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_02_supplier'  AND COLUMN_NAME = 'fldcreditorclbal'")
                If s32 > 0 Then
                    sw.WriteLine("UPDATE `mst_02_supplier` SET `fldcreditorclbal` = 0, `fldcreditordtbal` = 0;")
                End If

                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_02_supplier_balance';"
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE mst_02_supplier_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

                ' Employees use the same two steps, checked against the mst database name.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_03_employees'  AND COLUMN_NAME = 'fldemployeeclbal'")
                If s32 > 0 Then
                    sw.WriteLine("UPDATE `mst_03_employees` SET `fldemployeeclbal` = 0, `fldemployeedtbal` = 0;")
                End If

                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_03_employees_balance';"
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE mst_03_employees_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

                ' Accounts use the same two steps; this is the last table read from the mst
                ' database.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_04_accounts'  AND COLUMN_NAME = 'fldaccountclbal'")
                If s32 > 0 Then
                    sw.WriteLine("UPDATE `mst_04_accounts` SET `fldaccountclbal` = 0, `fldaccountdtbal` = 0;")
                End If

                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'mst_04_accounts_balance';"
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE mst_04_accounts_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

                sw.WriteLine(" ")

                ' From here strMstDb holds the prd database name, so the USE and the following
                ' INFORMATION_SCHEMA filters refer to prd.
                strMstDb = talderexGV.talderexDatabaseName("prd")
                sw.WriteLine("USE `" & strMstDb & "`;")
                ' Products get the same clbal check and generated balance UPDATE as the mst
                ' tables.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'prd_05_product'  AND COLUMN_NAME = 'fldproductclbal'")
                If s32 > 0 Then
                    sw.WriteLine("UPDATE `prd_05_product` SET `fldproductclbal` = 0, `fldproductdtbal` = 0;")
                End If

                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'prd_05_product_balance';"
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE prd_05_product_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

                ' Unlike the other balance tables, this one has no fixed clbal UPDATE before the
                ' generated statement.
                str32 = "SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_SCHEMA = '" & strMstDb & "' AND TABLE_NAME = 'prd_08_stores_balance';"
                dtList = talderexDbsTool.GetListTable(str32)
                If dtList IsNot Nothing AndAlso dtList.Rows.Count > 0 Then
                    str32 = "UPDATE prd_08_stores_balance SET "
                    For Each ro1 As DataRow In dtList.Rows
                        ' The store and the product are the table's key (Update Database I makes it so).
                        Select Case ro1("COLUMN_NAME")
                            Case "mautono", "fldid", "update_flag", "updated_at", "fldstorid", "fldprodid"
                            Case Else
                                str32 = str32 & "`" & ro1("COLUMN_NAME") & "` = 0, "
                        End Select
                    Next
                    str32 = str32.Remove(str32.Length - 2)
                    str32 = str32 & ";"
                    sw.WriteLine(str32)
                End If

            End Using

            sw.Close()

            'END SCRIPT
            talderexDB.rtbQuery.LoadFile(strPathFile, RichTextBoxStreamType.PlainText)

            'DELETE SCRIPT
            System.IO.File.Delete(strPathFile)
            ' The label is set only when the file is still there after the delete.
            If My.Computer.FileSystem.FileExists((strPathFile)) = True Then
                talderexDB.lblMessage_SubHead.Text = "File Clear Error!"
            End If

            Return Nothing

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes a script that empties the master tables of the mst and prd databases, and of the txt
    ''' database for the TX version, and fills each with one or a few starter rows. The rows refer
    ''' to each other by id, so changing an id here needs the same change in every row that refers
    ''' to it.
    ''' </summary>
    Public Function createDefaultMasters()
        'MASTER DEFAULT VALUES
        Try
            'CREATE DIRECTORY AND TEXT FILE
            Dim strPathTools As String = String.Empty
            Dim strPathFile As String = String.Empty

            'CHANGE DATABASE
            Dim strDbName As String = String.Empty

            strPathTools = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            ' This is the same file as initializeMasters uses. This method does not delete the
            ' file after loading it; the next call of either method deletes and recreates it
            ' before writing.
            strPathFile = My.Computer.FileSystem.CombinePath(strPathTools, "insert_default_masters.txt")

            If System.IO.Directory.Exists(strPathTools) = False Then
                System.IO.Directory.CreateDirectory(strPathTools)
            End If

            If System.IO.File.Exists(strPathFile) = True Then
                System.IO.File.Delete(strPathFile)
            End If

            System.IO.File.Create(strPathFile).Dispose()

            Dim sw As New StreamWriter(System.IO.File.Open(strPathFile, IO.FileMode.OpenOrCreate))

            Dim s32 As Int32 = 0

            Using sw
                strDbName = talderexGV.talderexDatabaseName("mst")
                sw.WriteLine("USE `" & strDbName & "`;")
                sw.WriteLine(" ")

                'DEFAULT MASTERS
                sw.WriteLine("TRUNCATE `mst_01_customer`;")
                sw.WriteLine("TRUNCATE `mst_01_customer_feature`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'mst_01_customer_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `mst_01_customer_balance`;")
                End If

                sw.WriteLine("INSERT INTO `mst_01_customer`")
                sw.WriteLine("(`flddebtorid`, `flddebtorname`, `flddebtorremark`, `flddebtorgroup`,")
                sw.WriteLine("`flddebtoradd1`,`flddebtoradd2`,`flddebtoradd3`,`flddebtortel`,`flddebtormobile`,`flddebtoremail`,")
                sw.WriteLine("`flddebtorledgertype`,`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                ' The general customer '0150-000001' belongs to group '0650-000001' (Debtors,
                ' inserted into mst_06_group below). Its feature row names salesman '0350-000001'
                ' and location '1050-000001', both inserted further down.
                sw.WriteLine("('0150-000001', 'General Customer', '', '0650-000001', ")
                sw.WriteLine("'', '', '', '', '', '', ")
                ' msdate and mstime come from the local clock as 'yyyy-MM-dd' and 'HH:mm:ss'. They
                ' are evaluated line by line, so rows written across a second boundary can carry
                ' different times.
                sw.WriteLine("'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                sw.WriteLine("INSERT INTO `mst_01_customer_feature`")
                sw.WriteLine("(`fldftrdebtorid`,")
                sw.WriteLine("`fldftrsalesmanid`,`fldftrlocation`,`fldftrcreditlimit`,`fldvatregno`,`fldemirate`) VALUES ")
                sw.WriteLine("('0150-000001', '0350-000001', '1050-000001', 0.00, '','Not Applicable');")

                sw.WriteLine("TRUNCATE `mst_02_supplier`;")
                sw.WriteLine("TRUNCATE `mst_02_supplier_feature`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'mst_02_supplier_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `mst_02_supplier_balance`;")
                End If

                sw.WriteLine("INSERT INTO `mst_02_supplier`")
                sw.WriteLine("(`fldcreditorid`,`fldcreditorname`,`fldcreditorremark`,`fldcreditorgroup`,")
                sw.WriteLine("`fldcreditoradd1`,`fldcreditoradd2`,`fldcreditoradd3`,`fldcreditortel`,`fldcreditormobile`,`fldcreditoremail`,")
                sw.WriteLine("`fldcreditorledgertype`,`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                ' Supplier '0250-000001' sits in group '0650-000002' (Creditors) and is the
                ' default supplier of product '0550-000001' in prd_05_product_feature.
                sw.WriteLine("('0250-000001', 'General Supplier', '', '0650-000002', ")
                sw.WriteLine(" '', '', '', '', '', '', ")
                sw.WriteLine(" 'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                sw.WriteLine("INSERT INTO `mst_02_supplier_feature`")
                sw.WriteLine("(`fldftrcreditorid`,`fldftrlocation`,`fldvatregno`,`fldemirate`) VALUES ")
                sw.WriteLine("('0250-000001', '1050-000001', '','Not Applicable');")

                sw.WriteLine("TRUNCATE `mst_03_employees`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'mst_03_employees_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `mst_03_employees_balance`;")
                End If

                sw.WriteLine("INSERT INTO `mst_03_employees`")
                sw.WriteLine("(`fldemployeeid`,`fldemployeename`,`fldemployeeremark`,`fldemployeegroup`,")
                sw.WriteLine("`fldemployeeadd1`,`fldemployeeadd2`,`fldemployeeadd3`,`fldemployeetel`,`fldemployeemobile`,`fldemployeeemail`,")
                sw.WriteLine("`fldemployeeledgertype`,`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                ' For the TX version two more employees are written, in groups '0650-000016' and
                ' '0650-000017'. Every employee row records '0350-000001', the first employee's
                ' id, as muser.
                If renriZa.renriZaVariables.galreniaDictionary("versionName") = "TX" Then
                    sw.WriteLine("('0350-000001', 'General Employee', '', '0650-000003', ")
                    sw.WriteLine(" '', '', '', '', '', '', 'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'), ")
                    sw.WriteLine("('0350-000002', 'Cutting Master', '', '0650-000016',  ")
                    sw.WriteLine("'', '', '', '', '', '', 'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'), ")
                    sw.WriteLine("('0350-000003', 'Tailor', '', '0650-000017',  ")
                    sw.WriteLine("'', '', '', '', '', '', 'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'); ")
                Else
                    sw.WriteLine("('0350-000001', 'General Employee', '', '0650-000003', ")
                    sw.WriteLine(" '', '', '', '', '', '', 'On Account', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'); ")
                End If


                ' The feature rows are copied from mst_03_employees by INSERT ... SELECT, so this
                ' must come after the employee INSERT. It yields three feature rows for the TX
                ' version and one otherwise, each with all three flags set to 'ENABLE'.
                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'mst_03_employees_feature'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `mst_03_employees_feature`;")
                    sw.WriteLine("INSERT INTO `mst_03_employees_feature`")
                    sw.WriteLine("(`dautono`, `fldftremployeeid`, `fldftrsales`, `fldftruser`, `fldftrconfig`)")
                    sw.WriteLine("(SELECT `mautono`, `fldemployeeid`, 'ENABLE', 'ENABLE', 'ENABLE' FROM `mst_03_employees`);")
                End If

                sw.WriteLine("TRUNCATE `mst_04_accounts`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'mst_04_accounts_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `mst_04_accounts_balance`;")
                End If

                ' Twenty-four accounts, '0450-000001' to '0450-000024', each point to a group in
                ' mst_06_group through fldaccountgroup. The groups used are 0650-000004, -05 and
                ' -07 to -12. Every row ends with a comma except the last, which ends the
                ' statement with a semicolon.
                sw.WriteLine("INSERT INTO `mst_04_accounts`")
                sw.WriteLine("(`fldaccountid`,`fldaccountname`,`fldaccountremark`,`fldaccountgroup`, `fldaccounttype`,")
                sw.WriteLine("`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('0450-000001','Cash In Hand','','0650-000004','Cash', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000002','Cash in Bank','','0650-000005','Bank', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000003','General Expense','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000004','Office Expense','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000005','Telephone Expense','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000006','Sales','','0650-000009','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000007','Purchase','','0650-000010','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000008','Sales Return','','0650-000010','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000009','Purchase Return','','0650-000009','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000010','Capital Account','','0650-000011','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000011','PDC Paid','','0650-000012','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000012','PDC Received','','0650-000007','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000013','Sundry Debtors','','0650-000007','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000014','Sundry Creditors','','0650-000012','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000015','Payroll','','0650-000012','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000016','Salary Payable','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000017','Discount Allowed','','0650-000010','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000018','Discount Received','','0650-000009','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000019','Salary Expense','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000020','Electricity Expense','','0650-000008','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000021','Opening Inventory','','0650-000010','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000022','Tax Input','','0650-000007','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000023','Tax Output','','0650-000012','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0450-000024','Retained Earnings','','0650-000011','Control', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                ' Seventeen groups, '0650-000001' to '0650-000017', all sit under 'Primary'.
                ' Groups 1 to 3 are the ones that customers, suppliers and employees point to.
                sw.WriteLine("TRUNCATE `mst_06_group`;")
                sw.WriteLine("INSERT INTO `mst_06_group` ")
                sw.WriteLine("(`fldaccgroupid`, `fldaccgroupname`, `fldaccgroupremark`, `fldaccgroupunder`, ")
                sw.WriteLine("`fldaccgroupnature`, `fldaccgroupgroupof`, `fldaccgroupgroup`, `fldaccgrouptype`, ")
                sw.WriteLine("`mcounter`, `muser`, `msdate`, `mstime`) VALUES ")
                sw.WriteLine("('0650-000001','Debtors','','Primary','Assets','Debtors','','Other', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000002','Creditors','General Ledger Group','Primary','Liabilities','Creditors','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000003','Payroll','General Ledger Group','Primary','Liabilities','Payroll','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000004','Cash','','Primary','Assets','General Ledger','','Cash',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000005','Bank','','Primary','Assets','General Ledger','','Bank','50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000006','Fixed Assets','General Ledger Group','Primary','Assets','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000007','Current Assets Control','','Primary','Assets','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000008','Operating Expense','General Ledger Group','Primary','Expense','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000009','Trade Income Control','','Primary','Income','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000010','Cost Of Sales Control','General Ledger Group','Primary','Expense','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000011','Capital','General Ledger Group','Primary','Liabilities','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000012','Current Liabilities Control','','Primary','Liabilities','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000013','Current Assets','General Ledger Group','Primary','Assets','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000014','Current Liabilities','General Ledger Group','Primary','Liabilities','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000015','Other Income','General Ledger Group','Primary','Income','General Ledger','','Other',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000016','Sub Ledger Assets','General Ledger Group','Primary','Assets','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "'),")
                sw.WriteLine("('0650-000017','Sub Ledger Liabilities','General Ledger Group','Primary','Liabilities','General Ledger','','Control',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                ' Location '1050-000001' is the one referenced by the customer and supplier
                ' feature rows above.
                sw.WriteLine("TRUNCATE `mst_10_location`;")
                sw.WriteLine("INSERT INTO `mst_10_location`")
                sw.WriteLine("(`fldlocationid`,`fldlocationname`,`fldlocationremark`,")
                sw.WriteLine("`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('1050-000001','RAK','',")
                sw.WriteLine(" '50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")


                ' The script switches to prd here. The table checks below query INFORMATION_SCHEMA
                ' with the prd name now held in strDbName.
                strDbName = talderexGV.talderexDatabaseName("prd")
                sw.WriteLine("USE `" & strDbName & "`;")
                sw.WriteLine(" ")

                ' The stores balance table is truncated only when it exists, as with the mst
                ' balance tables.
                sw.WriteLine("TRUNCATE `prd_08_stores`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'prd_08_stores_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `prd_08_stores_balance`;")
                End If

                sw.WriteLine("INSERT INTO `prd_08_stores`")
                sw.WriteLine("(`fldstoreid`,`fldstorename`,`fldstoreremark`,`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('0850-000001','Store','','50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                sw.WriteLine("TRUNCATE `prd_09_productbrand`;")
                sw.WriteLine("INSERT INTO `prd_09_productbrand`")
                sw.WriteLine("(`fldbrandid`,`fldbrandname`,`fldbrandremark`,`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('0950-000001','General Brand','','50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                sw.WriteLine("TRUNCATE `prd_07_productgroup`;")
                sw.WriteLine("INSERT INTO `prd_07_productgroup`")
                sw.WriteLine("(`fldprdgroupid`,`fldprdgroupname`,`fldprdgroupremark`,`fldprdgroupunder`,`fldprdgroupgroup`,")
                sw.WriteLine("`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('0750-000001','General Category','','Primary','', ")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                ' The product, balance, unit, barcode, feature and part number tables are emptied
                ' before the single general item and its dependent rows are written.
                sw.WriteLine("TRUNCATE `prd_05_product`;")

                s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '" & strDbName & "' AND TABLE_NAME = 'prd_05_product_balance'")
                If s32 > 0 Then
                    sw.WriteLine("TRUNCATE `prd_05_product_balance`;")
                End If

                sw.WriteLine("TRUNCATE `prd_05_product_unit`;")
                sw.WriteLine("TRUNCATE `prd_05_product_barcode`;")
                sw.WriteLine("TRUNCATE `prd_05_product_feature`;")
                sw.WriteLine("TRUNCATE `prd_05_product_partno`;")

                ' Product '0550-000001' points to group '0750-000001' and brand '0950-000001',
                ' both inserted just above.
                sw.WriteLine("INSERT INTO `prd_05_product`")
                sw.WriteLine("(`fldproductid`,`fldproductname`,`fldproductgroup`,`fldproductbrand`,`fldproductremark`,")
                sw.WriteLine("`mcounter`,`muser`,`msdate`,`mstime`) VALUES ")
                sw.WriteLine("('0550-000001','General Item','0750-000001','0950-000001','',")
                sw.WriteLine("'50','0350-000001','" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                sw.WriteLine("INSERT INTO `prd_05_product_unit`")
                sw.WriteLine("(`fldunitproductid`,`fldunitdsno`,`fldunitproductunit`,`fldunitrelation`,")
                sw.WriteLine("`fldunitcost`,`fldunitprice`,`fldunitcode`,`fldunitdefault`,`fldunitdispsno`) VALUES ")
                ' One 'PCS' unit with relation 1, zero cost and price, and default 'Y'.
                ' generateBarcode builds its barcodes from the rows of this table.
                sw.WriteLine("('0550-000001',1,'PCS',1,")
                sw.WriteLine("0.00,0.00,'1550000001','Y',1);")

                sw.WriteLine("INSERT INTO `prd_05_product_feature`")
                sw.WriteLine("(`fldftrproductid`,`fldftrsupplierid`,`fldftrlocation`,`fldftrpacking`,`fldftrstocklevel`,`fldftrinputvat`,`fldftroutputvat`) VALUES ")
                sw.WriteLine("('0550-000001','0250-000001','','',1,0.00,0.00);")

                sw.WriteLine("INSERT INTO `prd_05_product_partno`")
                sw.WriteLine("(`fldpartnoproductid`,`fldpartnounder`,`fldpartnoid`,`fldpartnosuperid`) VALUES ")
                sw.WriteLine("('0550-000001','Primary','0550000001','0550000001');")

                ' The txt database tables are written only for the TX version. The model row links
                ' the size '1150-000001' and type '1250-000001' written just before it, and
                ' mautono is given explicitly as 1.
                If renriZa.renriZaVariables.galreniaDictionary("versionName") = "TX" Then
                    strDbName = talderexGV.talderexDatabaseName("txt")
                    sw.WriteLine("USE `" & strDbName & "`;")
                    sw.WriteLine(" ")

                    sw.WriteLine("TRUNCATE `txt_11_size`;")
                    sw.WriteLine("INSERT INTO `txt_11_size`")
                    sw.WriteLine("(`mautono`, `fldsizeid`, `fldsizename`, `fldsizeremark`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES ")
                    sw.WriteLine("('1', '1150-000001', 'General Size', 'General', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                    sw.WriteLine("TRUNCATE `txt_12_type`;")
                    sw.WriteLine("INSERT INTO `txt_12_type`")
                    sw.WriteLine("(`mautono`, `fldtypeid`, `fldtypename`, `fldtyperemark`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES ")
                    sw.WriteLine("('1', '1250-000001', 'ARABIC', 'Type', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")

                    sw.WriteLine("TRUNCATE `txt_13_model`;")
                    sw.WriteLine("INSERT INTO `txt_13_model`")
                    sw.WriteLine("(`mautono`, `fldmodelid`, `fldmodelname`, `fldmodelremark`, `fldsize`, `fldtype`, `fldmasterrate`, `fldtailorrate`, `fldcost`, ")
                    sw.WriteLine("`fldprice`, `fldvatp`, `mcounter`, `muser`, `msdate`, `mstime`) VALUES ")
                    sw.WriteLine("('1', '1350-000001', 'GENERAL STICHING', 'Model', '1150-000001', '1250-000001', '5.00', '5.00', '10.00', ")
                    sw.WriteLine("'50.00', '5.00', '50', '0350-000001', '" & Format(Now.Date, "yyyy-MM-dd") & "', '" & Format(TimeOfDay, "HH:mm:ss") & "');")
                End If

            End Using

            sw.Close()

            'END SCRIPT
            talderexDB.rtbQuery.LoadFile(strPathFile, RichTextBoxStreamType.PlainText)

            Return Nothing

        Catch ex As Exception
            ' Any failure, such as in a schema lookup or file access, ends here, and rtbQuery
            ' keeps its previous text.
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Writes a script that gives each branch its own copy of the control-account defaults in group
    ''' '0014'. The existing rows with fldid '01' are renamed to branch '0101' and copied once for
    ''' every other branch value.
    ''' </summary>
    Public Function initializeBranchControlAccounts()

        talderexDB.lblMessage_SubHead.Text = ""

        Try

            'GET TABLE DETAILS
            Dim strDefTb As String = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0014", "", "TableDefaults")
            ' The name is qualified with the database found from its prefix before the first '_';
            ' for a table named 'def_x' the database is talderexDatabaseName("def"). An empty
            ' lookup stays empty, and the queries below then fail and end in the error handler.
            If strDefTb <> String.Empty Then strDefTb = "`" & talderexGV.talderexDatabaseName(strDefTb.Split("_")(0)) & "`.`" & strDefTb & "`"

            Dim strPathTools As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "ToolsPath") & "\Scripts"
            Dim strPathFile As String = My.Computer.FileSystem.CombinePath(strPathTools, "initialize_branch_control_accounts.txt")

            ' The branch table name is qualified the same way as the defaults table.
            Dim strBrhTb As String = talderexGV.talderexListObject(dlistRalviria, "=", "Value", "19", "", "TableMaster")
            If strBrhTb <> String.Empty Then strBrhTb = "`" & talderexGV.talderexDatabaseName(strBrhTb.Split("_")(0)) & "`.`" & strBrhTb & "`"

            'GET ACTIVE RECORDS
            Dim dtrBranch As DataTable = talderexDbsTool.GetListTable("SELECT `fldbranchid`, `fldbranchname`, `fldbranchvalue` FROM " & strBrhTb & " ORDER BY `fldbranchvalue`")

            'CHECK DEFAULT VALUES IF BRANCH EXIST
            Dim dtrControlAccDef As DataTable = Nothing
            Dim s32 As Int32

            'SQL FILE STREAM
            Dim sw As New StreamWriter(System.IO.File.Open(strPathFile, IO.FileMode.OpenOrCreate))

            Using sw

                'HAVE BRANCHS
                If dtrBranch IsNot Nothing AndAlso dtrBranch.Rows.Count > 0 Then

                    'CONDITION
                    s32 = talderexDbsTool.talderexScalarQueryValue("SELECT COUNT(*) FROM " & strDefTb & " WHERE fldgroup = '0014' AND fldid = '01'")

                    If s32 > 0 Then
                        ' This statement is only written, not run, so the SELECT just after it
                        ' still finds the rows under fldid '01' and copies their values.
                        sw.WriteLine("UPDATE " & strDefTb & " SET fldid = '0101' WHERE fldgroup = '0014' AND fldid = '01';")
                        'CONDITION
                        dtrControlAccDef = talderexDbsTool.GetListTable("SELECT `fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue` FROM " & strDefTb & " WHERE fldgroup = '0014' AND fldid = '01'")
                    Else
                        ' Exit Function inside the Using block still disposes the writer, but
                        ' rtbQuery is not reloaded and the file is not deleted.
                        talderexDB.lblMessage_SubHead.Text = "Branch Wise Control Accounts Exist!"
                        Exit Function
                    End If

                    'HAVE RECORDS
                    If dtrControlAccDef IsNot Nothing AndAlso dtrControlAccDef.Rows.Count > 0 Then
                        'READ ROW BRANCH
                        For Each ro1 As DataRow In dtrBranch.Rows
                            ' Branch '0101' is skipped because the UPDATE above turns the original
                            ' rows into its set. With branches 0101, 0102 and 0103 and five
                            ' default rows, the script holds one UPDATE and ten INSERTs.
                            If Not ro1("fldbranchvalue") = "0101" Then
                                'READ ROW DEFAULT
                                For Each ro2 As DataRow In dtrControlAccDef.Rows
                                    ' fldid takes the branch value. The description and value have
                                    ' each single quote doubled so they stay inside their SQL
                                    ' string literals; for example, it's becomes it''s.
                                    sw.WriteLine("INSERT INTO " & strDefTb & " (`fldgroup`, `fldid`, `fldtype`, `flddescription`, `fldvalue`) VALUES " & _
                                            "('" & ro2("fldgroup") & "', '" & ro1("fldbranchvalue") & "', '" & ro2("fldtype") & "', " & _
                                            "'" & ro2("flddescription").ToString().Replace("'", "''") & "', '" & ro2("fldvalue").ToString().Replace("'", "''") & "');")
                                Next
                            End If
                        Next
                    End If
                End If
            End Using

            sw.Close()

            'END SCRIPT
            talderexDB.rtbQuery.LoadFile(strPathFile, RichTextBoxStreamType.PlainText)

            'DELETE SCRIPT
            System.IO.File.Delete(strPathFile)
            ' The label is set only when the file is still there after the delete.
            If My.Computer.FileSystem.FileExists((strPathFile)) = True Then
                talderexDB.lblMessage_SubHead.Text = "File Clear Error!"
            End If

            Return Nothing

        Catch ex As Exception
            ' Failed lookups, an unqualified empty table name and file errors all end here, and no
            ' script is shown.
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try

    End Function


End Class
