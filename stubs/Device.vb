' STAND-IN for the device: a flash drive and Windows' LogicalDisk performance counters can't be had
' off Windows. The vbproj compiles this file only there; the compiler then takes these two classes
' in place of the framework's System.IO.DriveInfo and System.Diagnostics.PerformanceCounter, so
' Form_Main stays as it is.
'
' Both read the drive table: the text file named by the environment variable FDLED_DRIVES, one
' drive a line, fields split by "|":
'     name|drive type|ready|label|total bytes|bytes read|bytes written
'     E:\|Removable|True|KINGSTON|16008609792|0|0
' Editing the file plugs in or pulls out a drive, and reads or writes it (grow the counts).

Namespace Global.System.IO

    Friend Class DriveInfo
        Friend ReadOnly my_Fields() As String

        Private Sub New(ByVal my_Line As String)
            my_Fields = my_Line.Split("|"c)
        End Sub

        Public Shared Function GetDrives() As DriveInfo()
            Dim my_File = Environment.GetEnvironmentVariable("FDLED_DRIVES")
            If String.IsNullOrEmpty(my_File) OrElse Not File.Exists(my_File) Then Return New DriveInfo() {}
            Return Array.ConvertAll(Array.FindAll(File.ReadAllLines(my_File), Function(l) l.Trim <> ""), Function(l) New DriveInfo(l))
        End Function

        Public ReadOnly Property Name As String
            Get
                Return my_Fields(0).Trim
            End Get
        End Property

        Public ReadOnly Property DriveType As DriveType
            Get
                Return [Enum].Parse(GetType(DriveType), my_Fields(1).Trim, True)
            End Get
        End Property

        Public ReadOnly Property IsReady As Boolean
            Get
                Return Boolean.Parse(my_Fields(2).Trim)
            End Get
        End Property

        Public ReadOnly Property VolumeLabel As String
            Get
                Return my_Fields(3).Trim
            End Get
        End Property

        Public ReadOnly Property TotalSize As Long
            Get
                Return Long.Parse(my_Fields(4).Trim)
            End Get
        End Property
    End Class

End Namespace

Namespace Global.System.Diagnostics

    Friend Class PerformanceCounter
        Inherits ComponentModel.Component

        Public Property CategoryName As String
        Public Property CounterName As String
        Public Property InstanceName As String
        Public Property [ReadOnly] As Boolean

        Private my_LastRaw As Long
        Private my_LastTime As Stopwatch

        ''' <summary>
        ''' The cumulative bytes read ("Disk Read Bytes/sec") or written of the instance, e.g. "E:".
        ''' </summary>
        Public ReadOnly Property RawValue As Long
            Get
                Dim my_Column = If(CounterName = "Disk Write Bytes/sec", 6, 5)
                For Each my_Drive In IO.DriveInfo.GetDrives()
                    Dim my_Fields = my_Drive.my_Fields
                    If my_Drive.Name.ToUpper.StartsWith(InstanceName.ToUpper) AndAlso my_Fields.Length > my_Column AndAlso my_Fields(my_Column).Trim <> "" Then
                        Return Long.Parse(my_Fields(my_Column).Trim)
                    End If
                Next
                Throw New InvalidOperationException("Instance '" & InstanceName & "' does not exist in the specified Category.")
            End Get
        End Property

        ''' <summary>
        ''' Bytes a second since the previous call; 0 on the first.
        ''' </summary>
        Public Function NextValue() As Single
            Dim my_Raw = RawValue
            Dim my_Value As Single = 0
            If my_LastTime IsNot Nothing AndAlso my_LastTime.Elapsed.TotalSeconds > 0 Then
                my_Value = (my_Raw - my_LastRaw) / my_LastTime.Elapsed.TotalSeconds
            End If
            my_LastRaw = my_Raw
            my_LastTime = Stopwatch.StartNew()
            Return my_Value
        End Function
    End Class

End Namespace
