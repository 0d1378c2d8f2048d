' The class turns configuration entries into request URLs, sends them with Basic credentials to
' server pages, and reads plain-text replies split on '#', ',' and '=' into strings, flags or
' galreniaActivateItem records. Most server calls go through isaisrunWebFile, and its credentials
' come from the same talderexListObject lookup used to build the URLs. The activation path reads
' product details online or from an offline file, writes license record files and registry entries
' from one galreniaActivateItem, then posts activation or validation queries. processFlag holds
' the shared state: it is set to "Downloaded" after a download or a local file copy, and each
' change raises processFlagChanged. Exceptions are passed to talderexErrorHandler, and the caller
' gets a default result (Nothing, False or an empty string) instead of an exception.
Imports System.IO
Imports System.Text
Imports renriZa
Imports renriZa.renriZaVariables
Imports System.ComponentModel
Imports System.Net
Imports System.Management
Imports Microsoft.Win32

''' <summary>
''' Each instance owns its own talderexGV and sysD helpers. The only state that lasts between calls
''' is processFlag.
''' </summary>
Public Class cPanelClass

    ''' <summary>
    ''' Every configuration lookup, generated file name and noToAlphabet conversion in this class
    ''' goes through this one instance.
    ''' </summary>
    Private talderexGV As New renriZaVariables
    ''' <summary>
    ''' Used in initActivateCount to get the local galreniaActivateItem through sysPara(""), and in
    ''' createLisenceServer to store the two Reg records through registryParaWrite.
    ''' </summary>
    Private sysD As New galreniaSystemPara

#Region "processFlag Property"
    'Wait for Download
    'Downloaded
    'Activate
    'Validated 
    'ReActivated 
    'ReValidate
    'Ready
    'ReadystandBy
    'Close


    Public Event processFlagChanged(ByVal mvalue As String)
    ''' <summary>
    ''' Backing field for processFlag. It is Nothing until the first assignment.
    ''' </summary>
    Dim mValue As String
    ''' <summary>
    ''' The setter does not check the value against the states listed above. It raises
    ''' processFlagChanged on every assignment, including one that repeats the current value, so
    ''' handlers must tolerate duplicates. Inside this class it is set only to "Downloaded", by
    ''' validateTptFile and by client_DownloadCompleted.
    ''' </summary>
    Public Property processFlag() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value

            RaiseEvent processFlagChanged(mValue)

        End Set
    End Property
#End Region

    ''' <summary>
    ''' Appends a fixed suffix to the input, so "abc" returns "abc Processed".
    ''' </summary>
    Function DLLtest(ByVal str1 As String) As String

        Return str1 & " Processed"
    End Function

