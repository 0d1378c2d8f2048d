Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports renriZa

Partial Public Class galreniaFileManager
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills dgvValidate with one row per record the ValidateList endpoint returns for the product
    ''' id typed in txtValPId. A new DataTable is built and bound on every click, so earlier results
    ''' are replaced rather than appended to.
    ''' </summary>
    Private Sub btnValidateList_Click(sender As Object, e As EventArgs) Handles btnValidateList.Click
        Dim webResult() As String
        Dim DT As DataTable
        Dim ActionURL As String
        Dim result As String
        Dim n As Integer

        Try
            ' All fifteen columns hold strings. Their names must match the keys used in the
            ' Columns(...) lookups below and the "colupdateDate" lookup in
            ' btnValidateDetail_Click, or those lookups return Nothing and the handler fails.
            DT = New DataTable()

            DT.Columns.Add("colprodNo", GetType(String))
            DT.Columns.Add("colprocId", GetType(String))
            DT.Columns.Add("colsigId", GetType(String))
            DT.Columns.Add("colbasId", GetType(String))
            DT.Columns.Add("colupdateDate", GetType(String))
            DT.Columns.Add("colClientName", GetType(String))
            DT.Columns.Add("ColclientId", GetType(String))
            DT.Columns.Add("colsysCNo", GetType(String))
            DT.Columns.Add("colsysLNo", GetType(String))
            DT.Columns.Add("colsysTNo", GetType(String))
            DT.Columns.Add("colsysFlag", GetType(String))
            DT.Columns.Add("colsystemPath", GetType(String))
            DT.Columns.Add("colsystemName", GetType(String))
            DT.Columns.Add("colsystemType", GetType(String))
            DT.Columns.Add("colentryId", GetType(String))

            ' Binding comes before the formatting block because the grid columns are generated
            ' from the DataTable at binding time. Setting DisplayIndex, HeaderText or Width on a
            ' column that does not yet exist would throw.
            dgvValidate.DataSource = DT
            With dgvValidate
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' Mono: a new DataSource drops the generated columns, remade only with this on (.NET keeps them).
                .AutoGenerateColumns = True

                ' DisplayIndex values 0 to 14 follow the order in which the columns were added, so
                ' the visible order matches the position of each field in a server record.
                .Columns("colprodNo").DisplayIndex = 0
                .Columns("colprodNo").HeaderText = "Product Id"
                .Columns("colprodNo").Width = 100
                .Columns("colprocId").DisplayIndex = 1
                .Columns("colprocId").HeaderText = "procId"
                .Columns("colprocId").Width = 120
                .Columns("colsigId").DisplayIndex = 2
                .Columns("colsigId").HeaderText = "sigId"
                .Columns("colsigId").Width = 90
                .Columns("colbasId").DisplayIndex = 3
                .Columns("colbasId").HeaderText = "basId"
                .Columns("colbasId").Width = 90
                .Columns("colupdateDate").DisplayIndex = 4
                .Columns("colupdateDate").HeaderText = "updateDate"
                .Columns("colupdateDate").Width = 100
                .Columns("colClientName").DisplayIndex = 5
                .Columns("colClientName").HeaderText = "ClientName"
                .Columns("colClientName").Width = 100
                .Columns("ColclientId").DisplayIndex = 6
                .Columns("ColclientId").HeaderText = "clientId"
                .Columns("ColclientId").Width = 100
                .Columns("colsysCNo").DisplayIndex = 7
                .Columns("colsysCNo").HeaderText = "CNo"
                .Columns("colsysCNo").Width = 30
                .Columns("colsysLNo").DisplayIndex = 8
                .Columns("colsysLNo").HeaderText = "LNo"
                .Columns("colsysLNo").Width = 30
                .Columns("colsysTNo").DisplayIndex = 9
                .Columns("colsysTNo").HeaderText = "TNo"
                .Columns("colsysTNo").Width = 30
                .Columns("colsysFlag").DisplayIndex = 10
                .Columns("colsysFlag").HeaderText = "Flag"
                .Columns("colsysFlag").Width = 60
                .Columns("colsystemPath").DisplayIndex = 11
                .Columns("colsystemPath").HeaderText = "systemPath"
                .Columns("colsystemPath").Width = 100
                .Columns("colsystemName").DisplayIndex = 12
                .Columns("colsystemName").HeaderText = "systemName"
                .Columns("colsystemName").Width = 90
                .Columns("colsystemType").DisplayIndex = 13
                .Columns("colsystemType").HeaderText = "systemType"
                .Columns("colsystemType").Width = 90
                .Columns("colentryId").DisplayIndex = 14
                .Columns("colentryId").HeaderText = "entryId"
                .Columns("colentryId").Width = 150
            End With

            ActionURL = ""
            ' The URL is built as ControlFolder + "/" + ValidateList + "?prodNo=" + trimmed
            ' product id. For example, folder "f", page "v" and input " P7 " give "f/v?prodNo=P7".
            ActionURL = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            ActionURL = ActionURL & "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ValidateList", "", "")
            ActionURL = ActionURL & "?"
            ActionURL = ActionURL + "prodNo=" + txtValPId.Text.Trim

            result = cPnl.isaisrunWebFile(ActionURL, "ISAISY20")
            ' The reply is a list of records separated by '#'. Each record is a comma-separated
            ' list of fields.
            webResult = result.Split("#")

            For n = 0 To webResult.Length - 1
                ' Empty entries are skipped, such as the one a trailing '#' leaves at the end of
                ' the split array.
                If webResult(n).Length > 0 Then
                    ' Fields 0 to 14 of a record fill the fifteen columns in order, and any fields
                    ' past the fifteenth are ignored. A record with fewer than fifteen fields
                    ' throws IndexOutOfRangeException, which ends the loop, but the rows added
                    ' before it stay in the grid.
                    DT.Rows.Add(webResult(n).Split(",")(0),
                                webResult(n).Split(",")(1),
                                webResult(n).Split(",")(2),
                                webResult(n).Split(",")(3),
                                webResult(n).Split(",")(4),
                                webResult(n).Split(",")(5),
                                webResult(n).Split(",")(6),
                                webResult(n).Split(",")(7),
                                webResult(n).Split(",")(8),
                                webResult(n).Split(",")(9),
                                webResult(n).Split(",")(10),
                                webResult(n).Split(",")(11),
                                webResult(n).Split(",")(12),
                                webResult(n).Split(",")(13),
                                webResult(n).Split(",")(14))

                End If
            Next

        Catch ex As Exception
            ' Every exception in the method, including malformed records, goes to the shared
            ' handler instead of reaching the caller.
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Shows key/value details for the row selected in dgvValidate, looked up by that row's
    ''' updateDate. It therefore needs btnValidateList_Click to have filled the grid and a row to be
    ''' current.
    ''' </summary>
    Private Sub btnValidateDetail_Click(sender As Object, e As EventArgs) Handles btnValidateDetail.Click
        Dim webResult() As String
        Dim DT As DataTable
        Dim uDate As String
        Dim ActionURL As String
        Dim result As String
        Dim n As Integer

        Try
            DT = New DataTable()

            DT.Columns.Add("Description", GetType(String))
            DT.Columns.Add("Value", GetType(String))

            dgvDetail.DataSource = DT
            With dgvDetail
                .RowsDefaultCellStyle.BackColor = Color.GhostWhite
                .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                ' Kept on for the same reason as in btnValidateList_Click, since the Description
                ' and Value columns below come from generation.
                .AutoGenerateColumns = True

                .Columns("Description").DisplayIndex = 0
                .Columns("Description").HeaderText = "Description"
                .Columns("Description").Width = 90
                .Columns("Value").DisplayIndex = 1
                .Columns("Value").HeaderText = "Value"
                .Columns("Value").Width = 220
            End With

            ' If dgvValidate has no current row, CurrentRow is Nothing and this throws
            ' NullReferenceException, which the Catch routes to the handler with an empty detail
            ' grid.
            uDate = dgvValidate.CurrentRow.Cells("colupdateDate").Value.ToString.Trim

            ActionURL = ""
            ActionURL = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            ActionURL = ActionURL & "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ValidateDetailupdateDate", "", "")
            ActionURL = ActionURL & "?"
            ' The date text is appended as it appears in the cell, trimmed of surrounding spaces.
            ActionURL = ActionURL & "updateDate=" + uDate

            result = cPnl.isaisrunWebFile(ActionURL, "ISAISY20")
            ' Only the first '#'-separated record is used. Its comma-separated parts are each
            ' expected to be "name=value".
            webResult = result.Split("#")(0).Split(",")

            For n = 0 To webResult.Length - 1
                If webResult(n).Length > 0 Then
                    ' Each pair becomes one row. For example, "a=1,b=2" gives rows (a, 1) and (b,
                    ' 2). A part without '=' throws at index 1, and a value that itself contains
                    ' '=' is cut at that character, so "x=1=2" shows as (x, 1).
                    DT.Rows.Add(webResult(n).Split("=")(0),
                                webResult(n).Split("=")(1))

                End If
            Next

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Sends the product id in txtValPId to the ValidateFlagEntry endpoint and shows the server's
    ''' text reply in a message box as it arrives.
    ''' </summary>
    Private Sub btnValidateFlag_Click(sender As Object, e As EventArgs) Handles btnValidateFlag.Click
        Dim strResult As String
        Dim ActionURL As String

        Try
            ' txtUserConfirm is cleared before the request, so it is empty even when the request
            ' fails.
            txtUserConfirm.Text = ""

            ActionURL = ""
            ActionURL = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
            ActionURL = ActionURL & "/" & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "ControlPanel", "ValidateFlagEntry", "", "")
            ActionURL = ActionURL & "?"
            ActionURL = ActionURL + "prodNo=" + txtValPId.Text.Trim


            strResult = cPnl.isaisrunWebFile(ActionURL, "ISAISY20")

            ' The message box title comes from the "messageTitle" entry of galreniaDictionary.
            System.Windows.Forms.MessageBox.Show(strResult, renriZaVariables.galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Maps the checked radio button to a mode word and passes it to PSBList.
    ''' </summary>
    Private Sub btnPSBSearch_Click(sender As Object, e As EventArgs) Handles btnPSBSearch.Click

        Try
            Dim PSBMode As String = ""

            ' The checks run in sequence, so a later checked option overwrites an earlier one.
            ' When none is checked, PSBMode stays "" and PSBList receives an empty mode.
            If rbActivate.Checked Then
                PSBMode = "Activate"
            End If

            If rbACount.Checked Then
                PSBMode = "Count"
            End If

            If rbRegister.Checked Then
                PSBMode = "Register"
            End If


            PSBList(PSBMode)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Private Sub txtSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSearch.TextChanged
        Try
            ' Searching happens only once the user has sorted dgvList by some column. The search
            ' text is matched against that sorted column, and with no sort order typing has no
            ' effect.
            If dgvList.SortedColumn IsNot Nothing Then
                talderexGV.talderexFindString(dgvList, dgvList.SortedColumn.Index, txtSearch.Text)
            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Downloads a fixed list of table dumps, one ".sql" file per table name, from the "localhost"
    ''' configuration section into a local folder, then runs them through updateDB.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pathName As String
        Dim bkPathName As String
        Dim bkFile As String
        Dim tmpDB As String
        Dim downText As String
        Dim myWc As WebClient = Nothing
        Dim fileList = {"virtuemart_categories", "virtuemart_categories_en_gb",
                        "virtuemart_category_categories", "virtuemart_category_medias",
                        "virtuemart_manufacturer_medias", "virtuemart_manufacturercategories",
                        "virtuemart_manufacturercategories_en_gb", "virtuemart_manufacturers",
                        "virtuemart_manufacturers_en_gb", "virtuemart_product_categories",
                        "virtuemart_product_customfields", "virtuemart_product_manufacturers",
                        "virtuemart_product_medias", "virtuemart_product_prices", "virtuemart_product_shoppergroups",
                        "virtuemart_products", "virtuemart_products_en_gb"}
        Dim strResult As String


        Try
            strResult = String.Empty

            ' The script URL is WebPath + "php/" + DownloadFromServer. It is requested and must
            ' return before any file download starts.
            strResult = strResult & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "WebPath", "", "")
            strResult = strResult + "php/"
            strResult = strResult & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEBFiles", "DownloadFromServer", "", "")
            downText = cPnl.isaisrunWebFile(strResult, "IPWEB")

            myWc = New WebClient
            ' The current user's default credentials are sent with each download.
            myWc.Credentials = CredentialCache.DefaultCredentials
            pathName = String.Empty

            ' The remote base is WebPath + "ipdatasync/" + serverDownloadFolder + "/" +
            ' dbSubscript, and the local base is built the same way from SystemPath and
            ' clientDownloadFolder. The table name and ".sql" are appended directly with no
            ' separator, so for "categories" the file becomes base + "categories.sql".
            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "WebPath", "", "")
            pathName = pathName + "ipdatasync/"
            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "serverDownloadFolder", "", "") & "/"
            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "dbSubscript", "", "")

            bkPathName = String.Empty
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "SystemPath", "", "")
            bkPathName = bkPathName + "ipdatasync/"
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "clientDownloadFolder", "", "") & "/"
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "localhost", "dbSubscript", "", "")

            tmpDB = String.Empty
            bkFile = String.Empty

            For Each dBTable As String In fileList
                tmpDB = pathName
                tmpDB = tmpDB + dBTable + ".sql"

                bkFile = bkPathName
                bkFile = bkFile + dBTable + ".sql"

                ' DownloadFile writes each file under the local base path. The first failed
                ' download leaves the loop, and the remaining tables and the updateDB call are
                ' then skipped.
                myWc.DownloadFile(tmpDB, bkFile)
            Next
            ' The last six characters of the local base are dropped, and that shorter path is the
            ' folder updateDB scans. A base shorter than six characters makes Remove throw, which
            ' the Catch handles.
            updateDB(bkPathName.Remove(bkPathName.Length - 6))
            MsgBox("Over!")
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
            If myWc IsNot Nothing Then
                myWc.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like Button1_Click but reads the "IPWEB" section, covers six more order-related
    ''' tables, and uses Basic credentials from configuration instead of default credentials.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim pathName As String
        Dim bkPathName As String
        Dim bkFile As String
        Dim tmpDB As String
        Dim downText As String
        Dim myWc As WebClient = Nothing
        Dim fileList = {"virtuemart_categories", "virtuemart_categories_en_gb",
                        "virtuemart_category_categories", "virtuemart_category_medias",
                        "virtuemart_manufacturer_medias", "virtuemart_manufacturercategories",
                        "virtuemart_manufacturercategories_en_gb", "virtuemart_manufacturers",
                        "virtuemart_manufacturers_en_gb", "virtuemart_product_categories",
                        "virtuemart_product_customfields", "virtuemart_product_manufacturers",
                        "virtuemart_product_medias", "virtuemart_product_prices", "virtuemart_product_shoppergroups",
                        "virtuemart_products", "virtuemart_products_en_gb",
                        "virtuemart_order_calc_rules", "virtuemart_order_histories", "virtuemart_order_items",
                        "virtuemart_order_userinfos", "virtuemart_orders", "virtuemart_orderstates"}
        Dim strResult As String


        Try
            ' This assignment changes the protocol setting for the whole process, not just this
            ' WebClient, and it stays in effect after the method returns.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

            strResult = String.Empty

            strResult = strResult & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "WebPath", "", "")
            strResult = strResult + "php/"
            strResult = strResult & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEBFiles", "DownloadFromServer", "", "")
            downText = cPnl.isaisrunWebFile(strResult, "IPWEB")

            myWc = New WebClient
            Dim userName As String
            Dim passWord As String
            Dim myCache As CredentialCache

            userName = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "userName", "", "")
            passWord = talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "passWord", "", "")

            myCache = New CredentialCache
            ' CredentialCache entries are looked up by URI prefix and authentication type, so
            ' Basic credentials are offered only for requests under the registered URI.
            myCache.Add(New Uri(strResult), "Basic", New NetworkCredential(userName, passWord))

            myWc.Credentials = myCache

            pathName = String.Empty

            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "WebPath", "", "")
            pathName = pathName + "ipdatasync/"
            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "serverDownloadFolder", "", "") & "/"
            pathName = pathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "dbSubscript", "", "")

            bkPathName = String.Empty
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "SystemPath", "", "")
            bkPathName = bkPathName + "ipdatasync/"
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "clientDownloadFolder", "", "") & "/"
            bkPathName = bkPathName & talderexGV.talderexListObject(talderexGV.dlistVersion, "=", "Value", "URL", "IPWEB", "dbSubscript", "", "")

            tmpDB = String.Empty
            bkFile = String.Empty

            For Each dBTable As String In fileList
                tmpDB = pathName
                tmpDB = tmpDB + dBTable + ".sql"
                ' A new cache keyed to each file's own URL replaces the previous one. Each
                ' download therefore carries Basic credentials matching its exact address.
                myCache = New CredentialCache
                myCache.Add(New Uri(tmpDB), "Basic", New NetworkCredential(userName, passWord))
                myWc.Credentials = myCache
                bkFile = bkPathName
                bkFile = bkFile + dBTable + ".sql"

                myWc.DownloadFile(tmpDB, bkFile)
            Next
            updateDB(bkPathName.Remove(bkPathName.Length - 6))
            MsgBox("Over!")
        Catch ex As Exception
            ' Here the exception text is also shown directly to the user before the shared handler
            ' runs.
            MsgBox(ex.Message)
            renriZaVariables.talderexErrorHandler(ex)
        Finally
            If myWc IsNot Nothing Then
                myWc.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs every line of every file in filePath as a separate SQL command. It returns True when
    ''' all files were processed without an exception and False otherwise.
    ''' </summary>
    Public Function updateDB(filePath As String) As Boolean
        Dim retValue As Boolean = False

        Try
            Dim dbTool As talderexDatabaseTools
            dbTool = New talderexDatabaseTools
            Dim result As Integer

            Dim bExit As Boolean = False
            Dim fileLine As Array
            Dim sqlList As String()

            fileLine = New Object() {}

            ' GetFiles returns every file in the folder, not only the downloaded ".sql" files, so
            ' any other file there is executed too.
            sqlList = Directory.GetFiles(filePath)
            For Each sqlFile As String In sqlList
                If My.Computer.FileSystem.FileExists(sqlFile) Then
                    fileLine = File.ReadAllLines(sqlFile)
                End If
                ' Each line is treated as one complete statement, so a statement spread over
                ' several lines would be sent in pieces.
                For I = 0 To fileLine.Length - 1
                    If fileLine(I).Length > 1 Then
                        ' Lines of 0 or 1 characters are skipped. For longer lines the final
                        ' character is removed before execution, so "DELETE FROM t;" is sent as
                        ' "DELETE FROM t".
                        result = dbTool.talderexExecuteSQL(fileLine(I).ToString.Remove(fileLine(I).ToString.Length - 1), 0, False)
                        ' The progress text uses the zero-based line index. For a 10-line file the
                        ' last executed line shows "9 / 10".
                        renriZaVariables.galreniaDictionary("statusString") = I.ToString + " / " + fileLine.Length.ToString
                    End If
                Next
            Next

            retValue = True

            Return retValue

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            ' Statements that ran before the exception stay applied, and False is returned after
            ' the handler runs.
            Return retValue
        Finally

        End Try
    End Function

End Class
