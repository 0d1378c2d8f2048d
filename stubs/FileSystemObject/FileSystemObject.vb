''' <summary>
''' Stands for the Windows Scripting Runtime's Scripting.FileSystemObject (scrrun.dll), which
''' galreniaSystemPara.sysPara creates with CreateObject("Scripting.FileSystemObject") to read the
''' volume serial number of the system drive. Under Mono, CreateObject finds this class by its
''' ProgId in the assemblies beside the calling one: vallaDex references this project, so the
''' build copies FileSystemObject.dll next to vallaDex.dll (and into every output that holds it).
''' Only the members the program calls: GetDriveName and GetDrive(...).SerialNumber, read from the
''' real volumes of this machine (the mounts of /proc/self/mountinfo, the serial from statvfs).
''' </summary>
<System.Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class FileSystemObject

    ' The mount points of this machine, longest first.
    Private Shared Function MountPoints() As IEnumerable(Of String)
        Return IO.File.ReadAllLines("/proc/self/mountinfo").Select(Function(l) l.Split(" "c)(4).Replace("\040", " ")).Distinct.OrderByDescending(Function(m) m.Length)
    End Function

    ''' <summary>
    ''' The drive part of a path: the mount point that holds it; "" for a path with none (empty or
    ''' relative), as the Windows object answers.
    ''' </summary>
    Public Function GetDriveName(ByVal path As String) As String
        If String.IsNullOrEmpty(path) OrElse Not path.StartsWith("/") Then Return ""
        Return MountPoints.First(Function(m) path = m OrElse path.StartsWith(m.TrimEnd("/"c) & "/"))
    End Function

    ''' <summary>
    ''' The volume of a drive name; an unknown drive fails as the Windows object does ("Device
    ''' unavailable").
    ''' </summary>
    Public Function GetDrive(ByVal driveSpec As String) As Drive
        If Not MountPoints.Contains(driveSpec) Then Throw New IO.DriveNotFoundException("Device unavailable: " & driveSpec)
        Return New Drive(driveSpec)
    End Function

End Class

Public Class Drive

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Private Structure VfsInfo
        Public bsize, frsize, blocks, bfree, bavail, files, ffree, favail, fsid, flag, namemax As ULong
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
        Public spare As Integer()
    End Structure

    <Runtime.InteropServices.DllImport("libc", SetLastError:=True)>
    Private Shared Function statvfs(ByVal path As String, ByRef buf As VfsInfo) As Integer
    End Function

    Private ReadOnly mountPoint As String

    Friend Sub New(ByVal mountPointOf As String)
        mountPoint = mountPointOf
    End Sub

    ''' <summary>
    ''' The volume's serial: the low 32 bits of its file system id, as a signed number like the
    ''' Windows object's.
    ''' </summary>
    Public ReadOnly Property SerialNumber As Integer
        Get
            Dim buf As New VfsInfo
            If statvfs(mountPoint, buf) <> 0 Then Throw New IO.IOException("statvfs failed on " & mountPoint & ": " & Runtime.InteropServices.Marshal.GetLastWin32Error())
            Return BitConverter.ToInt32(BitConverter.GetBytes(buf.fsid), 0)
        End Get
    End Property

End Class
