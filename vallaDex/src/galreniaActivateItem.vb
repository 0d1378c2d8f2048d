Imports renriZa
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
<Serializable()>
Public Class galreniaActivateItem
    Implements ISerializable

    ''' <summary>
    ''' Public parameterless constructor needed by XmlSerializer, which builds each list element
    ''' through it and then sets the public properties.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Deserialization constructor that BinaryFormatter calls, because the class implements
    ''' ISerializable. Each key must match a name written in GetObjectData. Lookup is by name, so
    ''' the order here doesn't have to follow the write order; basId and sigId are written in
    ''' swapped order without harm. The _talderexCrypt field initializer runs before this body, so
    ''' the decryptor is ready.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, _
                      context As StreamingContext)

        Try
            Me.procId = _talderexCrypt.DecryptData(info.GetString("procId"))
            Me.basId = _talderexCrypt.DecryptData(info.GetString("basId"))
            Me.sigId = _talderexCrypt.DecryptData(info.GetString("sigId"))
            Me.tempId = _talderexCrypt.DecryptData(info.GetString("tempId"))
            Me.regId = _talderexCrypt.DecryptData(info.GetString("regId"))

            Me.sysCNo = _talderexCrypt.DecryptData(info.GetString("sysCNo"))
            Me.sysLNo = _talderexCrypt.DecryptData(info.GetString("sysLNo"))
            Me.sysTNo = _talderexCrypt.DecryptData(info.GetString("sysTNo"))
            Me.sysFlag = _talderexCrypt.DecryptData(info.GetString("sysFlag"))
            Me.prodNo = _talderexCrypt.DecryptData(info.GetString("prodNo"))

            Me.clientName = _talderexCrypt.DecryptData(info.GetString("clientName"))
            Me.clientId = _talderexCrypt.DecryptData(info.GetString("clientId"))
            Me.updateDate = _talderexCrypt.DecryptData(info.GetString("updateDate"))
            Me.systemPath = _talderexCrypt.DecryptData(info.GetString("systemPath"))
            Me.systemName = _talderexCrypt.DecryptData(info.GetString("systemName"))
            Me.systemType = _talderexCrypt.DecryptData(info.GetString("systemType"))
            Me.entryId = _talderexCrypt.DecryptData(info.GetString("entryId"))

        Catch ex As Exception
            ' If a key is missing or a value fails to decrypt, the exception goes to the handler,
            ' and every field after the failing one stays Nothing.
            talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Only BinaryFormatter calls this, and each value is stored as an encrypted string.
    ''' XmlSerializer ignores ISerializable and writes the public properties as they are, so the XML
    ''' files hold the values unencrypted.
    ''' </summary>
    Public Sub GetObjectData(info As SerializationInfo, _
                             context As StreamingContext) _
                Implements ISerializable.GetObjectData

        Try
            info.AddValue("procId", _talderexCrypt.EncryptData(Me.procId))
            info.AddValue("sigId", _talderexCrypt.EncryptData(Me.sigId))
            info.AddValue("basId", _talderexCrypt.EncryptData(Me.basId))
            info.AddValue("tempId", _talderexCrypt.EncryptData(Me.tempId))
            info.AddValue("regId", _talderexCrypt.EncryptData(Me.regId))

            info.AddValue("sysCNo", _talderexCrypt.EncryptData(Me.sysCNo))
            info.AddValue("sysLNo", _talderexCrypt.EncryptData(Me.sysLNo))
            info.AddValue("sysTNo", _talderexCrypt.EncryptData(Me.sysTNo))
            info.AddValue("sysFlag", _talderexCrypt.EncryptData(Me.sysFlag))
            info.AddValue("prodNo", _talderexCrypt.EncryptData(Me.prodNo))

            info.AddValue("clientName", _talderexCrypt.EncryptData(Me.clientName))
            info.AddValue("clientId", _talderexCrypt.EncryptData(Me.clientId))
            info.AddValue("updateDate", _talderexCrypt.EncryptData(Me.updateDate))
            info.AddValue("systemPath", _talderexCrypt.EncryptData(Me.systemPath))
            info.AddValue("systemName", _talderexCrypt.EncryptData(Me.systemName))
            info.AddValue("systemType", _talderexCrypt.EncryptData(Me.systemType))
            info.AddValue("entryId", _talderexCrypt.EncryptData(Me.entryId))


        Catch ex As Exception
            talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    Public Property procId As String
    Public Property basId As String
    Public Property sigId As String
    Public Property tempId As String
    Public Property regId As String

    Public Property sysCNo As String
    Public Property sysLNo As String
    Public Property sysTNo As String
    Public Property sysFlag As String
    Public Property prodNo As String

    Public Property clientName As String
    Public Property clientId As String

    Public Property updateDate As String

    Public Property systemPath As String
    Public Property systemName As String
    Public Property systemType As String

    Public Property entryId As String

    ''' <summary>
    ''' Each instance makes its own talderexCrypt from the same constructor argument. The
    ''' constructor and GetObjectData both use it, so a value encrypted on write can be decrypted on
    ''' read.
    ''' </summary>
    Dim _talderexCrypt As New talderexCrypt("password")

    ' #### Serialization ####
    Public Shared Sub systemParaWrite(ByVal filePathAndName As String, ByVal list As List(Of galreniaActivateItem))

        Try

            ' Creates the target folder first, so that opening the file below doesn't fail on a
            ' missing directory.
            If Not My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(filePathAndName)) Then
                My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(filePathAndName))
            End If

            ' Lowercased, so ".TPT" or ".Xml" pick the same branch as their lowercase forms. Any
            ' extension not listed below writes nothing and raises no error.
            Dim f = Path.GetExtension(filePathAndName).ToLower

            If f = ".talderex" Or f = ".tpt" Then
                Dim ser As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' FileMode.Create truncates an existing file, so the whole list replaces the old
                ' contents.
                Dim stream As Stream = New FileStream(filePathAndName, FileMode.Create, FileAccess.Write, FileShare.None)
                Using stream
                    ser.Serialize(stream, list)
                End Using

            ElseIf f = ".xml" Then
                Using tw As New System.IO.StreamWriter(filePathAndName)
                    Dim writer As New XmlSerializer(GetType(List(Of galreniaActivateItem)))
                    writer.Serialize(tw, list)
                End Using

            ElseIf f = ".@#$" Then
                Using tw As New System.IO.StreamWriter(filePathAndName)
                    Dim writer As New XmlSerializer(GetType(List(Of galreniaActivateItem)))
                    writer.Serialize(tw, list)
                End Using
            End If

        Catch ex As Exception
            talderexErrorHandler(ex)

        Finally

        End Try

    End Sub

    Public Shared Function systemParaRead(ByVal filePathAndName As String) As List(Of galreniaActivateItem)

        ' Stays Nothing when the file doesn't exist, when the extension isn't one of those handled
        ' below, when a binary file is too short, or when reading throws.
        Dim _result As List(Of galreniaActivateItem) = Nothing

        Try
            If My.Computer.FileSystem.FileExists(filePathAndName) Then

                Dim ser As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' The binder is consulted for every type named in the stream, nested ones
                ' included, so a file naming any other type stops with a SerializationException.
                ser.Binder = New Version1ToVersion2DeserializationBinder()

                Dim f = Path.GetExtension(filePathAndName).ToLower

                ' Reading also accepts ".bin", which the write method never produces. A ".@#$"
                ' file isn't matched here, so reading one returns Nothing.
                If f = ".talderex" Or f = ".tpt" Or f = ".bin" Then
                    Using stream As New FileStream(filePathAndName, FileMode.Open, FileAccess.Read, FileShare.None)
                        ' A file of 0 or 1 bytes, such as an empty file left by an interrupted
                        ' write, is skipped, and the result stays Nothing instead of the
                        ' deserializer throwing.
                        If stream.Length > 1 Then
                            ' Deserialize returns Object, which is converted to the list type
                            ' here; the binder has already limited the root to the allowed types.
                            _result = ser.Deserialize(stream)
                        End If
                    End Using

                ElseIf f = ".xml" Then
                    Using tw As New System.IO.StreamReader(filePathAndName)
                        Dim writer As New XmlSerializer(GetType(List(Of galreniaActivateItem)))
                        ' XmlSerializer fills each element through the public setters, so the
                        ' encrypted constructor path isn't used for XML.
                        _result = writer.Deserialize(tw)
                    End Using

                End If

            End If

            Return _result

        Catch ex As Exception
            talderexErrorHandler(ex)
            ' An exception thrown by Deserialize leaves _result unassigned, so the caller gets
            ' Nothing and must check for it.
            Return _result

        Finally

        End Try

    End Function

    Private Class Version1ToVersion2DeserializationBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Type.GetType returns Nothing for a name it can't resolve; that matches no allowed type
        ''' and falls through to the throw.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Only the list, this class, its array and String are read; any other type throws.
            Dim boundType As Type = Type.GetType(typeName & ", " & assemblyName)
            If boundType Is GetType(List(Of galreniaActivateItem)) OrElse boundType Is GetType(galreniaActivateItem) OrElse boundType Is GetType(galreniaActivateItem()) OrElse boundType Is GetType(String) Then
                Return boundType
            End If
            Throw New SerializationException("Unexpected type in file: " & typeName)
        End Function
    End Class

End Class
