' Holds one record of five string fields and saves or loads lists of them as binary or XML files
' chosen by extension. The binary path goes through ISerializable, so GetObjectData encrypts each
' field with _talderexCrypt on write and the protected constructor decrypts them on read, with a
' binder limiting which types a file may name. The XML path uses XmlSerializer, which writes the
' public properties as they are. Errors while saving or loading go to talderexErrorHandler rather
' than to the caller.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Xml.Serialization

<Serializable()> _
Public Class talderexRAFiles
    Implements ISerializable


    ''' <summary>
    ''' Field initializers run at the start of every constructor, so this object already exists when
    ''' the deserialization constructor decrypts.
    ''' </summary>
    Private _talderexCrypt As New talderexCrypt("ENCRYPTION_KEY_PLACEHOLDER")


    Public Property fldGroup As String

    Public Property fldType As String

    Public Property fldId As String

    Public Property fldDescription As String

    Public Property fldValue As String

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor for the .xml read path.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads the same five names GetObjectData writes; if one decryption fails, the later fields
    ''' stay Nothing and the partly filled object is still handed back to the formatter.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.fldGroup = _talderexCrypt.DecryptData(info.GetString("fldGroup"))
            Me.fldType = _talderexCrypt.DecryptData(info.GetString("fldType"))
            Me.fldId = _talderexCrypt.DecryptData(info.GetString("fldId"))
            Me.fldDescription = _talderexCrypt.DecryptData(info.GetString("fldDescription"))
            Me.fldValue = _talderexCrypt.DecryptData(info.GetString("fldValue"))
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Called by formatters such as BinaryFormatter; XmlSerializer does not use it, so XML files
    ''' hold the values unencrypted.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Try
            info.AddValue("fldGroup", _talderexCrypt.EncryptData(Me.fldGroup))
            info.AddValue("fldType", _talderexCrypt.EncryptData(Me.fldType))
            info.AddValue("fldId", _talderexCrypt.EncryptData(Me.fldId))
            info.AddValue("fldDescription", _talderexCrypt.EncryptData(Me.fldDescription))
            info.AddValue("fldValue", _talderexCrypt.EncryptData(Me.fldValue))
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Public Shared Sub talderexStreamWrite(ByVal filePathAndName As String, ByVal list As List(Of talderexRAFiles))
        Try

            If filePathAndName Is Nothing Then
                Exit Sub
            End If
            ' A bare file name has an empty directory part, so no folder is created and the file
            ' is written relative to the current directory.
            If Path.GetDirectoryName(filePathAndName) <> "" AndAlso My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(filePathAndName)) = False Then
                My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(filePathAndName))
            End If

            ' Any other extension writes nothing and raises no error.
            Select Case Path.GetExtension(filePathAndName).ToLower
                Case ".talderex", ".tpt"
                    Dim binText As IFormatter = New BinaryFormatter()
                    ' FileMode.Create replaces an existing file; the StreamWriter in the XML
                    ' branch overwrites as well.
                    Using stream As Stream = New FileStream(filePathAndName, FileMode.Create, FileAccess.Write, FileShare.None)
                        ' Write the data into the binary file.
                        binText.Serialize(stream, list)
                    End Using
                Case ".xml"
                    Using writer As New StreamWriter(filePathAndName)
                        Dim xmlText As New XmlSerializer(GetType(List(Of talderexRAFiles)))
                        xmlText.Serialize(writer, list)
                    End Using
            End Select

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    Public Shared Function talderexStreamRead(ByVal filePathAndName As String) As List(Of talderexRAFiles)
        ' Returns Nothing when the file is missing, the extension is not recognised, or an error
        ' was handled.
        talderexStreamRead = Nothing
        Dim _list As List(Of talderexRAFiles) = Nothing

        Try

            If My.Computer.FileSystem.FileExists(filePathAndName) Then
                Select Case Path.GetExtension(filePathAndName).ToLower
                    ' ".bin" is accepted on read, although talderexStreamWrite writes only
                    ' ".talderex" and ".tpt".
                    Case ".talderex", ".tpt", ".bin"
                        Dim binRead As IFormatter = New BinaryFormatter()
                        ' The binder rejects any type in the stream outside the allowed set, which
                        ' makes Deserialize throw and the Catch return Nothing.
                        binRead.Binder = New talderexRAFilesBinder()
                        Using stream As Stream = New FileStream(filePathAndName, FileMode.Open, FileAccess.Read, FileShare.None)
                            _list = DirectCast(binRead.Deserialize(stream), List(Of talderexRAFiles))

                        End Using
                    Case ".xml"
                        Using reader As New StreamReader(filePathAndName)
                            Dim xmlRead As New XmlSerializer(GetType(List(Of talderexRAFiles)))
                            _list = DirectCast(xmlRead.Deserialize(reader), List(Of talderexRAFiles))
                        End Using
                End Select

            End If
            Return _list
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return _list
        Finally

        End Try

    End Function

    ''' <summary>
    ''' The type parameter named talderexRAFiles shadows the class, so this deep-copies a list of
    ''' any XML-serializable type. Only members that XmlSerializer handles survive the copy.
    ''' </summary>
    Public Shared Function talderexStreamCopy(Of talderexRAFiles)(ByVal oldList As List(Of talderexRAFiles)) As List(Of talderexRAFiles)
        Dim buffer As String = ""
        Dim writer As New StringWriter()
        ' Serialize and Deserialize share this one serializer over an in-memory string, so no file
        ' is touched and the result shares no objects with oldList.
        Dim xmlCopy As New XmlSerializer(GetType(List(Of talderexRAFiles)))
        xmlCopy.Serialize(writer, oldList)
        buffer = writer.ToString()
        Dim reader As New StringReader(buffer)
        talderexStreamCopy = DirectCast(xmlCopy.Deserialize(reader), List(Of talderexRAFiles))
        reader.Close()
        Return talderexStreamCopy
    End Function

    Private Class talderexRAFilesBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Type.GetType returns Nothing for a name it cannot resolve, which fails every check
            ' below and reaches the throw.
            Dim boundType As Type = Type.GetType(typeName & ", " & assemblyName)
            ' The array type is allowed because List(Of T) keeps its items in an internal array
            ' that is serialized along with it.
            If boundType Is GetType(List(Of talderexRAFiles)) OrElse boundType Is GetType(talderexRAFiles) OrElse boundType Is GetType(talderexRAFiles()) OrElse boundType Is GetType(String) Then
                Return boundType
            End If
            Throw New SerializationException("Unexpected type in file: " & typeName)
        End Function
    End Class


End Class
