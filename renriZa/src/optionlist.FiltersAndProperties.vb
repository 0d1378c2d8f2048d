' Part of a user control that lets the user drag it around its parent and that holds its settings,
' mostly through write-only properties whose setters only store the value in a field.
' talderexFileofType is the exception: its setter reads optionListOf and menuSpecOf at once to
' fill mlist and dlist, so those two must be set before it. Two predicates match talderexRAFiles
' items by group and id against a string array. The mouse handlers share isDragging and
' dragOffset, which MouseDown sets, MouseMove reads and MouseUp clears.
Partial Public Class optionlist
    Inherits System.Windows.Forms.UserControl

    Private WithEvents toolStrip1 As System.Windows.Forms.ToolStrip
    Public WithEvents tsbExit As System.Windows.Forms.ToolStripButton
    Public WithEvents dgvCurrent As System.Windows.Forms.DataGridView

#Region "EventsSender"

    ''' <summary>
    ''' Returns True only when fldGroup equals argument(0) and fldId equals argument(1). If the
    ''' group matches but argument has one entry, reading argument(1) throws, and the handler path
    ''' returns the False set above.
    ''' </summary>
    Public Function talderexFindFilters(item As talderexRAFiles, argument() As String) As Boolean
        talderexFindFilters = False
        Try
            If (item.fldGroup = argument(0)) Then
                If (item.fldId = argument(1)) Then
                    talderexFindFilters = True
                End If
            Else
                talderexFindFilters = False
            End If
            Return talderexFindFilters
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return talderexFindFilters
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Matches on group alone, either exactly or, when argument(0) has at least four characters,
    ''' against its first four. For example, "ABCD12" matches the groups "ABCD12" and "ABCD". An
    ''' empty argument(0) returns False before any comparison.
    ''' </summary>
    Public Function talderexFindFiltersList(item As talderexRAFiles, argument() As String) As Boolean
        Try
            If argument(0).Length = 0 Then
                Return False
            ElseIf (item.fldGroup = argument(0) OrElse (argument(0).Length >= 4 AndAlso item.fldGroup = argument(0).Substring(0, 4))) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The setter raises VariableChanged on every assignment, even when the value is the same.
    ''' </summary>
    Public Property varChanged() As Boolean
        Get
            varChanged = mvarValue
        End Get
        Set(ByVal value As Boolean)
            mvarValue = value
            RaiseEvent VariableChanged(mvarValue)
        End Set
    End Property
    Public WriteOnly Property talderexActiveControl() As Object

        Set(value As Object)
            mActiveControl = value
        End Set
    End Property


    ''' <summary>
    ''' When this is set, talderexFileofType "custom" assigns this value to mlist directly instead
    ''' of building one from renriZaVariables.mlistCustom.
    ''' </summary>
    Public WriteOnly Property talderexOptionList() As List(Of talderexRAFiles)
        Set(value As List(Of talderexRAFiles))
            optionListOf = value
        End Set
    End Property

    ''' <summary>
    ''' Set talderexOptionList before this for "custom" to use that list, and set talderexMenuSpec
    ''' before it for "clientinitialize", because both are read here. The match ignores case. Any
    ''' other value leaves mlist and dlist as they were.
    ''' </summary>
    Public WriteOnly Property talderexFileofType() As String
        Set(value As String)
            Ftype = value
            Select Case Ftype.ToLower
                Case "custom"
                    If optionListOf Is Nothing Then
                        ' Only mlist comes from the list given here or from talderexStreamCopy;
                        ' dlist always comes from dlistCustom in this case.
                        mlist = talderexRAFiles.talderexStreamCopy(Of talderexRAFiles)(renriZaVariables.mlistCustom)
                    Else
                        mlist = optionListOf
                    End If

                    dlist = renriZaVariables.dlistCustom
                Case "initialize"
                    mlist = renriZaVariables.mlistInitialize
                    ' In this case and the two below, dlist is given the same value as mlist.
                    dlist = mlist
                Case "clientinitialize"
                    mlist = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", 1, 2, "", menuSpecOf))
                    dlist = mlist
                Case "pathsetup"
                    ' Unlike "clientinitialize", the name is built with an empty final argument,
                    ' so menuSpecOf plays no part here.
                    mlist = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("pathsetup", 1, 2, "", ""))
                    dlist = mlist
            End Select

        End Set
    End Property

    Public WriteOnly Property talderexGroupString() As String
        Set(value As String)
            groupString = value
        End Set
    End Property

    Public WriteOnly Property talderexIdString() As String
        Set(value As String)
            idString = value
        End Set
    End Property

    Public WriteOnly Property talderexMenuSpec() As String
        Set(value As String)
            menuSpecOf = value

        End Set
    End Property

    Public WriteOnly Property talderexSaveValue() As Integer
        Set(value As Integer)
            SaveValue = value

        End Set
    End Property

#End Region

#Region "Codes"
    ''' <summary>
    ''' Steps cmbCodeType to the next item, wrapping from the last back to 0. With three items,
    ''' index 2 goes to 0, and index -1 (no selection) goes to 0. With no items, -1 is not below -1,
    ''' so setting index 0 throws and the exception goes to the handler.
    ''' </summary>
    Public Sub changeCodeType()
        Try
            With cmbCodeType

                If .SelectedIndex < (.Items.Count - 1) Then
                    .SelectedIndex = .SelectedIndex + 1
                Else
                    .SelectedIndex = 0
                End If
            End With
        Catch ex As Exception

            renriZaVariables.talderexErrorHandler(ex)

        Finally
        End Try

    End Sub

#End Region

#Region "FormEvents"

    Private Sub optionlist_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Try
            ' Starts the drag that MouseMove follows, from the grabbed point.
            isDragging = True
            dragOffset = New Point(e.X, e.Y)
            Me.Cursor = Cursors.SizeAll
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub optionlist_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            If isDragging Then

                ' e.X and e.Y are relative to the control, so shifting by their offset from
                ' dragOffset keeps the grabbed point under the cursor. At X 100, grabbed at 10, a
                ' mouse at 15 moves the control to 105.
                Me.Location = New Point((Me.Location.X + e.X - dragOffset.X), (Me.Location.Y + e.Y - dragOffset.Y))

            End If
        Catch ex As Exception

            renriZaVariables.talderexErrorHandler(ex)

        Finally
        End Try
    End Sub

    Private Sub optionlist_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        Try
            ' Once this is cleared, MouseMove stops moving the control until the next MouseDown.
            isDragging = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception

            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Always returns True. It has no setter and reads no state.
    ''' </summary>
    Public ReadOnly Property loadSelectCombo As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
End Class
