' Event handlers for a database workbench form. The Generate button either runs master, company or
' account setup through talderexDataOperations, or builds TRUNCATE, DROP TABLE or DROP DATABASE
' scripts from rows flagged in a schemaTables table. The other handlers insert schema names, table
' names, cell values or column headers at the caret of rtbQuery, keeping the caret after the
' inserted text. cmbType picks the mode: "QRY" shows the action combo and enables text insertion,
' while "TRG" and "RTN" make a grid double-click fetch a trigger or routine body into rtbLog.
' SqlLiteral escapes grid values placed inside quoted SQL.
Imports renriZa.renriZaVariables
Imports MySql.Data.MySqlClient
Imports MySqlBackup
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form
#Region "Generate"
    ''' <summary>
    ''' Dispatches on the uppercased action text. The first five actions each create a
    ''' talderexDataOperations and call one method, leaving rtbQuery as it is. Actions not listed
    ''' here, such as SELECT, do nothing.
    ''' </summary>
    Private Sub btnGenerate_Click(sender As System.Object, e As System.EventArgs) Handles btnGenerate.Click
        ' Collects one statement per flagged row. It stays empty when no rows are flagged.
        Dim talderexSQLString = String.Empty
        Try
            Select Case cmbAction.Text.ToUpper
                Case "DEFAULTMASTERS"
                    Dim talderexOp As New talderexDataOperations
                    talderexOp.createDefaultMasters()
                Case "INITIALIZEMASTERS"
                    Dim talderexOp As New talderexDataOperations
                    talderexOp.initializeMasters()
                Case "GENERATEBARCODE"
                    Dim talderexOp As New talderexDataOperations
                    talderexOp.generateBarcode()
                Case "NEWCOMPANY"
                    Dim talderexOp As New talderexDataOperations
                    talderexOp.initializeCompany()
                Case "BRANCHCONTROLACCOUNTS"
                    Dim talderexOp As New talderexDataOperations
                    talderexOp.initializeBranchControlAccounts()
                Case "TRUNCATE", "DROPTABLE", "DROPSCHEMA"
                    Dim talderexDt As New DataTable
                    Select Case cmbAction.Text.ToUpper
                        Case "DROPSCHEMA"
                            ' DISTINCT makes each schema appear once, so two flagged tables in
                            ' schema "a" produce a single DROP DATABASE `a`.
                            talderexDt = talderexDbsTool.GetListTable("SELECT DISTINCT tblschema FROM " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables WHERE tblyn = 1", 1, False)
                        Case Else
                            talderexDt = talderexDbsTool.GetListTable("SELECT * FROM " & talderexGV.talderexDatabaseName("tmp", False, "") & ".schemaTables WHERE tblyn = 1", 1, False)
                    End Select
                    ' The error only marks btnGo and does not stop the method. With zero rows the
                    ' loops add nothing, and rtbQuery is set to an empty string.
                    If talderexDt.Rows.Count = 0 Then talderexGV.mdiParentForm.ep1.SetError(btnGo, "No Tables Selected!")
                    Select Case cmbAction.Text.ToUpper
                        Case "TRUNCATE"
                            For Each dr As DataRow In talderexDt.Rows
                                ' Names are lowercased and backtick-quoted, so schema "Sales" with
                                ' table "Orders" gives TRUNCATE `sales`.`orders`; on its own line.
                                talderexSQLString &= "TRUNCATE `" & _
                                    dr("tblschema").ToString.ToLower & "`.`" & _
                                    dr("tblname").ToString.ToLower & "`;" & vbNewLine
                            Next
                        Case "DROPTABLE"
                            For Each dr As DataRow In talderexDt.Rows
                                talderexSQLString &= "DROP TABLE `" & _
                                    dr("tblschema").ToString.ToLower & "`.`" & _
                                    dr("tblname").ToString.ToLower & "`;" & vbNewLine
                            Next
                        Case "DROPSCHEMA"
                            For Each dr As DataRow In talderexDt.Rows
                                talderexSQLString &= "DROP DATABASE `" & _
                                    dr("tblschema").ToString.ToLower & "`;" & vbNewLine
                            Next
                    End Select
                    ' The script is only shown for editing. Nothing is executed here.
                    rtbQuery.Text = talderexSQLString
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Reassigning Text moves the caret, so the original position is saved first and restored past
    ''' the insert. For example, with the caret at 14 and schema "db", "db." is inserted and the
    ''' caret moves to 17.
    ''' </summary>
    Private Sub txtSchema_DoubleClick(sender As System.Object, e As System.EventArgs) Handles txtSchema.DoubleClick
        Try
            Dim talderexCursorStart As Integer = rtbQuery.SelectionStart
            Dim talderexStr As String = txtSchema.Text & "."
            rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, talderexStr)
            rtbQuery.SelectionStart = talderexCursorStart + talderexStr.Length
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub


    Private Sub txtTable_DoubleClick(sender As System.Object, e As System.EventArgs) Handles txtTable.DoubleClick
        Try
            Dim talderexCursorStart As Integer = rtbQuery.SelectionStart
            ' The trailing space separates the table name from whatever the user types next.
            Dim talderexStr As String = txtTable.Text & " "
            rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, talderexStr)
            rtbQuery.SelectionStart = talderexCursorStart + talderexStr.Length
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub cmbType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbType.SelectedIndexChanged
        Try
            ' Only "QRY" mode uses cmbAction. In any other mode it is hidden, though its last
            ' value remains.
            Select Case cmbType.Text.ToUpper
                Case "QRY"
                    cmbAction.Visible = True
                Case Else
                    cmbAction.Visible = False
            End Select

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub cmbAction_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAction.SelectedIndexChanged
        Try
            ' Clears both the old query and any "No Tables Selected!" error left on btnGo by an
            ' earlier Generate.
            rtbQuery.Text = String.Empty
            talderexGV.mdiParentForm.ep1.SetError(btnGo, "")
            Dim talderexStr As String = cmbAction.Text
            ' Statement actions get a template built from the schema and table boxes. Other
            ' actions, such as TRUNCATE, leave only the action name in rtbQuery until Generate
            ' replaces it. The UPDATE template leaves "SET =  WHERE " for the user to complete.
            Select Case cmbAction.Text.ToUpper
                Case "SELECT"
                    talderexStr &= " * FROM " & txtSchema.Text & "." & txtTable.Text & " WHERE "
                Case "INSERT"
                    talderexStr &= " INTO " & txtSchema.Text & "." & txtTable.Text & " VALUES ()"
                Case "UPDATE"
                    talderexStr &= " " & txtSchema.Text & "." & txtTable.Text & " SET =  WHERE "
                Case "DELETE"
                    talderexStr &= " FROM " & txtSchema.Text & "." & txtTable.Text & " WHERE "
            End Select
            rtbQuery.Text = talderexStr
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub dgvData_CellDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvData.CellDoubleClick
        Try
            Select Case cmbType.Text.ToUpper
                Case "QRY"
                    ' Insert Cell Value From Currect Cell...
                    Dim talderexCursorStart As Integer = rtbQuery.SelectionStart
                    ' The cell value is joined with a space, so an empty cell inserts just " ".
                    Dim talderexStr As String = dgvData.CurrentCell.Value & " "
                    rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, talderexStr)
                    rtbQuery.SelectionStart = talderexCursorStart + talderexStr.Length
                Case "TRG"
                    rtbLog.Clear()
                    ' Reads the trigger body identified by the current row's schema, table and
                    ' trigger-name columns. The grid must hold those INFORMATION_SCHEMA.TRIGGERS
                    ' columns, or the cell lookup throws and goes to the error handler.
                    Dim talderexSQLQuery As String = CStr(talderexDbsTool.talderexScalarQueryValue("" & _
                                                     "SELECT ACTION_STATEMENT FROM INFORMATION_SCHEMA.TRIGGERS " & _
                                                     "WHERE EVENT_OBJECT_SCHEMA = '" & SqlLiteral(dgvData.CurrentRow.Cells("EVENT_OBJECT_SCHEMA").Value) & "' AND " & _
                                                     "EVENT_OBJECT_TABLE = '" & SqlLiteral(dgvData.CurrentRow.Cells("EVENT_OBJECT_TABLE").Value) & "' AND " & _
                                                     "TRIGGER_NAME = '" & SqlLiteral(dgvData.CurrentRow.Cells("TRIGGER_NAME").Value) & "'", False))
                    rtbWrite(talderexSQLQuery, True, True, "rtbLog")
                    ' Hides the grid so that the log box showing the definition comes into view.
                    Me.dgvData.Visible = False
                Case "RTN"
                    rtbLog.Clear()
                    ' A routine is identified by schema and name only, so the grid must carry
                    ' ROUTINE_SCHEMA and ROUTINE_NAME columns.
                    Dim talderexSQLQuery As String = CStr(talderexDbsTool.talderexScalarQueryValue("" & _
                                                "SELECT ROUTINE_DEFINITION FROM INFORMATION_SCHEMA.ROUTINES " & _
                                                "WHERE ROUTINE_SCHEMA = '" & SqlLiteral(dgvData.CurrentRow.Cells("ROUTINE_SCHEMA").Value) & "' AND " & _
                                                "ROUTINE_NAME = '" & SqlLiteral(dgvData.CurrentRow.Cells("ROUTINE_NAME").Value) & "'", False))
                    rtbWrite(talderexSQLQuery, True, True, "rtbLog")
                    Me.dgvData.Visible = False
            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
    Private Sub dgvData_ColumnHeaderMouseDoubleClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvData.ColumnHeaderMouseDoubleClick
        Try
            ' Only a right-button double-click on a header acts, and only in "QRY" mode. It
            ' inserts "Header = " at the caret, ready for a value.
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Right
                    Select Case cmbType.Text.ToUpper
                        Case "QRY"
                            Dim talderexCursorStart As Integer = rtbQuery.SelectionStart
                            Dim talderexStr As String = dgvData.Columns(e.ColumnIndex).HeaderText & " = "
                            rtbQuery.Text = rtbQuery.Text.Insert(rtbQuery.SelectionStart, talderexStr)
                            rtbQuery.SelectionStart = talderexCursorStart + talderexStr.Length
                    End Select

            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns text for use between single quotes in MySQL. Convert.ToString turns Nothing into an
    ''' empty string. Backslashes are doubled because MySQL treats them as escapes by default, and
    ''' quotes are doubled so they stay inside the literal. For example, a'b\c becomes a''b\\c.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("'", "''")
    End Function
#End Region
End Class