#Region "Legacy GALRENIA Webpage Functions"

    ''' <summary>
    ''' This is the Default property, so an instance indexed by a product number calls it. The URL
    ''' is the Activate folder, a slash, the validateFlagDetail page name, and "?prodNo=" with
    ''' prodno. The result is the last non-empty '#'-separated segment of the reply. For example,
    ''' the reply "A#B#" gives "B". The result stays Nothing if the reply has no non-empty segment
    ''' or if anything throws.
    ''' </summary>
    Default Public ReadOnly Property validateFlagDetail(ByVal prodno As String) As String
        Get
            validateFlagDetail = Nothing
            Try
                Dim retVal As String = ""
                retVal = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder", "", "")
                retVal += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "validateFlagDetail", "", "")
                retVal += "?"
                retVal += "prodNo=" & prodno

                ' isaisrunWebFile gives String.Empty when the request fails. Split then yields one
                ' empty element, the loop assigns nothing, and the property returns Nothing.
                Dim rVal As String = isaisrunWebFile(retVal, "ISAISY20")
                Dim rVal1() = rVal.Split("#"c)
                ' Later segments overwrite earlier ones, so only the final non-empty piece
                ' survives.
                For Cnt As Integer = 0 To rVal1.Length - 1
                    If rVal1(Cnt).Length > 0 Then
                        validateFlagDetail = rVal1(Cnt)
                    End If
                Next

                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
            Finally

            End Try
        End Get

    End Property


    ''' <summary>
    ''' Works the same way as validateFlagDetail, but reads the ControlPanel folder and userDetail
    ''' page and sends the name as the AUserName query value. The last non-empty '#' segment of the
    ''' reply wins, and the result is Nothing on an empty reply or an error.
    ''' </summary>
    Public ReadOnly Property galreniaUserDetail(ByVal userName As String) As String
        Get
            galreniaUserDetail = Nothing
            Try
                Dim retVal As String = ""
                retVal = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ControlPanel", "ControlFolder", "", "")
                retVal += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ControlPanel", "userDetail", "", "")
                retVal += "?"
                retVal += "AUserName=" & userName

                Dim rVal As String = isaisrunWebFile(retVal, "ISAISY20")
                Dim rVal1() = rVal.Split("#"c)
                For Cnt As Integer = 0 To rVal1.Length - 1
                    If rVal1(Cnt).Length > 0 Then
                        galreniaUserDetail = rVal1(Cnt)
                    End If
                Next

                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
            Finally

            End Try
        End Get

    End Property

    Public ReadOnly Property validateClearProdNo(ByVal prodno As String) As String
        Get
            ' The property is declared As String but builds a Boolean, so callers get the
            ' converted text "True" or "False".
            Dim retVal1 As Boolean = False
            Try
                Dim retVal As String = ""
                retVal = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder", "", "")
                retVal += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ValidateClearProdNo", "", "")
                retVal += "?"
                retVal += "prodNo=" & prodno

                Dim rVal As String = isaisrunWebFile(retVal, "ISAISY20")
                ' The reply is trimmed before an exact, case-sensitive comparison. An empty reply
                ' from a failed request therefore yields False.
                If rVal.Trim = "Validate Cleared" Then
                    retVal1 = True
                End If
                Return retVal1
            Catch ex As Exception
                talderexErrorHandler(ex)
                Return retVal1
            Finally

            End Try
        End Get

    End Property


    Public ReadOnly Property galreniaActivateDetails(ByVal prodNo As String, Optional ByVal connectionStatusOf As Boolean = Nothing) As galreniaActivateItem
        Get
            ' Nothing is also the result on any exception. An empty prodNo skips every lookup and
            ' returns a new, unfilled galreniaActivateItem. A Nothing prodNo throws on .Length,
            ' which the Catch turns into a Nothing result.
            galreniaActivateDetails = Nothing
            Try
                Dim ActD As New galreniaActivateItem
                Dim rData As String() = Nothing
                If prodNo.Length > 0 Then
                    Dim rVal As String = String.Empty

                    ' An omitted connectionStatusOf is False, so the server is queried. True reads
                    ' the offline activation file instead and takes its second '#' segment (index
                    ' 1), while galreniaActivateCountDetails takes index 0 of the same file.
                    If connectionStatusOf = True Then
                        Dim filePath As String = talderexGV.talderexFileName("activateOffline", 1, 1, "talderex", renriZaVariables.galreniaDictionary("galreniaConfig"))
                        Dim aSplit() As String = Nothing
                        ' When filePath is Nothing, rVal stays empty and the parse below returns
                        ' an unfilled item. When filePath is set but the file does not exist,
                        ' aSplit stays Nothing, indexing it throws, and the property returns
                        ' Nothing.
                        If Not filePath Is Nothing Then
                            If My.Computer.FileSystem.FileExists(filePath) Then
                                Dim fileContents As String = System.IO.File.ReadAllText(filePath)
                                aSplit = fileContents.Split("#"c)
                            End If
                            rVal = aSplit(1)
                        End If
                    Else
                        Dim retVal As String = ""
                        retVal = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "activateFolder", "", "")
                        retVal += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateDetail", "", "")
                        retVal += "?"
                        retVal += "prodNo=" & prodNo
                        rVal = isaisrunWebFile(retVal, "ISAISY20")
                    End If

                    ' Only the first '#' segment is parsed. It must hold at least 16
                    ' comma-separated "key=value" fields in the fixed order below, for example
                    ' "procId=P1,sigId=S1,...,systemType=SERVER".
                    Dim rVal1 = rVal.Split("#"c)
                    rData = rVal1(0).Split(","c)
                    ' The body ignores Cnt and reads fixed indices 0 to 15. The same sixteen
                    ' assignments therefore repeat once for each non-empty field. Fewer than 16
                    ' fields, or a field without '=', throws an index error, and the property
                    ' returns Nothing.
                    For Cnt As Integer = 0 To rData.Length - 1
                        If rData(Cnt).Length > 0 Then
                            ' Split("="c)(1) keeps only the text between the first and second '=',
                            ' so "k=a=b" stores "a".
                            ActD.procId = rData(0).Split("="c)(1)
                            ActD.sigId = rData(1).Split("="c)(1)
                            ActD.basId = rData(2).Split("="c)(1)
                            ActD.tempId = rData(3).Split("="c)(1)
                            ActD.regId = rData(4).Split("="c)(1)
                            ActD.sysCNo = rData(5).Split("="c)(1)
                            ActD.sysLNo = rData(6).Split("="c)(1)
                            ActD.sysTNo = rData(7).Split("="c)(1)
                            ActD.sysFlag = rData(8).Split("="c)(1)
                            ActD.prodNo = rData(9).Split("="c)(1)
                            ActD.clientName = rData(10).Split("="c)(1)
                            ActD.clientId = rData(11).Split("="c)(1)
                            ActD.updateDate = rData(12).Split("="c)(1)
                            ActD.systemPath = rData(13).Split("="c)(1)
                            ActD.systemName = rData(14).Split("="c)(1)
                            ActD.systemType = rData(15).Split("="c)(1)

                        End If
                    Next
                End If
                galreniaActivateDetails = ActD
                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
                galreniaActivateDetails = Nothing
            Finally

            End Try
        End Get
    End Property
    ''' <summary>
    ''' Same parse and same 16-field layout as galreniaActivateDetails. Online it queries the
    ''' ActivateCountDetail page. Offline it reads segment 0 of the same activateOffline file, so
    ''' that file holds the count record before the '#' and the detail record after it.
    ''' </summary>
    Public ReadOnly Property galreniaActivateCountDetails(ByVal prodNo As String, Optional ByVal connectionStatusOf As Boolean = Nothing) As galreniaActivateItem
        Get
            galreniaActivateCountDetails = Nothing
            Try
                Dim ActD As New galreniaActivateItem
                Dim rData As String() = Nothing
                If prodNo.Length > 0 Then
                    Dim retVal As String = String.Empty
                    Dim rVal As String = String.Empty
                    If connectionStatusOf = True Then
                        Dim filePath As String = talderexGV.talderexFileName("activateOffline", 1, 1, "talderex", renriZaVariables.galreniaDictionary("galreniaConfig"))
                        Dim aSplit() As String = Nothing
                        If Not filePath Is Nothing Then
                            If My.Computer.FileSystem.FileExists(filePath) Then
                                Dim fileContents As String = System.IO.File.ReadAllText(filePath)
                                aSplit = fileContents.Split("#"c)
                            End If
                            ' Reached with aSplit still Nothing when the file is missing. That
                            ' throws, and the Catch returns Nothing.
                            rVal = aSplit(0)
                        End If
                    Else
                        retVal = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "activateFolder", "", "")
                        retVal += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateCountDetail", "", "")
                        retVal += "?"
                        retVal += "prodNo=" & prodNo
                        rVal = isaisrunWebFile(retVal, "ISAISY20")
                    End If
                    ' An empty rVal yields one empty field, the loop skips it, and the unfilled
                    ' item is returned.
                    Dim rVal1 = rVal.Split("#"c)
                    rData = rVal1(0).Split(","c)
                    For Cnt As Integer = 0 To rData.Length - 1
                        If rData(Cnt).Length > 0 Then
                            ActD.procId = rData(0).Split("="c)(1)
                            ActD.sigId = rData(1).Split("="c)(1)
                            ActD.basId = rData(2).Split("="c)(1)
                            ActD.tempId = rData(3).Split("="c)(1)
                            ActD.regId = rData(4).Split("="c)(1)
                            ActD.sysCNo = rData(5).Split("="c)(1)
                            ActD.sysLNo = rData(6).Split("="c)(1)
                            ActD.sysTNo = rData(7).Split("="c)(1)
                            ActD.sysFlag = rData(8).Split("="c)(1)
                            ActD.prodNo = rData(9).Split("="c)(1)
                            ActD.clientName = rData(10).Split("="c)(1)
                            ActD.clientId = rData(11).Split("="c)(1)
                            ActD.updateDate = rData(12).Split("="c)(1)
                            ActD.systemPath = rData(13).Split("="c)(1)
                            ActD.systemName = rData(14).Split("="c)(1)
                            ActD.systemType = rData(15).Split("="c)(1)

                        End If
                    Next
                End If
                galreniaActivateCountDetails = ActD
                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
                galreniaActivateCountDetails = Nothing
            Finally

            End Try
        End Get
    End Property

#End Region

#Region "local runtine functions"

    ''' <summary>
    ''' Builds a new item from actDet and leaves actDet unchanged, even though it is passed ByRef. A
    ''' "CLIENT" line gets fixed placeholder ids and the literal values "date", "path" and "name".
    ''' Any other systemType, such as "SERVER", copies those seven values from actDet. The sys
    ''' numbers, flag, prodNo and client fields are always copied. systemType and entryId come from
    ''' the arguments. If actDet is Nothing, the first read of it throws and the function returns
    ''' Nothing.
    ''' </summary>
    Public Function createSystemLines(ByRef actDet As galreniaActivateItem, ByVal systemType As String, ByVal entryId As String) As galreniaActivateItem
        createSystemLines = Nothing
        Try
            Dim rActD As New galreniaActivateItem
            ' The comparison is case-sensitive, so "client" takes the copying branch.
            If systemType = "CLIENT" Then
                rActD.procId = "dip"
                rActD.sigId = "dis"
                rActD.basId = "dib"
                rActD.tempId = "dit"
                rActD.regId = "dir"
            Else
                rActD.procId = actDet.procId
                rActD.sigId = actDet.sigId
                rActD.basId = actDet.basId
                rActD.tempId = actDet.tempId
                rActD.regId = actDet.regId
            End If

            rActD.sysCNo = actDet.sysCNo
            rActD.sysLNo = actDet.sysLNo
            rActD.sysTNo = actDet.sysTNo
            rActD.sysFlag = actDet.sysFlag
            rActD.prodNo = actDet.prodNo

            rActD.clientName = actDet.clientName
            rActD.clientId = actDet.clientId

            If systemType = "CLIENT" Then
                rActD.updateDate = "date"
                rActD.systemPath = "path"
                rActD.systemName = "name"

            Else
                rActD.updateDate = actDet.updateDate
                rActD.systemPath = actDet.systemPath
                rActD.systemName = actDet.systemName
            End If

            rActD.systemType = systemType
            rActD.entryId = entryId

            createSystemLines = rActD
            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            createSystemLines = Nothing
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Writes every license artefact for one activation, in this order: the System32 licence file,
    ''' the talderex path and working-path files, their xml copies in develop mode, the System32
    ''' system file, the second pair of path files and their xml copies, and finally the two
    ''' registry records. It returns True only when the whole sequence finishes. An exception
    ''' partway stops the sequence, leaves the files already written in place, and returns False.
    ''' </summary>
    Public Function createLisenceServer(ByRef actDet As galreniaActivateItem, ByVal actPathOf As String) As Boolean
        createLisenceServer = Nothing
        Dim retVal As Boolean = False
        Try

            Dim vl As String = ""
            Dim hl As String = ""
            Dim desc As String = ""
            Dim cCnt As Integer = 1

            Dim aCnt As New activateMethods
            Dim cNo As String
            ' clientId is read as ';'-separated fields. Field 0 becomes the letter code used in
            ' file names, and field 2 (read below) is the number of licensed systems.
            cNo = talderexGV.noToAlphabet(actDet.clientId.Split(";"c)(0))

            vl = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "")
            ' The configured value must be "prefix,suffix", and the lower-cased code goes between
            ' the two parts. For example, "lic,.dat" with code "AB" gives "licab.dat". A value
            ' without a comma throws here.
            vl = vl.Split(","c)(0) & cNo.ToLower & vl.Split(","c)(1)

            ' The bare file name is placed in the expanded %windir%\System32 folder.
            vl = Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), vl)


            Dim aList2 As New List(Of galreniaActivateItem)

            ' Val reads the leading number, so field 2 = "3" gives three lines: 01 SERVER, then 02
            ' and 03 CLIENT. Non-numeric text gives 0, the loop does not run, and an empty list is
            ' written. A clientId with fewer than three ';' fields throws.
            cCnt = Val(actDet.clientId.Split(";"c)(2))
            For Cont As Integer = 1 To cCnt

                If Cont = 1 Then
                    desc = "SERVER"
                Else
                    desc = "CLIENT"
                End If
                ' entryId combines a kind tag, a two-digit counter and the target file path, for
                ' example "licSys;02;<path>".
                hl = "licSys;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next

            ' Every list in this method is written with listTOfile on the same activateMethods
            ' instance, each one to the path that its entryIds embed.
            aCnt.listTOfile(vl, aList2)

            '################FILE				 	Path records file		
            vl = talderexGV.talderexFileName("activate", 1, 1, "talderex", actPathOf)
            aList2 = New List(Of galreniaActivateItem)
            cCnt = Val(actDet.clientId.Split(";"c)(2))
            For Cont As Integer = 1 To cCnt

                If Cont = 1 Then
                    desc = "SERVER"
                Else
                    desc = "CLIENT"
                End If
                hl = "licPath;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next

            aCnt.listTOfile(vl, aList2)


            ' vl is replaced before the next list is built, so the working-path lines carry this
            ' second file name and not the first.
            vl = talderexGV.talderexFileName("activate", 1, 2, "talderex", actPathOf)


            '################FILE				 	Working path file		
            aList2 = New List(Of galreniaActivateItem)
            cCnt = Val(actDet.clientId.Split(";"c)(2))
            For Cont As Integer = 1 To cCnt

                If Cont = 1 Then
                    desc = "SERVER"
                Else
                    desc = "CLIENT"
                End If
                hl = "licPath;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next

            aCnt.listTOfile(vl, aList2)


            '##########xml
            Select Case renriZa.renriZaVariables.galreniaDictionary("galreniaRun").ToLower
                Case "develop"
                    '################FILE				 	Path records file		
                    vl = talderexGV.talderexFileName("activate", 1, 1, "xml", actPathOf)
                    aList2 = New List(Of galreniaActivateItem)
                    cCnt = Val(actDet.clientId.Split(";"c)(2))
                    For Cont As Integer = 1 To cCnt

                        If Cont = 1 Then
                            desc = "SERVER"
                        Else
                            desc = "CLIENT"
                        End If
                        hl = "licPath;" & Cont.ToString("00") & ";" & vl
                        aList2.Add(createSystemLines(actDet, desc, hl))
                    Next
                    aCnt.listTOfile(vl, aList2)


                    '################FILE				 	Working files path file		
                    vl = talderexGV.talderexFileName("activate", 1, 2, "xml", actPathOf)
                    aList2 = New List(Of galreniaActivateItem)
                    cCnt = Val(actDet.clientId.Split(";"c)(2))
                    For Cont As Integer = 1 To cCnt

                        If Cont = 1 Then
                            desc = "SERVER"
                        Else
                            desc = "CLIENT"
                        End If
                        hl = "licPath;" & Cont.ToString("00") & ";" & vl
                        aList2.Add(createSystemLines(actDet, desc, hl))
                    Next
                    aCnt.listTOfile(vl, aList2)
            End Select

            ' Same prefix, code and suffix scheme as the licence file, but with the actSystemFile
            ' entry, and again placed under System32.
            vl = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", "")
            vl = vl.Split(","c)(0) & cNo.ToLower & vl.Split(","c)(1)
            vl = Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), vl)

            '################FILE				 	System records file		
            aList2 = New List(Of galreniaActivateItem)
            ' The system, path and reg record lists always hold exactly two SERVER lines, whatever
            ' the licensed count in clientId.
            cCnt = 2
            For Cont As Integer = 1 To cCnt

                desc = "SERVER"

                hl = "Sys;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next

            aCnt.listTOfile(vl, aList2)
            '################FILE				 	Path records file		
            vl = talderexGV.talderexFileName("activate", 2, 1, "talderex", actPathOf)
            aList2 = New List(Of galreniaActivateItem)
            cCnt = 2
            For Cont As Integer = 1 To cCnt

                desc = "SERVER"

                hl = "Path;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next

            aCnt.listTOfile(vl, aList2)
            '################FILE				 	Working files path file		

            vl = talderexGV.talderexFileName("activate", 2, 2, "talderex", actPathOf)


            '################FILE				 	Working path file		
            aList2 = New List(Of galreniaActivateItem)
            cCnt = 2
            For Cont As Integer = 1 To cCnt

                desc = "SERVER"
                hl = "Path;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next
            aCnt.listTOfile(vl, aList2)

            Select Case renriZa.renriZaVariables.galreniaDictionary("galreniaRun").ToLower
                Case "develop"

                    '################FILE				 	Path records file		
                    vl = talderexGV.talderexFileName("activate", 2, 1, "xml", actPathOf)
                    aList2 = New List(Of galreniaActivateItem)
                    cCnt = 2
                    For Cont As Integer = 1 To cCnt

                        desc = "SERVER"

                        hl = "Path;" & Cont.ToString("00") & ";" & vl
                        aList2.Add(createSystemLines(actDet, desc, hl))

                    Next
                    aCnt.listTOfile(vl, aList2)
                    '################FILE				 	Working files path file		
                    vl = talderexGV.talderexFileName("activate", 2, 2, "xml", actPathOf)
                    aList2 = New List(Of galreniaActivateItem)
                    cCnt = 2
                    For Cont As Integer = 1 To cCnt

                        desc = "SERVER"
                        hl = "Path;" & Cont.ToString("00") & ";" & vl
                        aList2.Add(createSystemLines(actDet, desc, hl))
                    Next
                    aCnt.listTOfile(vl, aList2)
            End Select
            '################FILE				 	Reg records file		
            vl = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", "")
            vl = vl.Split(","c)(0) & cNo.ToLower & vl.Split(","c)(1)

            aList2 = New List(Of galreniaActivateItem)
            cCnt = 2
            For Cont As Integer = 1 To cCnt

                desc = "SERVER"
                hl = "Reg;" & Cont.ToString("00") & ";" & vl
                aList2.Add(createSystemLines(actDet, desc, hl))
            Next
            ' The two lines differ only in their "01"/"02" counter, and they are written with
            ' opposite Boolean arguments. registryParaWrite decides what that flag means.
            sysD.registryParaWrite(aList2(0), vl, True)
            sysD.registryParaWrite(aList2(1), vl, False)

            retVal = True

            createLisenceServer = retVal
            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            createLisenceServer = retVal
        Finally

        End Try

    End Function

    ''' <summary>
    ''' The source URL is the activateDownloadFolder entry plus "/" plus the actDnlFromFile name.
    ''' The target is a System32 file named prefix, then noToAlphabet of the first five characters
    ''' of prodNo, then suffix. A prodNo shorter than five characters makes Substring throw, and the
    ''' function returns False.
    ''' </summary>
    Public Function validateDnlFile(prodNo As String) As Boolean
        validateDnlFile = Nothing
        Dim retVal As Boolean = False
        Try
            Dim nFileName As Boolean
            Dim mainUrlAdr As String = ""

            mainUrlAdr = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "activateDownloadFolder", "", "")
            mainUrlAdr += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actDnlFromFile", "", "")

            Dim fromUrlAdr As String = mainUrlAdr

            Dim toUrlAdr As String
            toUrlAdr = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actDnlToFile", "", "").ToString.Split(","c)(0) & _
                     talderexGV.noToAlphabet(prodNo.Substring(0, 5)) & _
                        talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actDnlToFile", "", "").ToString.Split(","c)(1)

            toUrlAdr = Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), toUrlAdr)

            ' galreniaDownloadFile only starts an asynchronous transfer and catches its own
            ' errors. nFileName is never read, and the function returns True even when
            ' galreniaDownloadFile reports False. processFlag changes later, in
            ' client_DownloadCompleted.
            nFileName = galreniaDownloadFile(fromUrlAdr, toUrlAdr)

            retVal = True
            validateDnlFile = retVal
            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            validateDnlFile = retVal
        Finally

        End Try
    End Function

    ''' <summary>
    ''' This is the offline counterpart of validateDnlFile. It copies the locally stored file
    ''' (activateOffline name 2,1) to the same System32 target name, instead of downloading it.
    ''' </summary>
    Public Function validateTptFile(prodNo As String) As Boolean
        validateTptFile = Nothing
        Dim retVal As Boolean = False
        Try
            Dim pathFileName As String = talderexGV.talderexFileName("activateOffline", 2, 1, "talderex", renriZaVariables.galreniaDictionary("galreniaConfig"))

            Dim rData As String() = Nothing

            If Not pathFileName Is Nothing Then
                ' If the source file is missing, nothing is copied and the result stays False.
                ' processFlag is still set to "Downloaded" below.
                If My.Computer.FileSystem.FileExists(pathFileName) Then
                    Dim vFrom As String = pathFileName
                    Dim mainUrlAdr As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actDnlToFile", "", "").ToString.Split(","c)(0) & _
                        talderexGV.noToAlphabet(prodNo.Substring(0, 5)) & _
                        talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actDnlToFile", "", "").ToString.Split(","c)(1)
                    Dim vTo As String = Path.Combine(Environment.ExpandEnvironmentVariables("%windir%\System32"), mainUrlAdr)

                    ' CopyFile is called without an overwrite argument and throws if the target
                    ' already exists. That jumps to the Catch, skips the processFlag update and
                    ' returns False.
                    My.Computer.FileSystem.CopyFile(vFrom, vTo)
                    retVal = True

                End If
            End If

            Me.processFlag = "Downloaded"

            validateTptFile = retVal

            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            validateTptFile = retVal
        Finally

        End Try
    End Function

    ''' <summary>
    ''' activateType "activate", in any letter case, selects the ActivateProductNoExisting page, and
    ''' every other value selects ActivateProductNoNew. The 16 item fields are appended as query
    ''' values in a fixed order.
    ''' </summary>
    Public Function ActivateProductNo(ByRef actDetail As galreniaActivateItem, ByVal activateType As String) As Boolean
        ActivateProductNo = Nothing
        Dim retVal As Boolean = False
        Try

            Dim retVal1 As String = ""
            retVal1 = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "activateFolder", "", "")
            If activateType.ToLower = "activate" Then
                retVal1 += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateProductNoExisting", "", "")
            Else
                retVal1 += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateProductNoNew", "", "")
            End If

            retVal1 += "?"
            retVal1 += "prodNo=" & actDetail.prodNo
            retVal1 += "&procId=" & actDetail.procId
            retVal1 += "&basId=" & actDetail.basId
            retVal1 += "&sigId=" & actDetail.sigId
            retVal1 += "&tempId=" & actDetail.tempId
            retVal1 += "&regId=" & actDetail.regId
            retVal1 += "&sysCNo=" & actDetail.sysCNo
            retVal1 += "&sysLNo=" & actDetail.sysLNo
            retVal1 += "&sysTNo=" & actDetail.sysTNo
            retVal1 += "&sysFlag=" & actDetail.sysFlag
            retVal1 += "&clientName=" & actDetail.clientName
            retVal1 += "&clientId=" & actDetail.clientId
            retVal1 += "&updateDate=" & actDetail.updateDate
            retVal1 += "&systemPath=" & actDetail.systemPath
            retVal1 += "&systemName=" & actDetail.systemName
            retVal1 += "&systemType=" & actDetail.systemType

            Dim rVal As String = isaisrunWebFile(retVal1, "ISAISY20")

            ' Unlike validateClearProdNo, the reply is not trimmed. Only the exact text
            ' "Activated" counts, so trailing whitespace or a newline gives False.
            If rVal = "Activated" Then
                retVal = True
            End If

            ActivateProductNo = retVal

            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            ActivateProductNo = retVal
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Sends the same 16 fields as ActivateProductNo plus entryId, which is set by
    ''' createSystemLines, to the ValidateEntryProdNo page. Only the exact, untrimmed reply
    ''' "Validated" returns True.
    ''' </summary>
    Public Function validateEntry(ByRef actDetail As galreniaActivateItem) As Boolean
        validateEntry = Nothing
        Dim retVal As Boolean = False
        Try

            Dim retVal1 As String = ""
            retVal1 = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder", "", "")
            retVal1 += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ValidateEntryProdNo", "", "")
            retVal1 += "?"
            retVal1 += "prodNo=" & actDetail.prodNo
            retVal1 += "&procId=" & actDetail.procId
            retVal1 += "&basId=" & actDetail.basId
            retVal1 += "&sigId=" & actDetail.sigId
            retVal1 += "&tempId=" & actDetail.tempId
            retVal1 += "&regId=" & actDetail.regId
            retVal1 += "&sysCNo=" & actDetail.sysCNo
            retVal1 += "&sysLNo=" & actDetail.sysLNo
            retVal1 += "&sysTNo=" & actDetail.sysTNo
            retVal1 += "&sysFlag=" & actDetail.sysFlag
            retVal1 += "&clientName=" & actDetail.clientName
            retVal1 += "&clientId=" & actDetail.clientId
            retVal1 += "&updateDate=" & actDetail.updateDate
            retVal1 += "&systemPath=" & actDetail.systemPath
            retVal1 += "&systemName=" & actDetail.systemName
            retVal1 += "&systemType=" & actDetail.systemType
            retVal1 += "&entryId=" & actDetail.entryId
            Dim rVal As String = isaisrunWebFile(retVal1, "ISAISY20")
            If rVal = "Validated" Then
                retVal = True
            End If

            validateEntry = retVal

            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            validateEntry = retVal
        Finally

        End Try
    End Function

    Public Function initActivateCount(ByVal clientProdNo As String, ByVal userName As String, ByVal activateType As String, ByVal actvateAddress As List(Of String)) As Boolean
        initActivateCount = Nothing
        Dim retVal As Boolean = False
        Try

            Dim galreniaInstD As galreniaActivateItem 'localGalreniaInstallData

            ' The local install data supplies the user-side ids. sysD.sysPara is called with an
            ' empty argument.
            galreniaInstD = sysD.sysPara("")

            Dim retVal1 As String = ""
            retVal1 = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ServiceCentre", "ServiceFolder", "", "")
            ' Page selection is case-insensitive: "activate" uses the Existing page and anything
            ' else uses the New page. The address fields below are added only for "activatenew",
            ' so another non-"activate" value calls the New page without them.
            If activateType.ToLower = "activate" Then
                retVal1 += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ServiceCentre", "ActivateCountInitExisting", "", "")
            Else
                retVal1 += "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ServiceCentre", "ActivateCountInitNew", "", "")
            End If


            retVal1 += "?"
            retVal1 += "clientProdNo=" & clientProdNo
            retVal1 += "&userProcId=" & galreniaInstD.procId
            retVal1 += "&userSigId=" & galreniaInstD.sigId
            retVal1 += "&userBasId=" & galreniaInstD.basId
            retVal1 += "&userTempId=" & galreniaInstD.tempId
            retVal1 += "&userRegId=" & galreniaInstD.regId
            ' userProdNo is always sent with an empty value.
            retVal1 += "&userProdNo="
            retVal1 += "&userName=" & userName
            ' The timestamp is local time as 14 digits: year, month, day, hour (24-hour), minutes
            ' and seconds.
            retVal1 += "&userDate=" & Now.ToString("yyyyMMddHHmmss")
            retVal1 += "&sysFlag=NewEntry"
            If activateType.ToLower = "activatenew" Then
                ' In the "activatenew" case, actvateAddress must hold at least seven entries in
                ' this fixed order. A shorter list throws, and the function returns False.
                retVal1 += "&companyName=" & actvateAddress(0)
                retVal1 += "&companyAddress=" & actvateAddress(1)
                retVal1 += "&inchargeName=" & actvateAddress(2)
                retVal1 += "&contactNo1=" & actvateAddress(3)
                retVal1 += "&contactNo2=" & actvateAddress(4)
                retVal1 += "&contactNo3=" & actvateAddress(5)
                retVal1 += "&emailId=" & actvateAddress(6)
            End If


            ' isaisrunWebFile returns an empty string on failure and never throws. The result is
            ' therefore True whenever the URL was built, whatever the reply. The reply is only
            ' shown to the user.
            Dim rVal As String = isaisrunWebFile(retVal1, "ISAISY20")
            retVal = True

            MsgBox(rVal)

            initActivateCount = retVal

            Exit Function
        Catch ex As Exception
            talderexErrorHandler(ex)
            initActivateCount = retVal
        Finally

        End Try
    End Function


