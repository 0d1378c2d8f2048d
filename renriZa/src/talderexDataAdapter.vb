Imports MySql.Data.MySqlClient
Imports System.Windows.Forms

''' <summary>
''' Builds MySqlCommand and MySqlDataAdapter objects for tables named as a prefix and a section
''' joined by underscores, for example "abc_items". The database is looked up from the part before
''' the first underscore. Each property builds a new object on every read and attaches the
''' connection from talderexGV, but none of them opens that connection or runs the command. The
''' caller executes the command or fills the adapter.
''' </summary>
Public Class talderexDataAdapter
    ''' <summary>
    ''' Every property reads talderexDbsConnection, talderexDatabaseName and the list lookups
    ''' through this one instance.
    ''' </summary>
    Private talderexGV As renriZaVariables = New renriZaVariables
    Dim _terminalOrServer As String

    ''' <summary>
    ''' This is the class's Default property, so a caller can write obj(table, where) to get a
    ''' DELETE command. For tableStr "abc_items" and whereStr "id = 5", the text is "DELETE FROM
    ''' &lt;db&gt;.abc_items WHERE id = 5". With an empty whereStr no WHERE clause is added, so the
    ''' command targets every row of the table.
    ''' </summary>
    Default Public ReadOnly Property talderexDADelete(ByVal tableStr As String, ByVal Optional whereStr As String = "") As MySqlCommand
        Get
            Dim _talderexDADelete As MySqlCommand = New MySqlCommand
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            ' The connection is fetched before the Try, so a failure here is not passed to
            ' talderexErrorHandler and reaches the caller instead.
            _talderexCnn = talderexGV.talderexDbsConnection

            Try
                ' The database key is the text before the first underscore. A table name with no
                ' underscore uses the whole name as the key.
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tableStr.Split("_"c)(0))

                With _talderexDADelete
                    strSQL = "DELETE FROM " & databaseStr & "." & tableStr

                    ' whereStr is pasted into the SQL as written, with no parameters, so it must
                    ' already be valid MySQL condition text.
                    If whereStr.Length > 0 Then
                        strSQL &= " WHERE " & whereStr
                    End If

                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = _talderexCnn
                End With
            Catch ex As Exception
                ' After an error the command is still returned, possibly with an empty CommandText
                ' or no connection.
                Call renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
            Return _talderexDADelete
        End Get
    End Property
    ''' <summary>
    ''' Builds a SELECT from caller-supplied clause texts and appends them in the order SQL
    ''' requires: WHERE, then GROUP BY, then ORDER BY. For example, ("code, SUM(qty)", "abc_items",
    ''' "", "code", "code") gives "SELECT code, SUM(qty) FROM &lt;db&gt;.abc_items GROUP BY code
    ''' ORDER BY code". Empty optional strings are skipped.
    ''' </summary>
    Public ReadOnly Property talderexDASelectCriteria(ByVal fieldStr As String, ByVal tableStr As String, ByVal Optional whereStr As String = "", ByVal Optional groupbyStr As String = "", ByVal Optional orderbyStr As String = "") As MySqlCommand
        Get
            Dim _talderexDASelect As MySqlCommand = New MySqlCommand
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            _talderexCnn = talderexGV.talderexDbsConnection
            Try
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tableStr.Split("_"c)(0))

                With _talderexDASelect
                    strSQL = ""
                    strSQL += "SELECT " & fieldStr
                    strSQL += " FROM " & databaseStr & "." & tableStr
                    If whereStr.Length > 0 Then
                        strSQL += " WHERE " & whereStr
                    End If

                    If groupbyStr.Length > 0 Then
                        strSQL += " GROUP BY " & groupbyStr
                    End If

                    If orderbyStr.Length > 0 Then
                        strSQL += " ORDER BY " & orderbyStr
                    End If

                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = _talderexCnn
                End With
            Catch ex As Exception
                ' Unlike the delete and adapter builders, errors here go to a message box rather
                ' than talderexErrorHandler. The half-built command is still returned.
                MessageBox.Show(ex.Message)
            End Try
            Return _talderexDASelect
        End Get
    End Property
    ''' <summary>
    ''' Builds a one-record navigation query for master tables. fetchDirection picks first, last,
    ''' previous, next, exact, or the rows filtered by update flag. Records are grouped by a
    ''' two-character counter, so "first" and "last" stay within one counter. tblName must contain
    ''' an underscore, because the key lookup below reads the part after it. Without one, the index
    ''' error is caught and shown in a message box.
    ''' </summary>
    Public ReadOnly Property talderexDASelect(ByVal masteridString As String, ByVal tblName As String, ByVal Optional fetchDirection As String = "") As MySqlCommand
        Get
            Dim _talderexDASelect As MySqlCommand = New MySqlCommand
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            _talderexCnn = talderexGV.talderexDbsConnection

            Try
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0))
                Dim rangeStr() As String = talderexGV.trnFetchRange(fetchDirection, masteridString)

                ' The key column comes from the mlistDBupdate entry for this table's section. That
                ' entry is a comma-separated value, and only its first item, keyStr(0), is used as
                ' the ordering and matching column.
                Dim keyStr() As String = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", tblName.ToString.Split("_"c)(1), tblName).ToString.Split(",")

                ' The path ID is compared with the last two characters of mupdateflag by the "C="
                ' and "Cx" cases.
                Dim pathIDStr As String = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "CounterNo").Trim

                Dim counterNoStr As String = String.Empty
                ' For ids of four or more characters, the counter is characters 3 and 4. For
                ' example, "AB07123" gives "07". This matches the ">>" subquery, where MySQL's
                ' 1-based SUBSTRING(key, 3, 2) reads the same two characters. Shorter or empty ids
                ' fall back to the counterNo stored in galreniaDictionary.
                If masteridString.Length >= 4 Then
                    counterNoStr = masteridString.Substring(2, 2)
                Else
                    counterNoStr = renriZaVariables.galreniaDictionary("counterNo")
                End If


                With _talderexDASelect
                    strSQL = ""
                    strSQL += "SELECT * FROM "
                    strSQL += databaseStr & "." & tblName
                    ' "<<" takes the lowest key where mcounter equals the counter. ">>" takes the
                    ' highest key whose characters 3 and 4 equal the counter. "<" and ">" step to
                    ' the nearest key below or above masterid within that counter. "=" matches
                    ' masterid exactly. Any other value, including the default empty string, adds
                    ' no WHERE and selects every row.
                    Select Case fetchDirection
                        Case "<<"
                            strSQL += " WHERE mcounter = @counterNo"
                            strSQL += " ORDER BY " & keyStr(0) & " ASC limit 1"
                        Case ">>"
                            strSQL += " WHERE " & keyStr(0) & " = (SELECT MAX(" & keyStr(0) & ") "
                            strSQL += "FROM " & databaseStr & "." & tblName & " WHERE SUBSTRING(" & keyStr(0) & ", 3, 2) = @counterNo)"
                        Case "<"
                            ' fetchDirection itself is used as the comparison operator, so "<"
                            ' produces "key<@masterid". The DESC sort plus limit 1 then picks the
                            ' closest lower key.
                            strSQL += " WHERE " & keyStr(0) & fetchDirection & "@masterid"
                            strSQL += " AND mcounter = @counterNo"
                            strSQL += " ORDER BY " & keyStr(0) & " DESC limit 1"
                        Case ">"
                            strSQL += " WHERE " & keyStr(0) & fetchDirection & "@masterid"
                            strSQL += " AND mcounter = @counterNo"
                            strSQL += " ORDER BY " & keyStr(0) & " ASC limit 1"
                        Case "="
                            strSQL += " WHERE " & keyStr(0) & fetchDirection & "@masterid"
                        Case "C="
                            ' The path ID is inlined as a quoted literal, while masterid and the
                            ' counter travel as parameters.
                            strSQL += " WHERE substring(mupdateflag,-2) = '" & pathIDStr & "'"
                        Case "Cx"
                            strSQL += " WHERE substring(mupdateflag,-2) <> '" & pathIDStr & "'"
                    End Select

                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = _talderexCnn
                    ' Both parameters are added for every direction. The SQL text decides which of
                    ' them are actually referenced.
                    .Parameters.AddWithValue("@masterid", masteridString)
                    .Parameters.AddWithValue("@counterNo", counterNoStr)
                End With
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            Return _talderexDASelect
        End Get
    End Property

    ''' <summary>
    ''' Same navigation as talderexDASelect, but keyed on the mbrtno column. The counter here is the
    ''' text before the first hyphen, and no update-flag cases are offered. For "0012-000345" the
    ''' counter is "0012". SUBSTRING_INDEX(mbrtno, '-', 1) extracts the same prefix on the server
    ''' side.
    ''' </summary>
    Public ReadOnly Property talderexDASelectBranch(ByVal masteridString As String, ByVal tblName As String, ByVal Optional fetchDirection As String = "") As MySqlCommand
        Get
            Dim _talderexDASelectBranch As MySqlCommand = New MySqlCommand
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            _talderexCnn = talderexGV.talderexDbsConnection

            Try
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0))

                ' The value is not used further, but the Split(...)(1) still requires tblName to
                ' contain an underscore. Without one, the exception is caught and shown.
                Dim branchStr As String = tblName.ToString.Split("_"c)(1)
                Dim counterNoStr As String = String.Empty
                ' Ids of five characters or fewer leave the counter empty. The "<<", ">>", "<" and
                ' ">" cases then match only rows whose mbrtno prefix before the first hyphen is
                ' empty.
                If masteridString.Length > 5 Then
                    counterNoStr = masteridString.Split("-"c)(0)
                End If

                With _talderexDASelectBranch
                    strSQL = ""
                    strSQL += "SELECT * FROM "
                    strSQL += databaseStr & "." & tblName
                    Select Case fetchDirection
                        Case "<<"
                            strSQL += " WHERE SUBSTRING_INDEX(mbrtno, '-', 1) = @counterNo"
                            strSQL += " ORDER BY mbrtno ASC limit 1"
                        Case ">>"
                            strSQL += " WHERE mbrtno = (SELECT MAX(mbrtno) "
                            strSQL += "FROM " & databaseStr & "." & tblName & " WHERE SUBSTRING_INDEX(mbrtno, '-', 1) = @counterNo)"
                        Case "<"
                            strSQL += " WHERE mbrtno " & fetchDirection & "@masterid"
                            strSQL += " AND SUBSTRING_INDEX(mbrtno, '-', 1) = @counterNo"
                            strSQL += " ORDER BY mbrtno DESC limit 1"
                        Case ">"
                            strSQL += " WHERE mbrtno " & fetchDirection & "@masterid"
                            strSQL += " AND SUBSTRING_INDEX(mbrtno, '-', 1) = @counterNo"
                            strSQL += " ORDER BY mbrtno ASC limit 1"
                        Case "="
                            ' "=" ignores the counter and matches mbrtno exactly.
                            strSQL += " WHERE mbrtno" & fetchDirection & "@masterid"
                    End Select

                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = _talderexCnn
                    .Parameters.AddWithValue("@masterid", masteridString)
                    .Parameters.AddWithValue("@counterNo", counterNoStr)
                End With
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            Return _talderexDASelectBranch
        End Get
    End Property

    Public ReadOnly Property talderexDASelectCompany(ByVal masteridString As String, ByVal tblName As String, ByVal Optional fetchDirection As String = "") As MySqlCommand
        Get
            Dim _talderexDASelectCompany As MySqlCommand = New MySqlCommand
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            _talderexCnn = talderexGV.talderexDbsConnection

            Try
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0))

                ' tblName must contain an underscore, or this Split(...)(1) throws and the error
                ' is shown in a message box.
                Dim branchStr As String = tblName.ToString.Split("_"c)(1)
                Dim counterNoStr As String = String.Empty

                With _talderexDASelectCompany
                    strSQL = ""
                    strSQL += "SELECT * FROM "
                    strSQL += databaseStr & "." & tblName
                    Select Case fetchDirection
                        Case "<<"
                            strSQL += " ORDER BY mautono ASC limit 1"
                        Case ">>"
                            strSQL += " WHERE mautono = (SELECT MAX(mautono) "
                            strSQL += "FROM " & databaseStr & "." & tblName & ")"
                        Case "<"
                            strSQL += " WHERE mautono " & fetchDirection & "@masterid"
                            strSQL += " ORDER BY mautono DESC limit 1"
                        Case ">"
                            strSQL += " WHERE mautono " & fetchDirection & "@masterid"
                            strSQL += " ORDER BY mautono ASC limit 1"
                        Case "="
                            strSQL += " WHERE mautono" & fetchDirection & "@masterid"
                    End Select

                    .CommandText = strSQL
                    .CommandType = CommandType.Text
                    .Connection = _talderexCnn
                    .Parameters.AddWithValue("@masterid", masteridString)
                End With
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
            Return _talderexDASelectCompany
        End Get
    End Property

    ''' <summary>
    ''' Builds an adapter whose InsertCommand, DeleteCommand and UpdateCommand are generated from
    ''' the table's field list. No SelectCommand is assigned here. Each field's fldValue is
    ''' "name,type,size,flag", and a flag of "True" marks a key column. Parameters take their source
    ''' column from the field name, so DataTable columns must use the same names for Update to map
    ''' them.
    ''' </summary>
    Public ReadOnly Property talderexDA(ByVal tblName As String) As MySqlDataAdapter
        Get
            Dim _talderexDA As MySqlDataAdapter = New MySqlDataAdapter
            Dim _talderexCnn As MySqlConnection
            Dim strSQL As String = String.Empty

            _talderexCnn = talderexGV.talderexDbsConnection

            Try
                Dim databaseStr As String = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0))

                ' The field list comes from dlistDBupdate, looked up by the section after the
                ' first underscore and by the full table name. Every loop below walks this same
                ' list in the same order.
                Dim fields As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", tblName.ToString.Split("_"c)(1), tblName)

                With _talderexDA
                    strSQL = ""
                    strSQL = "insert into "
                    strSQL += databaseStr & "." & tblName & " ("
                    Dim j As Integer
                    Dim fieldArray3() As String

                    ' For fields "code,VarChar,10,True" and "qty,Int64,11,False", these two loops
                    ' give "insert into <db>.x_y (code,qty) values (@icode,@iqty)".
                    For j = 0 To fields.Count - 1 ' add the fields

                        fieldArray3 = fields(j).fldValue.Split(","c)

                        strSQL += fieldArray3(0) & ","
                    Next

                    ' replace last character with ")"
                    strSQL = strSQL.Remove(strSQL.Length - 1) & ") values ("

                    ' Each trailing comma is cut off with Remove. This relies on the list holding
                    ' at least one field; with none, the cut removes the opening parenthesis
                    ' instead.
                    Dim fieldArray2() As String

                    For j = 0 To fields.Count - 1 ' add the fields

                        fieldArray2 = fields(j).fldValue.Split(","c)

                        ' The "@i" prefix keeps insert parameters separate from the "@d" delete
                        ' and "@u" update parameters, so the same field can appear in all three
                        ' commands.
                        strSQL += "@i" & fieldArray2(0) & ","
                    Next

                    ' replace last character with ")"
                    strSQL = strSQL.Remove(strSQL.Length - 1) & ")"

                    .InsertCommand = New MySqlCommand
                    With .InsertCommand

                        .CommandText = strSQL
                        .Connection = _talderexCnn
                        .CommandType = CommandType.Text

                        Dim fieldArray() As String

                        ' instert parameter
                        For j = 0 To fields.Count - 1 ' add the fields

                            fieldArray = fields(j).fldValue.Split(","c)

                            ' fieldname, type,size, define  
                            If fieldArray(3) = "True" Then
                                ' Key fields take their values from the Original row version, and
                                ' other fields from the Current version. Key fields recognise only
                                ' VarChar, Text, Int64 and Date. Non-key fields also recognise
                                ' Time and Decimal. A type outside these lists gets no parameter.
                                Select Case fieldArray(1)
                                    Case "VarChar"
                                        ' The size is Val of the third item, so a non-numeric size
                                        ' becomes 0.
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.VarChar, Val(fieldArray(2)), fieldArray(0))).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Text, Val(fieldArray(2)), fieldArray(0))).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Int64, Val(fieldArray(2)), fieldArray(0))).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Date, Val(fieldArray(2)), fieldArray(0))).SourceVersion = DataRowVersion.Original
                                End Select
                            Else
                                Select Case fieldArray(1)
                                    Case "VarChar"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.VarChar, Val(fieldArray(2)), fieldArray(0)))
                                    Case "Text"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Text, Val(fieldArray(2)), fieldArray(0)))
                                    Case "Date"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Date, Val(fieldArray(2)), fieldArray(0)))
                                    Case "Time"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Time, Val(fieldArray(2)), fieldArray(0)))
                                    Case "Decimal"
                                        ' Decimal sizes pass through Format(..., "#0.00"), which
                                        ' gives a string. For example, "10" becomes "10.00", and
                                        ' it is implicitly converted back to the Integer size
                                        ' argument, 10.
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Decimal, Format(Val(fieldArray(2)), "#0.00"), fieldArray(0)))
                                    Case "Int64"
                                        .Parameters.Add(New MySqlParameter("@i" & fieldArray(0), MySqlDbType.Int64, Val(fieldArray(2)), fieldArray(0)))
                                End Select 'fieldArray(1) Case
                            End If ' fieldArray(3)=True

                        Next

                    End With

                    ' Construct the DELETE
                    strSQL = "DELETE FROM "
                    ' The WHERE clause lists only key fields, joined with " and ". Keys "code" and
                    ' "branch" give "WHERE code = @dcode and branch = @dbranch".
                    strSQL += databaseStr & "." & tblName & " WHERE "

                    ' determine keys in the fields list
                    Dim i As Integer
                    Dim keyfieldArray() As String

                    For i = 0 To fields.Count - 1

                        keyfieldArray = fields(i).fldValue.Split(","c)

                        If keyfieldArray(3) = "True" Then ' add the PK field

                            strSQL += keyfieldArray(0) & " = @d" & keyfieldArray(0) & " and "

                        End If
                    Next

                    ' Removing five characters strips the final " and ". This assumes at least one
                    ' field is flagged as a key.
                    strSQL = strSQL.Remove(strSQL.Length - 5)
                    ' delete command
                    .DeleteCommand = New MySqlCommand

                    With .DeleteCommand
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = _talderexCnn

                        Dim fieldArray4() As String

                        For i = 0 To fields.Count - 1

                            fieldArray4 = fields(i).fldValue.Split(","c)

                            If fieldArray4(3) = "True" Then ' add the PK field

                                Select Case fieldArray4(1)
                                    Case "VarChar"
                                        ' All delete parameters read the Original version, so the
                                        ' row is located by the key it had when it was loaded.
                                        .Parameters.Add(New MySqlParameter("@d" & fieldArray4(0), MySqlDbType.VarChar, Val(fieldArray4(2)), fieldArray4(0))).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add(New MySqlParameter("@d" & fieldArray4(0), MySqlDbType.Text, Val(fieldArray4(2)), fieldArray4(0))).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add(New MySqlParameter("@d" & fieldArray4(0), MySqlDbType.Int64, Val(fieldArray4(2)), fieldArray4(0))).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add(New MySqlParameter("@d" & fieldArray4(0), MySqlDbType.Date, Val(fieldArray4(2)), fieldArray4(0))).SourceVersion = DataRowVersion.Original
                                End Select

                            End If
                        Next
                    End With

                    ' Construct the UPDATE
                    strSQL = ""
                    ' SET lists every field, keys included. The WHERE reuses the same "@u" names
                    ' for the keys, so each key has a single parameter.
                    strSQL = "UPDATE "
                    strSQL += databaseStr & "." & tblName & " SET "

                    ' determine the fields in the record
                    Dim m As Integer
                    Dim fieldArray6() As String

                    For m = 0 To fields.Count - 1 'number of fields

                        fieldArray6 = fields(m).fldValue.Split(","c)

                        strSQL += fieldArray6(0) & " = @u" & fieldArray6(0) & ","
                    Next

                    ' replace last character with ""
                    strSQL = strSQL.Remove(strSQL.Length - 1)
                    strSQL += " WHERE "

                    ' determine keys in the fields list
                    Dim k As Integer
                    Dim keyfieldArray2() As String

                    For k = 0 To fields.Count - 1

                        keyfieldArray2 = fields(k).fldValue.Split(","c)

                        If keyfieldArray2(3) = "True" Then

                            ' Because the key's "@u" parameter reads the Original version, the SET
                            ' writes the loaded key value back. A key changed in the DataRow is
                            ' therefore not saved through this command.
                            strSQL += keyfieldArray2(0) & " = @u" & keyfieldArray2(0) & " and "

                        End If
                    Next

                    ' As with DELETE, the trailing " and " is removed, and at least one key field
                    ' is assumed.
                    strSQL = strSQL.Remove(strSQL.Length - 5)

                    .UpdateCommand = New MySqlCommand

                    ' Instert the update
                    With .UpdateCommand
                        .CommandText = strSQL
                        .Connection = _talderexCnn
                        .CommandType = CommandType.Text

                        Dim fieldArray5() As String

                        ' instert parameter
                        For k = 0 To fields.Count - 1 ' add the fields

                            fieldArray5 = fields(k).fldValue.Split(","c)

                            ' fieldname, type,size, define  
                            If fieldArray5(3) = "True" Then
                                Select Case fieldArray5(1)
                                    Case "VarChar"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.VarChar, Val(fieldArray5(2)), fieldArray5(0))).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Text, Val(fieldArray5(2)), fieldArray5(0))).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Int64, Val(fieldArray5(2)), fieldArray5(0))).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Date, Val(fieldArray5(2)), fieldArray5(0))).SourceVersion = DataRowVersion.Original
                                End Select
                            Else
                                Select Case fieldArray5(1)
                                    Case "VarChar"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.VarChar, Val(fieldArray5(2)), fieldArray5(0)))
                                    Case "Text"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Text, Val(fieldArray5(2)), fieldArray5(0)))
                                    Case "Date"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Date, Val(fieldArray5(2)), fieldArray5(0)))
                                    Case "Time"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Time, Val(fieldArray5(2)), fieldArray5(0)))
                                    Case "Decimal"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Decimal, Format(Val(fieldArray5(2)), "#0.00"), fieldArray5(0)))
                                    Case "Int64"
                                        .Parameters.Add(New MySqlParameter("@u" & fieldArray5(0), MySqlDbType.Int64, Val(fieldArray5(2)), fieldArray5(0)))
                                End Select 'fieldArray(1) Case
                            End If ' fieldArray(3)=True
                        Next
                    End With

                End With

            Catch ex As Exception
                ' If an error occurs, the adapter is returned with whichever commands were built
                ' before the failure.
                Call renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try

            Return _talderexDA

        End Get
    End Property

End Class
