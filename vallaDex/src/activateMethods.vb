Option Explicit On

Imports System.IO
Imports renriZa.renriZaVariables

Public Class activateMethods

    ''' <summary>
    ''' Shared helper instance used by every method here for configuration lookups, database and
    ''' file name building and the noToAlphabet conversion of client ids.
    ''' </summary>
    Dim talderexGV As New renriZa.renriZaVariables()

#Region "internal activate check"

    ''' <summary>
    ''' Returns True only when the transaction volume since the settings row's defvalue date has
    ''' reached defcount and the stored altcount has too. Several branches end the whole process
    ''' with exit code 0 instead of returning: a product number shorter than 5 characters, no
    ''' matching settings row, or a stored sysvalue that is not earlier than the current time. Any
    ''' exception goes to talderexErrorHandler and returns False.
    ''' </summary>
    Public Function internalCheck(ByVal prodNo As String) As Boolean
        Dim dbTools As New renriZa.talderexDatabaseTools()
        Dim rtnFlag As Boolean = False

        Try
            Dim dbName As String
            Dim dtSettings As DataTable
            Dim execResult As Integer
            Dim tableSettings As String
            Dim dateFilter As String
            Dim defDate As Date
            Dim skipTypes() As String
            Dim tableMaster As String
            Dim totalCount As Integer
            Dim trnTypes() As String
            Dim internalValue As String

            execResult = 0
            dtSettings = New DataTable()
            dbName = talderexGV.talderexDatabaseName("talderex", False, "")
            ' The settings table name comes from the Infoplus list under key "0000" and is
            ' qualified with the talderex database name, giving "db.table".
            tableSettings = CStr(dbName & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "TableSettings", "", ""))

            ' Substring(0, 5) below needs at least five characters, so shorter input ends the
            ' process before the query runs.
            If prodNo.Length < 5 Then System.Environment.Exit(0)

            ' Only the first five characters of prodNo select the row. Backslashes are doubled and
            ' single quotes doubled before they are placed inside the quoted literal.
            dtSettings = dbTools.GetListTable("SELECT * FROM " & tableSettings & " WHERE defid = '" & prodNo.Substring(0, 5).Replace("\", "\\").Replace("'", "''") & "'", 1, False)

            If Not dtSettings Is Nothing AndAlso dtSettings.Rows.Count > 0 Then

                ' Both sides are strings in "yyyy-MM-dd HH:mm:ss" form, whose fixed-width,
                ' largest-unit-first layout makes ordinal string order match time order. A stored
                ' value at or after now stops the process; otherwise sysvalue is advanced to now.
                If dtSettings.Rows(0)("sysvalue").ToString() < Format(Now, "yyyy-MM-dd HH:mm:ss") Then
                    execResult = dbTools.talderexExecuteSQL("UPDATE " & tableSettings & " SET sysvalue = '" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'", 0, False)
                Else
                    System.Environment.Exit(0)
                End If

                tableMaster = String.Empty
                trnTypes = Nothing
                ' CDate throws on an unparseable defvalue, which sends control to the Catch and
                ' returns False after sysvalue has already been updated.
                defDate = CDate(dtSettings.Rows(0)("defvalue").ToString())
                totalCount = 0

                ' Both the dictionary value and each case label are lowercased, so the version
                ' match ignores case. Each version maps to its own fixed list of transaction type
                ' codes whose tables are counted below.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower()
                    Case "AM".ToLower(), "SV".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "95", "97", "J1", "J2", "J4", "T1", "T4"}
                    Case "CQ".ToLower()
                        trnTypes = New String() {"40"}
                    Case "DC".ToLower()
                        trnTypes = New String() {"79", "80", "C3", "C4", "C5"}
                    Case "DN".ToLower()
                        trnTypes = New String() {"33"}
                    Case "IT".ToLower()
                        trnTypes = New String() {"65", "66", "67"}
                    Case "MC".ToLower()
                        trnTypes = New String() {"40", "41", "42", "57", "63", "64", "J7", "J8"}
                    Case "MF".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "76", "77", "78", "T1", "T4"}
                    Case "OP".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "70", "T1", "T4"}
                    Case "PT".ToLower()
                        trnTypes = New String() {"22", "23", "40", "41", "42", "57", "87", "88", "93"}
                    Case "RT".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "75", "T1", "T4"}
                    Case "SR".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "T1", "T4"}
                    Case "ST".ToLower()
                        trnTypes = New String() {"40", "41", "42", "57", "83", "84", "85", "86"}
                    Case "TL".ToLower()
                        trnTypes = New String() {"36", "40", "41", "42"}
                    Case "TR".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "T1", "T4"}
                    Case "TS".ToLower()
                        trnTypes = New String() {"40", "41", "42", "58", "59", "81", "82"}
                    Case "TT".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "71", "T1", "T4"}
                    Case "TX".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "68", "69", "89", "90", "91", "92", "T1", "T4"}
                    Case "ZB".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "72", "73", "74", "T1", "T4"}
                    Case "XX".ToLower()
                        trnTypes = New String() {"20", "21", "22", "23", "24", "33", "40", "41", "42", "58", "59", "68", "69", "70", "71", "72", "73", "74", "75", "76", "77", "78", "81", "82", "83", "84", "85", "86", "87", "88", "89", "90", "91", "92", "93", "97", "J1", "J2", "J4", "J7", "J8", "T1", "T4"}
                    ' An unlisted version returns False here, after sysvalue was already written
                    ' above.
                    Case Else
                        Return rtnFlag
                End Select

                dateFilter = "mdate >= '" & Format(defDate, "yyyy-MM-dd") & "'"
                ' SkipTrntype is one comma-separated string. Only the whole string is trimmed, so
                ' an entry written with a space after a comma, such as " 40", will not equal "40"
                ' in the Contains test below.
                skipTypes = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "0000", "", "", "", "SkipTrntype").ToString().Trim().Split(New Char() {","c})

                ' For each transaction type, the master table name comes from the Infoplus list.
                ' Its database name is looked up from the part before the first underscore, so a
                ' table "abc_master" is queried as abc-database.abc_master.
                For Each trnType As String In trnTypes
                    tableMaster = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", trnType, "", "TableMaster", "", ""))
                    tableMaster = talderexGV.talderexDatabaseName(tableMaster.Split(New Char() {"_"c})(0), False, "") & "." & tableMaster
                    ' Skipped types add nothing. Every other type adds its COUNT(*) of rows with
                    ' mdate on or after defDate. For example, with types {"40","41"} and skip
                    ' "41", only the "40" table is counted.
                    If Not skipTypes.Contains(trnType) Then
                        totalCount = CInt(totalCount + dbTools.talderexScalarDataValue("COUNT(*)", tableMaster, dateFilter, False))
                    End If
                Next

                ' defcount is stored as text and converted with CDbl for this numeric comparison.
                If totalCount >= CDbl(dtSettings.Rows(0)("defcount").ToString()) Then
                    ' Before 14:00 local time, altcount is raised to defcount only when it is
                    ' lower. From 14:00 onward, every call that reaches this point adds one to
                    ' altcount.
                    If Now.Hour < 14 Then
                        If dtSettings.Rows(0)("altcount").ToString() < dtSettings.Rows(0)("defcount").ToString() Then
                            execResult = dbTools.talderexExecuteSQL("UPDATE " & tableSettings & " SET altcount = '" & dtSettings.Rows(0)("defcount").ToString() & "'", 0, False)
                        End If
                    Else
                        execResult = dbTools.talderexExecuteSQL("UPDATE " & tableSettings & " SET altcount = altcount + 1", 0, False)
                    End If
                    ' This compares the altcount and defcount values read at the start of the
                    ' call, so the UPDATE statements just issued do not affect the result of this
                    ' call. The comparison is between the two strings, not numbers.
                    If dtSettings.Rows(0)("altcount").ToString() >= dtSettings.Rows(0)("defcount").ToString() Then
                        rtnFlag = True
                    End If
                End If

                ' The global flag and value are written only on success. On False, any earlier
                ' InternalFlag or InternalValue in the dictionary is left untouched.
                If rtnFlag Then
                    renriZa.renriZaVariables.galreniaDictionary("InternalFlag") = CStr(rtnFlag)
                    renriZa.renriZaVariables.galreniaDictionary("InternalValue") = dtSettings.Rows(0)("deftype").ToString()
                    internalValue = renriZa.renriZaVariables.galreniaDictionary("InternalValue")
                    ' deftype is accepted only when it is exactly one of the ten four-digit
                    ' strings "0001" through "0010". Anything else, including extra spaces, is
                    ' replaced by "INVALID".
                    If internalValue = "0001" OrElse internalValue = "0002" OrElse internalValue = "0003" OrElse internalValue = "0004" OrElse internalValue = "0005" OrElse internalValue = "0006" OrElse internalValue = "0007" OrElse internalValue = "0008" OrElse internalValue = "0009" OrElse internalValue = "0010" Then
                    Else
                        renriZa.renriZaVariables.galreniaDictionary("InternalValue") = "INVALID"
                    End If
                End If
            Else
                System.Environment.Exit(0)
            End If

            Return rtnFlag

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnFlag
        End Try
    End Function

#End Region

#Region "ux to srv"

    ''' <summary>
    ''' Serialises two items into one comma-separated message. Field 0 is
    ''' "_systemName~_processFlag", and fields 1 to 17 are "server value~client value" pairs in a
    ''' fixed order that arrayTOitemList reads back by index. A value that itself contains a comma
    ''' or "~" shifts every later field when parsed. For example, procIds "A" and "B" give field 1
    ''' "A~B". On an exception the result is Nothing.
    ''' </summary>
    Public Function itemTOstring(ByVal _systemName As String, ByVal _processFlag As String, ByVal _itemSrv As galreniaActivateItem, ByVal _itemCli As galreniaActivateItem) As String
        Dim rtnVal As String = Nothing
        Try

            rtnVal = _systemName & "~" & _processFlag & ","
            rtnVal &= _itemSrv.procId & "~" & _itemCli.procId & ","
            rtnVal &= _itemSrv.sigId & "~" & _itemCli.sigId & ","
            rtnVal &= _itemSrv.basId & "~" & _itemCli.basId & ","
            rtnVal &= _itemSrv.tempId & "~" & _itemCli.tempId & ","
            rtnVal &= _itemSrv.regId & "~" & _itemCli.regId & ","
            rtnVal &= _itemSrv.sysCNo & "~" & _itemCli.sysCNo & ","
            rtnVal &= _itemSrv.sysLNo & "~" & _itemCli.sysLNo & ","
            rtnVal &= _itemSrv.sysTNo & "~" & _itemCli.sysTNo & ","
            rtnVal &= _itemSrv.sysFlag & "~" & _itemCli.sysFlag & ","
            rtnVal &= _itemSrv.prodNo & "~" & _itemCli.prodNo & ","
            rtnVal &= _itemSrv.clientName & "~" & _itemCli.clientName & ","
            rtnVal &= _itemSrv.clientId & "~" & _itemCli.clientId & ","
            rtnVal &= _itemSrv.updateDate & "~" & _itemCli.updateDate & ","
            rtnVal &= _itemSrv.systemName & "~" & _itemCli.systemName & ","
            rtnVal &= _itemSrv.systemPath & "~" & _itemCli.systemPath & ","
            rtnVal &= _itemSrv.systemType & "~" & _itemCli.systemType & ","
            rtnVal &= _itemSrv.entryId & "~" & _itemCli.entryId

            Return rtnVal

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function

    ''' <summary>
    ''' Parses the message built by itemTOstring. Field 0 is ignored. The part before each "~" fills
    ''' the first list entry, and the part after it fills the second. So after a round trip, entry 0
    ''' holds the values of itemTOstring's _itemSrv argument and entry 1 those of _itemCli, whatever
    ''' the local variable names say. Fewer than 18 fields, or a field without "~", raises an index
    ''' error that is caught, and the method returns Nothing.
    ''' </summary>
    Public Function arrayTOitemList(ByVal _itemArray As String) As List(Of galreniaActivateItem)
        Dim rtnList As Object = Nothing

        Try

            Dim rtnItemList As New List(Of galreniaActivateItem)()

            Dim itmSystemSrv As New galreniaActivateItem()
            Dim itmSystemCli As New galreniaActivateItem()

            Dim itmArr() As String = _itemArray.ToString().Split(New Char() {","c})



            itmSystemCli.procId = itmArr(1).Split(New Char() {"~"c})(0)
            itmSystemCli.sigId = itmArr(2).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.basId = itmArr(3).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.tempId = itmArr(4).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.regId = itmArr(5).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.sysCNo = itmArr(6).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.sysLNo = itmArr(7).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.sysTNo = itmArr(8).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.sysFlag = itmArr(9).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.prodNo = itmArr(10).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.clientName = itmArr(11).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.clientId = itmArr(12).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.updateDate = itmArr(13).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.systemName = itmArr(14).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.systemPath = itmArr(15).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.systemType = itmArr(16).ToString().Split(New Char() {"~"c})(0)
            itmSystemCli.entryId = itmArr(17).ToString().Split(New Char() {"~"c})(0)


            itmSystemSrv.procId = itmArr(1).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.sigId = itmArr(2).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.basId = itmArr(3).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.tempId = itmArr(4).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.regId = itmArr(5).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.sysCNo = itmArr(6).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.sysLNo = itmArr(7).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.sysTNo = itmArr(8).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.sysFlag = itmArr(9).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.prodNo = itmArr(10).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.clientName = itmArr(11).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.clientId = itmArr(12).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.updateDate = itmArr(13).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.systemName = itmArr(14).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.systemPath = itmArr(15).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.systemType = itmArr(16).ToString().Split(New Char() {"~"c})(1)
            itmSystemSrv.entryId = itmArr(17).ToString().Split(New Char() {"~"c})(1)

            rtnItemList.Add(itmSystemCli)
            rtnItemList.Add(itmSystemSrv)

            rtnList = rtnItemList
            Return DirectCast(rtnList, List(Of galreniaActivateItem))
        Catch ex As Exception
            talderexErrorHandler(ex) : Return DirectCast(rtnList, List(Of galreniaActivateItem))
        End Try
    End Function



    ''' <summary>
    ''' Identity match: procId, sigId, basId, tempId, regId and systemName must be exactly equal
    ''' (case-sensitive), and systemPath must match after trimming and lowercasing. The number,
    ''' flag, product, client and date fields are not compared. Null paths throw and are caught,
    ''' returning False.
    ''' </summary>
    Public Function verifySystemDetail(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        Dim rtnVal As Boolean = False

        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.tempId = sysDet2.tempId Then
                            If sysDet1.regId = sysDet2.regId Then
                                If sysDet1.systemName = sysDet2.systemName Then
                                    If sysDet1.systemPath.ToString().Trim().ToLower() = sysDet2.systemPath.ToString().Trim().ToLower() Then
                                        rtnVal = True
                                    Else
                                        MsgBox(sysDet1.systemPath.ToString().Trim())
                                        MsgBox(sysDet2.systemPath.ToString().Trim())
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return rtnVal

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function

    ''' <summary>
    ''' Looser match used to find an already-activated slot: tempId and regId are not compared. This
    ''' lets a machine whose other ids changed still reuse its slot.
    ''' </summary>
    Public Function verifyExistingActivate(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        Dim rtnVal As Boolean = False

        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.systemName = sysDet2.systemName Then
                            If sysDet1.systemPath.ToString().Trim().ToLower() = sysDet2.systemPath.ToString().Trim().ToLower() Then
                                rtnVal = True
                            End If
                        End If
                    End If
                End If
            End If

            Return rtnVal

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function

    ''' <summary>
    ''' True only when every identity field equals the fixed literal shown. ClientActivateRequest
    ''' uses this to pick a CLIENT slot that has not yet been given a machine's details. Exceptions
    ''' are swallowed and return False.
    ''' </summary>
    Public Function verifyNewActivate(ByRef sysDet1 As galreniaActivateItem) As Boolean
        Dim rtnVal As Boolean = False

        Try
            If sysDet1.procId = "dip" Then
                If sysDet1.sigId = "dis" Then
                    If sysDet1.basId = "dib" Then
                        If sysDet1.tempId = "dit" Then
                            If sysDet1.regId = "dir" Then
                                If sysDet1.systemName = "name" Then
                                    If sysDet1.systemPath = "path" Then
                                        rtnVal = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return rtnVal
        Catch ex As Exception
        End Try

        Return rtnVal
    End Function

    ''' <summary>
    ''' Builds a new CLIENT line: the five ids, systemPath and systemName come from cliDet, while
    ''' the number, flag, product and client fields come from srvDet. updateDate is a 14-digit local
    ''' timestamp in "yyyyMMddHHmmss" form, and entryId is the caller's value. Returns Nothing if
    ''' either argument is Nothing.
    ''' </summary>
    Public Function createSystemLinesClientFiles(ByRef srvDet As galreniaActivateItem, ByRef cliDet As galreniaActivateItem, ByVal entryId As String) As galreniaActivateItem

        Try

            Dim itmSystemCli As New galreniaActivateItem()

            itmSystemCli.procId = cliDet.procId
            itmSystemCli.sigId = cliDet.sigId
            itmSystemCli.basId = cliDet.basId
            itmSystemCli.tempId = cliDet.tempId
            itmSystemCli.regId = cliDet.regId
            itmSystemCli.sysCNo = srvDet.sysCNo
            itmSystemCli.sysLNo = srvDet.sysLNo
            itmSystemCli.sysTNo = srvDet.sysTNo
            itmSystemCli.sysFlag = srvDet.sysFlag
            itmSystemCli.prodNo = srvDet.prodNo
            itmSystemCli.clientName = srvDet.clientName
            itmSystemCli.clientId = srvDet.clientId
            itmSystemCli.updateDate = Now.ToString("yyyyMMddHHmmss")
            itmSystemCli.systemPath = cliDet.systemPath
            itmSystemCli.systemName = cliDet.systemName
            itmSystemCli.systemType = "CLIENT"
            itmSystemCli.entryId = entryId

            Return itmSystemCli
        Catch ex As Exception
            talderexErrorHandler(ex) : Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Wrapper that reads activation items from the registry path via galreniaSystemPara. On an
    ''' exception it returns Nothing.
    ''' </summary>
    Public Function registryTOlist(ByVal _regPath As String) As List(Of galreniaActivateItem)
        Dim rtnList As List(Of galreniaActivateItem) = Nothing

        Try
            Dim itmSysReg As New galreniaSystemPara()
            rtnList = itmSysReg.registryParaRead(_regPath)
            Return rtnList
        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnList
        End Try
    End Function

    ''' <summary>
    ''' Because rtnList starts as an empty list, a read that throws yields an empty list rather than
    ''' Nothing. Callers that test Count rely on this. A Nothing result is still possible if
    ''' systemParaRead itself returns Nothing.
    ''' </summary>
    Public Function fileTOlist(ByVal _filePath As String) As List(Of galreniaActivateItem)
        Dim rtnList As New List(Of galreniaActivateItem)()

        Try


            rtnList = galreniaActivateItem.systemParaRead(_filePath)

            Return rtnList
        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnList
        End Try
    End Function
    ''' <summary>
    ''' Always returns Nothing. Write errors are reported only through talderexErrorHandler.
    ''' </summary>
    Public Function listTOfile(ByVal _filePath As String, ByVal _itemList As List(Of galreniaActivateItem)) As Object
        Try

            galreniaActivateItem.systemParaWrite(_filePath, _itemList)
            Return Nothing
        Catch ex As Exception
            talderexErrorHandler(ex) : Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns this machine's current activation item from galreniaSystemPara.sysPara, or Nothing
    ''' if that throws. INFOsaisValidation treats the result as the reference identity.
    ''' </summary>
    Public Function itemSystemDetail(Optional ByVal initPathOf As String = "") As galreniaActivateItem

        Try

            Dim itmSysReg As New galreniaSystemPara()
            Dim itmSystemSrv As New galreniaActivateItem()

            itmSystemSrv = itmSysReg.sysPara(initPathOf)

            Return itmSystemSrv
        Catch ex As Exception
            talderexErrorHandler(ex) : Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' List.Find returns the first item whose systemName matches exactly (case-sensitive), or
    ''' Nothing when none does. A Nothing list throws inside Try, and the method also returns
    ''' Nothing.
    ''' </summary>
    Public Function systemLineFromList(ByVal itemList As List(Of galreniaActivateItem), ByVal systemName As String) As galreniaActivateItem


        Try

            Dim tmpSysItm As New galreniaActivateItem()
            tmpSysItm = itemList.Find(Function(x) x.systemName = systemName)
            Return tmpSysItm

        Catch ex As Exception
            talderexErrorHandler(ex) : Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Product number taken from the first entry of the activate file. An empty list makes
    ''' itmList(0) throw, and the method then returns Nothing instead of an empty string.
    ''' </summary>
    Public Function productNo() As String

        Try


            Dim rtnPN As String = String.Empty
            Dim itmList As New List(Of galreniaActivateItem)()
            Dim tmpPathFile As String = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
            If Not tmpPathFile Is Nothing Then
                itmList = fileTOlist(tmpPathFile)
            End If
            If Not itmList Is Nothing Then
                rtnPN = itmList(0).prodNo
            End If
            Return rtnPN


        Catch ex As Exception
            talderexErrorHandler(ex) : Return Nothing
        End Try
    End Function

#End Region

#Region "srv to client"

    ''' <summary>
    ''' Runs staged checks and returns the name of the last stage reached. Possible results:
    ''' "Invalid", "PathFileOk", "AllFilesOk", "listPathFile", "listSystemFile", "listRegFile",
    ''' "ValidateClientWithServer" or "ServerOk". The empty string means an exception occurred, for
    ''' example when the machine's own detail is Nothing. Each stage runs only if runFlag is True
    ''' after the previous one, and clears runFlag before testing.
    ''' </summary>
    Public Function INFOsaisValidation(Optional ByVal filePathOf As String = "") As String
        Dim rtnString As String = String.Empty
        ' The decryptor's key is read from the Infoplus list at construction, outside the Try, so
        ' a failure here is not caught by this method.
        Dim crypt As New renriZa.talderexCrypt(CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", "")))
        Try
            Dim srcFilePath As String = ""
            Dim allPI, allSI, regPI, allLine, srvPI As New List(Of galreniaActivateItem)
            Dim tmpSysLine As New galreniaActivateItem
            Dim tmpSysLine2, tmpSysLine3, tmpSysLine4 As galreniaActivateItem
            Dim prodID As String = ""
            Dim checkStatus As String = "Invalid"
            Dim runFlag As Boolean = False

            tmpSysLine = itemSystemDetail(filePathOf)

            If runFlag = True Then
                runFlag = False
                If Not tmpSysLine Is Nothing Then
                    runFlag = True
                End If
            End If

            'step 0
            'check system detail from actsrvfile


            srcFilePath = talderexGV.talderexFileName("activate", 2, 2, "talderex", filePathOf)
            ' The activate file's entry for this machine's systemName supplies prodID: the first
            ' ";" segment of clientId, passed through noToAlphabet. It also sets the global
            ' productId.
            allPI = fileTOlist(srcFilePath)
            If Not allPI Is Nothing Then

                tmpSysLine2 = systemLineFromList(allPI, tmpSysLine.systemName)

                If Not tmpSysLine2 Is Nothing Then
                    prodID = talderexGV.noToAlphabet(tmpSysLine2.clientId.Split(New Char() {";"c})(0))

                    renriZa.renriZaVariables.galreniaDictionary("productId") = tmpSysLine2.prodNo
                    runFlag = True
                    checkStatus = "PathFileOk"
                End If
            End If

            'step 1
            'check system detail from actregfile
            If runFlag = True Then
                runFlag = False

                ' Configured names have the form "prefix,suffix", and the lowercased prodID is
                ' inserted between the two parts. For example, "a,.b" with prodID "XY" gives
                ' "axy.b". Step 1 fails if the registry read returns Nothing.
                srcFilePath = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", ""))
                srcFilePath = srcFilePath.Split(New Char() {","c})(0) & prodID.ToLower() & srcFilePath.Split(New Char() {","c})(1)

                regPI = registryTOlist(srcFilePath)
                If Not regPI Is Nothing Then
                    runFlag = True
                End If
            End If

            'step 2
            'check system detail from actsysfile
            If runFlag = True Then
                runFlag = False

                srcFilePath = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", ""))
                srcFilePath = srcFilePath.Split(New Char() {","c})(0) & prodID.ToLower() & srcFilePath.Split(New Char() {","c})(1)
                ' The system file is resolved under the Windows System32 folder. Its read
                ' succeeding is what moves the status to "AllFilesOk".
                srcFilePath = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), srcFilePath)
                allSI = fileTOlist(srcFilePath)
                If Not allSI Is Nothing Then
                    runFlag = True
                    checkStatus = "AllFilesOk"
                End If
            End If

            'step 3
            'verify system detail

            If runFlag = True Then
                runFlag = False
                If Not allPI Is Nothing Then

                    ' Each of the three sources (activate file, system file, registry) must
                    ' contain a line for this machine's systemName that passes verifySystemDetail
                    ' against the live machine detail.
                    tmpSysLine2 = systemLineFromList(allPI, tmpSysLine.systemName)
                    If Not tmpSysLine2 Is Nothing Then
                        If verifySystemDetail(tmpSysLine, tmpSysLine2) Then

                            runFlag = True
                            checkStatus = "listPathFile"
                        End If
                    End If
                End If
            End If
            If runFlag = True Then
                runFlag = False
                If Not allSI Is Nothing Then
                    tmpSysLine3 = systemLineFromList(allSI, tmpSysLine.systemName)
                    If Not tmpSysLine3 Is Nothing Then
                        If verifySystemDetail(tmpSysLine, tmpSysLine3) Then

                            runFlag = True
                            checkStatus = "listSystemFile"
                        End If
                    End If
                End If
            End If

            If runFlag = True Then
                runFlag = False
                If Not regPI Is Nothing Then
                    tmpSysLine4 = systemLineFromList(regPI, tmpSysLine.systemName)
                    If Not tmpSysLine4 Is Nothing Then
                        If verifySystemDetail(tmpSysLine, tmpSysLine4) Then

                            runFlag = True
                            checkStatus = "listRegFile"
                        End If
                    End If
                End If
            End If
            If runFlag = True Then
                checkStatus = "ValidateClientWithServer"
            End If
            'step 4
            'check activate servers signature

            If runFlag = True Then
                runFlag = False
                ' The first two lines of each source must also match each other under
                ' verifySystemDetail. Lists with fewer than two entries throw, and the method
                ' returns the empty string.
                If verifySystemDetail(allPI(0), allPI(1)) Then
                    runFlag = True
                End If
            End If
            If runFlag = True Then
                runFlag = False
                If verifySystemDetail(allSI(0), allSI(1)) Then
                    runFlag = True
                End If
            End If
            If runFlag = True Then
                runFlag = False
                If verifySystemDetail(regPI(0), regPI(1)) Then
                    runFlag = True
                End If
            End If
            If runFlag = True Then
                runFlag = False
                ' The licence file is compared line by line with the server activate file, and
                ' every index must match. srvPI needs at least as many entries as allLine;
                ' otherwise the index error is caught and the method returns "". Either list being
                ' empty leaves runFlag False.
                srcFilePath = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", ""))
                srcFilePath = srcFilePath.Split(New Char() {","c})(0) & prodID.ToLower() & srcFilePath.Split(New Char() {","c})(1)
                srcFilePath = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), srcFilePath)

                allLine = fileTOlist(srcFilePath)

                srcFilePath = talderexGV.talderexFileName("activate", 1, 2, "talderex", filePathOf)
                srvPI = fileTOlist(srcFilePath)

                If Not srvPI Is Nothing Then
                    If srvPI.Count > 0 Then
                        If Not allLine Is Nothing Then
                            If allLine.Count > 0 Then
                                For i As Integer = 0 To allLine.Count - 1
                                    If verifySystemDetail(allLine(i), srvPI(i)) Then
                                        runFlag = True
                                    Else
                                        runFlag = False
                                        Exit For
                                    End If

                                Next
                            End If
                        End If
                    End If
                End If


            End If

            'step 5
            'RESTRICTED SECTION just for support

            If renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower() = "SC".ToLower() Then
            Else
                ' Skipped for version "SC"; otherwise only consulted when an earlier stage failed.
                ' The file holds ";"-separated records, each with at least six comma-separated
                ' encrypted fields. After decryption these must equal this machine's five ids
                ' exactly and its systemName ignoring case. The first matching record sets
                ' supportSys to "YES" and makes the result "ServerOk".
                If runFlag = False Then
                    Dim sourDataFile As String = String.Empty
                    sourDataFile = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSrvOkFile", "", "").ToString()
                    srcFilePath = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), sourDataFile)
                    If My.Computer.FileSystem.FileExists(srcFilePath) Then
                        Dim tmpLine() As String = (System.IO.File.ReadAllText(srcFilePath).ToString().Trim()).Split(New Char() {";"c})
                        For itm As Integer = 0 To tmpLine.Count() - 1
                            If tmpSysLine.procId = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(0).Trim()) Then
                                If tmpSysLine.sigId = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(1).Trim()) Then
                                    If tmpSysLine.basId = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(2).Trim()) Then
                                        If tmpSysLine.tempId = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(3).Trim()) Then
                                            If tmpSysLine.regId = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(4).Trim()) Then
                                                If tmpSysLine.systemName.ToLower = crypt.DecryptData(tmpLine(itm).Split(New Char() {","c})(5).Trim()).ToLower() Then
                                                    renriZa.renriZaVariables.galreniaDictionary("supportSys") = "YES"
                                                    runFlag = True : Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

            End If
            If runFlag = True Then
                checkStatus = "ServerOk"
            End If

            rtnString = checkStatus

            Return rtnString

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnString
        End Try
    End Function

