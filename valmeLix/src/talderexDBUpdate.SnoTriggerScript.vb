' Generates a MySQL script file of BEFORE INSERT triggers that assign running serial numbers in
' the tables of one database. scriptSnoTrigger lists the database's tables and queries
' information_schema for each table's serial, display and key columns. For each qualifying table
' it writes DROP/CREATE TRIGGER statements, wrapped in a custom delimiter, into a file named after
' the database. The form's progress bars pb1 and pb2 are sized from the table count. Errors go to
' the shared error handler, and the function returns Nothing on every path.
Imports MySql.Data.MySqlClient
Imports renriZa
Imports vallaDex.galreniaMysql
Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Writes the trigger script to "&lt;dbsName&gt;_trigger_sno.sql" in scriptFolder and always
    ''' returns Nothing, so callers get no result. Work is done only through the file and the
    ''' progress bars.
    ''' </summary>
    Public Function scriptSnoTrigger(ByVal dbsName As String, Optional ByVal scriptFolder As String = Nothing) As Object
        Dim dtList As New DataTable
        Try
            Dim sql As String = ""
            ' In the loop below, row(1) of each table row is compared against database names and
            ' row(2) is used as the table name.
            dtList = dbsUtil.schema_table(dbsName, "tables", "")
            ' pb2 is sized to the table count and reset here. Only pb1 is advanced inside the
            ' loop.
            pb2.Maximum = dtList.Rows.Count
            pb2.Value = 0

            Dim fld As String
            Dim qryDisplayField As String
            Dim productIdQuery As String
            Dim myFile As String

            Dim dt, dtDisplayField, dtProductId As DataTable
            Dim sw As IO.StreamWriter
            With My.Computer.FileSystem
                ' In VB an empty string also compares equal to Nothing, so an empty argument falls
                ' back to the configured tools path plus "\Scripts" too.
                If scriptFolder = Nothing Then scriptFolder = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath", "", "", "") & "\Scripts"
                myFile = .CombinePath(scriptFolder, dbsName & "_trigger_sno.sql")
                If Not IO.Directory.Exists(scriptFolder) Then IO.Directory.CreateDirectory(scriptFolder)

                ' The file is deleted and recreated empty before being opened with OpenOrCreate.
                ' Opening an existing longer file in that mode would overwrite from the start and
                ' leave old trailing text behind.
                If IO.File.Exists(myFile) Then IO.File.Delete(myFile)
                With IO.File.Create(myFile)
                    .Dispose()
                End With

                sw = New IO.StreamWriter(IO.File.Open(myFile, IO.FileMode.OpenOrCreate))
                Using sw

                    sw.WriteLine($"DELIMITER $$")
                    sw.WriteLine($"USE `{dbsName}`$$")
                    sw.WriteLine($" ")
                    pb1.Value = 0
                    pb1.Maximum = dtList.Rows.Count

                    For Each row As DataRow In dtList.Rows
                        ' pb1 advances once per table, whether or not a trigger is written for it.
                        pb1.Value += 1

                        ' Only the first returned row is used as the serial column. A table with
                        ' none of these columns is skipped entirely, including the srl and
                        ' rst_35_order_det triggers further down.
                        sql = $"SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '{dbsName}' AND " & _
                                $"TABLE_NAME = '" & row(2) & "' AND " & _
                                $"COLUMN_NAME IN ('dsno', 'fldunitdsno', 'fldbcodedsno', 'jsno', 'ksno')"
                        dt = talderexDbsTool.GetListTable(sql, 1, False)

                        If dt.Rows.Count > 0 Then
                            fld = dt.Rows(0)("COLUMN_NAME").ToString

                            sql = $"SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '{dbsName}' AND " & _
                                    $"TABLE_NAME = '" & row(2) & "' AND " & _
                                    $"COLUMN_NAME IN ('dispsno', 'fldunitdispsno', 'fldbcodedispsno', 'jdispsno', 'kdispsno')"
                            dtDisplayField = talderexDbsTool.GetListTable(sql, 1, False)
                            qryDisplayField = String.Empty
                            ' Rows.Count is converted to Boolean here, so any nonzero count picks
                            ' the first display column found. Zero leaves qryDisplayField empty
                            ' and no display numbering is written.
                            If dtDisplayField.Rows.Count Then qryDisplayField = dtDisplayField.Rows(0)("COLUMN_NAME").ToString

                            sql = $"SELECT COLUMN_NAME FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = '{dbsName}' AND " & _
                                    $"TABLE_NAME = '" & row(2) & "' AND " & _
                                    $"COLUMN_NAME IN ('dtno', 'fldunitproductid', 'fldbcodeproductid', 'fldbcodeunit', 'jtno', 'djsno', 'ktno')"
                            dtProductId = talderexDbsTool.GetListTable(sql, 1, False)
                            With dtProductId
                                productIdQuery = String.Empty
                                If dtProductId Is Nothing OrElse dtProductId.Rows.Count <= 0 Then
                                Else
                                    ' Each key column becomes an equality with the inserted row's
                                    ' value. For example, columns dtno and jtno give "dtno =
                                    ' NEW.dtno AND jtno = NEW.jtno AND " before trimming.
                                    For Each proRow As DataRow In dtProductId.Rows
                                        productIdQuery &= proRow!COLUMN_NAME.ToString & " = NEW." & proRow!COLUMN_NAME.ToString & " AND "
                                    Next
                                End If
                                ' Strips the trailing " AND " added by the loop above. If the
                                ' table has none of the listed key columns, the string stays
                                ' empty and no serial trigger is written for that table.
                                If productIdQuery.Length >= 5 Then productIdQuery = productIdQuery.Remove(productIdQuery.Length - 5, 5)

                                Dim needTrigger As Boolean = False
                                Select Case fld
                                    Case "dsno", "fldunitdsno", "fldbcodedsno", "jsno", "ksno"

                                        ' The srl database never gets this trigger, because it is
                                        ' handled by its own block below. In the txt database
                                        ' three named tables are excluded, and tables in any other
                                        ' database qualify.
                                        Select Case row(1)
                                            Case talderexGV.talderexDatabaseName("srl", False, "")
                                                needTrigger = False
                                            Case talderexGV.talderexDatabaseName("txt", False, "")
                                                If row(2) = "txt_68_booking_prd" OrElse row(2) = "txt_68_voucher_acc" OrElse row(2) = "pjl_c6_consignment" Then
                                                    needTrigger = False
                                                Else
                                                    needTrigger = True
                                                End If
                                            Case Else
                                                needTrigger = True
                                        End Select

                                        If needTrigger AndAlso productIdQuery <> String.Empty Then
                                            sw.WriteLine($"DROP TRIGGER IF EXISTS `" & row(2) & "_bi_sno`$$")
                                            sw.WriteLine($"CREATE DEFINER = CURRENT_USER TRIGGER ")
                                            sw.WriteLine($"`" & row(2) & "_bi_sno`")
                                            sw.WriteLine($"BEFORE INSERT ON `" & row(2) & "` FOR EACH ROW")
                                            sw.WriteLine($"BEGIN")
                                            sw.WriteLine($"DECLARE newsno INT;")
                                            ' Reads the status flag for the current database year
                                            ' and company from the financial-year table in the talderex
                                            ' database.
                                            sw.WriteLine("SELECT flddescription INTO @statflag FROM `" & talderexGV.talderexDatabaseName("talderex", False, "") & "`.`" & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "") & "` " & _
                                            "WHERE fldid = '" & renriZaVariables.galreniaDictionary("databaseYear") & "' AND " & _
                                            "fldtype = '" & renriZaVariables.galreniaDictionary("companyId") & "'" & ";")
                                            ' When the first comma-separated part of the flag is
                                            ' 'SYNC', for example 'SYNC,1', the SET statements are
                                            ' skipped and the inserted row keeps whatever serial
                                            ' values it was given.
                                            sw.WriteLine($"IF SUBSTRING_INDEX(@statflag, ',', 1) <> 'SYNC' THEN")
                                            ' The new serial is the highest existing value among
                                            ' rows sharing the same key columns, plus one. For
                                            ' example, a max of 4 gives 5, and with no matching
                                            ' rows COALESCE yields 0, so the first row gets 1.
                                            sw.WriteLine($"SELECT  COALESCE(MAX({fld}), 0) + 1 INTO newsno FROM {row(2)} WHERE {productIdQuery};")
                                            sw.WriteLine($"SET NEW.{fld} = newsno;")
                                            ' The display column is numbered separately with the
                                            ' same key filter, so it can differ from the serial
                                            ' column when existing data differs.
                                            If qryDisplayField <> String.Empty Then
                                                sw.WriteLine($"SELECT  COALESCE(MAX({qryDisplayField}), 0) + 1 INTO newsno FROM {row(2)} WHERE {productIdQuery};")
                                                sw.WriteLine($"SET NEW.{qryDisplayField} = newsno;")
                                            End If
                                            sw.WriteLine($"END IF;")
                                            sw.WriteLine($"END$$")
                                            sw.WriteLine($" ")
                                        End If

                                    Case Else
                                End Select
                            End With

                            ' Every srl table except srl_05_journal gets a psno trigger keyed on
                            ' dtno, dsno and dpcode. It reuses the _bi_sno name, which the block
                            ' above never writes for srl tables.
                            Select Case row(1)
                                Case talderexGV.talderexDatabaseName("srl", False, "")
                                    Select Case row(2)
                                        Case "srl_05_journal"
                                        Case Else
                                            fld = "psno"
                                            productIdQuery = "dtno = NEW.dtno AND dsno = NEW.dsno AND dpcode = NEW.dpcode"
                                            sw.WriteLine($"DROP TRIGGER IF EXISTS `" & row(2) & "_bi_sno`$$")
                                            sw.WriteLine($"CREATE DEFINER = CURRENT_USER TRIGGER ")
                                            sw.WriteLine($"`" & row(2) & "_bi_sno`")
                                            sw.WriteLine($"BEFORE INSERT ON `" & row(2) & "` FOR EACH ROW")
                                            sw.WriteLine($"BEGIN")
                                            sw.WriteLine($"DECLARE newsno INT;")
                                            sw.WriteLine($"SELECT  COALESCE(MAX({fld}), 0) + 1 INTO newsno FROM {row(2)} WHERE {productIdQuery};")
                                            sw.WriteLine($"SET NEW.{fld} = newsno;")
                                            sw.WriteLine($"END$$")
                                            sw.WriteLine($" ")
                                    End Select
                                Case Else
                            End Select

                            Select Case row(2)
                                Case "rst_35_order_det"
                                    fld = "krefsno"
                                    productIdQuery = "kref = NEW.kref AND  kbillno = ''"
                                    sw.WriteLine($"DROP TRIGGER IF EXISTS `" & row(2) & "_bi_refsno`$$")
                                    sw.WriteLine($"CREATE DEFINER = CURRENT_USER TRIGGER ")
                                    sw.WriteLine($"`" & row(2) & "_bi_refsno`")
                                    sw.WriteLine($"BEFORE INSERT ON `" & row(2) & "` FOR EACH ROW")
                                    sw.WriteLine($"BEGIN")
                                    sw.WriteLine($"DECLARE newsno INT;")
                                    sw.WriteLine($"SELECT  COALESCE(MAX({fld}), 0) + 1 INTO newsno FROM {row(2)} WHERE {productIdQuery};")
                                    sw.WriteLine($"SET NEW.{fld} = newsno;")
                                    sw.WriteLine($"END$$")
                                    sw.WriteLine($" ")
                                Case Else
                            End Select

                        End If

                    Next
                    sw.WriteLine($"DELIMITER ;")
                End Using
                sw.Close()
            End With


            ' pb1 is reset once the file is complete. pb2 keeps the maximum it was given.
            pb1.Value = 0

            Return Nothing
        Catch ex As Exception
            ' On any exception the handler is called and the function still returns Nothing. The
            ' script file keeps whatever was written before the failure, since the Using block
            ' disposes the writer as it exits.
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        End Try
    End Function

End Class
