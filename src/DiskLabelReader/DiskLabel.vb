Imports HardwareProbe.HardwareInfo

Namespace DiskLabelReader
Module DiskLabel

    ' The volume serial number of a drive such as "C:"; "" means the system drive.
    Public Function GetHddLabel(ByVal drive As String) As String
        If drive = "" Then drive = Environment.GetEnvironmentVariable("SystemDrive")
        Return ToIdentifier(FirstValue(ReadWmi("SELECT VolumeSerialNumber FROM Win32_LogicalDisk WHERE DeviceID='" & drive & "'", "VolumeSerialNumber")), True)
    End Function

End Module
End Namespace
