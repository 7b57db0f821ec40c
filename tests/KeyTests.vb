' Runs the MID and activation cycle of key versions 1 to 4 through a control loaded in demo mode,
' then checks the error codes that each parser and generator returns. Each version follows the
' same path: P_GetMID makes the machine's MID and M_UnProtectMID reads it back. M_GetAct then
' turns the MID into an activation, M_UnprotectAct accepts it with 0, and the FromRCKLIC reader
' returns that same activation from the folder. Each test uses fresh folders from NewFolder, so no
' licence file carries over between tests. The last test checks the number and text helpers the
' keys are built from.
Imports System.IO
Imports ZalviRo.Main

' The key jobs of versions 1 to 4, run as a host runs them, behind the control's own check (demo
' mode), and the rules they rest on.
Public Class KeyTests

    ''' <summary>
    ''' Each instance loads its own control and answers its one demo screen, so every test starts
    ''' from the demo product keys.
    ''' </summary>
    Private ReadOnly control As CopyController = LoadedController()
    Private uniqueID As String, uniqueIDType As BASEBORD_HDD_PROC_MAC_LABEL, softwareID As Short, extra As String

    <Fact>
    Public Sub Version1Cycle()
        Dim mid As String = control.P_GetMID1
        ' The version 1 MID gives back the unique ID and its kind, with software ID 1 from the
        ' demo keys.
        Assert.Equal(0S, control.M_UnProtectMID1(mid, uniqueID, uniqueIDType, softwareID))
        Assert.Equal(control.P_UniqueID, uniqueID)
        Assert.Equal(control.P_UniqueID_Type, uniqueIDType)
        Assert.Equal(1S, softwareID)

        Dim activation As String = control.M_GetAct1(mid), folder As String = NewFolder()
        Assert.Equal(0S, control.M_UnprotectAct1(activation, uniqueID, softwareID, folder))
        ' After M_UnprotectAct1 succeeds, the reader finds the same activation in that folder.
        Assert.Equal(activation, control.M_GetActCode1FromRCKLIC1_DLL(folder))
    End Sub

    <Fact>
    Public Sub Version2Cycle()
        Dim mid As String = ""
        ' Version 2 puts three extra letters in the MID and three others in the activation, and
        ' each unprotect call returns its own letters.
        Assert.Equal(0S, control.P_GetMID2(mid, "XYZ"))
        Assert.Equal(0S, control.M_UnProtectMID2(mid, uniqueID, uniqueIDType, softwareID, extra))
        Assert.Equal(control.P_UniqueID, uniqueID)
        Assert.Equal(control.P_UniqueID_Type, uniqueIDType)
        Assert.Equal("XYZ", extra)

        Dim activation As String = control.M_GetAct2(mid, "QRS"), folder As String = NewFolder()
        Assert.Equal(0S, control.M_UnprotectAct2(activation, uniqueID, softwareID, extra, folder))
        Assert.Equal("QRS", extra)
        Assert.Equal(activation, control.M_GetActCode2FromRCKLIC2_DLL(folder))
    End Sub

    <Fact>
    Public Sub Version3Cycle()
        Dim mid As String = ""
        ' Version 3 carries 20 extra letters and no unique ID, so M_UnProtectMID3 returns only the
        ' software ID and the text.
        Assert.Equal(0S, control.P_GetMID3(mid, "ABCDEFGHIJKLMNOPQRST"))
        Assert.Equal(0S, control.M_UnProtectMID3(mid, softwareID, extra))
        Assert.Equal(1S, softwareID)
        Assert.Equal("ABCDEFGHIJKLMNOPQRST", extra)

        Dim activation As String = control.M_GetAct3(mid, "TSRQPONMLKJIHGFEDCBA"), folder As String = NewFolder()
        Assert.Equal(0S, control.M_UnprotectAct3(activation, softwareID, extra, folder))
        Assert.Equal("TSRQPONMLKJIHGFEDCBA", extra)
        Assert.Equal(activation, control.M_GetActCode3FromRCKLIC3_DLL(folder))

        ' Typed without its dashes, the activation is still stored and read back in its dashed form.
        folder = NewFolder()
        Assert.Equal(0S, control.M_UnprotectAct3(Replace(activation, "-", ""), softwareID, extra, folder))
        Assert.Equal(activation, control.M_GetActCode3FromRCKLIC3_DLL(folder))
    End Sub

    <Fact>
    Public Sub Version4Cycle()
        Dim mid As String = "", again As String = ""
        ' Version 4 takes the text's length as a string here but as a number in the other calls,
        ' and that number must match the text it was made with.
        Assert.Equal(0S, control.P_GetMID4(mid, "HELLO", "5"))
        Assert.Equal(0S, control.M_UnProtectMID4(mid, softwareID, extra, 5))
        Assert.Equal("HELLO", extra)

        Dim activation As String = control.M_GetAct4(mid, 5, "WORLDS", 6), folder As String = NewFolder()
        Assert.Equal(0S, control.M_UnprotectAct4(activation, softwareID, extra, 6, folder))
        Assert.Equal("WORLDS", extra)
        ' The reader is given the expected length; a stored code of another length is deleted
        ' instead, as DeletesLicenseFilesOfWrongLength checks.
        Assert.Equal(activation, control.M_GetActCode4FromRCKLIC4_DLL(folder, Len(activation)))

        ' The MID keeps its seed until ResetMIDCode4 drops it.
        control.P_GetMID4(again, "HELLO", "5")
        Assert.Equal(mid, again)
        control.ResetMIDCode4()
        ' The reset is seen through the MIDSD4 setting, which must now read empty.
        Assert.Equal("", GetSetting("LanvoDor", "APP", "MIDSD4"))

        ' Under a sequence with digits, a MID that starts with digits still gets an activation.
        SaveSetting("LanvoDor", "APP", "MIDSD4", "AB")
        ' The test expects the stored seed AB to come out as 01, the first two characters of this
        ' sequence.
        control.P_Sequence = "0123456789ABCDEFGHIJKLMNOP"
        control.P_GetMID4(mid, "HELLO", "5")
        Assert.StartsWith("01", mid)
        ' Reuses the folder from above; the only check is that the activation parses with 0.
        Assert.Equal(0S, control.M_UnprotectAct4(control.M_GetAct4(mid, 5, "WORLDS", 6), softwareID, extra, 6, folder))
    End Sub

    ' Each code of each version, cut short (-1), with a digit (-2) or with a letter changed (-3).
    <Fact>
    Public Sub RefusesCodesOfWrongLengthOrLettersOrChecksum()
        ' One code of each kind is made first and keyed to the call that parses it.
        Dim mid1 As String = control.P_GetMID1, mid2 As String = "", mid3 As String = "", mid4 As String = ""
        control.P_GetMID2(mid2)
        control.P_GetMID3(mid3, "ABCDEFGHIJKLMNOPQRST")
        control.P_GetMID4(mid4, "HELLO", "5")
        Dim folder As String = NewFolder()
        Dim parsers As New Dictionary(Of String, Func(Of String, Integer)) From {
            {mid1, Function(code) CInt(control.M_UnProtectMID1(code, uniqueID, uniqueIDType, softwareID))},
            {control.M_GetAct1(mid1), Function(code) CInt(control.M_UnprotectAct1(code, uniqueID, softwareID, folder))},
            {mid2, Function(code) CInt(control.M_UnProtectMID2(code, uniqueID, uniqueIDType, softwareID, extra))},
            {control.M_GetAct2(mid2), Function(code) CInt(control.M_UnprotectAct2(code, uniqueID, softwareID, extra, folder))},
            {mid3, Function(code) CInt(control.M_UnProtectMID3(code, softwareID, extra))},
            {control.M_GetAct3(mid3, "ABCDEFGHIJKLMNOPQRST"), Function(code) CInt(control.M_UnprotectAct3(code, softwareID, extra, folder))},
            {mid4, Function(code) CInt(control.M_UnProtectMID4(code, softwareID, extra, 5))},
            {control.M_GetAct4(mid4, 5, "WORLDS", 6), Function(code) CInt(control.M_UnprotectAct4(code, softwareID, extra, 6, folder))}}

        For Each parser In parsers
            Dim code As String = parser.Key
            Assert.Equal(0, parser.Value(code))
            ' Dropping the first character shortens the code and gives -1. A leading 1 keeps the
            ' length but adds a digit, giving -2. Changing the fourth character to Z, or to Y when
            ' it already is Z, keeps length and letters but gives -3.
            Assert.Equal(-1, parser.Value(Mid(code, 2)))
            Assert.Equal(-2, parser.Value("1" & Mid(code, 2)))
            Assert.Equal(-3, parser.Value(Left(code, 3) & If(Mid(code, 4, 1) = "Z", "Y", "Z") & Mid(code, 5)))
        Next
        ' A MID that does not parse makes no activation: its error comes back as text.
        Assert.Equal("-1", control.M_GetAct1("ABC"))
        Assert.Equal("-2", control.M_GetAct2("1" & Mid(mid2, 2)))
        Assert.Equal("-3", control.M_GetAct3(Left(mid3, 3) & If(Mid(mid3, 4, 1) = "Z", "Y", "Z") & Mid(mid3, 5), "ABCDEFGHIJKLMNOPQRST"))
        ' Passing 6 as the length of mid4's five-letter text is refused with -1.
        Assert.Equal("-1", control.M_GetAct4(mid4, 6, "WORLDS", 6))
    End Sub

    <Fact>
    Public Sub RefusesActivationForAnotherMachineOrSoftware()
        Dim mid2 As String = "", mid3 As String = "", mid4 As String = "", folder As String = NewFolder()
        control.P_GetMID2(mid2)
        control.P_GetMID3(mid3, "ABCDEFGHIJKLMNOPQRST")
        control.P_GetMID4(mid4, "HELLO", "5")
        Dim act1 As String = control.M_GetAct1(control.P_GetMID1), act2 As String = control.M_GetAct2(mid2)
        Dim act3 As String = control.M_GetAct3(mid3, "ABCDEFGHIJKLMNOPQRST"), act4 As String = control.M_GetAct4(mid4, 5, "WORLDS", 6)

        ' With software ID 2 the same activations are refused: versions 1 and 2 with -5, versions
        ' 3 and 4 with -4.
        control.P_SoftwareID = 2
        Assert.Equal(-5S, control.M_UnprotectAct1(act1, uniqueID, softwareID, folder))
        Assert.Equal(-5S, control.M_UnprotectAct2(act2, uniqueID, softwareID, extra, folder))
        Assert.Equal(-4S, control.M_UnprotectAct3(act3, softwareID, extra, folder))
        Assert.Equal(-4S, control.M_UnprotectAct4(act4, softwareID, extra, 6, folder))

        ' Another machine: the identifier now read is the board's.
        control.P_SoftwareID = 1
        UseStandIn("Win32_BaseBoard SerialNumber=OTHERBOARD42")
        Try
            ' Loading a second control rereads the identifiers and now finds the board first, and
            ' the test relies on control checking against that identifier, so versions 1 and 2
            ' answer -4.
            LoadedController()
            Assert.Equal(-4S, control.M_UnprotectAct1(act1, uniqueID, softwareID, folder))
            Assert.Equal(-4S, control.M_UnprotectAct2(act2, uniqueID, softwareID, extra, folder))
        Finally
            ' Cleared in Finally so that a failed assertion does not leave later tests reading the
            ' board line.
            Environment.SetEnvironmentVariable("WMI_STANDIN_FILE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ChecksExtraText()
        Dim mid As String = ""
        ' Text that is too short gives -1, a digit or a dash gives -2, and 31 letters for version
        ' 4 gives -3; mid stays empty on these failures.
        Assert.Equal(-1S, control.P_GetMID2(mid, "AB"))
        Assert.Equal(-2S, control.P_GetMID2(mid, "AB1"))
        Assert.Equal("", mid)
        Assert.Equal(-1S, control.P_GetMID3(mid, "ABC"))
        Assert.Equal(-2S, control.P_GetMID3(mid, "ABCDEFGHIJKLMNOPQRS1"))
        Assert.Equal(-1S, control.P_GetMID4(mid, "ABC", "4"))
        Assert.Equal(-2S, control.P_GetMID4(mid, "AB1", "3"))
        Assert.Equal(-3S, control.P_GetMID4(mid, New String("A"c, 31), "31"))
        Assert.Equal(-2S, control.P_GetMID2(mid, "A-B"))
        Assert.Equal(-2S, control.P_GetMID3(mid, "ABCDEFGHIJ-LMNOPQRST"))
        Assert.Equal(-2S, control.P_GetMID4(mid, "HE-LO", "5"))

        ' Activation generators report the same checks as text, shifted by three: -4 for too
        ' short, -5 for a bad character and -6 for too long.
        control.P_GetMID2(mid)
        Assert.Equal("-4", control.M_GetAct2(mid, "AB"))
        Assert.Equal("-5", control.M_GetAct2(mid, "AB1"))
        control.P_GetMID3(mid, "ABCDEFGHIJKLMNOPQRST")
        Assert.Equal("-4", control.M_GetAct3(mid, "ABC"))
        Assert.Equal("-5", control.M_GetAct3(mid, "ABCDEFGHIJKLMNOPQRS1"))
        Assert.Equal("-5", control.M_GetAct3(mid, "ABCDEFGHIJ-LMNOPQRST"))
        control.P_GetMID4(mid, "HELLO", "5")
        Assert.Equal("-4", control.M_GetAct4(mid, 5, "ABC", 4))
        Assert.Equal("-5", control.M_GetAct4(mid, 5, "AB1", 3))
        Assert.Equal("-5", control.M_GetAct4(mid, 5, "WO-LDS", 6))
        Assert.Equal("-6", control.M_GetAct4(mid, 5, New String("A"c, 31), 31))
    End Sub

    <Fact>
    Public Sub DeletesLicenseFilesOfWrongLength()
        Dim folder As String = NewFolder()
        For Each name As String In {"RCKLIC1.DLL", "RCKLIC2.DLL", "RCKLIC3.DLL", "RCKLIC4.DLL"}
            ' Every file holds a quoted SHORT line of the wrong length, so each reader returns
            ' empty and deletes its file.
            File.WriteAllText(Path.Combine(folder, name), """SHORT""" & vbCrLf)
        Next
        Assert.Equal("", control.M_GetActCode1FromRCKLIC1_DLL(folder))
        Assert.Equal("", control.M_GetActCode2FromRCKLIC2_DLL(folder))
        Assert.Equal("", control.M_GetActCode3FromRCKLIC3_DLL(folder))
        Assert.Equal("", control.M_GetActCode4FromRCKLIC4_DLL(folder, 13))
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub RefusesKeysOfAnotherProductOrSequence()
        Dim mid As String = control.P_GetMID1
        Dim other As New CopyController()
        ' A MID parses only under the program ID and sequence it was made with, and a change to
        ' either one alone gives a non-zero result.
        other.P_ProgramID = "FEDCBA9876543210FEDCBA98"
        other.P_Sequence = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Assert.NotEqual(0S, other.M_UnProtectMID1(mid, uniqueID, uniqueIDType, softwareID))
        other.P_ProgramID = "0123456789ABCDEF01234567"
        other.P_Sequence = "ZYXWVUTSRQPONMLKJIHGFEDCBA"
        Assert.NotEqual(0S, other.M_UnProtectMID1(mid, uniqueID, uniqueIDType, softwareID))
        other.P_Sequence = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Assert.Equal(0S, other.M_UnProtectMID1(mid, uniqueID, uniqueIDType, softwareID))
    End Sub

    <Fact>
    Public Sub ConvertsNumbersAndText()
        ' Each digit is a group size: ABCDEFGHIJ splits 4, 4 and the rest into ABCD-EFGH-IJ, and
        ' with exactly eight letters no separator trails.
        Assert.Equal("ABCD-EFGH-IJ", PastDasIntoString("ABCDEFGHIJ", "44"))
        Assert.Equal("ABCD*EFGH", PastDasIntoString("ABCDEFGH", "44", "*"))
        ' Base 26 with A as 0: 27 is 1×26+1, so BB, and the width argument pads it with A to AABB.
        Assert.Equal("BB", NumToAbc(27))
        Assert.Equal("AABB", NumToAbc(27, 4))
        Assert.Equal(27.0, AbcToNum("AABB"))
        ' DecToBin pads to the width given as text, and NumToA256 writes base-256 digits as
        ' characters, since 258 is 1×256+2.
        Assert.Equal("0101", DecToBin(5, "4"))
        Assert.Equal(5.0, BinToDec("0101"))
        Assert.Equal(Chr(1) & Chr(2), NumToA256(258))
        Assert.Equal(258.0, A256ToNum(Chr(1) & Chr(2)))
    End Sub

End Class
