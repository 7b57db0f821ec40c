Imports HardwareLicense
Imports LicenseGenerator
Imports ZalviRo.Main

Namespace CopyControllerMid
Module MidCheck

    ' The control's own product keys: its MID and its activation are version 2 keys of this
    ' machine under these values and password 0.
    Private Const OwnProgramID As String = "5A0C93E17B2D48F6A9C3E05B"
    Private Const OwnSequence As String = "QWERTYUIOPASDFGHJKLZXCVBNM"
    Private Const OwnSoftwareID As Short = 1

    ' The control's own MID for this machine, under a fresh random seed each time.
    Public Function GenMidCK() As String
        Return PastDasIntoString(LicenseKeys.ComposeKeyWithPadding(OwnProgramID, LicenseKeys.RandomLetters(), LicenseHelper.MacAddress, LicenseHelper.HardwareLabel, OwnSoftwareID, 0, OwnSequence), "5555", "")
    End Function

    ' Whether MyActCode is an activation of the control for this machine. On success its three
    ' extra letters give the licence number; on failure nothing changes.
    Public Function MyMidCalcul() As Boolean
        Dim uniqueID As String = "", softwareID As Short, extraCharacter As String = ""

        If LicenseKeys.ParseKey19(LicenseHelper.LastWarningMessage, OwnProgramID, uniqueID, softwareID, extraCharacter, 0, OwnSequence) <> 0 Then Return False
        If uniqueID <> LicenseHelper.MacAddress Then Return False

        LicenseHelper.DefaultPrecision = AbcToNum(extraCharacter)
        Return True
    End Function

End Module
End Namespace
