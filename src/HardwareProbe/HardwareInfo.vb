Imports System.Management
Imports System.Net.NetworkInformation
Imports HardwareLicense

Namespace HardwareProbe
Module HardwareInfo

    ' Every read returns the identifier as 10 letters A to Z, or LicenseHelper.NotFoundToken when
    ' the machine has no such value.

    Public Function GetBaseBoardSerial() As String
        Return ToIdentifier(FirstValue(ReadWmi("SELECT SerialNumber FROM Win32_BaseBoard", "SerialNumber")), False)
    End Function

    ' Every disk serial number goes into list; the first one is coded and returned.
    Public Function GetHddSerial(ByRef flag As Boolean, ByRef list As ArrayList) As String
        list = ReadWmi("SELECT SerialNumber FROM Win32_PhysicalMedia", "SerialNumber")
        Return ToIdentifier(FirstValue(list), False)
    End Function

    Public Function GetProcessorId() As String
        Return ToIdentifier(FirstValue(ReadWmi("SELECT ProcessorId FROM Win32_Processor", "ProcessorId")), True)
    End Function

    ' The first network card with an address, loopback left out.
    Public Function GetMacAddress() As String
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If card.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                Dim address As String = card.GetPhysicalAddress().ToString()
                If address <> "" Then Return ToIdentifier(address, True)
            End If
        Next
        Return NotFoundToken
    End Function

    ' A failed query counts as no objects, so the next identifier can be tried.
    Friend Function ReadWmi(ByVal query As String, ByVal propertyName As String) As ArrayList
        Dim values As New ArrayList
        Try
            For Each item As ManagementObject In New ManagementObjectSearcher(query).Get()
                Dim value As String = Trim(CStr(item(propertyName)))
                If value <> "" Then values.Add(value)
            Next
        Catch
        End Try
        Return values
    End Function

    Friend Function FirstValue(ByVal values As ArrayList) As String
        If values.Count = 0 Then Return ""
        Return values(0)
    End Function

    ' Hex values take the hex coding, other serial numbers the letter coding, both fitted to
    ' 10 letters padded with "A".
    Friend Function ToIdentifier(ByVal value As String, ByVal isHex As Boolean) As String
        If value = "" Then Return NotFoundToken
        If isHex And IsHexString(value) Then Return ConvertHexToAbc(value, 10)
        Return Right(New String("A"c, 10) & NormalizeLicenseCode(value), 10)
    End Function

End Module
End Namespace
