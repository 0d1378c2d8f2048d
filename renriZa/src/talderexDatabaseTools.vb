Imports MySql.Data.MySqlClient
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Windows.Forms
Imports System.IO
Imports System.Data.SqlClient
Imports renriZa.renriZaVariables

''' <summary>
''' Resolves ids typed into controls or grid cells against MySQL master tables and wraps the
''' database calls the forms share. The default property masterDetails maps a table type to table
''' and field names through talderexGV.talderexListObject, expands shorthand ids, builds SQL and
''' runs it through the query helpers below; when nothing matches and a list is wanted it configures
''' and shows the shared code-list window. Each helper opens and disposes its own connection from
''' talderexDbsConnection and, on an exception, calls talderexErrorHandler and returns its default
''' or partial result. Shared state lives in renriZaVariables.galreniaDictionary and on
''' mdiParentForm.
''' </summary>
Public Class talderexDatabaseTools
    ''' <summary>
    ''' Table and database name lookups, id formats and connections below all go through this one
    ''' renriZaVariables instance, created per tools object.
    ''' </summary>
    Private talderexGV As renriZaVariables = New renriZaVariables()
    ' Event declaration
    Public Event VariableChanged(ByVal mvalue As Boolean)
    Private mValue As Boolean
    Public Event CodeListShow(ByVal idControl As Object, ByVal ListTableName As Object, ByVal whereStr As String, ByVal toggle As Boolean)
    Private mdtable As DataTable
    ' Current value
    Public Property addFlag() As Boolean
        Get
            Return mValue
        End Get
        Set(ByVal value As Boolean)
            ' The setter raises VariableChanged on every assignment, including one that repeats
            ' the current value, so listeners must tolerate repeated notifications.
            mValue = value
            ' Notify any listeners.
            RaiseEvent VariableChanged(mValue)
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property that looks up the id held by idcontrol (a Control's Text, a
    ''' DataGridViewCell's Value, or a String) in the master table chosen by tblType. With
    ''' returnRecord it returns a DataTable of matching rows, otherwise one scalar, usually the name
    ''' column; it returns Nothing when nothing matches or on error, which talderexEntryValidate
    ''' treats as an invalid id. Side effects: the control's Tag is cleared and then set to the
    ''' result, a shorthand id may be written back in expanded form, and with showList a miss opens
    ''' the code-list window.
    ''' </summary>
    Default Public ReadOnly Property masterDetails(ByVal idcontrol As Object, _
                                             ByVal showList As Boolean, _
                                            ByVal tblType As String, _
                                            Optional ByVal whereStr As String = "", _
                                            Optional ByVal returnRecord As Boolean = False, _
                                            Optional ByVal listType As String = "CodeList", _
                                            Optional ByVal multiRow As Boolean = False, _
                                            Optional ByVal idType As String = "MID", _
                                            Optional ByVal featureListOf As List(Of talderexRAFiles) = Nothing) As Object
        Get
        ' returnVal stays Nothing unless a query finds something; Nothing is the "not found"
        ' signal for callers.
        Dim returnVal As Object = Nothing
        Dim dtable As DataTable
        Dim detailsList As String
        Dim masterId As String
        Dim validId As String
        Dim tblObjList As List(Of talderexRAFiles)
        Dim statusStr As String
        Try
            ' procWaitFlag is "True" while the code-list window is being opened further down; a
            ' lookup arriving then returns Nothing at once and leaves the control's Tag untouched.
            If renriZaVariables.galreniaDictionary.Item("procWaitFlag") = "True" Then Exit Try
            Dim capText As String = String.Empty
            Dim fieldList As String = String.Empty
            Dim enableToggleFlag As Boolean = True
            Dim masterObject As String = String.Empty
            Dim databaseStr As String = String.Empty
            Dim strBranch As String = Nothing
            Dim branchObjList As String = Nothing
            Dim datarow As DataRow = Nothing
            ' The id text comes from the control's Text, a non-null cell Value, or the string
            ' itself; any other type leaves capText empty. Tag is cleared first so a failed lookup
            ' does not leave an earlier result behind.
            If TypeOf idcontrol Is Control Then
                idcontrol.tag = Nothing
                capText = idcontrol.text
            ElseIf TypeOf idcontrol Is DataGridViewCell Then
                idcontrol.tag = Nothing
                If Not IsDBNull(idcontrol.value) Then capText = idcontrol.value
            ElseIf TypeOf idcontrol Is String Then
                capText = idcontrol
            End If
            ' masterObject is the master table name registered for tblType (the "TableMaster"
            ' entry of dlistRalviria) and tblObjList its field list from dlistDBupdate. An empty
            ' name sends the code through the fallbacks below.
            masterObject = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", tblType, "", "TableMaster", "", "")
            tblObjList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", tblType, masterObject, "", "", "")
            ' For a tblType of eight or more characters starting with "Ledger" (any case), the
            ' module code is the two characters after the prefix: "Ledger02" gives "02". Other
            ' types keep tblType itself.
            Dim masterModuleTblType As String = tblType
            If tblType.Length > 7 Then
                If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then masterModuleTblType = tblType.Substring(6, 2)
            End If
            ' A directly registered table disables the list window's toggle button; each fallback
            ' below re-enables it.
            If masterObject.Length > 0 Then
                enableToggleFlag = False
            End If
            ' First fallback for ledger types: if the entered id starts with "01" to "04", that
            ' prefix picks the table, so an id "0105-00007" typed into a "Ledger02" field is
            ' looked up in the "01" table rather than the "02" one.
            If masterObject.Length = 0 Then
                If tblType.Length > 7 Then
                    If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                        If capText.Length > 1 Then
                            Select Case capText.Substring(0, 2).ToLower
                                Case "01", "02", "03", "04"
                                    masterObject = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", capText.Substring(0, 2), "", "TableMaster", "", "")
                                    tblObjList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", capText.Substring(0, 2), masterObject, "", "", "")
                                    enableToggleFlag = True
                            End Select
                        End If
                    End If
                End If
            End If
            ' Second fallback: the module code after "Ledger" picks the table.
            If masterObject.Length = 0 Then
                If tblType.Length > 7 Then
                    If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                        masterObject = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", tblType.Substring(6, 2), "", "TableMaster", "", "")
                        tblObjList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", masterModuleTblType, masterObject, "", "", "")
                        enableToggleFlag = True
                    End If
                End If
            End If
            ' Last fallback is table type "01". Later code calls masterObject.Substring(4, 2), so
            ' a name shorter than six characters throws there and the lookup ends in the Catch.
            If masterObject.Length = 0 Then
                masterObject = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "01", "", "TableMaster", "", "")
                tblObjList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", "01", masterObject, "", "", "")
                enableToggleFlag = True
            End If
            ' Table names follow a prefix_code_name pattern: for "prd_05_product" the database key
            ' is "prd" (text before the first underscore, lower-cased) and Substring(4, 2) below
            ' yields the module code "05".
            databaseStr = talderexGV.talderexDatabaseName(masterObject.ToLower.Split("_")(0), False, "")
            masterId = String.Empty
            validId = String.Empty

            ' detailTblType is the type used to expand shorthand ids; masterId starts as the raw
            ' text and is replaced only when the shorthand below applies.
            Dim detailTblType As String = tblType
            masterId = capText
            ' In list mode an id without a "-" is treated as shorthand for MID or PID lookups. For
            ' ledger types a bare "01" to "04" is exempt, and otherwise detailTblType drops the
            ' "Ledger" prefix, so "Ledger02" becomes "02".
            If showList Then
                Dim branchRecord As Boolean = False
                Select Case idType
                    Case "MID", "PID"
                        If tblType.Length > 7 Then
                            If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                                Select Case capText.ToLower
                                    Case "01", "02", "03", "04"
                                    Case Else
                                        If capText.Split("-").Count = 1 Then
                                            detailTblType = detailTblType.Substring(6)
                                            branchRecord = True
                                        End If
                                End Select
                            End If
                        Else
                            If capText.Split("-").Count = 1 Then
                                branchRecord = True
                            End If
                        End If
                End Select
                If branchRecord = True Then
                    ' Shorthand "prefix.number" expands to type, prefix and "-" followed by the
                    ' number formatted with the client's idString pattern. With detailTblType
                    ' "01", capText "05.7" and pattern "00000": validId "0105-", masterId
                    ' "0105-00007". An empty prefix (".7") takes the defaultTerminal value
                    ' instead. Text without a "." is left unchanged.
                    If capText.Split(".").Count > 1 Then
                        Dim clientIDno As String = talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", detailTblType, "", "", "", "idString")
                        If capText.Split(".")(0).Length > 0 Then
                            validId = detailTblType & capText.Split(".")(0) & "-"
                        Else
                            validId = detailTblType & talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "defaultTerminal", "", "", "") & "-"
                        End If
                        masterId = validId & Val(capText.Split(".")(1)).ToString(clientIDno)
                    End If
                End If
            End If
            ' detailsList is a comma list of field names for the module, read from the Description
            ' of mlistDBupdate; its first field is the id column and its second the display name.
            ' For product lists keyed by unit code, part number or barcode, the first field is
            ' replaced by that key column, and the product and unit field lists follow after ";"
            ' separators.
            detailsList = String.Empty
            Select Case listType
                Case "CodeListProduct"
                    Select Case idType
                        Case "MID", "PID"
                            detailsList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), "prd_05_product_unit", "", "", "")
                        Case "UID"
                            detailsList = "fldunitcode,fldproductname,"
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), "prd_05_product_unit", "", "", "")
                        Case "PNO"
                            detailsList = "fldpartnoid,fldproductname,"
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), "prd_05_product_unit", "", "", "")
                        Case "BNO"
                            detailsList = "fldbarcode,fldproductname,"
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
                            detailsList += ";" & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), "prd_05_product_unit", "", "", "")
                    End Select
                Case Else
                    detailsList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
            End Select
            ' The id is escaped for MySQL once here and the id-matching conditions below use
            ' masterCaptionTxt; a Nothing id becomes an empty string.
            Dim masterCaptionTxt As String = MySqlHelper.EscapeString(If(masterId, String.Empty))

            ' validId is now reused as the WHERE text for the scalar and reader paths: the first
            ' field of detailsList equals the id, after whereStr when given. Example: whereStr
            ' "fldaccounttype = 'B'" and fields "fldaccountid,fldaccountname" give "fldaccounttype
            ' = 'B' AND fldaccountid = '0405-00003'".
            If whereStr.Length > 0 Then
                validId = whereStr & " AND " & detailsList.ToString.Split(",")(0) & " = '" & masterCaptionTxt & "'"
            Else
                validId = detailsList.ToString.Split(",")(0) & " = '" & masterCaptionTxt & "'"
            End If

            statusStr = ""
            ' ListingStatus comes from the module's custom settings; when it reads "Active" (any
            ' case) the list paths add mstatus = 'Active'.
            statusStr = talderexGV.talderexListObject(renriZaVariables.mlistCustom, "=", "Value", masterObject.Substring(4, 2), "ListingStatus", "", "", "")
            dtable = New DataTable
            Dim sqlStr As String = String.Empty
            Dim tableLongStr As String = String.Empty
            Dim sortStr As String = String.Empty

            ' Dispatch is on tblType exactly: "05" builds product queries, "01", "02" and "03"
            ' build master queries with their own columns, and anything else, including every
            ' "Ledger..." type, uses the generic reader on masterObject.
            Select Case tblType
                Case "05"
                    Select Case listType
                        Case "CodeList"
                            tableLongStr = masterObject
                        Case "CodeListProduct"
                            Select Case idType
                                Case "MID", "PID"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject
                                    Dim unitDefault As String = String.Empty
                                    ' Without multiRow only the default unit row (fldunitdefault =
                                    ' 'Y') is kept, giving one row per product; with multiRow
                                    ' every unit row of the product is returned, ordered by
                                    ' fldunitdsno.
                                    If Not multiRow Then
                                        unitDefault = " AND uTbl.fldunitdefault = 'Y'"
                                    End If

                                    ' The product queries return the same aliased columns
                                    ' (fldproductid, fldrefid, product name, closing balance,
                                    ' unit, cost, prices, packing and VAT fields), where fldrefid
                                    ' carries the key that was searched: product id, part number,
                                    ' barcode or unit code.
                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, pTbl.fldproductname, pTbl.fldproductid as fldrefid, balTbl.fldclbal, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product_unit uTbl RIGHT OUTER JOIN " & proddb & ".prd_05_product_feature fTbl ON uTbl.fldunitproductid = fTbl.fldftrproductid RIGHT OUTER JOIN " & _
                                        proddb & ".prd_05_product_balance balTbl ON uTbl.fldunitproductid = balTbl.fldid RIGHT OUTER JOIN " & _
                                        proddb & ".prd_05_product pTbl ON uTbl.fldunitproductid = pTbl.fldproductid WHERE uTbl.fldunitproductid = '" & masterCaptionTxt & "'" & unitDefault

                                    sortStr = " ORDER BY uTbl.fldunitdsno"
                                Case "PNO"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    ' tableLongStr and the join condition appended to validId
                                    ' serve the scalar path: talderexScalarDataValue reads
                                    ' fldproductname from the comma-listed tables, as in FROM
                                    ' <db>.prd_05_product, <db>.prd_05_product_partno WHERE
                                    ' fldpartnoid = '...' AND fldpartnoproductid = fldproductid.
                                    tableLongStr = masterObject & ",prd_05_product_partno"
                                    validId = validId & " AND fldpartnoproductid = fldproductid"
                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, pTbl.fldproductname, balTbl.fldclbal, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat, rTbl.fldpartnoid as fldrefid " & _
                                        "FROM " & proddb & ".prd_05_product_unit uTbl, " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_05_product_balance balTbl, " & proddb & ".prd_05_product_partno rTbl WHERE " & _
                                        "uTbl.fldunitproductid = pTbl.fldproductid AND uTbl.fldunitproductid = fTbl.fldftrproductid AND uTbl.fldunitproductid = balTbl.fldid AND uTbl.fldunitproductid = rTbl.fldpartnoproductid AND rTbl.fldpartnoid = '" & masterCaptionTxt & "'"
                                Case "BNO"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    ' Same pattern as the part-number case, with the barcode table
                                    ' and its product-id join.
                                    tableLongStr = masterObject & ",prd_05_product_barcode"
                                    validId = validId & " AND fldbcodeproductid = fldproductid"
                                    ' The barcode row also fixes the unit: bTbl.fldbcodeunit must
                                    ' match the unit row, so a barcode returns only the unit it
                                    ' was assigned to.
                                    sqlStr = "SELECT bTbl.fldbcodeproductid as fldproductid, bTbl.fldbarcode as fldrefid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, pTbl.fldproductname, balTbl.fldclbal, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product_barcode bTbl, " & proddb & ".prd_05_product_unit uTbl, " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_05_product_balance balTbl WHERE " & _
                                        "bTbl.fldbcodeproductid = pTbl.fldproductid AND bTbl.fldbcodeproductid = fTbl.fldftrproductid AND bTbl.fldbcodeproductid = balTbl.fldid AND bTbl.fldbcodeproductid = uTbl.fldunitproductid AND bTbl.fldbcodeunit = uTbl.fldunitproductunit AND bTbl.fldbarcode = '" & masterCaptionTxt & "'"
                                Case "UID"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject & ",prd_05_product_unit"
                                    validId = validId & " AND fldunitproductid = fldproductid"
                                    ' Looked up by unit code: the matching unit row gives the
                                    ' product, and its unit code comes back as fldrefid.
                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, pTbl.fldproductname, balTbl.fldclbal, uTbl.fldunitcode as fldrefid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_05_product_balance balTbl, " & proddb & ".prd_05_product_unit uTbl WHERE " & _
                                        "uTbl.fldunitproductid = pTbl.fldproductid AND uTbl.fldunitproductid = fTbl.fldftrproductid AND uTbl.fldunitproductid = balTbl.fldid AND uTbl.fldunitcode = '" & masterCaptionTxt & "'"
                                    sortStr = " ORDER BY uTbl.fldunitdsno"
                            End Select
                        ' The store variant reads balances from prd_08_stores_balance. whereStr is
                        ' spliced into the SQL (into the balance join for MID and PID, into the
                        ' WHERE for the others), so for PNO, BNO and UID it must be a non-empty
                        ' condition.
                        Case "CodeListProductStore"
                            Select Case idType
                                Case "MID", "PID"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject & ", prd_08_stores_balance"
                                    Dim unitDefault As String = String.Empty
                                    If Not multiRow Then
                                        unitDefault = " AND uTbl.fldunitdefault = 'Y'"
                                    End If
                                    Dim featureString As String = String.Empty
                                    If whereStr.Length > 0 Then
                                        featureString = featureString & " AND " & whereStr
                                    End If

                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, pTbl.fldproductname, pTbl.fldproductid as fldrefid, balTbl.fldclbal, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product_unit uTbl RIGHT OUTER JOIN " & proddb & ".prd_05_product_feature fTbl ON uTbl.fldunitproductid = fTbl.fldftrproductid RIGHT OUTER JOIN " & _
                                        proddb & ".prd_08_stores_balance balTbl ON uTbl.fldunitproductid = balTbl.fldprodid " & featureString & " RIGHT OUTER JOIN " & _
                                        proddb & ".prd_05_product pTbl ON uTbl.fldunitproductid = pTbl.fldproductid WHERE uTbl.fldunitproductid = '" & masterCaptionTxt & "'" & unitDefault

                                    sortStr = " ORDER BY uTbl.fldunitdsno"
                                Case "PNO"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject & ", prd_05_product_partno, prd_08_stores_balance"
                                    validId = validId & " AND fldpartnoproductid = fldproductid"
                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, pTbl.fldproductname, balTbl.fldclbal, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat, rTbl.fldpartnoid as fldrefid " & _
                                        "FROM " & proddb & ".prd_05_product_unit uTbl, " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_08_stores_balance balTbl, " & proddb & ".prd_05_product_partno rTbl WHERE " & _
                                        "uTbl.fldunitproductid = pTbl.fldproductid AND uTbl.fldunitproductid = fTbl.fldftrproductid AND uTbl.fldunitproductid = balTbl.fldprodid AND " & _
                                        whereStr & " AND uTbl.fldunitproductid = rTbl.fldpartnoproductid AND rTbl.fldpartnoid = '" & masterCaptionTxt & "'"
                                Case "BNO"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject & ", prd_05_product_barcode, prd_08_stores_balance"
                                    validId = validId & " AND fldbcodeproductid = fldproductid"
                                    sqlStr = "SELECT bTbl.fldbcodeproductid as fldproductid, bTbl.fldbarcode as fldrefid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, pTbl.fldproductname, balTbl.fldclbal, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product_barcode bTbl, " & proddb & ".prd_05_product_unit uTbl, " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_08_stores_balance balTbl WHERE " & _
                                        "bTbl.fldbcodeproductid = pTbl.fldproductid AND bTbl.fldbcodeproductid = fTbl.fldftrproductid AND bTbl.fldbcodeproductid = balTbl.fldprodid AND " & _
                                        whereStr & " AND bTbl.fldbcodeproductid = uTbl.fldunitproductid AND bTbl.fldbcodeunit = uTbl.fldunitproductunit AND bTbl.fldbarcode = '" & masterCaptionTxt & "'"
                                Case "UID"
                                    Dim proddb As String = talderexGV.talderexDatabaseName("prd", False, "")
                                    tableLongStr = masterObject & ", prd_05_product_unit, prd_08_stores_balance"
                                    validId = validId & " AND fldunitproductid = fldproductid"
                                    sqlStr = "SELECT uTbl.fldunitproductid as fldproductid, pTbl.fldproductname, balTbl.fldclbal, uTbl.fldunitcode as fldrefid, uTbl.fldunitproductunit, uTbl.fldunitcost, uTbl.fldunitprice, uTbl.fldunitwprice, fTbl.fldftrpacking, fTbl.fldftrinputvat, fTbl.fldftroutputvat " & _
                                        "FROM " & proddb & ".prd_05_product pTbl, " & proddb & ".prd_05_product_feature fTbl, " & proddb & ".prd_08_stores_balance balTbl, " & proddb & ".prd_05_product_unit uTbl WHERE " & _
                                        "uTbl.fldunitproductid = pTbl.fldproductid AND uTbl.fldunitproductid = fTbl.fldftrproductid AND uTbl.fldunitproductid = balTbl.fldprodid AND " & _
                                        whereStr & " AND uTbl.fldunitcode = '" & masterCaptionTxt & "'"
                                    sortStr = " ORDER BY uTbl.fldunitdsno"
                            End Select
                    End Select

                    ' Record path for products: in list mode an Active listing status adds the
                    ' mstatus filter, whereStr and the sort are appended, and GetListTableJoin
                    ' runs the query; the table is returned only when it has rows. Exit Select
                    ' skips the scalar lookup.
                    If returnRecord Then
                        If showList Then
                            If statusStr.ToLower = "Active".ToLower Then
                                If whereStr.Length > 0 Then
                                    whereStr = whereStr & " AND " & "mstatus = 'Active'"
                                Else
                                    whereStr = "mstatus = 'Active'"
                                End If
                            End If

                        End If
                        If whereStr.Length > 0 Then sqlStr = sqlStr & " AND " & whereStr
                        If sortStr.Length > 0 Then sqlStr = sqlStr & sortStr

                        dtable = GetListTableJoin(sqlStr, 1)
                        If dtable.Rows.Count > 0 Then
                            returnVal = dtable
                        End If
                        Exit Select
                    Else
                        ' Scalar path: the product name of the matching row, or Nothing.
                        returnVal = talderexScalarDataValue("fldproductname", tableLongStr, validId, False)
                    End If
                ' Type "01" joins the master row with its feature and balance rows from the mst
                ' database, adding salesman, credit limit, credit days, VAT number and closing
                ' balance to the fields in detailsList.
                Case "01"
                    Dim joinStr As String = String.Empty
                    Dim fieldStr As String = String.Empty
                    Dim whereFeatureStr As String = String.Empty
                    Dim mstTblFeature As String = talderexGV.talderexDatabaseName("mst", False, "")

                    joinStr = "RIGHT OUTER JOIN " & mstTblFeature & ".mst_01_customer_feature fTbl ON mTbl.flddebtorid = fTbl.fldftrdebtorid "
                    fieldStr = "fTbl.fldftrsalesmanid, fTbl.fldftrcreditlimit, fTbl.fldftrcreditdays, fTbl.fldvatregno "
                    joinStr = joinStr & "RIGHT OUTER JOIN " & mstTblFeature & ".mst_01_customer_balance balTbl ON mTbl.flddebtorid = balTbl.fldid "
                    fieldStr = fieldStr & ", balTbl.fldclbal "


                    ' The id condition mTbl.<id column> = '<id>' is added only when idType is "01"
                    ' or "MID" (case-insensitive); the column is the first "fldid" value in
                    ' tblObjList.
                    If idType.ToLower = "01".ToLower Or idType.ToLower = "MID".ToLower Then
                        whereFeatureStr = "mTbl." & talderexGV.talderexListObject(tblObjList, "=", "Value", masterModuleTblType, "", "", "", "fldid").ToString.Split(",")(0) & " = '" & masterCaptionTxt & "'"
                    End If
                    If showList Then
                        If statusStr.ToLower = "Active".ToLower Then
                            If whereFeatureStr.Length > 0 Then
                                whereFeatureStr = whereFeatureStr & " AND " & "mstatus = 'Active'"
                            Else
                                whereFeatureStr = "mstatus = 'Active'"
                            End If
                        End If
                    End If
                    ' Resulting shape: SELECT <detailsList>, flddebtorledgertype, flddebtorgroup[,
                    ' flddebtorsaletype], <feature fields> FROM <db>.<masterObject> mTbl RIGHT
                    ' OUTER JOIN ... WHERE <id condition>[ AND <branch filter>]. The sale type
                    ' column appears only for the same idType values that add the id condition.
                    sqlStr = "SELECT "
                    sqlStr = sqlStr & detailsList & ", "
                    sqlStr = sqlStr & "flddebtorledgertype, flddebtorgroup, "
                    If idType.ToLower = "01".ToLower Or idType.ToLower = "MID".ToLower Then
                        sqlStr = sqlStr & "flddebtorsaletype, "
                    End If
                    sqlStr = sqlStr & fieldStr
                    sqlStr = sqlStr & "FROM " & databaseStr & "." & masterObject & " mTbl "

                    sqlStr = sqlStr & joinStr
                    sqlStr = sqlStr & "WHERE " & whereFeatureStr
                    ' The branch restriction is applied to both the list query and validId, so the
                    ' scalar path obeys it too.
                    strBranch = branchString("flddebtorid", "01")
                    If Not strBranch Is Nothing Then
                        sqlStr = sqlStr & " AND " & strBranch
                        validId = validId & " AND " & strBranch
                    End If
                    If returnRecord Then
                        ' GetListTable prepends a listSno numbering column starting at 1.
                        dtable = GetListTable(sqlStr, 1, False)
                        If dtable.Rows.Count > 0 Then
                            returnVal = dtable
                        End If
                    Else
                        ' Scalar path reads the column named by the first "fldname" entry of
                        ' tblObjList from masterObject alone, filtered by validId.
                        returnVal = talderexScalarDataValue(talderexGV.talderexListObject(tblObjList, "=", "Value", masterModuleTblType, "", "", "", "fldname").ToString.Split(",")(0), masterObject, validId, False)

                    End If

                ' Type "02" selects detailsList plus fldcreditorgroup from the master table only,
                ' with id, status and branch handling built as for "01".
                Case "02"
                    Dim joinStr As String = String.Empty
                    Dim fieldStr As String = String.Empty
                    Dim whereFeatureStr As String = String.Empty
                    Dim mstTblFeature As String = talderexGV.talderexDatabaseName("mst", False, "")
                    If idType.ToLower = "02".ToLower Or idType.ToLower = "MID".ToLower Then
                        whereFeatureStr = "mTbl." & talderexGV.talderexListObject(tblObjList, "=", "Value", masterModuleTblType, "", "", "", "fldid").ToString.Split(",")(0) & " = '" & masterCaptionTxt & "'"
                    End If
                    If showList Then
                        If statusStr.ToLower = "Active".ToLower Then
                            If whereFeatureStr.Length > 0 Then
                                whereFeatureStr = whereFeatureStr & " AND " & "mstatus = 'Active'"
                            Else
                                whereFeatureStr = "mstatus = 'Active'"
                            End If
                        End If
                    End If
                    sqlStr = "SELECT "
                    sqlStr = sqlStr & detailsList & " "
                    fieldStr = fieldStr & ", fldcreditorgroup "
                    sqlStr = sqlStr & fieldStr
                    sqlStr = sqlStr & "FROM " & databaseStr & "." & masterObject & " mTbl "
                    sqlStr = sqlStr & "WHERE " & whereFeatureStr
                    strBranch = branchString("fldcreditorid", "02")
                    If Not strBranch Is Nothing Then
                        sqlStr = sqlStr & " AND " & strBranch
                        validId = validId & " AND " & strBranch
                    End If
                    If returnRecord Then
                        dtable = GetListTable(sqlStr, 1, False)
                        If dtable.Rows.Count > 0 Then
                            returnVal = dtable
                        End If
                    Else
                        returnVal = talderexScalarDataValue(talderexGV.talderexListObject(tblObjList, "=", "Value", masterModuleTblType, "", "", "", "fldname").ToString.Split(",")(0), masterObject, validId, False)
                    End If
                ' Type "03" joins the feature table registered for "03" on the employee id. The
                ' join condition goes into validId and both tables into tableLongStr, so the
                ' scalar path can read fldemployeename across them.
                Case "03"
                    Dim joinStr As String = String.Empty
                    Dim whereFeatureStr As String = String.Empty
                    Dim mstTblFeature As String = talderexGV.talderexDatabaseName("mst", False, "")
                    joinStr = "RIGHT OUTER JOIN " & mstTblFeature & "." & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "03", "", "TableFeature", "", "") & " fTbl " & _
                        "ON mTbl.fldemployeeid = fTbl.fldftremployeeid "
                    validId = validId & " AND fldftremployeeid = fldemployeeid"
                    tableLongStr = masterObject & ", " & talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "03", "", "TableFeature", "", "")
                    If idType.ToLower = "03".ToLower Or idType.ToLower = "MID".ToLower Then
                        whereFeatureStr = "mTbl." & talderexGV.talderexListObject(tblObjList, "=", "Value", masterModuleTblType, "", "", "", "fldid").ToString.Split(",")(0) & " = '" & masterCaptionTxt & "'"
                    End If
                    ' Here the Active filter is applied only when a record is requested in list
                    ' mode.
                    If returnRecord AndAlso showList Then
                        If statusStr.ToLower = "Active".ToLower Then
                            If whereFeatureStr.Length > 0 Then
                                whereFeatureStr = whereFeatureStr & " AND " & "mstatus = 'Active'"
                            Else
                                whereFeatureStr = "mstatus = 'Active'"
                            End If
                        End If
                    End If
                    sqlStr = "SELECT "
                    sqlStr = sqlStr & detailsList
                    sqlStr = sqlStr & " FROM " & databaseStr & "." & masterObject & " mTbl "
                    sqlStr = sqlStr & joinStr
                    sqlStr = sqlStr & "WHERE " & whereFeatureStr
                    strBranch = branchString("fldemployeeid", "03")
                    If Not strBranch Is Nothing Then
                        sqlStr = sqlStr & " AND " & strBranch
                        validId = validId & " AND " & strBranch
                    End If
                    If returnRecord Then
                        ' whereStr is used only on the record path; the scalar path relies on
                        ' validId, which already starts with it.
                        If whereStr.Length > 0 Then sqlStr = sqlStr & " AND " & whereStr

                        dtable = GetListTableJoin(sqlStr, 1)
                        If dtable.Rows.Count > 0 Then
                            returnVal = dtable
                        End If

                    Else
                        returnVal = talderexScalarDataValue("fldemployeename", tableLongStr, validId, False)

                    End If
                Case Else
                    ' The module code is the second underscore-separated part of masterObject
                    ' ("xxx_04_yyy" gives "04"); codes 01, 02, 03, 04 and 08 add the branch
                    ' restriction on their id column to validId, other codes query unrestricted.
                    Dim tableName As String = masterObject.Split("_")(1).ToString
                    Select Case tableName
                        Case "01"
                            strBranch = branchString("flddebtorid", "01")
                            If Not strBranch Is Nothing Then
                                validId = validId & " AND " & strBranch
                            End If
                        Case "02"
                            strBranch = branchString("fldcreditorid", "02")
                            If Not strBranch Is Nothing Then
                                validId = validId & " AND " & strBranch
                            End If
                        Case "03"
                            strBranch = branchString("fldemployeeid", "03")
                            If Not strBranch Is Nothing Then
                                validId = validId & " AND " & strBranch
                            End If
                        Case "04"
                            strBranch = branchString("fldaccountid", "04")
                            If Not strBranch Is Nothing Then
                                validId = validId & " AND " & strBranch
                            End If
                        Case "08"
                            strBranch = branchString("fldstoreid", "08")
                            If Not strBranch Is Nothing Then
                                validId = validId & " AND " & strBranch
                            End If
                    End Select
                    ' Reads every column of masterObject matching validId. With multiRow the table
                    ' is returned even when empty, so an empty result still counts as found;
                    ' otherwise it is returned only when it has at least one row (Rows(0).Table is
                    ' that same table).
                    If returnRecord Then
                        If showList Then
                            If statusStr.ToLower = "Active".ToLower Then
                            End If
                        End If
                        dtable = talderexReaderDataTable("*", masterObject, validId, "", "", "", 0, False, False)
                        If multiRow Then
                            returnVal = dtable
                        Else
                            If dtable.Rows.Count > 0 Then
                                returnVal = dtable.Rows(0).Table
                            End If
                        End If
                        Exit Select
                    Else
                        ' Scalar path returns the second detailsList field, the display name.
                        returnVal = talderexScalarDataValue(detailsList.ToString.Split(",")(1), masterObject, validId, False)
                    End If
            End Select

            'locate
            Dim locateValueType As String = "None"
            ' For "CodeListLedger" the module's CodeListSearchKey setting may turn the list into
            ' "CodeListLocate": detailsList becomes the search column (the fldtel, fldmobile or
            ' fldremark entry of tblObjList), then the module's standard fields, then fldclbal.
            ' This runs after the query, so it only shapes what the list window receives.
            Select Case listType
                Case "CodeListLedger"
                    locateValueType = talderexGV.talderexListObject(renriZaVariables.mlistCustom, "=", "Value", masterObject.Substring(4, 2), "CodeListSearchKey", "", "", "")
                    If Not locateValueType.ToLower = "None".ToLower Then
                        listType = "CodeListLocate"
                        If tblObjList.Count = 0 Then
                            tblObjList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", masterObject.Substring(4, 2), masterObject, "", "", "")
                        End If
                        Select Case locateValueType.ToLower
                            Case "Telephone".ToLower
                                detailsList = talderexGV.talderexListObject(tblObjList, "=", "Value", masterObject.Substring(4, 2), "", "", "", "fldtel").ToString.Split(",")(0)
                            Case "Mobile".ToLower
                                detailsList = talderexGV.talderexListObject(tblObjList, "=", "Value", masterObject.Substring(4, 2), "", "", "", "fldmobile").ToString.Split(",")(0)
                            Case "Alias".ToLower
                                detailsList = talderexGV.talderexListObject(tblObjList, "=", "Value", masterObject.Substring(4, 2), "", "", "", "fldremark").ToString.Split(",")(0)
                        End Select
                        detailsList = detailsList & "," & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", masterObject.Substring(4, 2), masterObject, "", "", "")
                        detailsList = detailsList & ",fldclbal"
                    End If
            End Select
            ' Expanded shorthand is written back only for ids typed without a "-" and only when
            ' something was found, so "05.7" becomes "0105-00007" in the control.
            If capText.Split("-").Count = 1 Then
                If Not returnVal Is Nothing Then
                    If TypeOf idcontrol Is Control Then
                        CType(idcontrol, Control).Text = masterId
                    ElseIf TypeOf idcontrol Is DataGridViewCell Then
                        CType(idcontrol, DataGridViewCell).Value = masterId
                    ElseIf TypeOf idcontrol Is String Then
                        idcontrol = masterId
                    End If
                End If
            End If
            ' Nothing found: in list mode the shared code-list window is opened on the same table,
            ' seeded with the typed text.
            If returnVal Is Nothing Then
                If showList Then
                    If statusStr.ToLower = "Active".ToLower Then
                        If whereStr.Length > 0 Then
                            whereStr = whereStr & " AND " & "mstatus = 'Active'"
                        Else
                            whereStr = "mstatus = 'Active'"
                        End If
                    End If

                    ' procWaitFlag is checked again and raised before the window is configured, so
                    ' lookups triggered while it is being set up return early at the top; nothing
                    ' in this class sets it back.
                    If renriZaVariables.galreniaDictionary.Item("procWaitFlag") = "True" Then Exit Try
                    renriZaVariables.galreniaDictionary("procWaitFlag") = "True"
                    ' lstMasterCodeList1 is a single window on mdiParentForm reused for every
                    ' lookup; each call overwrites its id control, table, filter, field list, id
                    ' type, list type and locate key before the initialize calls.
                    Dim mCodeList As lstMasterCodeList = renriZaVariables.mdiParentForm.lstMasterCodeList1
                    talderexGV.talderexControlCoordinates(renriZaVariables.mdiParentForm.lstMasterCodeList1, listType)
                    mCodeList.talderexIdControlName = idcontrol
                    mCodeList.talderexDataTableName = databaseStr & "." & masterObject

                    mCodeList.talderexWhereString = whereStr
                    mCodeList.searchText.Text = capText
                    mCodeList.ToolStripButtonToggle.Enabled = enableToggleFlag
                    mCodeList.talderexReturnRecord = returnRecord
                    mCodeList.talderexDFieldList = detailsList
                    mCodeList.ipnidType = idType
                    mCodeList.listTypeOf = listType
                    mCodeList.tscbLocate.SelectedItem = locateValueType
                    mCodeList.ipnfeatureList = featureListOf
                    Dim mBoolPrcValue As Boolean = False
                    ' initializeMCLData runs once; it runs a second time only when it returned
                    ' True and initializeMCL also returns True.
                    mBoolPrcValue = mCodeList.initializeMCLData
                    ' True: the list has no columns yet (the window builds none under AV/CP/SC).
                    If mBoolPrcValue AndAlso mCodeList.initializeMCL Then mBoolPrcValue = mCodeList.initializeMCLData
                    ' Selecting index 0 needs the combo box to hold at least one item; with none
                    ' it throws and the lookup ends in the Catch.
                    mCodeList.ToolStripComboBox1.SelectedIndex = 0
                    mCodeList.Parent = renriZaVariables.mdiParentForm
                    mCodeList.BringToFront()
                    mCodeList.Show()
                    mCodeList = Nothing
                End If

            End If
            ' The result, or Nothing, goes into Tag so callers can read the found record or name
            ' from the control after the call; a string id has nowhere to keep it.
            If TypeOf idcontrol Is Control Then
                CType(idcontrol, Control).Tag = returnVal
            ElseIf TypeOf idcontrol Is DataGridViewCell Then
                CType(idcontrol, DataGridViewCell).Tag = returnVal
            ElseIf TypeOf idcontrol Is DataGridViewTextBoxCell Then
                CType(idcontrol, DataGridViewTextBoxCell).Tag = returnVal
            ElseIf TypeOf idcontrol Is String Then
            End If
            Return returnVal
        Catch ex As Exception
            ' On an exception the handler is called and whatever returnVal held is returned, so a
            ' failure after the query (for instance while writing the id back) still returns the
            ' found value, though Tag is not updated.
            Call talderexErrorHandler(ex)
            Return returnVal
        End Try
        Return returnVal
        End Get
    End Property

    ''' <summary>
    ''' Builds a SQL condition restricting an id column to the permitted branches, or returns
    ''' Nothing when no restriction applies; callers test Is Nothing before appending it.
    ''' </summary>
    Public Function branchString(ByVal mFieldOf As String, ByVal trntypeOf As String) As String
        Dim rtnStr As String = vbNullString
        Dim branchRecord As Boolean = False
        Try
            ' A restriction applies only when galreniaDictionary("branch" & first two characters
            ' of trntypeOf) is "0". Example: trntypeOf "01" with branch01 = "0" and branchStr
            ' "'05','06'" gives SUBSTRING(flddebtorid, 3, 2) IN ('05','06'), matching ids whose
            ' third and fourth characters are 05 or 06, such as "0105-00007".
            If galreniaDictionary.Item("branch" & trntypeOf.Substring(0, 2)) = "0" Then branchRecord = True

            If branchRecord = Not True Then
                Return rtnStr
            End If
            ' branchStr is inserted verbatim between the parentheses, so it must already be a
            ' valid SQL value list. A trntypeOf shorter than two characters throws above and the
            ' Catch returns Nothing.
            rtnStr = "SUBSTRING(" & mFieldOf & ", 3, 2) IN (" & renriZaVariables.galreniaDictionary("branchStr") & ")"
            Return rtnStr
        Catch ex As Exception
            Call talderexErrorHandler(ex)
            Return rtnStr
        End Try
    End Function
    ''' <summary>
    ''' Computes the next (lastORnew "New") or current ("Last") sequence number for trnType, scoped
    ''' to the counter in galreniaDictionary("counterNo"), and formats it with the type's id format.
    ''' Any other lastORnew value returns an empty string, as does any error.
    ''' </summary>
    Public ReadOnly Property talderexAutoNumber(ByVal trnType As String, ByVal fldName As String, ByVal fldCounter As String, _
                                  Optional ByVal lastORnew As String = "New") As String
        Get
            Dim counterNo2 As Long = 0
            Dim formatStr As String = talderexGV.talderexIdFormat(trnType)
            ' formatLen is the 1-based position just after the first "-" in the format, where the
            ' numeric part starts for MySQL's SUBSTRING. Format "0000-00000": InStr gives 5,
            ' formatLen 6. With no "-" InStr is 0 and formatLen 1, the whole field.
            Dim formatLen As Integer = InStr(1, formatStr, "-", CompareMethod.Text) + 1
            Dim mtype As String = talderexGV.talderexListObject(dlistRalviria, "=", "Value", trnType, "", "TableMaster", "", "")

            Dim databaseStr As String = talderexGV.talderexDatabaseName(mtype.Split("_")(0), False, "")

            talderexAutoNumber = String.Empty
            Dim cSQL As MySqlConnection = Nothing
            Try
                Dim sqlstr As String = String.Empty
                ' Selects the highest numeric suffix among ids whose third and fourth characters
                ' equal counterNo; for mtno, rows with mpost 'Closed' are excluded. MAX compares
                ' strings, so it matches the numeric maximum only while every suffix has the same
                ' zero-padded width.
                sqlstr = "SELECT MAX(SUBSTRING(" & fldName & ",'" & formatLen & "')) FROM "
                sqlstr = sqlstr & databaseStr & "." & mtype
                sqlstr = sqlstr & " WHERE SUBSTRING(" & fldName & ", 3, 2) = '" & galreniaDictionary.Item("counterNo") & "'"
                If fldName = "mtno" Then sqlstr = sqlstr & " AND mpost <> 'Closed'"
                cSQL = talderexGV.talderexDbsConnection(False)
                cSQL.Open()
                Dim sqlCmd As New MySqlCommand(sqlstr, cSQL)
                Dim mValue As Object = sqlCmd.ExecuteScalar()
                ' No matching rows gives DBNull, leaving counterNo2 at 0; otherwise the text is
                ' converted to Long.
                If Not IsDBNull(mValue) Then
                    counterNo2 = mValue
                End If
                sqlCmd.Dispose()
                cSQL.Close()
                Select Case lastORnew.ToLower
                    Case "New".ToLower()
                        ' With no existing ids the start comes from the auto-number table
                        ' registered under "0019", taking fldvalue for this type and counter cut
                        ' at the same position. Example: highest suffix "00012" gives 12, then 13,
                        ' which format "0000-00000" renders as "0000-00013".
                        If counterNo2 = 0 Then
                            counterNo2 = talderexScalarDataValue("SUBSTRING(fldvalue, " & formatLen & ")", _
                                                                talderexGV.talderexListObject(dlistRalviria, "=", "Value", "0019", "", "TableAutoNumber", "", ""), _
                                                                "fldid = '" & trnType & "' AND fldtype = '" & galreniaDictionary.Item("counterNo") & "'", False)
                        End If
                        counterNo2 = counterNo2 + 1
                        talderexAutoNumber = counterNo2.ToString(formatStr)
                    Case "Last".ToLower()
                        talderexAutoNumber = counterNo2.ToString(formatStr)
                End Select
                Return talderexAutoNumber
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return talderexAutoNumber
            Finally
                If Not cSQL Is Nothing Then cSQL.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the statements of a SQL file through MySqlScript and then deletes the file; when the
    ''' file does not exist nothing runs. The delimiter (default "$$") separates statements, so
    ''' bodies containing ";", such as routine definitions, stay whole. If execution throws, the
    ''' Delete is skipped and the file remains. The result is 0 on every path.
    ''' </summary>
    Public ReadOnly Property talderexExecuteSQLScript(ByVal sqlFileOf As String, Optional ByVal remoteCnn As Boolean = False, Optional ByVal delimiterOf As String = "$$") As Integer
        Get
            Dim rows As Integer = 0
            Try
                If System.IO.File.Exists(sqlFileOf) Then
                    Dim mConnection As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(remoteCnn)
                    mConnection.Open()
                    Using s As MySqlConnection = mConnection
                        Dim Sql As String
                        Dim msc As MySqlScript
                        Sql = File.ReadAllText(sqlFileOf)
                        msc = New MySqlScript(mConnection)
                        msc.Connection = mConnection
                        msc.Query = Sql
                        msc.Delimiter = delimiterOf
                        msc.Execute()
                    End Using
                    mConnection.Close()
                    mConnection.Dispose()
                    System.IO.File.Delete(sqlFileOf)
                End If
                Return rows
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return rows
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Runs one non-query statement and returns the affected row count, or 0 when it is not run or
    ''' fails. When galreniaDictionary("InternalFlag") is true, InternalValue "0006" and "0008" skip
    ''' the statement (the latter after an error box), and "0007" first runs a counting loop of ten
    ''' billion steps under the wait cursor before executing it.
    ''' </summary>
    Public ReadOnly Property talderexExecuteSQL(ByVal SQLstr As String, Optional ByVal CreateVal As Integer = 0, Optional ByVal remoteCnn As Boolean = False) As Integer
        Get
            Dim rows As Integer = 0
            Dim mConnection As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(remoteCnn)
            Try
                ' InternalFlag must hold text CBool accepts, such as "True" or "False"; anything
                ' else throws and the Catch returns 0.
                If CBool(galreniaDictionary.Item("InternalFlag")) Then
                    Select Case galreniaDictionary.Item("InternalValue")
                        Case "0006" 'before backup
                            Return rows
                        Case "0007" 'wait on backup
                            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            Dim tempInt As Double = 0
                            While tempInt < 10000000000
                                tempInt = tempInt + 1

                            End While
                            Cursor.Current = Cursors.Default

                        Case "0008" 'before backup failed recovery
                            MessageBox.Show("Wait on the Database Engine recovery handle failed", galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return rows
                    End Select
                End If
                Dim sqlCmd As New MySqlCommand()
                mConnection.Open()
                sqlCmd.CommandText = SQLstr
                sqlCmd.Connection = mConnection
                sqlCmd.CommandType = CommandType.Text
                rows = sqlCmd.ExecuteNonQuery()
                sqlCmd = Nothing
                mConnection.Close()
                Return rows
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return rows
            Finally
                If Not mConnection Is Nothing Then mConnection.Dispose()
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Calls stored procedure spStr with the parameters in spParamOf and returns the value of the
    ''' last array element's parameter after the call, so the output parameter must come last.
    ''' Directions IN, OUT and INOUT (any case) are mapped; other text keeps the default input
    ''' direction. An empty array makes the final index -1, which throws and returns Nothing.
    ''' </summary>
    Public ReadOnly Property talderexExecuteSP(ByVal spStr As String, ByVal spParamOf As renriZaVariables.spParam()) As String
        Get
            Dim returnVal As String = Nothing
            Dim cn As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(False)
            Try
                Dim sqlCmd As New MySqlCommand()
                cn.Open()
                sqlCmd.CommandText = spStr
                ' A CommandTimeout of 0 lets the procedure run without a time limit.
                sqlCmd.CommandTimeout = 0
                sqlCmd.Connection = cn
                sqlCmd.CommandType = CommandType.StoredProcedure
                For i As Integer = 0 To UBound(spParamOf)
                    sqlCmd.Parameters.AddWithValue(spParamOf(i).paramName, spParamOf(i).paramValue)
                    Select Case spParamOf(i).paramDirection.ToUpper
                        Case "IN"
                            sqlCmd.Parameters.Item(spParamOf(i).paramName).Direction = ParameterDirection.Input
                        Case "OUT"
                            sqlCmd.Parameters.Item(spParamOf(i).paramName).Direction = ParameterDirection.Output
                        Case "INOUT"
                            sqlCmd.Parameters.Item(spParamOf(i).paramName).Direction = ParameterDirection.InputOutput
                    End Select
                Next
                sqlCmd.ExecuteNonQuery()
                returnVal = sqlCmd.Parameters.Item(spParamOf(UBound(spParamOf)).paramName).Value
                sqlCmd = Nothing
                cn.Close()
                Return returnVal
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return returnVal
            Finally
                cn.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the first column of the first row of SELECT fieldStr FROM tables [WHERE whereStr],
    ''' or Nothing when no row matches or on error. Each comma-separated table without a "." is
    ''' qualified with the database for its prefix: "prd_05_product, prd_05_product_partno" becomes
    ''' "&lt;db&gt;.prd_05_product, &lt;db&gt;.prd_05_product_partno"; names already containing "."
    ''' are kept, and entries of one character or less are dropped.
    ''' </summary>
    Public ReadOnly Property talderexScalarDataValue(ByVal fieldStr As String, _
                                          ByVal tableStr As String, _
                                         Optional ByVal whereStr As String = "", _
                                         Optional ByVal RemoteCnn As Boolean = False) As Object
        Get
            Dim sqlstr As String = String.Empty
            talderexScalarDataValue = Nothing
            Dim mconnection As MySql.Data.MySqlClient.MySqlConnection = Nothing
            Try

                Dim strArr() As String = tableStr.Split(",")
                Dim tableList As String = String.Empty
                For Each mstring As String In strArr
                    If mstring.Length > 1 Then
                        If mstring.Split(".").Length > 1 Then
                            tableList = tableList & mstring.Trim() & ", "
                        Else
                            tableList = tableList & talderexGV.talderexDatabaseName(mstring.Trim.ToLower.Split("_")(0), False, "") & "." & mstring.Trim() & ", "
                        End If

                    End If
                Next
                tableList = tableList.TrimEnd(","c, " "c)
                Select Case fieldStr
                    ' The literal field name "LAST_INSERT_ID" ignores the tables and asks MySQL
                    ' for LAST_INSERT_ID() on the connection opened below.
                    Case "LAST_INSERT_ID"
                        sqlstr = "SELECT LAST_INSERT_ID()"
                    Case Else
                        sqlstr = ""
                        sqlstr = sqlstr & "SELECT " & fieldStr
                        sqlstr = sqlstr & " FROM " & tableList
                        If whereStr.Length > 0 Then sqlstr = sqlstr & " WHERE " & whereStr
                End Select

                mconnection = talderexGV.talderexDbsConnection(RemoteCnn)
                mconnection.Open()
                Dim cmd As New MySqlCommand(sqlstr, mconnection)
                talderexScalarDataValue = cmd.ExecuteScalar()
                cmd.Dispose()
                mconnection.Close()
            Catch ex As Exception
                Call talderexErrorHandler(ex)
            Finally
                If Not mconnection Is Nothing Then mconnection.Dispose()
            End Try
            Return talderexScalarDataValue
        End Get
    End Property

    ''' <summary>
    ''' Runs a complete query text and returns the first column of its first row, or Nothing;
    ''' duplicateCount relies on it.
    ''' </summary>
    Public ReadOnly Property talderexScalarQueryValue(ByVal queryStr As String, Optional ByVal RemoteCnn As Boolean = False) As Object
        Get
            Dim sqlstr As String = String.Empty
            talderexScalarQueryValue = Nothing
            Dim mconnection As MySql.Data.MySqlClient.MySqlConnection = Nothing
            Try

                mconnection = talderexGV.talderexDbsConnection(RemoteCnn)
                mconnection.Open()
                Dim cmd As New MySqlCommand(queryStr, mconnection)
                talderexScalarQueryValue = cmd.ExecuteScalar()
                cmd.Dispose()
                mconnection.Close()
            Catch ex As Exception
                Call talderexErrorHandler(ex)
            Finally
                If Not mconnection Is Nothing Then mconnection.Dispose()
            End Try
            Return talderexScalarQueryValue
        End Get
    End Property


    ''' <summary>
    ''' Assembles SELECT [DISTINCT] fieldStr FROM tables [WHERE][GROUP BY][HAVING][ORDER BY][LIMIT
    ''' 0, n] and copies the result into a new DataTable; empty clause arguments and a limit of 0 or
    ''' less are left out. Example: "*", "prd_05_product", "fldproductid = 'P1'" and limit 1 give
    ''' select * FROM &lt;db&gt;.prd_05_product WHERE fldproductid = 'P1' LIMIT 0, 1.
    ''' </summary>
    Public ReadOnly Property talderexReaderDataTable(ByVal fieldStr As String, _
                                         ByVal tableStr As String, _
                                        Optional ByVal whereStr As String = "", _
                                        Optional ByVal groupbyStr As String = "", _
                                        Optional ByVal havingStr As String = "", _
                                        Optional ByVal orderbyStr As String = "", _
                                        Optional ByVal limitStr As Integer = 0, _
                                        Optional ByVal distinctYN As Boolean = False, _
                                        Optional ByVal RemoteCnn As Boolean = False) As DataTable

        Get
            Dim sqlcmd As MySqlCommand = New MySqlCommand()
            Dim dtable As DataTable = New DataTable()
            talderexReaderDataTable = dtable
            Dim sqlstr As String = String.Empty
            Dim mConnection As MySql.Data.MySqlClient.MySqlConnection = talderexGV.talderexDbsConnection(RemoteCnn)
            Try
                Dim strArr() As String = tableStr.Split(",")
                Dim tableList As String = String.Empty
                For Each mstring As String In strArr
                    ' Dotted names are kept without trimming, and the length check applies only to
                    ' undotted names.
                    If mstring.Split(".").Length > 1 Then
                        tableList = tableList & mstring & ", "
                    Else
                        If mstring.Length > 1 Then
                            tableList = tableList & talderexGV.talderexDatabaseName(mstring.Trim.ToLower.Split("_")(0), False, "") & "." & mstring & ", "

                        End If
                    End If
                Next
                tableList = tableList.TrimEnd(","c, " "c)
                sqlstr = ""
                If distinctYN Then
                    sqlstr = sqlstr & "select distinct " & fieldStr
                Else
                    sqlstr = sqlstr & "select " & fieldStr
                End If
                sqlstr = sqlstr & " FROM " & tableList
                If whereStr.Length > 0 Then sqlstr = sqlstr & " WHERE " & whereStr
                If groupbyStr.Length > 0 Then sqlstr = sqlstr & " GROUP BY " & groupbyStr
                If havingStr.Length > 0 Then sqlstr = sqlstr & " HAVING " & havingStr
                If orderbyStr.Length > 0 Then sqlstr = sqlstr & " ORDER BY " & orderbyStr
                If limitStr > 0 Then sqlstr = sqlstr & " LIMIT 0, " & limitStr
                mConnection.Open()
                sqlcmd.CommandText = sqlstr
                sqlcmd.Connection = mConnection
                sqlcmd.CommandType = CommandType.Text
                Dim dr As MySqlDataReader = sqlcmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' Columns are built from the reader's schema with type, name, uniqueness,
                ' nullability and auto-increment, and values are copied by ordinal. A column
                ' marked unique rejects a repeated value with an exception, and two result columns
                ' with the same name cannot both be added; either way the Catch returns the table
                ' as filled so far.
                Dim st As DataTable = dr.GetSchemaTable()
                If Not st Is Nothing Then
                    For Each row As DataRow In st.Rows
                        Dim mcolumn As DataColumn = New DataColumn()
                        mcolumn.DataType = CType(row.Item("DataType"), System.Type)
                        With mcolumn
                            .ColumnName = Convert.ToString(row.Item("ColumnName"))
                            .Unique = CBool(row.Item("IsUnique"))
                            .AllowDBNull = CBool(row.Item("AllowDBNull"))
                            .AutoIncrement = CBool(row.Item("IsAutoIncrement"))
                        End With
                        dtable.Columns.Add(mcolumn)
                    Next
                End If

                While dr.Read
                    Dim datarow1 As DataRow = dtable.NewRow
                    For i As Integer = 0 To dtable.Columns.Count - 1
                        datarow1(dtable.Columns(i)) = dr(i)
                    Next
                    dtable.Rows.Add(datarow1)


                End While
                sqlcmd = Nothing
                dr.Close()
                mConnection.Close()
                mConnection.Dispose()
                Return dtable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return dtable
            Finally
                mConnection.Dispose()
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Runs an arbitrary query and copies it into a DataTable built from the reader's schema, the
    ''' same way as talderexReaderDataTable, with no listSno column. masterDetails uses it for the
    ''' product and "03" record queries.
    ''' </summary>
    Public ReadOnly Property GetListTableJoin(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1) As DataTable
        Get
            Dim dtable As DataTable = New DataTable
            Dim cSQL As MySqlConnection = Nothing
            Dim dr As MySqlDataReader = Nothing
            Try
                Dim sqlCmd As New MySqlCommand()
                cSQL = talderexGV.talderexDbsConnection(False)
                cSQL.Open()
                sqlCmd.CommandText = queryStr
                sqlCmd.Connection = cSQL
                sqlCmd.CommandType = CommandType.Text
                dr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
                Dim st As DataTable = dr.GetSchemaTable()
                If Not st Is Nothing Then
                    For Each row As DataRow In st.Rows
                        Dim mcolumn As DataColumn = New DataColumn()
                        mcolumn.DataType = CType(row.Item("DataType"), System.Type)
                        With mcolumn
                            .ColumnName = Convert.ToString(row.Item("ColumnName"))
                            .Unique = CBool(row.Item("IsUnique"))
                            .AllowDBNull = CBool(row.Item("AllowDBNull"))
                            .AutoIncrement = CBool(row.Item("IsAutoIncrement"))
                        End With
                        dtable.Columns.Add(mcolumn)
                    Next
                End If

                While dr.Read
                    Dim datarow1 As DataRow = dtable.NewRow
                    For i As Integer = 0 To dtable.Columns.Count - 1
                        datarow1(dtable.Columns(i)) = dr(i)
                    Next
                    dtable.Rows.Add(datarow1)
                End While
                sqlCmd = Nothing
                dr.Close()
                cSQL.Close()
                cSQL.Dispose()
                Return dtable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return dtable
            Finally
                If Not dr Is Nothing Then dr.Close()
                If Not cSQL Is Nothing Then cSQL.Dispose()
            End Try
        End Get

    End Property


    ''' <summary>
    ''' Runs a query and loads it into a table whose first column, listSno, numbers the rows from
    ''' incrSeed in steps of 1: seed 1 and three rows give 1, 2, 3. GetPageData and GetPageDataList
    ''' page on this column.
    ''' </summary>
    Public ReadOnly Property GetListTable(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1, Optional ByVal RemoteCnn As Boolean = False) As DataTable
        Get
            Dim dtable As DataTable = New DataTable
            Dim column As DataColumn = New DataColumn
            column.DataType = System.Type.GetType("System.Int32")
            With column
                .ColumnName = "listSno"
                .AutoIncrement = True
                .AutoIncrementSeed = incrSeed
                .AutoIncrementStep = 1
            End With
            dtable.Columns.Add(column)


            Dim cSQL As MySqlConnection = Nothing
            Dim dr As MySqlDataReader = Nothing
            Try
                Dim sqlCmd As New MySqlCommand()
                cSQL = talderexGV.talderexDbsConnection(RemoteCnn)
                cSQL.Open()
                sqlCmd.CommandText = queryStr
                sqlCmd.Connection = cSQL
                sqlCmd.CommandType = CommandType.Text
                dr = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
                ' Load fills the query's columns by name and leaves listSno to auto-increment for
                ' each row added.
                dtable.Load(dr)
                sqlCmd = Nothing
                dr.Close()
                cSQL.Close()
                cSQL.Dispose()
                Return dtable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return dtable
            Finally
                If Not dr Is Nothing Then dr.Close()
                If Not cSQL Is Nothing Then cSQL.Dispose()
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Loads a query result with DataTable.Load only; no numbering column is added here, so its
    ''' result cannot be paged by GetPageData.
    ''' </summary>
    Public ReadOnly Property GetListTableAutono(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1) As DataTable
        Get
            Dim dtable As DataTable = New DataTable
            Dim cSQL As MySqlConnection = Nothing

            Try
                Dim sqlCmd As New MySqlCommand()
                cSQL = talderexGV.talderexDbsConnection(False)
                cSQL.Open()
                sqlCmd.CommandText = queryStr
                sqlCmd.Connection = cSQL
                sqlCmd.CommandType = CommandType.Text
                Dim dr As MySqlDataReader = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
                dtable.Load(dr)
                sqlCmd = Nothing
                dr.Close()
                cSQL.Close()
                cSQL.Dispose()
                Return dtable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return dtable
            Finally
                If Not cSQL Is Nothing Then cSQL.Dispose()
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Returns the rows whose listSno lies between startValOf and endValOf inclusive, as a new
    ''' table: 11 and 20 give rows 11 to 20. An empty source returns an empty clone; when rows exist
    ''' but none match, CopyToDataTable throws and the Catch returns the empty clone after reporting
    ''' the error.
    ''' </summary>
    Public ReadOnly Property GetPageDataList(ByVal lTable As DataTable, ByVal startValOf As Integer, ByVal endValOf As Integer) As DataTable
        Get
            Dim retrieveTable As DataTable = lTable.Clone
            Try
                Dim filterStr As String = String.Empty

                filterStr = "listSno >= '" & startValOf & "' and listSno <= '" & endValOf & "'"

                If lTable.Rows.Count > 0 Then retrieveTable = lTable.Select(filterStr).CopyToDataTable()
                Return retrieveTable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return retrieveTable
            End Try
        End Get

    End Property


    ''' <summary>
    ''' Pages a listSno-numbered table by limitVal rows. "first" keeps listSno up to limitVal,
    ''' "next" the limitVal rows after topVal, "previous" the limitVal rows before lowerVal; with
    ''' limit 10 and lowerVal 21 that is 11 to 20. Any other page text leaves the filter empty,
    ''' which selects every row.
    ''' </summary>
    Public ReadOnly Property GetPageData(ByVal lTable As DataTable, ByVal page As String, Optional ByVal limitVal As Integer = 0, Optional ByVal lowerVal As Integer = 0, Optional ByVal topVal As Integer = 0) As DataTable
        Get
            Dim retrieveTable As DataTable = lTable.Clone
            Try
                Dim filterStr As String = String.Empty
                Dim lastPageNumber As Integer
                Dim countValue As Integer
                Dim lastPageCount As Integer
                Select Case page.ToLower
                    Case "first" 'first
                        filterStr = "listSno <= '" & limitVal & "'"
                    Case "next" 'next
                        filterStr = "listSno > '" & topVal & "' and listSno <= '" & (topVal + limitVal) & "'"
                    Case "previous" 'previous
                        filterStr = "listSno >= '" & (lowerVal - limitVal) & "' and listSno < '" & lowerVal & "'"
                    ' The page count rounds up, then the filter keeps rows after the preceding
                    ' full pages. 25 rows, limit 10: 25 \ 10 = 2, remainder 5 makes 3 pages,
                    ' lastPageNumber 2, filter listSno > 20, rows 21 to 25. A limitVal of 0
                    ' divides by zero and ends in the Catch.
                    Case "last" 'last
                        lastPageNumber = 0
                        countValue = lTable.Rows.Count
                        If countValue > 0 Then
                            lastPageNumber = countValue \ limitVal
                            If (countValue Mod limitVal) > 0 Then lastPageNumber = lastPageNumber + 1
                        End If
                        lastPageNumber = lastPageNumber - 1
                        lastPageCount = countValue - (limitVal * lastPageNumber)
                        filterStr = "listSno > '" & (limitVal * lastPageNumber) & "'"
                End Select

                ' When rows exist but none match, CopyToDataTable throws and the empty clone is
                ' returned.
                If lTable.Rows.Count > 0 Then retrieveTable = lTable.Select(filterStr).CopyToDataTable()


                Return retrieveTable
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return retrieveTable
            End Try
        End Get
    End Property
    ''' <summary>
    ''' With errClear it wipes the ErrorProvider message of each control placed directly on the
    ''' form; otherwise it returns True if any of them carries one. Only meform.Controls is walked,
    ''' so controls inside containers are not visited.
    ''' </summary>
    Public ReadOnly Property talderexErrorExists(ByVal meform As Form, ByVal erProvider As ErrorProvider, ByVal errClear As Boolean) As Boolean
        Get
            Dim rtnValue1 As Boolean = False
            Dim errMsg1 As String = ""
            Dim ctrlObj As Control
            For Each ctrlObj In meform.Controls
                If errClear Then
                    erProvider.SetError(ctrlObj, "")
                Else
                    If Len(erProvider.GetError(ctrlObj)) > 0 Then
                        rtnValue1 = True
                        errMsg1 = errMsg1 & erProvider.GetError(ctrlObj) & vbLf & vbCr
                    End If
                End If

            Next ctrlObj
            Return rtnValue1
        End Get
    End Property

    ''' <summary>
    ''' Checks one entry according to validateType and returns True when it passes and False when it
    ''' fails; with errDisplayFlag the message is also set on the caption control or cell. Unknown
    ''' types pass. Both object arguments are late-bound, so each type expects particular kinds of
    ''' object, noted per case.
    ''' </summary>
    Public ReadOnly Property talderexEntryValidate(ByVal validateCaptionControl As Object, _
                                     Optional ByVal validateObject As Object = "", _
                                     Optional ByVal validateType As String = "Empty", _
                                     Optional ByVal featureText As String = "", _
                                     Optional ByVal errDisplayFlag As Boolean = True) As Boolean
        Get
            Dim errMsg1 As String = String.Empty
            Dim talderexError As Boolean = True
            Try

                Dim tempValue As Integer
                Dim tblFeature() As String
                Dim ListObject() As String
                Dim ldField As String
                Dim filterStr As String
                Dim captionCell As DataGridViewCell
                Dim valueCell As DataGridViewCell

                Select Case validateType.ToLower
                    ' featureText is "field|table". duplicateCount returns a count only when more
                    ' than one row holds the text, so any value above 1 fails. A featureText
                    ' without "|" throws and the Catch returns True.
                    Case "duplicate"
                        tempValue = duplicateCount(validateObject.Text, featureText.Split("|")(0), featureText.Split("|")(1))
                        If tempValue > 1 Then
                            talderexError = False
                            errMsg1 = "Duplicate!"
                        End If
                    Case "feature"
                        ' The list entry for featureText is split on commas; a second part
                        ' "disable" (any case) fails the check with the third part as message, so
                        ' "x,Disable,Locked" fails with "Locked". Without a third part the index
                        ' throws after the failure is set, so False is still returned but no
                        ' message is shown.
                        tblFeature = talderexGV.talderexListObject(validateObject, "=", "Value", "", "", featureText, "", "").ToString.Split(",")
                        If tblFeature.Length > 1 Then
                            If tblFeature(1).ToLower = "disable" Then
                                talderexError = False
                                errMsg1 = tblFeature(2)
                            End If
                        End If
                    Case "empty"
                        ' Only a TextBox whose trimmed text is empty or a DataGridView with no
                        ' rows can fail; other objects pass.
                        If TypeOf validateObject Is TextBox Then
                            If validateObject.Text.ToString.Trim.Length = 0 Then
                                talderexError = False
                                errMsg1 = validateCaptionControl.Text & " Cannot be Empty!"
                            End If

                        End If
                        If TypeOf validateObject Is DataGridView Then
                            If validateObject.Rows.Count = 0 Then
                                talderexError = False
                                errMsg1 = "Detail Cannot be Empty!"
                            End If
                        End If
                    Case "validid"
                        ' featureText is "tblType|whereStr". The id is resolved through
                        ' masterDetails without a list window, which also sets the control's or
                        ' cell's Tag to the found value; Nothing means invalid.
                        ListObject = featureText.Split("|")
                        ldField = String.Empty
                        If ListObject.Length > 1 Then ldField = ListObject(1)
                        If TypeOf validateObject Is TextBox Then
                            If Me.masterDetails(validateObject, False, ListObject(0), ldField) Is Nothing Then
                                talderexError = False
                                errMsg1 = "Invalid " & validateCaptionControl.Text & "!"
                            End If
                        End If
                        If TypeOf validateObject Is DataGridViewTextBoxCell Then
                            If Me.masterDetails(validateObject, False, ListObject(0), ldField) Is Nothing Then
                                talderexError = False
                                errMsg1 = "Invalid " & validateCaptionControl.Value & "!"
                            End If
                        End If
                    Case "valididfilter"
                        filterStr = String.Empty
                        ' Here validateCaptionControl carries the account type value used as a
                        ' filter on fldaccounttype, and featureText is the table type.
                        filterStr = "fldaccounttype = '" & validateCaptionControl.ToString & "'"
                        If Me.masterDetails(validateObject, False, featureText, filterStr) Is Nothing Then
                            talderexError = False
                            errMsg1 = "Invalid ID!"
                        End If
                    Case "tally"
                        ' Val reads leading numerals only, so "1,000" compares as 1 and "12abc" as
                        ' 12.
                        If Not Val(validateCaptionControl.Text) = Val(validateObject.Text) Then
                            talderexError = False
                            errMsg1 = "Amounts do not tally!!"
                        End If
                    Case "captionvalue"
                        captionCell = validateCaptionControl
                        valueCell = validateObject
                        ' Both arguments must be DataGridViewCells; a Nothing or empty value
                        ' fails, with the caption cell's value in the message.
                        If String.IsNullOrEmpty(valueCell.Value) Then
                            talderexError = False
                            errMsg1 = "Invalid " & captionCell.Value & "!"
                        End If

                End Select
                ' Cells carry the message in ErrorText and other controls through SetError on
                ' mdiParentForm.ep1; a pass clears it, while a failure sets it and plays the
                ' exclamation sound.
                If errDisplayFlag Then
                    If talderexError Then
                        If TypeOf validateCaptionControl Is DataGridViewCell Then
                            validateCaptionControl.errortext = ""
                        Else
                            If Not validateCaptionControl Is Nothing Then mdiParentForm.ep1.SetError(validateCaptionControl, "")
                        End If
                    Else

                        If TypeOf validateCaptionControl Is DataGridViewCell Then
                            validateCaptionControl.errortext = errMsg1
                        Else
                            mdiParentForm.ep1.SetError(validateCaptionControl, errMsg1)
                        End If
                        System.Media.SystemSounds.Exclamation.Play()
                    End If

                End If
                Return talderexError
            Catch ex As Exception
                Call talderexErrorHandler(ex)
                Return talderexError
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Returns keyStr from the master table of trntypeOf for the row where fldStr equals the
    ''' escaped valStr, or Nothing when no row matches or on error.
    ''' </summary>
    Public Function transactionNo(ByVal valStr As String, ByVal fldStr As String, ByVal keyStr As String, ByVal trntypeOf As String) As String
        Dim rtnStr As String = vbNullString
        Try
            Dim mTable As String = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", trntypeOf, "", "TableMaster", "", "")
            rtnStr = talderexScalarDataValue(keyStr, _
                                             mTable, _
                                             fldStr & " = '" & MySqlHelper.EscapeString(If(valStr, String.Empty)) & "'", False)
            Return rtnStr
        Catch ex As Exception
            Call talderexErrorHandler(ex)
        End Try
        Return rtnStr
    End Function

    ''' <summary>
    ''' Counts rows of tblOf whose fldStr equals valStr, but the HAVING clause drops the group
    ''' unless at least two match: 3 matching rows give 3, while 1 or 0 give no row, a Nothing
    ''' result, and 0 after conversion to Integer.
    ''' </summary>
    Public Function duplicateCount(ByVal valStr As String, ByVal fldStr As String, ByVal tblOf As String) As Integer
        Dim rtnInt As Integer = 0
        Dim sqlstr As String
        Try
            sqlstr = "SELECT COUNT(*) FROM " & tblOf & _
                " WHERE " & fldStr & " = '" & MySqlHelper.EscapeString(If(valStr, String.Empty)) & "'" & _
                " GROUP BY " & fldStr & _
                " HAVING COUNT(" & fldStr & ") > 1"
            rtnInt = talderexScalarQueryValue(sqlstr, False)
            Return rtnInt

        Catch ex As Exception
            Call talderexErrorHandler(ex)
        End Try
        Return rtnInt
    End Function

End Class
