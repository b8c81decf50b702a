' Stand-in for the COM library Scripting (Microsoft Scripting Runtime): there is no COM here.
' Every drive letter maps to this machine's root file system; its serial number is that file
' system's device id, read from /proc/self/mountinfo, so it stays the same on one machine.
Namespace Scripting

    Public Interface IDrive
        ReadOnly Property SerialNumber() As Integer
    End Interface

    Public Interface IFileSystem3
        Function GetDrive(ByVal DriveSpec As String) As IDrive
    End Interface

    Public Class FileSystemObject
        Implements IFileSystem3

        Public Function GetDrive(ByVal DriveSpec As String) As IDrive Implements IFileSystem3.GetDrive
            Return New Drive()
        End Function
    End Class

    Public Class Drive
        Implements IDrive

        ' A mountinfo line reads "id parent major:minor root mountpoint ..."; the line whose
        ' mount point is "/" names the root file system's device.
        Public ReadOnly Property SerialNumber() As Integer Implements IDrive.SerialNumber
            Get
                For Each line As String In File.ReadAllLines("/proc/self/mountinfo")
                    Dim fields() As String = line.Split(" "c)
                    If fields(4) = "/" Then
                        Dim dev() As String = fields(2).Split(":"c)
                        Return (CInt(dev(0)) << 20) Or CInt(dev(1))
                    End If
                Next
                Throw New IOException("The root file system is not in /proc/self/mountinfo.")
            End Get
        End Property
    End Class

End Namespace