#Region "both"

    ''' <summary>
    ''' True only when the local licence file has more than one line and, for both parsed halves of
    ''' recString, a line with the same systemName passes verifySystemDetail. The licence file name
    ''' is built from the global clientName through noToAlphabet. If recString cannot be parsed, the
    ''' resulting Nothing throws, and the method returns False.
    ''' </summary>
    Public Function ValidateClientWithServerRequest(ByVal recString As String) As Boolean
        Dim rtnVal As Boolean = False

        Try

            Dim tmpPathFile As String = ""
            Dim clientName As String = ""

            clientName = talderexGV.noToAlphabet(renriZa.renriZaVariables.galreniaDictionary("clientName"))

            tmpPathFile = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", ""))
            tmpPathFile = tmpPathFile.Split(New Char() {","c})(0) & clientName.ToLower() & tmpPathFile.Split(New Char() {","c})(1)
            tmpPathFile = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), tmpPathFile)
            Dim itmListClient As List(Of galreniaActivateItem) = fileTOlist(tmpPathFile)


            Dim itmListServer As List(Of galreniaActivateItem) = arrayTOitemList(recString)

            If itmListClient.Count > 1 Then
                Dim cliSysLine As galreniaActivateItem = systemLineFromList(itmListClient, itmListServer(0).systemName)
                Dim srvSysLine As galreniaActivateItem = systemLineFromList(itmListClient, itmListServer(1).systemName)

                If Not cliSysLine Is Nothing Then
                    If Not srvSysLine Is Nothing Then
                        If verifySystemDetail(cliSysLine, itmListServer(0)) Then
                            If verifySystemDetail(srvSysLine, itmListServer(1)) Then
                                rtnVal = True
                            End If
                        End If
                    End If
                End If
            End If


            Return rtnVal

        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function

