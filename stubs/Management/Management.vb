''' <summary>
''' Stands for the framework's System.Management (WMI), whose ManagementClass constructor throws
''' NotImplementedException under Mono. galreniaSystemPara.sysPara reads the machine's identity
''' through it: New ManagementClass(name), GetInstances(), the collection's item by index and the
''' object's property by name. Only those members, for the three classes sysPara asks for, read
''' from this machine on each call; a value the machine does not show is Nothing:
''' - Win32_Processor, one instance a physical processor of /proc/cpuinfo: ProcessorID, the EDX and
'''   EAX of CPUID leaf 1 as 16 hex digits (feature flags, then family/model/stepping), built from
'''   the processor's flags, cpu family, model and stepping (Nothing where these are not shown).
''' - Win32_BaseBoard, one instance: SerialNumber, the board's serial from DMI
'''   (/sys/class/dmi/id/board_serial); a machine that shows no DMI (a container, some virtual
'''   machines) gives its installation's id, /etc/machine-id, instead.
''' - Win32_DiskDrive, one instance a disk of /sys/block that has a device (no loop or RAM disks):
'''   Signature, the disk signature of its master boot record (bytes 440-443 of /dev/&lt;disk&gt;),
'''   Nothing when the disk can't be read or has no MBR (or a GPT one), as WMI gives for GPT disks.
''' vallaDex references this assembly (Management.dll) instead of the framework's System.Management.
''' </summary>
Public Class ManagementClass

    Private ReadOnly className As String

    Public Sub New(ByVal path As String)
        className = path.Substring(path.LastIndexOf(":"c) + 1)
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Dim keys As IEnumerable(Of String)
        Select Case className.ToLowerInvariant
            Case "win32_processor"
                keys = ManagementObject.Processors.Select(Function(p) p("physical id")).Distinct
            Case "win32_baseboard"
                keys = {""}
            Case "win32_diskdrive"
                keys = IO.Directory.GetDirectories("/sys/block").Where(Function(d) IO.Directory.Exists(IO.Path.Combine(d, "device"))).Select(Function(d) IO.Path.GetFileName(d)).OrderBy(Function(d) d, StringComparer.Ordinal)
            Case Else
                Throw New NotSupportedException("Not a class of this stand-in: " & className)
        End Select
        Return New ManagementObjectCollection(keys.Select(Function(k) New ManagementObject(className.ToLowerInvariant, k)).ToList)
    End Function

End Class

Public Class ManagementObjectCollection

    Private ReadOnly instances As List(Of ManagementObject)

    Friend Sub New(ByVal instancesOf As List(Of ManagementObject))
        instances = instancesOf
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ManagementObject
        Get
            Return instances(index)
        End Get
    End Property

End Class

Public Class ManagementObject

    ' The class and what names the instance in it: the physical id of a processor, the name of a disk.
    Private ReadOnly className, key As String

    Friend Sub New(ByVal classNameOf As String, ByVal keyOf As String)
        className = classNameOf
        key = keyOf
    End Sub

    ' CPUID leaf 1's EDX bits 0-31 as Linux names them in /proc/cpuinfo's flags (Nothing: reserved).
    Private Shared ReadOnly edxFlags As String() = {"fpu", "vme", "de", "pse", "tsc", "msr", "pae", "mce", "cx8", "apic", Nothing, "sep", "mtrr", "pge", "mca", "cmov",
        "pat", "pse36", "pn", "clflush", Nothing, "dts", "acpi", "mmx", "fxsr", "sse", "sse2", "ss", "ht", "tm", "ia64", "pbe"}

    ' The logical processors of /proc/cpuinfo, each as its "name : value" lines.
    Friend Shared Function Processors() As List(Of Dictionary(Of String, String))
        Dim list As New List(Of Dictionary(Of String, String))
        For Each block As String In IO.File.ReadAllText("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim fields As New Dictionary(Of String, String)
            For Each line As String In block.Split(vbLf(0)).Where(Function(l) l.Contains(":"))
                fields(line.Substring(0, line.IndexOf(":"c)).Trim) = line.Substring(line.IndexOf(":"c) + 1).Trim
            Next
            If Not fields.ContainsKey("physical id") Then fields("physical id") = "0"
            list.Add(fields)
        Next
        Return list
    End Function

    Private Shared Function ReadText(ByVal file As String) As String
        Try
            Dim text As String = IO.File.ReadAllText(file).Trim
            Return If(text = "", Nothing, text)
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return Nothing
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Select Case className & "." & propertyName.ToLowerInvariant
                Case "win32_processor.processorid"
                    Dim cpu = Processors.First(Function(p) p("physical id") = key)
                    If Not (cpu.ContainsKey("flags") AndAlso cpu.ContainsKey("cpu family") AndAlso cpu.ContainsKey("model") AndAlso cpu.ContainsKey("stepping")) Then Return Nothing
                    Dim flags As String() = cpu("flags").Split(" "c)
                    Dim edx As UInteger = 0
                    For bit As Integer = 0 To 31
                        If edxFlags(bit) IsNot Nothing AndAlso flags.Contains(edxFlags(bit)) Then edx = edx Or (1UI << bit)
                    Next
                    Dim family As Integer = CInt(cpu("cpu family")), model As Integer = CInt(cpu("model"))
                    Dim eax As UInteger = CUInt(CInt(cpu("stepping")) Or (model And &HF) << 4 Or Math.Min(family, 15) << 8 Or (model >> 4) << 16 Or Math.Max(family - 15, 0) << 20)
                    Return edx.ToString("X8") & eax.ToString("X8")
                Case "win32_baseboard.serialnumber"
                    Return If(ReadText("/sys/class/dmi/id/board_serial"), ReadText("/etc/machine-id"))
                Case "win32_diskdrive.signature"
                    Dim mbr(511) As Byte
                    Try
                        Using disk As IO.FileStream = IO.File.OpenRead("/dev/" & key)
                            If disk.Read(mbr, 0, 512) < 512 Then Return Nothing
                        End Using
                    Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                        Return Nothing
                    End Try
                    ' A boot record ends in 55 AA; a partition of type EE marks the protective one of a GPT disk.
                    If mbr(510) <> &H55 OrElse mbr(511) <> &HAA OrElse Enumerable.Range(0, 4).Any(Function(i) mbr(446 + 16 * i + 4) = &HEE) Then Return Nothing
                    Return BitConverter.ToUInt32(mbr, 440)
                Case Else
                    Throw New ArgumentException("Not a property of this stand-in: " & className & "." & propertyName)
            End Select
        End Get
    End Property

End Class
