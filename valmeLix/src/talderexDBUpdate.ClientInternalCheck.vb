' Checks a client installation that txtToPath points to and reports what it finds in rtbLog, and
' handles the link that prepares the update form. clientInternalCheck first reads the defaults row
' from the first matching schema. It then gets the client version from the activation file, which
' a company table may override, and uses it to choose a list of transaction codes. Next it counts
' transaction rows dated on or after the default date, checks the client folder for empty files,
' compares the mdiFrmCall dates and logs the results. The link handler fills cmbUpdate once and
' clears rtbLog only when a path has been entered.
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Data
Imports renriZa
Imports renriZa.renriZaVariables

Partial Public Class talderexDBUpdate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the client installation and writes its findings to rtbLog. It returns True only when
    ''' every step finishes. Any exception goes to talderexErrorHandler and the function returns False.
    ''' </summary>
    Public Function clientInternalCheck(ByVal prodNo As String) As Boolean
        ' retBool stays False on every early return and is set True only after the last log line,
        ' so a True result means every step ran.
        Dim talderexDbTools As talderexDatabaseTools = New talderexDatabaseTools
        Dim retBool As Boolean = False

        Dim sysObject As Type
        Dim sysInstance As Object
        Dim talderexFile As String
        Dim talderexList As Object
        Dim talderexObject As Object

        Dim cnFiles As List(Of talderexRAFiles)
        Dim talderexFiles As List(Of talderexRAFiles)
        Dim clientDb As String
        Dim dbQry As String
        Dim dtbTransaction As DataTable
        Dim dtbCompany As DataTable
        Dim dv As Date
        Dim tcount As Integer
        Dim dvalue As String
        Dim dtype As String
        Dim dcount As String
        Dim ipversion As String
        Try
            tcount = 0
            dtbTransaction = New DataTable
            clientDb = String.Empty
            dvalue = Nothing
            dtype = Nothing
            dcount = Nothing
            ipversion = Nothing

            ' prodNo is used only for this length check; any value shorter than five characters
            ' stops the check before any query runs.
            If prodNo.Length < 5 Then
                mdiParentForm.ep1.SetError(lblToPath, "Invalid Product Details!") : txtToPath.Select() : txtToPath.Focus()
                Return retBool
            End If

            ' The defaults table is taken from the first schema present, in this order:
            ' srv_talderex_6500, then talderex_6500, then srv_01_def.
            Dim dbChk As DataTable = talderexDbTools.GetListTable("SELECT TABLE_NAME, TABLE_SCHEMA FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME IN ('talderex_6500_defaults', 'def_6500_defaults', 'def_0000_settings')", 1, False)
            ' The three Select calls below try each schema in turn and stop once clientDb is set.
            ' If no schema matches, clientDb stays empty and the next query names no table.
            Dim dbCheck As DataRow = Nothing
            dbCheck = dbChk.Select("TABLE_SCHEMA = 'srv_talderex_6500'").FirstOrDefault
            If Not dbCheck Is Nothing Then clientDb = String.Concat(dbCheck("TABLE_SCHEMA").ToString, ".", dbCheck("TABLE_NAME").ToString)
            If clientDb = String.Empty Then
                dbCheck = dbChk.Select("TABLE_SCHEMA = 'talderex_6500'").FirstOrDefault
                If Not dbCheck Is Nothing Then clientDb = String.Concat(dbCheck("TABLE_SCHEMA").ToString, ".", dbCheck("TABLE_NAME").ToString)
            End If
            If clientDb = String.Empty Then
                dbCheck = dbChk.Select("TABLE_SCHEMA = 'srv_01_def'").FirstOrDefault
                If Not dbCheck Is Nothing Then clientDb = String.Concat(dbCheck("TABLE_SCHEMA").ToString, ".", dbCheck("TABLE_NAME").ToString)
            End If

            ' Only row 0 of this defaults table is used later, for defvalue, deftype, defcount and
            ' the optional ipversion column.
            dtbTransaction = talderexDbTools.GetListTable(String.Concat("SELECT * FROM ", clientDb), 1, False)
            If dtbTransaction Is Nothing OrElse dtbTransaction.Rows.Count = 0 Then
                mdiParentForm.ep1.SetError(lblToPath, "Invalid Client Details!") : txtToPath.Select() : txtToPath.Focus()
                Return retBool
            End If

            Dim skipTrn As String = String.Empty
            Dim trnArr() As String = Nothing
            ' dv is the cut-off date for the transaction count, so defvalue must parse as a date
            ' or the Catch block returns False.
            dv = CDate(dtbTransaction.Rows(0)("defvalue").ToString)
            Dim tCnt As Integer = 0

            ' The activation type is loaded by reflection and its methods are called by name.
            ' fileTOlist reads the activation file under txtToPath, and systemLineFromList picks
            ' the entry for this machine's name.
            sysObject = talderexGV.galreniaReflection("6517", "activateMethods")
            sysInstance = Activator.CreateInstance(sysObject)
            talderexFile = talderexGV.talderexFileName("activate", DataSource.Files, DataSourceType.FullPath, "talderex", txtToPath.Text)

            Dim actF2l As MethodInfo = sysObject.GetMethod("fileTOlist")
            talderexList = actF2l.Invoke(sysInstance, New Object() {talderexFile})
            talderexObject = sysObject.GetMethod("systemLineFromList").Invoke(sysInstance, New Object() {talderexList, My.Computer.Name})
            ' The fourth ';'-separated field of that entry's clientId becomes the version, unless
            ' the company lookup below finds a usable value.
            clientVersion = talderexObject.clientId.Split(";")(3)

            dtbCompany = New DataTable
            Dim clientId As String = String.Empty
            Dim clientName As String = "01"
            ' The company table name is read from the Infoplus list. Its prefix before the first
            ' underscore names the schema that is checked for the table, so a missing table skips
            ' the company lookup and its two log lines.
            clientId = CStr(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010", "Company", "TableTerminal", "", ""))
            If CType(talderexDbTools.talderexScalarQueryValue(String.Concat("SELECT EXISTS( SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = '", talderexGV.talderexDatabaseName(clientId.Split("_")(0), False, ""), "' AND TABLE_NAME = '", clientId, "')"), False), Boolean) Then
                clientId = String.Concat(talderexGV.talderexDatabaseName(clientId.Split("_")(0), False, ""), ".", clientId)
                ' Backslashes and single quotes in clientCounter are doubled so that the value
                ' stays inside the quoted literal. The same escaping is applied to clientName
                ' below.
                dtbCompany = talderexDbTools.GetListTable(String.Concat("SELECT * FROM ", clientId, " WHERE fldgroup = '", Replace(Replace(clientCounter, "\", "\\"), "'", "''"), "'"), 1, False)
                If Not dtbCompany Is Nothing AndAlso dtbCompany.Rows.Count > 0 Then
                    clientName = dtbCompany.Rows(0).Item("flddescription").ToString
                    clientId = CStr(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0010", "Company", "TableCompany", "", ""))
                    ' Because a String compared with Nothing in VB also matches "", an empty
                    ' fldgroup keeps the version from the activation file, as does a one-character
                    ' value.
                    Dim vCheck As String = CStr(talderexDbTools.talderexScalarDataValue("fldgroup", clientId, String.Concat("fldid = '", Replace(Replace(clientName, "\", "\\"), "'", "''"), "'"), False))
                    If Not (vCheck = Nothing OrElse vCheck.Length < 2) Then
                        clientVersion = vCheck
                    End If
                End If
                rtbWrite(String.Concat("CompanyId - ", clientName), True, True, "rtbLog")
                rtbWrite(String.Concat("Version - ", clientVersion), True, True, "rtbLog")
            End If
            ' Both sides are lower-cased, so the match ignores case: "tx" and "TX" both pick the
            ' TX list. "XX" takes the combined list. Any other code sets an error and returns
            ' False without moving focus to txtToPath.
            Select Case clientVersion.ToLower
                Case "AM".ToLower, "SV".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "95", "97", "J1", "J2", "J4", "T1", "T4"}
                Case "CQ".ToLower
                    trnArr = {"40"}
                Case "DC".ToLower
                    trnArr = {"79", "80", "C3", "C4", "C5"}
                Case "DN".ToLower
                    trnArr = {"33"}
                Case "IT".ToLower
                    trnArr = {"65", "66", "67"}
                Case "MC".ToLower
                    trnArr = {"40", "41", "42", "57", "63", "64", "J7", "J8"}
                Case "MF".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "76", "77", "78", "T1", "T4"}
                Case "OP".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "70", "T1", "T4"}
                Case "PT".ToLower
                    trnArr = {"22", "23", "40", "41", "42", "57", "87", "88", "93"}
                Case "RT".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "75", "T1", "T4"}
                Case "SR".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "T1", "T4"}
                Case "ST".ToLower
                    trnArr = {"40", "41", "42", "57", "83", "84", "85", "86"}
                Case "TL".ToLower
                    trnArr = {"36", "40", "41", "42"}
                Case "TR".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "T1", "T4"}
                Case "TS".ToLower
                    trnArr = {"40", "41", "42", "58", "59", "81", "82"}
                Case "TT".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "71", "T1", "T4"}
                Case "TX".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "68", "69", "89", "90", "91", "92", "T1", "T4"}
                Case "ZB".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "40", "41", "42", "72", "73", "74", "T1", "T4"}
                Case "XX".ToLower
                    trnArr = {"20", "21", "22", "23", "24", "33", "40", "41", "42", "58", "59", "68", "69", "70", "71", "72", "73", "74", "75", "76", "77", "78",
                              "81", "82", "83", "84", "85", "86", "87", "88", "89", "90", "91", "92", "93", "97", "J1", "J2", "J4", "J7", "J8", "T1", "T4"}
                Case Else
                    mdiParentForm.ep1.SetError(lblToPath, "Invalid Version Details!")
                    Return retBool
            End Select

            ' The filter keeps rows whose mdate is on or after the default date, written as
            ' yyyy-MM-dd text.
            dbQry = String.Concat("mdate >= '", Format(dv, "yyyy-MM-dd"), "'")
            cnFiles = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("client", DataSource.Files, DataSourceType.FullPath, "", txtToPath.Text))
            ' SkipTrntype is a comma-separated list from the client file. A code is skipped only
            ' when a split entry equals it exactly, so "40,41" excludes 40 and 41 from the count.
            Dim skipList As String = talderexGV.talderexListObject(cnFiles, "=", "Value", "0000", "", "", "", "SkipTrntype").ToString.Trim
            Dim skipArr() As String = skipList.Split(",")
            For Each itm In trnArr
                ' The master table name for each code is resolved before the skip test, and its
                ' prefix before the underscore selects the schema. Only codes that are not skipped
                ' add their COUNT(*) to tCnt.
                skipTrn = CStr(talderexGV.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", itm, "", "TableMaster", "", ""))
                skipTrn = String.Concat(talderexGV.talderexDatabaseName(skipTrn.Split("_")(0), False, ""), ".", skipTrn)
                If Not skipArr.Contains(itm) Then
                    tCnt += talderexDbTools.talderexScalarDataValue("COUNT(*)", skipTrn, dbQry, False)
                End If
            Next
            Dim talderexPath As String = String.Empty
            talderexFiles = talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("initialize", DataSource.Application, DataSourceType.FullPath, "", txtToPath.Text))
            ' The client path is lower-cased before the existence check. If the folder is missing,
            ' the check stops before the user files are scanned.
            talderexPath = talderexGV.talderexListObject(talderexFiles, "=", "Value", "talderexPath", "clientpath", "", "", "").ToLower
            If Not Directory.Exists(talderexPath) Then
                mdiParentForm.ep1.SetError(lblToPath, "Invalid Client Path!") : txtToPath.Select() : txtToPath.Focus()
                Return retBool
            End If

            talderexPath += "\01660\"
            ' userArr starts empty with an upper bound of -1, and each zero-length file grows it
            ' by one, so its Length is the number of empty files.
            Dim userArr(-1) As String
            For Each itm In Directory.GetFiles(talderexPath)
                If FileLen(itm) > 0 Then
                Else
                    ReDim Preserve userArr(UBound(userArr) + 1)
                    userArr(UBound(userArr)) = itm
                End If
            Next
            ' Nothing is logged when the folder has no zero-length files.
            If userArr.Length > 0 Then rtbWrite(String.Concat("Invalid  Users - ", CStr(userArr.Length)), True, True, "rtbLog")

            ' Select() with no filter returns the rows in table order, so FirstOrDefault here is
            ' the same row 0 that supplied dv.
            dvalue = Format(CDate(dtbTransaction.Select().FirstOrDefault().Item("defvalue").ToString), "yyyy-MM-dd")
            dtype = dtbTransaction.Select().FirstOrDefault().Item("deftype").ToString
            dcount = dtbTransaction.Select().FirstOrDefault().Item("defcount").ToString
            ' Older defaults tables without an ipversion column leave ipversion as Nothing, and
            ' the log line then shows only its label.
            If dtbTransaction.Columns.Contains("ipversion") Then
                ipversion = dtbTransaction.Select().FirstOrDefault().Item("ipversion").ToString
            End If

            ' dateCheck counts the days from defvalue to mdiFrmCall(3). A result of zero or more
            ' means that date is on or after the default date and logs "Update Pending".
            Dim dateCheck As String = DateDiff(DateInterval.Day, CType(dtbTransaction.Select().FirstOrDefault().Item("defvalue").ToString, Date), CType(mdiFrmCall(3), Date))
            ' talderexYr counts the days from mdiFrmCall(3) to the expiry date in mdiFrmCall(7).
            ' For example, 20 days, or any negative value, is at most 30 and logs the warranty
            ' lines.
            Dim talderexYr As String = DateDiff(DateInterval.Day, CType(mdiFrmCall(3), Date), CType(mdiFrmCall(7), Date))
            If CType(talderexYr, Double) <= 30 Then
                rtbWrite("Warranty Expired", True, True, "rtbLog")
                rtbWrite(String.Concat("Contract - ", mdiFrmCall(8)), True, True, "rtbLog")
                rtbWrite(String.Concat("Expiry Date - ", mdiFrmCall(7)), True, True, "rtbLog")
            End If
            If CType(dateCheck, Double) >= 0 Then
                rtbWrite("Update Pending", True, True, "rtbLog")
            End If
            rtbWrite(String.Concat("EType - ", dtype), True, True, "rtbLog")
            rtbWrite(String.Concat("DValue - ", dvalue), True, True, "rtbLog")
            rtbWrite(String.Concat("DCount - ", dcount), True, True, "rtbLog")
            rtbWrite(String.Concat("TCount - ", CStr(tCnt)), True, True, "rtbLog")
            rtbWrite(String.Concat("IPVersion - ", ipversion), True, True, "rtbLog")
            retBool = True
            Return retBool
        Catch ex As Exception
            ' Any exception, including a failed date conversion or a missing column, is passed to
            ' the handler, and the function then returns False.
            talderexErrorHandler(ex)
        Finally

        End Try
        Return retBool
    End Function

    Private Sub lnklblClientUpdate_Font_7_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnklblClientUpdate_Font_7.LinkClicked
        Dim talderexFile As String

        Try
            ' The panel key is the sender's name before its first underscore, so this link yields
            ' "lnklblClientUpdate".
            linkClickedStr = CStr(CType(sender, LinkLabel).Name.Split("_")(0))
            tcSet(linkClickedStr)

            ' The choices are added only while the combo is empty, so repeated clicks do not add
            ' them twice.
            If cmbUpdate.Items.Count = 0 Then
                cmbUpdate.Items.Add("Client Update")
                cmbUpdate.Items.Add("Menu Update")
                cmbUpdate.Items.Add("Product Verify")
                cmbUpdate.Items.Add("Resolve Aging Offset")
                cmbUpdate.Items.Add("Verify Ledger Detail")
                cmbUpdate.Items.Add("Update Ledger Detail")
                cmbUpdate.Items.Add("Set Inventory Input VAT")
                cmbUpdate.Items.Add("Set Inventory Output VAT")
                cmbUpdate.Items.Add("Regenerate Terminals")
                cmbUpdate.Items.Add("Create User")
                cmbUpdate.Items.Add("Grant User")
                cmbUpdate.Items.Add("Update System Date")
                cmbUpdate.Items.Add("Reset Post Sync Flag")
                cmbUpdate.Items.Add("Terminal Initialize")
                cmbUpdate.Items.Add("Terminal Update")
                cmbUpdate.Items.Add("Transaction Post/ Cancel Status Update")
            End If

            ' Any earlier error on lblToPath is cleared first, so only the empty-path message
            ' below can remain.
            mdiParentForm.ep1.SetError(lblToPath, "")
            ' The double negative is true only when txtToPath is empty. In that case the handler
            ' returns with rtbLog left as it was.
            If Not txtToPath.TextLength <> 0 Then
                talderexFile = String.Empty
                mdiParentForm.ep1.SetError(lblToPath, "Select Client Infoplus Location!") : txtToPath.Select() : txtToPath.Focus()
                Return
            End If
            rtbLog.Text = ""
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub
End Class
