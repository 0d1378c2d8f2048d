' Backs a user control whose handlers move values between its date picker, the dgvCurrent grid and
' saved files, reporting any exception to renriZaVariables.talderexErrorHandler. The Set and Reset
' buttons read the shared fields groupString, idString and Ftype. Reset reloads rows from the file
' for Ftype, filters them by group and id, and rebinds the grid. Both buttons then save by one of
' two routines chosen by the group prefix.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

    Private isDragging As Boolean = False
    Private dragOffset As Point = New Point

    ''' <summary>
    ''' Supplies the file name and list filter that the Reset handler uses.
    ''' </summary>
    Private talderexGV As New renriZaVariables
    ''' <summary>
    ''' Key that talderexFileName turns into the file Reset reads from.
    ''' </summary>
    Private Ftype As String = String.Empty
    Private mlist As New List(Of talderexRAFiles)
    ''' <summary>
    ''' Its first dash-separated segment picks the save routine, and whether it contains a dash
    ''' picks the Reset filter.
    ''' </summary>
    Private groupString As String = String.Empty
    Private idString As String = String.Empty
    Private menuSpecOf As String = String.Empty

    Private SaveValue As Integer = 0


    Private talderexLoaded As Boolean = False
    Private WithEvents talderexDbsTool As New talderexDatabaseTools

    Public Delegate Sub VariableChangedEventHandler(ByVal varValue As Boolean)

#End Region

#Region "Controls fleating"


#End Region

#Region "Current Date"
    Private Sub dtpDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        Try
            ' Writes the picker's formatted text into the fldValue cell of the first selected row;
            ' with no row selected, SelectedRows(0) throws and the error handler reports it.
            dgvCurrent.Item(dgvCurrent.Columns.Item("fldValue").Index, dgvCurrent.SelectedRows(0).Index).Value = dtpDate.Text
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "PostDated"

    Function validatePeriod() As Boolean
        validatePeriod = True
        Try
            validatePeriod = validatePeriod
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            validatePeriod = validatePeriod
        Finally
        End Try
    End Function

#End Region

#Region "Save/Reset Buttons"

    Private Sub tsbSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSet.Click
        Try
            ' Only the first segment is compared, so "0010-05" gives "0010" and goes to saveData,
            ' while "0020-05" goes to saveCurrent.
            Select Case groupString.Split("-"c)(0)
                Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                    Call saveData()
                Case Else
                    Call saveCurrent()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub tsbReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReset.Click
        Try
            Dim list_temp As List(Of talderexRAFiles)
            Dim ListMyData As List(Of talderexRAFiles)


            ' Rereads from the file, so the grid is rebound to stored rows rather than its current
            ' list.
            list_temp = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName(Ftype))
            ' A groupString without a dash is filtered through talderexListObject. One with a dash
            ' is matched on both group and id.
            If groupString.Split("-"c).Length = 1 Then
                ListMyData = talderexGV.talderexListObject(list_temp, "=", "List", groupString, idString)
            Else
                ' Each row is tested by talderexFindFiltersList against the two-element array
                ' {groupString, idString}.
                ListMyData = list_temp.FindAll(New PredicateWrapper(Of talderexRAFiles, String())(New String() {groupString, idString}, AddressOf talderexFindFiltersList))
            End If
            dgvCurrent.DataSource = ListMyData

            ' Saves straight after reloading, using the same prefix rule as the Set button.
            Select Case groupString.Split("-"c)(0)
                Case "0010", "0012", "0013", "0014", "0015", "0016", "0034", "0040", "0041", "3600", "6800", "7000", "7100", "J600"
                    Call saveData()
                Case Else
                    Call saveCurrent()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, because fromDate exists only once that call has built
        ' the controls.
        dtpFormat = fromDate.Format
    End Sub

#Region "Change Delivery Types"

    Private Sub cmbCodeType_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbCodeType.KeyDown
        Try
            Select Case e.KeyCode
                ' Only F3 calls changeCodeType; any other key is ignored.
                Case Keys.F3
                    Call changeCodeType()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

#End Region

End Class