#End Region

#End Region

#Region "client activation process"

    ''' <summary>
    ''' Handles an activation request built by itemTOstring. Entry 1 of the parsed list, the
    ''' requester's own detail, is matched first against CLIENT lines already holding the same
    ''' identity, then against unused CLIENT slots. Within each pass the last matching index wins,
    ''' because the loops do not exit early. Requires more than one licence line. Failure returns
    ''' the machine name followed by "~ClientCannotActivate".
    ''' </summary>
    Public Function ClientActivateRequest(ByVal recString As String) As String
        Dim rtnVal As String = "ClientCannotActivate"

        Try
            Dim tmpPathFile As String = ""
            Dim clientName As String = ""

            clientName = talderexGV.noToAlphabet(renriZa.renriZaVariables.galreniaDictionary("clientName"))

            Dim itmListCli As New List(Of galreniaActivateItem)()
            Dim itmListSrv As New List(Of galreniaActivateItem)()
            Dim itmListServer As New List(Of galreniaActivateItem)()
            Dim tmpActivateClient As New galreniaActivateItem()
            Dim tmpCliItem As New galreniaActivateItem()

            itmListServer = arrayTOitemList(recString)


            tmpPathFile = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", ""))
            tmpPathFile = tmpPathFile.Split(New Char() {","c})(0) & clientName.ToLower() & tmpPathFile.Split(New Char() {","c})(1)
            tmpPathFile = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), tmpPathFile)
            Dim tmpCount As Integer = 0
            Dim tmpFound As Boolean = False

            itmListCli = fileTOlist(tmpPathFile)

            If itmListCli.Count > 1 Then
                With itmListCli
                    For itmC As Integer = 0 To .Count - 1
                        If .Item(itmC).systemType = "CLIENT" Then
                            If verifyExistingActivate(.Item(itmC), itmListServer(1)) Then
                                tmpCount = itmC
                                tmpFound = True
                            End If
                        End If
                    Next
                    If Not tmpFound Then
                        For itmC As Integer = 0 To .Count - 1
                            If .Item(itmC).systemType = "CLIENT" Then
                                If verifyNewActivate(.Item(itmC)) Then
                                    tmpCount = itmC
                                    tmpFound = True
                                End If
                            End If
                        Next

                    End If
                End With
            End If

            If tmpFound Then


                tmpCliItem = itmListCli.Item(0)

                Dim tmpEID As String = itmListCli.Item(tmpCount).entryId
                tmpActivateClient = createSystemLinesClientFiles(itmListCli.Item(0), itmListServer.Item(1), tmpEID)

                itmListCli(tmpCount) = tmpActivateClient

                ' The licence file is written before entryId is changed below, so it keeps the
                ' licence slot's entryId. The server activate file then gets the same line at the
                ' same index with its own entryId. That file must have at least tmpCount + 1
                ' entries.
                galreniaActivateItem.systemParaWrite(tmpPathFile, itmListCli)

                tmpPathFile = talderexGV.talderexFileName("activate", 1, 2, "talderex", "")
                itmListSrv = galreniaActivateItem.systemParaRead(tmpPathFile)
                tmpActivateClient.entryId = itmListSrv(tmpCount).entryId

                itmListSrv(tmpCount) = tmpActivateClient
                galreniaActivateItem.systemParaWrite(tmpPathFile, itmListSrv)

                ' The reply header carries the requester's name, taken from before the "~" in
                ' field 0 of recString, plus the literal "ProceedClientActivation".
                Dim tmpCliFlag As String = recString.Split(New Char() {","c})(0).ToString().ToString().Split(New Char() {"~"c})(0)
                rtnVal = itemTOstring(tmpCliFlag, "ProceedClientActivation", tmpCliItem, tmpActivateClient)
            Else
                rtnVal = String.Concat(My.Computer.Name, "~ClientCannotActivate")
            End If

            Return rtnVal
        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function

    ''' <summary>
    ''' Client-side completion: does nothing on a machine whose global systemType is "SERVER".
    ''' Otherwise the two parsed items are stored in the System32 system file, both activate files
    ''' and the registry. Any exception leaves "ClientNotActivated".
    ''' </summary>
    Public Function ProceedClientActivation(ByVal recString As String) As String
        Dim rtnVal As String = "ClientNotActivated"

        Try

            If renriZa.renriZaVariables.galreniaDictionary("systemType") <> "SERVER" Then
                Dim tmpPathFile As String = ""
                Dim clientName As String = ""

                Dim itmListClient As New List(Of galreniaActivateItem)()
                Dim tmpItem As New galreniaActivateItem()
                Dim tmpSysItem As New galreniaActivateItem()

                itmListClient = arrayTOitemList(recString)

                ' The file name part is the first ";" segment of entry 0's clientId. It is
                ' lowercased before noToAlphabet, whereas the other methods lowercase after the
                ' conversion.
                clientName = itmListClient.Item(0).clientId.Split(New Char() {";"c})(0).ToLower()

                clientName = talderexGV.noToAlphabet(clientName)

                ' The name is put into a path under System32, so names with invalid file name
                ' characters or ".." are rejected before any write.
                If clientName Is Nothing OrElse clientName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse clientName.Contains("..") Then
                    Return rtnVal
                End If


                tmpPathFile = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", ""))
                tmpPathFile = tmpPathFile.Split(New Char() {","c})(0) & clientName & tmpPathFile.Split(New Char() {","c})(1)
                tmpPathFile = System.IO.Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), tmpPathFile)


                galreniaActivateItem.systemParaWrite(tmpPathFile, itmListClient)

                tmpPathFile = talderexGV.talderexFileName("activate", 2, 1, "talderex", "")
                galreniaActivateItem.systemParaWrite(tmpPathFile, itmListClient)

                tmpPathFile = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
                galreniaActivateItem.systemParaWrite(tmpPathFile, itmListClient)

                tmpPathFile = CStr(talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", ""))
                tmpPathFile = tmpPathFile.Split(New Char() {","c})(0) & clientName.ToLower() & tmpPathFile.Split(New Char() {","c})(1)

                Dim tmpRegistryFile As New galreniaSystemPara()

                ' Both items go to the same registry path. The first write passes True and the
                ' second passes False, in that fixed order.
                tmpRegistryFile.registryParaWrite(itmListClient(0), tmpPathFile, True)
                tmpRegistryFile.registryParaWrite(itmListClient(1), tmpPathFile, False)
                rtnVal = "ClientActivated"
            Else
                rtnVal = "ClientNotActivated"
            End If

            Return rtnVal
        Catch ex As Exception
            talderexErrorHandler(ex) : Return rtnVal
        End Try
    End Function


#End Region


End Class
