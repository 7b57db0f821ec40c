' Reads each hardware identifier through the control and compares it with a 10-letter coding
' worked out here. WMI answers come from the file that UseStandIn writes, while the MAC address
' comes from the real network cards, so MachineMac repeats GetMacAddress's choice of card. Dispose
' clears WMI_STANDIN_FILE so that no later test reads this file.
Imports System.Net.NetworkInformation
Imports HardwareLicense
Imports ZalviRo.Main

' The machine's identifiers, read from the WMI stand-in's file and the real network card, each
' coded as 10 letters.
Public Class HardwareTests
    Implements IDisposable

    ' "L1HF65E00X9" keeps its letters and codes its digits 165009; hex values are read as numbers.
    Private ReadOnly board As String = Right("AAAAAAAAAA" & "LHFEX" & NumToAbc(165009), 10)
    ''' <summary>
    ''' WD-WCC4N1234567 keeps the letters WDWCCN and codes its digits as 41234567, padded with A and
    ''' cut to the last 10.
    ''' </summary>
    Private ReadOnly disk As String = Right("AAAAAAAAAA" & "WDWCCN" & NumToAbc(41234567), 10)
    ''' <summary>
    ''' Only the low twelve hex digits of BFEBFBFF000906EA appear in the expected processor value.
    ''' </summary>
    Private ReadOnly processor As String = NumToAbc(&HFBFF000906EAL, 10)
    Private ReadOnly volume As String = NumToAbc(&H1A2B3C4DL, 10)

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("WMI_STANDIN_FILE", Nothing)
    End Sub

    Private Function MachineMac() As String
        For Each card As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If card.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso card.GetPhysicalAddress().ToString() <> "" Then
                ' Takes the first non-loopback card with an address, reads it as a hex number and
                ' codes it to 10 letters.
                Return NumToAbc(Convert.ToInt64(card.GetPhysicalAddress().ToString(), 16), 10)
            End If
        Next
        Return LicenseHelper.NotFoundToken
    End Function

    <Fact>
    Public Sub ReadsEachIdentifier()
        UseStandIn("Win32_BaseBoard SerialNumber=L1HF65E00X9",
                   "Win32_PhysicalMedia SerialNumber=WD-WCC4N1234567",
                   "Win32_PhysicalMedia SerialNumber=S3Z9NB0K",
                   "Win32_Processor ProcessorId=BFEBFBFF000906EA",
                   "Win32_LogicalDisk DeviceID=D: VolumeSerialNumber=0000BEEF",
                   "Win32_LogicalDisk DeviceID=C: VolumeSerialNumber=1A2B3C4D")
        Dim control As New CopyController(), driveNumber As Short, moduleNo As String = ""
        Assert.Equal(board, control.M_GetMotherBoardSerialNo())
        ' Two disk lines are given, and the serial on the first one is expected.
        Assert.Equal(disk, control.M_GetHDDDSerialNo(driveNumber, moduleNo))
        Assert.Equal(processor, control.M_GetProcessorId())
        ' Drive D is listed too, so the WHERE filter must pick C.
        Assert.Equal(volume, control.M_GetHDDLabelNo(HDD_Drive.C))
        Assert.Equal(MachineMac(), control.M_GetMacAddress())
    End Sub

    <Fact>
    Public Sub MissingValuesGiveNotFound()
        ' D's volume does not match the C query, and a board serial of one space trims to empty,
        ' so both count as absent.
        UseStandIn("Win32_LogicalDisk DeviceID=D: VolumeSerialNumber=0000BEEF", "Win32_BaseBoard SerialNumber= ")
        Dim control As New CopyController(), driveNumber As Short, moduleNo As String = ""
        Assert.Equal(LicenseHelper.NotFoundToken, control.M_GetMotherBoardSerialNo())
        Assert.Equal(LicenseHelper.NotFoundToken, control.M_GetHDDDSerialNo(driveNumber, moduleNo))
        Assert.Equal(LicenseHelper.NotFoundToken, control.M_GetProcessorId())
        Assert.Equal(LicenseHelper.NotFoundToken, control.M_GetHDDLabelNo(HDD_Drive.C))
    End Sub

    ' Board first; with no board, the disk; then the processor; then the network card.
    <Fact>
    Public Sub UniqueIDFollowsTheOrder()
        ' Each pass drops the last line, which holds the identifier just found: first the board,
        ' then the disk, then the processor, leaving only the network card.
        Dim found As New List(Of String) From {"Win32_Processor ProcessorId=BFEBFBFF000906EA", "Win32_PhysicalMedia SerialNumber=WD-WCC4N1234567", "Win32_BaseBoard SerialNumber=L1HF65E00X9"}
        Dim expected = {Tuple.Create(board, BASEBORD_HDD_PROC_MAC_LABEL.E_BASEBORDNO),
                        Tuple.Create(disk, BASEBORD_HDD_PROC_MAC_LABEL.E_HDDSR),
                        Tuple.Create(processor, BASEBORD_HDD_PROC_MAC_LABEL.E_PROCESSORID),
                        Tuple.Create(MachineMac(), BASEBORD_HDD_PROC_MAC_LABEL.E_MACADDRESS)}
        For Each identifier In expected
            UseStandIn(found.ToArray())
            Dim control As CopyController = LoadedController()
            Assert.Equal(identifier.Item1, control.P_UniqueID)
            Assert.Equal(identifier.Item2, control.P_UniqueID_Type)
            If found.Count > 0 Then found.RemoveAt(found.Count - 1)
        Next
    End Sub

End Class
