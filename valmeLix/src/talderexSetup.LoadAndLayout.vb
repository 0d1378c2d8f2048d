' Sets up a user, category or password-reset screen from the transaction type passed by the
' calling form. The constructor takes that type from the first element of the caller's array. The
' Load handler then reads the configured database host and, unless it stops early, calls
' setControlLayouts. That method picks a branch on the type, changes label texts and control
' visibility, and loads the user table from the database or the category list from a file.
#Region " Imports "
Imports renriZa
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports MySqlBackup
#End Region

Partial Public Class talderexSetup
    Inherits System.Windows.Forms.Form

#Region " Properties "

    Dim talderexGV As New renriZa.renriZaVariables
    Private WithEvents talderexDbsTool As New renriZa.talderexDatabaseTools
    ''' <summary>
    ''' Built while the form's fields are created, so it uses talderexGV straight after that object
    ''' is made.
    ''' </summary>
    Dim _talderexCrypt As New renriZa.talderexCrypt(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))
    Dim mdiFrmCall() As String = {""} ' from talderexMain >> trnType, form, command button name, form title

    ''' <summary>
    ''' Holds the first element of mdiFrmCall and picks the setControlLayouts branch. If it matches
    ''' no case, the layout is left as designed.
    ''' </summary>
    Dim trnType As String = String.Empty
    Private categoryList As New List(Of renriZa.talderexRAFiles)
    Private categoryPath As String = String.Empty
    Private masterList As New List(Of renriZa.talderexRAFiles)
    Private masterPath As String = String.Empty
    Private detailList As New List(Of renriZa.talderexRAFiles)
    Private detailPath As String = String.Empty
    Dim clientPath As String = String.Empty
    Dim filePath As String = String.Empty
    Dim linkAction As String = String.Empty
    Dim userExists As Boolean = False
    Dim ra As Integer = 0
#End Region

#Region " Methods "

    'This constructor pass string value from other forms
    Public Sub New(ByVal ParamArray parString() As Object)
        MyBase.New()
        ' The caller must pass a string array as the first argument. Otherwise the assignment
        ' throws, the handler reports it, and InitializeComponent is never reached.
        Try
            'Assign the parameters to the Private variables.
            mdiFrmCall = parString(0)
            trnType = mdiFrmCall(0)
            InitializeComponent()
            'Call InitializeComponent before setting properties.
            'Global variables

            talderexGV.setFormStyleOf(Me)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub
    Private Sub talderexSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim dbsHost As String
        Try
            dbsHost = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexDbsHost", "talderexServerHost", "", "", "").Trim()

            ' The comparison ignores case, so "LocalHost" also counts as local. clientPath is only
            ' looked up here, for the client name held in the global dictionary.
            If dbsHost.ToLower() = "localhost" Then
                clientPath = talderexGV.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "0000", "UserManageXML", "", "", renriZaVariables.galreniaDictionary("clientName"))
            End If

            ' Layout is skipped only when the host is not local and clientPath already holds a
            ' value.
            If dbsHost.ToLower <> "localhost" AndAlso clientPath.Length > 0 Then
                Exit Sub
            End If

            setControlLayouts()

        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub


#Region "General Setting"
    Public Sub setControlLayouts()
        Try
            Dim mdiArray() As String = Nothing
            Dim title As String
            Dim parentKey As String

            ' Codes handled are "60" (users), "61" (categories) and "62" (password reset). Any
            ' other value leaves every control unchanged.
            Select Case trnType
                Case "60"
                    title = " User "
                    ' Uses &=, so the title is appended to the designer text. Calling this method
                    ' twice would append " User " a second time.
                    lblID.Text &= title
                    linklblCreate.Text &= title
                    linklblEdit.Text &= title
                    linklblCancel.Text &= title
                    linklblUserlist.Text &= title
                    linklblAdvanced.Visible = True
                    lblCategory.Visible = True
                    cmbCategory.Visible = True
                    lblPW.Visible = True
                    userPW.Visible = True
                    lblRPW.Visible = True
                    userRPW.Visible = True
                    lblEmployee.Visible = True
                    employeeID.Visible = True
                    employeeName.Visible = True
                    filePath = talderexGV.talderexFileName("userlist", 1, 2, "", "")
                    ' Joins the database name and the configured user-table name into a qualified
                    ' name like db.table for the SELECT.
                    parentKey = talderexGV.talderexDatabaseName("talderex", False) & "." & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser", "", "")
                    tableUser = talderexDbsTool.GetListTable("SELECT * FROM " & parentKey, 1)
                    categoryPath = talderexGV.talderexFileName("categorylist", 1, 2, "", "")
                    ' The category file is read before updateCategoryList so the combo box can be
                    ' built from it.
                    categoryList = renriZa.talderexRAFiles.talderexStreamRead(categoryPath)
                    updateCategoryList()
                    ' Clears the selection so no category is chosen until the user picks one.
                    cmbCategory.SelectedIndex = -1

                Case "61"
                    title = " Category "
                    lblID.Text &= title
                    linklblCreate.Text &= title
                    linklblEdit.Text &= title
                    linklblCancel.Text &= title
                    linklblUserlist.Text &= title
                    linklblAdvanced.Visible = True
                    pnlUserprivilege.Visible = True
                    filePath = talderexGV.talderexFileName("categorylist", 1, 2, "", "")
                    ' For categories, the records come from the category file itself, not the
                    ' database.
                    fileList = renriZa.talderexRAFiles.talderexStreamRead(filePath)

                Case "62"
                    ' Replaces the link text outright. The create, cancel and list links are
                    ' hidden, and the old-password field is shown along with the new-password
                    ' fields.
                    linklblEdit.Text = "Reset User Password"
                    linklblCreate.Visible = False
                    linklblCancel.Visible = False
                    linklblUserlist.Visible = False
                    lblPW.Visible = True
                    userPW.Visible = True
                    lblRPW.Visible = True
                    userRPW.Visible = True
                    lblOPW.Visible = True
                    userOPW.Visible = True
                    parentKey = talderexGV.talderexDatabaseName("talderex", False) & "." & talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0043", "UserManage", "TableUser", "", "")
                    tableUser = talderexDbsTool.GetListTable("SELECT * FROM " & parentKey, 1)
            End Select
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

#End Region

End Class
