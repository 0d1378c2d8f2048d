Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' Kinds of settings file that renriZaVariables.talderexFileName tells apart: the master (1) and
''' the detail (2) file of a pair.
''' </summary>
Public Enum DataSource
    Application = 1
    Files = 2
End Enum

''' <summary>
''' The copy of a settings file: 2 is the working copy (T) with its full path.
''' </summary>
Public Enum DataSourceType
    FullPath = 2
End Enum

''' <summary>
''' The shared state of all parts: the settings lists, the dictionary of run values, the main
''' window, and the helpers that read settings, name databases and report errors.
''' </summary>
Public Class renriZaVariables

    Public Shared galreniaDictionary As New Dictionary(Of String, String)

    Public Shared mlistInitialize As List(Of talderexRAFiles)
    Public Shared mlistCustom As List(Of talderexRAFiles)
    Public Shared mlistDBupdate As List(Of talderexRAFiles)
    Public Shared mlistUsers As List(Of talderexRAFiles)
    Public Shared dlistInfoplus As List(Of talderexRAFiles)
    Public Shared dlistRalviria As List(Of talderexRAFiles)
    Public Shared dlistClient As List(Of talderexRAFiles)
    Public Shared dlistDBupdate As List(Of talderexRAFiles)
    Public Shared dlistCustom As List(Of talderexRAFiles)
    Public Shared dlistVersion As List(Of talderexRAFiles)

    Public Shared mdiParentForm As talderexMdiParent

    Public Shared defaultTbl As DataTable
    Public Shared fixdetTable As DataTable = NewFixdetTable()

    Public Structure spParam
        Public paramName As String
        Public paramValue As Object
        Public paramDirection As String
    End Structure

    Private Shared Function NewFixdetTable() As DataTable
        Dim tbl As New DataTable("fixdetTable")
        For Each col As String In {"talderexType", "talderexValue", "talderexStatus", "talderexUser", "ipnsupsys"}
            tbl.Columns.Add(col, GetType(String))
        Next
        Return tbl
    End Function

    ''' <summary>
    ''' Every key that the parts read, so that no read fails before its value is set.
    ''' </summary>
    Public Sub galreniaDictionaryAdd()
        For Each key As String In {"companyId", "companyName", "versionName", "counterNo", "clientName", "databaseYear",
                                   "financialYear", "galreniaConfig", "galreniaStream", "galreniaRun", "initPath", "branchNo",
                                   "branchStr", "statusString", "startupString", "messageTitle", "productId", "supportSys",
                                   "systemType", "InternalValue", "wholesaleFlag", "userId", "userCode", "userName", "lastPartition",
                                   "branch01", "branch02", "branch03", "branch04", "branch08"}
            galreniaDictionary(key) = String.Empty
        Next
        galreniaDictionary("InternalFlag") = "False"
        galreniaDictionary("procWaitFlag") = "False"
    End Sub

    Public Shared Sub talderexErrorHandler(ByVal ex As Exception)
        Dim title As String = String.Empty
        galreniaDictionary.TryGetValue("messageTitle", title)
        Console.Error.WriteLine(ex.ToString)
        MessageBox.Show(ex.Message, title, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

#Region "settings lists"

    ''' <summary>
    ''' Selects ("="), removes ("-") or updates ("+") the records of a list whose group, id,
    ''' description, value and type equal the arguments; an empty argument matches anything.
    ''' "=" returns the Value, Description, Group or Type of the first match, the record (Item),
    ''' or the matches (List). "-" returns how many records it removed. "+" with "Value;new" or
    ''' "Description;new" sets that field of the matches and returns the new text, or an empty
    ''' string when nothing matched.
    ''' </summary>
    Public Shared ReadOnly Property talderexListObject(ByVal listOf As List(Of talderexRAFiles), Optional ByVal operation As String = "=",
                                                      Optional ByVal mode As String = "Value", Optional ByVal groupOf As String = "",
                                                      Optional ByVal idOf As String = "", Optional ByVal descriptionOf As String = "",
                                                      Optional ByVal valueOf As String = "", Optional ByVal fldTypeOf As String = "") As Object
        Get
            Dim matches As New List(Of talderexRAFiles)
            If listOf IsNot Nothing Then
                matches = listOf.FindAll(Function(r) (groupOf = "" OrElse r.fldGroup = groupOf) AndAlso (idOf = "" OrElse r.fldId = idOf) _
                                             AndAlso (descriptionOf = "" OrElse r.fldDescription = descriptionOf) _
                                             AndAlso (valueOf = "" OrElse r.fldValue = valueOf) AndAlso (fldTypeOf = "" OrElse r.fldType = fldTypeOf))
            End If
            Select Case operation
                Case "-"
                    For Each rec As talderexRAFiles In matches
                        listOf.Remove(rec)
                    Next
                    Return matches.Count
                Case "+"
                    Dim newText As String = mode.Substring(mode.IndexOf(";") + 1)
                    For Each rec As talderexRAFiles In matches
                        If mode.ToLower.StartsWith("value") Then rec.fldValue = newText Else rec.fldDescription = newText
                    Next
                    Return If(matches.Count > 0, newText, String.Empty)
            End Select
            Dim first As talderexRAFiles = matches.FirstOrDefault
            Select Case mode.ToLower
                Case "list"
                    Return matches
                Case "item"
                    Return first
                Case "value"
                    Return If(first Is Nothing, String.Empty, first.fldValue & "")
                Case "description"
                    Return If(first Is Nothing, String.Empty, first.fldDescription & "")
                Case "group"
                    Return If(first Is Nothing, String.Empty, first.fldGroup & "")
                Case "type"
                    Return If(first Is Nothing, String.Empty, first.fldType & "")
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The path of a settings file: [folder]\[kind][O|T][1|2].[ext]. source 1 is the master file
    ''' and 2 the detail file of the pair; fileType 1 is the original (O) and 2 the working copy (T).
    ''' The extension defaults to the stream format (galreniaStream, "talderex" unless "xml"), the
    ''' folder to the settings path of the initialize list.
    ''' </summary>
    Public Shared ReadOnly Property talderexFileName(ByVal kind As String, Optional ByVal source As Integer = 1, Optional ByVal fileType As Integer = 2,
                                                    Optional ByVal extension As String = "", Optional ByVal pathOrRoot As String = "") As String
        Get
            Dim stream As String = String.Empty
            galreniaDictionary.TryGetValue("galreniaStream", stream)
            If extension = "" Then extension = If(stream & "" = "", "talderex", stream)
            If pathOrRoot = "" Then pathOrRoot = talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspath")
            If pathOrRoot = "" Then galreniaDictionary.TryGetValue("initPath", pathOrRoot)
            If pathOrRoot & "" = "" Then pathOrRoot = Application.StartupPath
            Return Path.Combine(pathOrRoot, kind.ToLower & If(fileType = 1, "O", "T") & source & "." & extension.ToLower)
        End Get
    End Property

    ''' <summary>
    ''' Loads the shared lists from the settings files of a folder (empty: the settings path).
    ''' Returns False when the initialize file can't be read.
    ''' </summary>
    Public Function talderexPopulatemList(ByVal pathOf As String, ByVal unused As String) As Boolean
        Try
            Dim list As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(talderexFileName("initialize", 1, 2, "", pathOf))
            If list Is Nothing Then Return False
            mlistInitialize = list
            mlistCustom = ReadList("custom", 1, pathOf)
            dlistCustom = ReadList("custom", 2, pathOf)
            mlistDBupdate = ReadList("dbupdate", 1, pathOf)
            dlistDBupdate = ReadList("dbupdate", 2, pathOf)
            mlistUsers = ReadList("userlist", 1, pathOf)
            dlistInfoplus = ReadList("infoplus", 2, pathOf)
            dlistRalviria = ReadList("general", 2, pathOf)
            dlistClient = ReadList("client", 2, pathOf)
            dlistVersion = ReadList("version", 2, pathOf)
            Return True
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    Private Shared Function ReadList(ByVal kind As String, ByVal source As Integer, ByVal pathOf As String) As List(Of talderexRAFiles)
        Return If(talderexRAFiles.talderexStreamRead(talderexFileName(kind, source, 2, "", pathOf)), New List(Of talderexRAFiles))
    End Function

    ''' <summary>
    ''' The value of a key in a text file of key=value lines, decrypted with the CKValue key when
    ''' asked. A missing file or key gives an empty string.
    ''' </summary>
    Public Shared ReadOnly Property talderexTextFileValue(ByVal fileOf As String, ByVal keyOf As String, ByVal decrypt As Boolean) As String
        Get
            If Not File.Exists(fileOf) Then Return String.Empty
            For Each line As String In File.ReadAllLines(fileOf)
                Dim pos As Integer = line.IndexOf("=")
                If pos > 0 AndAlso line.Substring(0, pos).Trim = keyOf Then
                    Dim valueOf As String = line.Substring(pos + 1).Trim
                    If decrypt Then valueOf = New talderexCrypt(talderexListObject(dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue")).DecryptData(valueOf)
                    Return valueOf
                End If
            Next
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' The menu records of a feature group in the menu file of a user group.
    ''' </summary>
    Public Function talderexFeatureList(ByVal featureGroup As String, ByVal userGroup As String, ByVal menuFile As String) As List(Of talderexRAFiles)
        Return talderexListObject(talderexRAFiles.talderexStreamRead(talderexFileName("User" & userGroup, 1, 2, "", "")), "=", "List", featureGroup)
    End Function

#End Region

#Region "database"

    ''' <summary>
    ''' The MySQL schema of a module prefix (or of the prefix of a table name): the schema prefix
    ''' of the host settings (talderexDbsPrefix), then the company for the module schemas, e.g.
    ''' srv_01_def, srv_talderex_6500, srv_local_tables, srv_tmp.
    ''' </summary>
    Public Shared ReadOnly Property talderexDatabaseName(ByVal prefixOf As String, Optional ByVal remote As Boolean = False, Optional ByVal unused As String = "") As String
        Get
            Dim schemaPrefix As String = talderexListObject(mlistInitialize, "=", "Value", If(remote, "databaseHost", "talderexDbsHost"), "talderexDbsPrefix")
            If schemaPrefix = "" Then schemaPrefix = "srv"
            prefixOf = prefixOf.ToLower
            Select Case prefixOf
                Case "talderex"
                    Return schemaPrefix & "_talderex_6500"
                Case "local", "remote", "lsync", "rsync", "lsyncdel", "rsyncdel"
                    Return schemaPrefix & "_" & prefixOf & "_tables"
                Case "tmp"
                    Return schemaPrefix & "_tmp"
                Case Else
                    Return schemaPrefix & "_" & galreniaDictionary("companyId") & "_" & prefixOf
            End Select
        End Get
    End Property

    ''' <summary>
    ''' A new, closed connection to the local (talderexDbsHost) or remote (databaseHost) database
    ''' host of the initialize settings.
    ''' </summary>
    Public Shared ReadOnly Property talderexDbsConnection(Optional ByVal remote As Boolean = False) As MySqlConnection
        Get
            Dim hostGroup As String = If(remote, "databaseHost", "talderexDbsHost")
            Dim csb As New MySqlConnectionStringBuilder
            csb.Server = talderexListObject(mlistInitialize, "=", "Value", hostGroup, "talderexServerHost")
            csb.Port = Val(talderexListObject(mlistInitialize, "=", "Value", hostGroup, "talderexServerPort"))
            csb.UserID = talderexListObject(mlistInitialize, "=", "Value", hostGroup, "talderexDbsUser")
            csb.Password = talderexListObject(mlistInitialize, "=", "Value", hostGroup, "talderexDbsPassword")
            csb.SslMode = MySqlSslMode.None
            csb.AllowUserVariables = True
            csb.ConvertZeroDateTime = True
            csb.DefaultCommandTimeout = 0
            Return New MySqlConnection(csb.ConnectionString)
        End Get
    End Property

    Public Function talderexMySQLConnect() As Boolean
        Try
            Using cn As MySqlConnection = talderexDbsConnection(False)
                cn.Open()
            End Using
            Return True
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The number format of a transaction type's ids (TableAutoNumber's fldvalue, e.g.
    ''' "0000-000000"), the counter and branch part before the hyphen.
    ''' </summary>
    Public Function talderexIdFormat(ByVal trnType As String) As String
        Dim dbTools As New talderexDatabaseTools
        Dim tableName As String = talderexListObject(dlistRalviria, "=", "Value", "0019", "", "TableAutoNumber")
        Dim formatOf As Object = dbTools.talderexScalarQueryValue("SELECT fldvalue FROM " & talderexDatabaseName(tableName.Split("_")(0)) & "." & tableName &
                                                                " WHERE fldid = '" & MySqlHelper.EscapeString(trnType) & "' LIMIT 1")
        Return If(formatOf Is Nothing OrElse IsDBNull(formatOf), "0000-000000", formatOf.ToString)
    End Function

    ''' <summary>
    ''' The first and last id that a fetch in a direction reaches from an id.
    ''' </summary>
    Public Function trnFetchRange(ByVal fetchDirection As String, ByVal idOf As String) As String()
        Select Case fetchDirection
            Case "<<", "<"
                Return {String.Empty, idOf}
            Case Else
                Return {idOf, String.Empty}
        End Select
    End Function

#End Region

#Region "assemblies"

    ''' <summary>
    ''' The class of a part by its assembly code (the version list's AssemblyFileName) and name:
    ''' [file name without .dll].[class], loaded from the assembly path of the settings.
    ''' </summary>
    Default Public ReadOnly Property galreniaReflection(ByVal codeAndClass() As String) As Type
        Get
            Return galreniaReflection(codeAndClass(0), codeAndClass(1))
        End Get
    End Property

    Default Public ReadOnly Property galreniaReflection(ByVal assemblyCode As String, ByVal className As String) As Type
        Get
            Dim codeAndClass() As String = {assemblyCode, className}
            Dim fileOf As String = talderexListObject(dlistVersion, "=", "Value", codeAndClass(0), "", "AssemblyFileName")
            Dim pathOf As String = talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC")
            If galreniaDictionary("galreniaRun").ToLower = "develop" AndAlso galreniaDictionary("initPath").Length = 0 Then
                pathOf = talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath") &
                         talderexListObject(dlistVersion, "=", "Value", codeAndClass(0), "", "AssemblyPathDeveloper")
            End If
            Return Assembly.LoadFrom(Path.Combine(pathOf, fileOf)).GetType(fileOf.Substring(0, fileOf.Length - 4) & "." & codeAndClass(1), True)
        End Get
    End Property

#End Region

#Region "forms"

    ''' <summary>
    ''' Opens the main window's settings editor on a settings file, group and id.
    ''' </summary>
    Public Function talderexCustomOptions(ByVal fileType As String, ByVal groupOf As String, ByVal idOf As String, ByVal saveValue As Integer,
                                          ByVal listOf As List(Of talderexRAFiles), ByVal menuSpec As String, ByVal unused As String) As String
        With mdiParentForm.optionlist1
            .talderexOptionList = listOf
            .talderexMenuSpec = menuSpec
            .talderexSaveValue = saveValue
            .talderexFileofType = fileType
            .talderexGroupString = groupOf
            .talderexIdString = idOf
            talderexControlCoordinates(mdiParentForm.optionlist1, "OptionList")
            Dim isLoad As Boolean = .initializeMCL
            .Parent = mdiParentForm
            .BringToFront()
            .Show()
            Return isLoad.ToString
        End With
    End Function

    ''' <summary>
    ''' Places a panel of the main window: the settings editor and settings panel in the middle
    ''' half, the code lookups in the lower right.
    ''' </summary>
    Public Sub talderexControlCoordinates(ByVal ctrl As Control, ByVal kind As String)
        Dim host As Control = If(ctrl.Parent, CType(mdiParentForm, Control))
        If host Is Nothing Then Exit Sub
        Select Case kind
            Case "OptionList", "SettingsPanel"
                ctrl.Location = New Point(host.Width / 4, 0)
                ctrl.Size = New Size(host.Width / 2, host.Height - 65)
            Case Else
                ctrl.Size = New Size(host.Width / 2, host.Height / 2)
                ctrl.Location = New Point(host.Width - ctrl.Width - 20, host.Height - ctrl.Height - 65)
        End Select
    End Sub

    Public Function talderexGridColumnStyle(ByVal indexOf As Integer, ByVal columnType As String, ByVal columnName As String, ByVal headerOf As String,
                                           ByVal widthOf As Integer, ByVal unbound As Boolean) As DataGridViewColumn
        Dim col As New DataGridViewTextBoxColumn
        col.Name = columnName
        col.HeaderText = headerOf
        col.Width = widthOf
        If Not unbound Then col.DataPropertyName = columnName
        If columnType = "Decimal" Then
            col.ValueType = GetType(Decimal)
            col.DefaultCellStyle.Format = "N2"
        End If
        Return col
    End Function

    ''' <summary>
    ''' Selects the first row whose cell in the column starts with the text.
    ''' </summary>
    Public Sub talderexFindString(ByVal dgv As DataGridView, ByVal columnOf As Integer, ByVal textOf As String)
        For Each row As DataGridViewRow In dgv.Rows
            If (row.Cells(columnOf).Value & "").ToString.StartsWith(textOf, StringComparison.OrdinalIgnoreCase) Then
                dgv.CurrentCell = row.Cells(columnOf)
                Exit Sub
            End If
        Next
    End Sub

    Public Sub setFormStyleOf(ByVal frm As Form)
        frm.Font = New Font("Segoe UI", 8.25, FontStyle.Regular)
        frm.BackColor = Color.FromArgb(191, 205, 219)
    End Sub

    ''' <summary>
    ''' Enter or Down moves from a control to the next one, Up back to the previous one.
    ''' </summary>
    Public Sub moveFocus(ByVal e As KeyEventArgs, ByVal fromControl As Control, ByVal toControl As Control)
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Down
                toControl.Focus()
                e.Handled = True
            Case Keys.Up
                fromControl.Focus()
                e.Handled = True
        End Select
    End Sub

    Public Sub gfTextBoxColor(ByVal txt As TextBox)
        txt.BackColor = Color.LightYellow
    End Sub

    Public Sub lfTextBoxColor(ByVal txt As TextBox)
        txt.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Each digit becomes a letter (0 = A ... 9 = J); other characters stay.
    ''' </summary>
    Public Function noToAlphabet(ByVal textOf As String) As String
        Dim result As New System.Text.StringBuilder
        For Each c As Char In textOf & ""
            result.Append(If(Char.IsDigit(c), ChrW(AscW("A"c) + AscW(c) - AscW("0"c)), c))
        Next
        Return result.ToString
    End Function

#End Region

End Class
