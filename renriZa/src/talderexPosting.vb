' Writes an in-memory transaction table back to MySQL by replacing the matching stored rows, and
' reads single master-table fields by code. onlineTransactionPost fills a second table through the
' adapter from talderexDataAdapter, marks every loaded row deleted, copies in each row of trnTable
' and sends all changes in one Update. The default property maps a code's two-character prefix to
' a table and columns through talderexListObject and asks talderexDatabaseTools for one scalar
' value.
Imports System.Data
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Public Class talderexPosting
    Private talderexGV As renriZaVariables = New renriZaVariables
    Private WithEvents talderexDbsTool As New talderexDatabaseTools

    Sub onlineTransactionPost(ByRef trnTable As DataTable, ByVal selectCommandType As String, ByVal mtnoOf As String, Optional ByVal fieldStr As String = "", Optional ByVal whereStr As String = "")
        Try
            Dim mySDA As New MySqlDataAdapter
            Dim talderexDA As New talderexDataAdapter
            Dim trnGroupTable As New DataTable
            Dim y As DataRow
            Dim x As DataRow
            mySDA = talderexDA.talderexDA(trnTable.TableName)

            ' For any other selectCommandType, the SelectCommand is left as talderexDA returned
            ' it.
            Select Case selectCommandType.ToLower
                Case "entry"
                    mySDA.SelectCommand = talderexDA.talderexDASelect(mtnoOf, trnTable.TableName, "=")
                Case "criteria"
                    mySDA.SelectCommand = talderexDA.talderexDASelectCriteria(fieldStr, trnTable.TableName, whereStr, "", "")
            End Select
            mySDA.Fill(trnGroupTable)

            If trnGroupTable.Rows.Count > 0 Then
                ' Fill leaves loaded rows Unchanged, so Delete only marks them Deleted and keeps
                ' them in the collection; that keeps this For Each valid and makes Update issue a
                ' delete for each one.
                For Each y In trnGroupTable.Rows
                    y.Delete()

                Next
            End If

            For Each trnRow As DataRow In trnTable.Rows
                x = trnGroupTable.NewRow
                With x
                    .BeginEdit()
                    For Each column As DataColumn In trnTable.Columns
                        ' Values are copied by column name, so trnGroupTable must have every
                        ' column of trnTable or Item throws.
                        .Item(column.ColumnName) = trnRow(column)
                    Next
                    .EndEdit()
                End With
                trnGroupTable.Rows.Add(x)
            Next
            ' One Update sends the deletes and the inserts, so the stored group ends up holding
            ' exactly trnTable's rows; trnTable itself is not modified.
            mySDA.Update(trnGroupTable)
        Catch ex As MySqlException
            MsgBox(ex.Message)
            ' A MySqlException is shown and then rethrown with its stack; other exception types
            ' pass up without a message.
            Throw
        End Try

    End Sub

    Default Public ReadOnly Property talderexMasterFieldValue(ByVal fieldStr As String, ByVal codeStr As String) As Object
        Get
            talderexMasterFieldValue = Nothing
            Dim _talderexFldId As String
            Dim _talderexFldName As String
            Dim _talderexTblName As String
            Dim _talderexTblType As String
            Try
                ' The first two characters pick the table type, so "01A55" gives "01"; a codeStr
                ' shorter than two characters throws into the MsgBox and Nothing is returned.
                _talderexTblType = codeStr.Substring(0, 2)
                Select Case _talderexTblType
                    Case "04"
                        ' Codes of type "04" return an empty string without any query.
                        talderexMasterFieldValue = String.Empty
                    Case Else
                        _talderexTblName = talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", _talderexTblType, "", "TableMaster", "", "")
                        ' Only the text before the first comma of each list value is used as a
                        ' column name.
                        _talderexFldName = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "Value", _talderexTblType, _talderexTblName, "", "", fieldStr).ToString.Split(","c)(0)
                        _talderexFldId = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "Value", _talderexTblType, _talderexTblName, "", "", "fldid").ToString.Split(","c)(0)
                        talderexMasterFieldValue = talderexDbsTool.talderexScalarDataValue(_talderexFldName, _talderexTblName, "" & _talderexFldId & " = '" & MySqlHelper.EscapeString(codeStr) & "'", False)
                End Select

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Return talderexMasterFieldValue
        End Get
    End Property

End Class