#End Region

#Region "isaisweb system functions"

    ''' <summary>
    ''' Fetches the ISAISY20 user name and password and starts an asynchronous WebClient download,
    ''' offering Basic credentials for fileFrom. True means only that the transfer was started.
    ''' Progress and completion arrive later through the two handlers attached here. A relative or
    ''' malformed fileFrom makes the Uri constructor throw, which gives False.
    ''' </summary>
    Public ReadOnly Property galreniaDownloadFile(fileFrom As String, fileTo As String) As Boolean
        Get
            galreniaDownloadFile = False
            Try
                ' ServicePointManager is process-wide, so this setting also applies to every later
                ' request in the application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Dim userName As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ISAISY20", "userName", "", "")
                Dim passWord As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "ISAISY20", "passWord", "", "")
                Dim urlAddress As New Uri(fileFrom)

                Dim objWebClient As New WebClient

                ' Each call creates a new WebClient with its own handler pair, so one progress bar
                ' can receive updates from several concurrent downloads.
                AddHandler objWebClient.DownloadProgressChanged, AddressOf client_ProgressChanged
                AddHandler objWebClient.DownloadFileCompleted, AddressOf client_DownloadCompleted

                Dim objCredentialCache As New CredentialCache
                objCredentialCache.Add(urlAddress, "Basic", New NetworkCredential(userName, passWord))
                objWebClient.Credentials = objCredentialCache

                objWebClient.DownloadFileAsync(urlAddress, fileTo)

                galreniaDownloadFile = True

                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)


                Exit Property

            Finally

            End Try
        End Get
    End Property

    Private Sub client_ProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Try
            ' The byte counts make a round trip through text into Doubles so that the division is
            ' not integer division. For example, 512 of 2048 bytes gives 25, and the bar shows 25
            ' with the text "25 % Completed".
            Dim bytesIn = Double.Parse(e.BytesReceived.ToString())
            Dim totalBytes = Double.Parse(e.TotalBytesToReceive.ToString())
            Dim percentage = bytesIn / totalBytes * 100
            ' Truncating toward zero means the bar shows 99 until the last byte arrives.
            renriZaVariables.mdiParentForm.tsbPg.Value = Integer.Parse(Math.Truncate(percentage).ToString())
            renriZaVariables.mdiParentForm.pgText.Text = Integer.Parse(Math.Truncate(percentage).ToString()) & " % Completed"


            Exit Sub

        Catch ex As Exception
            talderexErrorHandler(ex)


            Exit Sub

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' This event is raised when a transfer finishes, fails or is cancelled. e is not inspected, so
    ''' all three cases reset the bar and set processFlag to "Downloaded".
    ''' </summary>
    Private Sub client_DownloadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        Try

            renriZaVariables.mdiParentForm.pgText.Text = ""
            renriZaVariables.mdiParentForm.tsbPg.Value = 0
            ' Assigning the property raises processFlagChanged, so listeners learn of the
            ' download's end from here.
            processFlag = "Downloaded"


            Exit Sub

        Catch ex As Exception
            talderexErrorHandler(ex)


            Exit Sub

        Finally

        End Try

    End Sub

