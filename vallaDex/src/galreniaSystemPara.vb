' Builds a machine fingerprint from the first processor, the first baseboard, the first disk drive
' and the system drive's volume serial, and saves and loads a record of activation fields under
' HKEY_LOCAL_MACHINE. sysPara collects the hardware values into a galreniaActivateItem,
' interleaves them into a 24-character regId, and adds the system path and computer name. It sets
' none of the other fields that registryParaWrite stores, so those hold whatever the caller put in
' the item. Writing and reading share one talderexCrypt instance that encrypts both value names
' and values. Server and client records sit side by side under the Srv and Cli subkeys of
' SOFTWARE\fileStr.
Imports System.Management
Imports Microsoft.Win32
Imports renriZa
Imports renriZa.renriZaVariables
Imports renriZa.talderexCrypt

''' <summary>
''' Class Name          : galreniaSystemPara 
''' For release         : 3.0 
''' Purpose             : Do various operations for System Parameters Maintenance
''' Initial date        : Nov 2007 
''' ---------------------------------------------------------------------------------------------------------
''' Dependencies        :
''' Date      Impact         Notes
''' 11-19-10  None           For systemPara - Added Drive and registry key used for getting Signature Id
'''                          variables are changed for more convience
''' 03-07-11  None           registryRead - Added isServer flag, so now seperate keys are created for
'''                          server and client
''' 
''' Class          :
''' 1.  sysPara             :       for getting all system parameters 
''' 2.  registryParaWrite   :       For writing system parameters(sysPara) into the registry
''' 3.  registryParaRead    :       For reading system parameters from the registry
'''                                Note : Decryption is necessary 
''' </summary>
Public Class galreniaSystemPara
    ''' <summary>
    ''' Shared by registryParaWrite and registryRead. The read side finds a value by encrypting its
    ''' plain name again, so it only works if EncryptData gives the same output for the same input
    ''' under this key.
    ''' </summary>
    Dim _talderexCrypt As New talderexCrypt("password")
    ''' <summary>
    ''' Used only by sysPara, to look up the default system path when no path is passed in.
    ''' </summary>
    Dim talderexGV As New renriZaVariables()
    ''' <summary>
    ''' Function Name       : sysPara
    ''' Purpose             : To get all system parameters, more used for getting system Path
    ''' Initial date        : 
    ''' Parameters          : string "optional" initPathOf 
    ''' Returns             : Class (galreniaActivateItem) 'Should be initialized before calling the function
    '''                       This will store all system's details in it and the data flow is one-way only
    '''                       from this function to out of this clss
    '''                       others parameters are initialized in this function
    ''' Global Fields Used  :
    ''' Date      Impact         Notes
    ''' 02-03-11  None           Changes in fetching harddisk serial no
    ''' 11-02-11  None           Conditional support for taking parameters as path if any defined
    ''' </summary>
    Public Function sysPara(Optional ByVal initPathOf As String = "") As galreniaActivateItem
        ' Any failure below goes to talderexErrorHandler and the function returns Nothing, so
        ' callers must check for Nothing. Such failures include an empty WMI result, a missing
        ' property, or a COM error from the drive lookup.
        Try
            Dim sysParaDet As New galreniaActivateItem()
            ' Only the first returned processor is read. A Nothing ProcessorID has no fallback
            ' here, so calling ToString on it throws and ends in the handler.
            Dim i As ManagementClass = New ManagementClass("Win32_Processor")
            Dim i_Coll As ManagementObjectCollection = i.GetInstances()
            sysParaDet.procId = Trim(i_Coll(0)("ProcessorID").ToString())

            Dim bB As ManagementClass = New ManagementClass("Win32_BaseBoard")
            Dim bB_Coll As ManagementObjectCollection = bB.GetInstances()
            sysParaDet.basId = Trim(bB_Coll(0)("SerialNumber").ToString())

            Dim dD As New ManagementClass("Win32_DiskDrive")
            Dim dD_Coll As ManagementObjectCollection = dD.GetInstances()
            ' A disk can report no Signature, so the placeholder is set before ToString would fail
            ' on Nothing.
            If dD_Coll(0)("Signature") Is Nothing Then
                sysParaDet.sigId = "SSS"
            Else
                sysParaDet.sigId = Trim(dD_Coll(0)("Signature").ToString())
            End If
            Dim diskDrive As Object
            Dim fso As Object
            Dim str_drive As String
            str_drive = Environment.GetEnvironmentVariable("SystemDrive")
            ' The late-bound Scripting.FileSystemObject turns the SystemDrive value (for example
            ' "C:") into a drive and reads its volume serial number as text.
            fso = CreateObject("Scripting.FileSystemObject")
            diskDrive = fso.GetDrive(fso.GetDriveName(str_drive))
            sysParaDet.tempId = Trim(diskDrive.SerialNumber.ToString())


            ' Each part must have at least three characters, because the interleave below reads
            ' indices 0 to 2 and the last three positions. Shorter parts are replaced by a fixed
            ' three-letter placeholder so that Substring cannot run out of range.
            If sysParaDet.procId.Length < 3 Then sysParaDet.procId = "PPP"
            If sysParaDet.basId.Length < 3 Then sysParaDet.basId = "BBB"
            If sysParaDet.sigId.Length < 3 Then sysParaDet.sigId = "SSS"
            If sysParaDet.tempId.Length < 3 Then sysParaDet.tempId = "TTT"

            ' Takes six characters from each part in rounds of one, in the order proc, bas, sig,
            ' temp, giving 24 characters. With procId "ABCDEF", basId "123", sigId "SSS" and
            ' tempId "WXYZ", the rounds read A1SW, B2SX, C3SY, D1SX, E2SY and F3SZ.
            Dim finalId As String = ""
            finalId = finalId & sysParaDet.procId.Substring(0, 1)
            finalId = finalId & sysParaDet.basId.Substring(0, 1)
            finalId = finalId & sysParaDet.sigId.Substring(0, 1)
            finalId = finalId & sysParaDet.tempId.Substring(0, 1)
            finalId = finalId & sysParaDet.procId.Substring(1, 1)
            finalId = finalId & sysParaDet.basId.Substring(1, 1)
            finalId = finalId & sysParaDet.sigId.Substring(1, 1)
            finalId = finalId & sysParaDet.tempId.Substring(1, 1)
            finalId = finalId & sysParaDet.procId.Substring(2, 1)
            finalId = finalId & sysParaDet.basId.Substring(2, 1)
            finalId = finalId & sysParaDet.sigId.Substring(2, 1)
            finalId = finalId & sysParaDet.tempId.Substring(2, 1)
            ' The second half counts from the end of each part. For a part of exactly three
            ' characters it repeats the first half: "123" adds 1, 2, 3 again.
            finalId = finalId & sysParaDet.procId.Substring(sysParaDet.procId.Length - 3, 1)
            finalId = finalId & sysParaDet.basId.Substring(sysParaDet.basId.Length - 3, 1)
            finalId = finalId & sysParaDet.sigId.Substring(sysParaDet.sigId.Length - 3, 1)
            finalId = finalId & sysParaDet.tempId.Substring(sysParaDet.tempId.Length - 3, 1)
            finalId = finalId & sysParaDet.procId.Substring(sysParaDet.procId.Length - 2, 1)
            finalId = finalId & sysParaDet.basId.Substring(sysParaDet.basId.Length - 2, 1)
            finalId = finalId & sysParaDet.sigId.Substring(sysParaDet.sigId.Length - 2, 1)
            finalId = finalId & sysParaDet.tempId.Substring(sysParaDet.tempId.Length - 2, 1)
            finalId = finalId & sysParaDet.procId.Substring(sysParaDet.procId.Length - 1, 1)
            finalId = finalId & sysParaDet.basId.Substring(sysParaDet.basId.Length - 1, 1)
            finalId = finalId & sysParaDet.sigId.Substring(sysParaDet.sigId.Length - 1, 1)
            finalId = finalId & sysParaDet.tempId.Substring(sysParaDet.tempId.Length - 1, 1)
            sysParaDet.regId = finalId
            ' A non-empty initPathOf overrides the stored RootPath lookup. An empty string falls
            ' through to talderexListObject.
            If initPathOf.Length > 0 Then
                sysParaDet.systemPath = initPathOf
            Else
                sysParaDet.systemPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
            End If
            ' My.Computer.Name gives the local machine name. The item is then returned with every
            ' hardware field already filled or replaced by its placeholder.
            sysParaDet.systemName = My.Computer.Name
            Return sysParaDet
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole Srv or Cli record for fileStr with the fields of regDetail. Writing under
    ''' HKEY_LOCAL_MACHINE needs write rights there; an access error goes to talderexErrorHandler
    ''' and nothing is returned to say so.
    ''' </summary>
    Public Sub registryParaWrite(ByVal regDetail As galreniaActivateItem, ByVal fileStr As String, ByVal isServer As Boolean)
        Try
            Dim keyPath As String = ""
            If isServer Then
                keyPath = "SOFTWARE\" & fileStr & "\Srv"
            Else
                keyPath = "SOFTWARE\" & fileStr & "\Cli"
            End If

            Dim regObj As Microsoft.Win32.RegistryKey
            ' An existing key is deleted and then created again, so no value from an earlier write
            ' stays behind. DeleteSubKey raises an error if the key has child subkeys, and that
            ' error ends the write in the handler.
            regObj = Registry.LocalMachine.OpenSubKey(keyPath, True)
            If Not regObj Is Nothing Then Registry.LocalMachine.DeleteSubKey(keyPath)
            Registry.LocalMachine.CreateSubKey(keyPath)

            ' The key is opened writable again because the result of CreateSubKey is not kept.
            regObj = Registry.LocalMachine.OpenSubKey(keyPath, True)

            ' Both the value name and the value are encrypted. The names must stay spelled exactly
            ' as registryRead spells them, including the case of "procID", or the read will not
            ' find them.
            regObj.SetValue(_talderexCrypt.EncryptData("procID"), _talderexCrypt.EncryptData(regDetail.procId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("sigId"), _talderexCrypt.EncryptData(regDetail.sigId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("basId"), _talderexCrypt.EncryptData(regDetail.basId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("tempId"), _talderexCrypt.EncryptData(regDetail.tempId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("regId"), _talderexCrypt.EncryptData(regDetail.regId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("sysCNo"), _talderexCrypt.EncryptData(regDetail.sysCNo), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("sysLNo"), _talderexCrypt.EncryptData(regDetail.sysLNo), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("sysTNo"), _talderexCrypt.EncryptData(regDetail.sysTNo), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("sysFlag"), _talderexCrypt.EncryptData(regDetail.sysFlag), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("prodNo"), _talderexCrypt.EncryptData(regDetail.prodNo), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("clientName"), _talderexCrypt.EncryptData(regDetail.clientName), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("clientId"), _talderexCrypt.EncryptData(regDetail.clientId), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("updateDate"), _talderexCrypt.EncryptData(regDetail.updateDate), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("systemPath"), _talderexCrypt.EncryptData(regDetail.systemPath), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("systemName"), _talderexCrypt.EncryptData(regDetail.systemName), RegistryValueKind.String)
            regObj.SetValue(_talderexCrypt.EncryptData("systemType"), _talderexCrypt.EncryptData(regDetail.systemType), RegistryValueKind.String)

            ' entryId is written last. If an earlier SetValue fails, the values after it are
            ' missing, because the old key was already removed.
            regObj.SetValue(_talderexCrypt.EncryptData("entryId"), _talderexCrypt.EncryptData(regDetail.entryId), RegistryValueKind.String)

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' The list always holds two entries: index 0 is the server record and index 1 is the client
    ''' record. An entry is Nothing when its read failed, and an item with no values set when its
    ''' key is absent.
    ''' </summary>
    Public Function registryParaRead(ByVal fileStr As String) As List(Of galreniaActivateItem)
        Try

            Dim galreniaCollection As New List(Of galreniaActivateItem)
            galreniaCollection.Add(registryRead(fileStr, True))
            galreniaCollection.Add(registryRead(fileStr, False))
            Return galreniaCollection

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Mirrors registryParaWrite. It builds the same Srv or Cli path and decrypts each value it
    ''' finds under the encrypted form of its name.
    ''' </summary>
    Private Function registryRead(ByVal fileStr As String, ByVal isServer As Boolean) As galreniaActivateItem
        Try
            Dim regStg As New galreniaActivateItem
            Dim keyPath As String = ""
            If isServer Then
                keyPath = "SOFTWARE\" & fileStr & "\Srv"
            Else
                keyPath = "SOFTWARE\" & fileStr & "\Cli"
            End If
            Dim regObj As RegistryKey

            ' The key is opened with write access even though only GetValue is called on it.
            regObj = Registry.LocalMachine.OpenSubKey(keyPath, True)
            ' When the key does not exist, an empty galreniaActivateItem is returned rather than
            ' Nothing. This separates "no entry stored" from a read error.
            If Not regObj Is Nothing Then
                ' The field order here matches the write order, but each lookup is by name, so the
                ' order itself carries no meaning.
                regStg.procId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("procID"))))
                regStg.sigId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("sigId"))))
                regStg.basId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("basId"))))
                regStg.tempId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("tempId"))))
                regStg.regId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("regId"))))
                regStg.sysCNo = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("sysCNo"))))
                regStg.sysLNo = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("sysLNo"))))
                regStg.sysTNo = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("sysTNo"))))
                regStg.sysFlag = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("sysFlag"))))
                regStg.prodNo = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("prodNo"))))
                regStg.clientName = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("clientName"))))
                regStg.clientId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("clientId"))))
                regStg.updateDate = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("updateDate"))))
                regStg.systemPath = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("systemPath"))))
                regStg.systemName = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("systemName"))))
                regStg.systemType = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("systemType"))))
                regStg.entryId = _talderexCrypt.DecryptData(CStr(regObj.GetValue(_talderexCrypt.EncryptData("entryId"))))
            End If
            ' When the key was absent, regStg comes back with its fields left as the
            ' galreniaActivateItem constructor set them.
            Return regStg
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return Nothing
        Finally
        End Try
    End Function
End Class
