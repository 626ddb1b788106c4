' Stand-in for Windows' COM Scripting runtime (scrrun.dll), which does not exist here: only the
' FileSystemObject.Drives and Drive.DriveType members that SearchForm calls, answered from
' System.IO.DriveInfo.
Imports System.IO

Namespace Scripting

    Public Class FileSystemObject
        ''' <summary>
        ''' This machine's drives, in the order of Directory.GetLogicalDrives.
        ''' </summary>
        Public Function Drives() As Drive()
            Return Array.ConvertAll(DriveInfo.GetDrives(), Function(d) New Drive(d))
        End Function
    End Class

    Public Class Drive
        Private ReadOnly info As DriveInfo

        Friend Sub New(ByVal info As DriveInfo)
            Me.info = info
        End Sub

        ''' <summary>
        ''' Scripting's numbers: 0 unknown, 1 removable, 2 fixed, 3 network, 4 CD-ROM, 5 RAM disk.
        ''' </summary>
        Public ReadOnly Property DriveType() As Integer
            Get
                Select Case info.DriveType
                    Case System.IO.DriveType.Removable : Return 1
                    Case System.IO.DriveType.Fixed : Return 2
                    Case System.IO.DriveType.Network : Return 3
                    Case System.IO.DriveType.CDRom : Return 4
                    Case System.IO.DriveType.Ram : Return 5
                    Case Else : Return 0
                End Select
            End Get
        End Property
    End Class

End Namespace