#End Region

#Region "isaisclient system functions"

    ''' <summary>
    ''' Read Only property to GALRENIA Clear Web Files. This property clears 
    ''' all the files plced in web sync folder of a website after it has been
    ''' read by the localhost.
    ''' </summary>
    ''' <param name="urlString">location path of the folder.
    ''' this location should exist before executing this function.</param>
    ''' <returns>Boolen Value. Success = true, failed = false.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isaisclearWebFiles(urlString As String, urlType As String) As Boolean
        Get
            isaisclearWebFiles = False
            Try

                Dim fString As String = String.Empty
                ' The request goes to webPath plus webSyncFilesFolder plus "/clearFolder.php",
                ' followed by clientid (from galreniaDictionary) and filepath. urlString is sent
                ' only as the filepath query value. The request itself is sent to the server page
                ' built here.
                fString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "webPath", "", "")
                fString += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "webSyncFilesFolder", "", "") & "/"
                fString += "clearFolder.php"

                fString += "?"
                fString += "clientid=" & renriZaVariables.galreniaDictionary("clientName") & "&"
                fString += "filepath=" & urlString

                Dim rVal As String = isaisrunWebFile(fString, urlType)

                ' The reply is trimmed and must equal "Files Cleared". An empty reply from a
                ' failed request leaves the result False.
                If rVal.Trim = "Files Cleared" Then
                    isaisclearWebFiles = True
                End If

                Exit Property

            Catch ex As Exception
                talderexErrorHandler(ex)
                Exit Property
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read Only property used for reading data from the cpanelH web
    ''' page. This function can be used to read other web pages also 
    ''' </summary>
    ''' <param name="urlString"> The location (path) of web page and program parameterers 
    ''' that need to be passsed in the web page.Note the webpage in the url string should 
    ''' be an executable page(e.g. php, asp, jsp, etc).</param>
    ''' <returns>string data. The date which rerturns the information that 
    ''' you have request the webpage.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isaisrunWebFile(urlString As String, urlType As String) As String
        Get
            ' String.Empty is also the result of any failure, so callers cannot tell a failed
            ' request from an empty reply.
            isaisrunWebFile = String.Empty
            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                ' urlType picks which URL entry group supplies the Basic credentials. The request
                ' URL itself is used exactly as given.
                Dim userName As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "userName", "", "")
                Dim passWord As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "passWord", "", "")

                Dim objWebRequest As WebRequest = WebRequest.Create(urlString)
                Dim objCredentialCache As New CredentialCache
                ' The cache is keyed by the full URL including its query, so these credentials
                ' apply to requests under that prefix.
                objCredentialCache.Add(New Uri(urlString), "Basic", New NetworkCredential(userName, passWord))
                objWebRequest.Credentials = objCredentialCache

                ' GetResponse throws a WebException for error status codes and network failures.
                ' The Catch then returns String.Empty.
                Dim myWebResponse As WebResponse = objWebRequest.GetResponse()
                Dim ReceiveStream As Stream = myWebResponse.GetResponseStream()
                ' StreamReader uses UTF-8 unless the body carries a byte-order mark. Closing the
                ' reader also closes the response stream, before the response itself is closed.
                Dim sr As New StreamReader(ReceiveStream)
                isaisrunWebFile = sr.ReadToEnd()
                sr.Close()
                myWebResponse.Close()
                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
                Exit Property

            Finally

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read only property to GALRENIA Download Web File. This function downloads
    ''' the requested file from the web server to the local pc.
    ''' </summary>
    ''' <param name="urlServerOf">location path of the file including filename to be 
    ''' downloaded from the galrenia website(source).</param>
    ''' <param name="urlClientOf">location path of the file including filename on the 
    ''' local pc (destination).</param>
    ''' <param name="urlType">type of information to be downloaded from the 
    ''' web server. This information is read and stored in the talderex setup file. 
    ''' Please refer the talderex library for more information about galrenia.talderex. </param>
    ''' <returns>Boolen Value. Success = true, failed = false.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isaisdownloadWebFile(urlServerOf As String, urlClientOf As String, urlType As String) As Boolean
        Get
            isaisdownloadWebFile = False
            Try

                ' A blocking download: the call returns only after the whole file has been written
                ' to urlClientOf, or after an exception, which gives False.
                Dim objWebClient As New WebClient
                Dim userName As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "userName", "", "")
                Dim passWord As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "passWord", "", "")

                Dim objCredentialCache As New CredentialCache
                objCredentialCache.Add(New Uri(urlServerOf), "Basic", New NetworkCredential(userName, passWord))
                objWebClient.Credentials = objCredentialCache

                ' This call sets no security protocol of its own. It relies on the process-wide
                ' value left by any earlier call to isaisrunWebFile, isaisuploadWebFile or
                ' galreniaDownloadFile.
                objWebClient.DownloadFile(urlServerOf, urlClientOf)

                isaisdownloadWebFile = True
                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
                isaisdownloadWebFile = False
                Exit Property
            Finally

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read only property to GALRENIA Upload web file. This
    ''' function is used to upload .talderex type of file to galrenia web
    ''' server via galrenia ipnserver web page.
    ''' </summary>
    ''' <param name="uploadFileOf">location path of the file including file name.
    ''' this location should exist before executing this function. this file
    ''' will be uploaded to galrenia web serever </param>
    ''' <param name="urlServerOf">valid partial web pathe of the talderex updates package 
    ''' folder of the web site. This location shold exist before uploading the file.
    ''' This is the folloing after your website address. this location is the 
    ''' destination of uploaded file.</param>
    ''' <param name="urlClientOf">local pc location path of the file including file name.</param>
    ''' <param name="urlType"> type of information required  from the 
    ''' web server. This information is read and stored in the talderex setup file. 
    ''' Please refer the talderex library for more information about galrenia.talderex</param>
    ''' <returns>Boolen Value. Success = true, failed = false.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property isaisuploadWebFile(uploadFileOf As String, urlServerOf As String, urlClientOf As String, urlType As String) As Boolean
        Get
            isaisuploadWebFile = False

            Try

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

                ' A random name such as "x3k9q2ab.t1z" serves as a multipart boundary that is
                ' unlikely to occur in the file bytes.
                Dim boundary As String = Path.GetRandomFileName()
                Dim uploadData As New StringBuilder()

                ' The header part holds the boundary line, a form-data disposition for the field
                ' "userfile" with the file's bare name, an octet-stream content type, and a blank
                ' line. The file bytes follow directly after it.
                uploadData.AppendLine("--" + boundary)
                uploadData.Append("Content-Disposition: form-data; name=""userfile"";")
                uploadData.AppendFormat("filename=""{0}""", Path.GetFileName(uploadFileOf))
                uploadData.AppendLine()
                uploadData.AppendLine("Content-Type: application/octet-stream")
                uploadData.AppendLine()

                Dim headerBuffer = Encoding.UTF8.GetBytes(uploadData.ToString())

                ' The footer starts with CRLF so that the closing "--boundary--" line begins after
                ' the last file byte.
                Dim footerBuffer() As Byte = System.Text.Encoding.ASCII.GetBytes(vbCrLf + "--" + boundary + "--" + vbCrLf)

                Dim urlAddress = String.Empty

                ' Only "IPSYNC" and "ControlPanel" build a base address. For any other urlType the
                ' base is empty, WebRequest.Create receives a relative string and throws, and the
                ' property returns False.
                Select Case urlType
                    Case "IPSYNC"
                        urlAddress = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "webPath", "", "")
                        urlAddress += talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "webSyncFilesFolder", "", "") & "/"

                    Case "ControlPanel"
                        urlAddress = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "ControlFolder", "", "") & "/"
                End Select

                urlAddress += "fileupload.php?"
                urlAddress += "filepath=" & urlServerOf & "&"
                urlAddress += "filetype=data" & "&"
                urlAddress += "clientid=" & renriZaVariables.galreniaDictionary("clientName") & "&"

                ' Drops the trailing '&', so "...clientid=X&" becomes "...clientid=X".
                urlAddress = urlAddress.Remove(urlAddress.Length - 1)

                Dim objRequest As HttpWebRequest = WebRequest.Create(urlAddress)
                objRequest.ContentType = "multipart/form-data; boundary=" + boundary
                ' ContentLength must equal exactly header bytes plus file size plus footer bytes,
                ' and the writes below must send exactly that many. For example, a 100-byte
                ' header, a 2,000-byte file and a 40-byte footer give 2140.
                objRequest.ContentLength = headerBuffer.Length + New System.IO.FileInfo(uploadFileOf).Length + footerBuffer.Length
                objRequest.Method = "POST"
                objRequest.KeepAlive = True
                ' -1 means no timeout for obtaining the request stream or the response, so a large
                ' upload is never cut off by time.
                objRequest.Timeout = -1

                Dim userName As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "userName", "", "")
                Dim passWord As String = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", urlType, "passWord", "", "")

                Dim objCredentialCache As New CredentialCache
                objCredentialCache.Add(New Uri(urlAddress), "Basic", New NetworkCredential(userName, passWord))
                objRequest.Credentials = objCredentialCache

                ' The body is written in the same order that the length was computed: header,
                ' whole file, footer. Closing the stream completes the request body.
                Dim requestStream As Stream = objRequest.GetRequestStream
                requestStream.Write(headerBuffer, 0, headerBuffer.Length)

                Dim buffer() As Byte = My.Computer.FileSystem.ReadAllBytes(uploadFileOf)

                requestStream.Write(buffer, 0, buffer.Length)
                requestStream.Write(footerBuffer, 0, footerBuffer.Length)
                requestStream.Close()

                ' A non-success status throws a WebException here, which gives False. Otherwise
                ' the reply body is not read and the property returns True.
                Dim objReponse As HttpWebResponse = objRequest.GetResponse()
                objReponse = objRequest.GetResponse()

                Dim responseStream As System.IO.Stream = objReponse.GetResponseStream()
                objReponse.Close()

                isaisuploadWebFile = True


                Exit Property
            Catch ex As Exception
                talderexErrorHandler(ex)
                isaisuploadWebFile = False
                Exit Property
            End Try
        End Get
    End Property
#End Region

End Class
