' Checks the control's own activation as a host sees it: with no activation stored, loading shows
' one demo screen and keeps the demo product keys, and stored codes that are not activations
' change nothing. Forms are answered through Answering, and most tests assert its count of shown
' forms. The last test sets IsFormLoaded to act as design time, where each rejected setter value
' opens one message form.
Imports System.IO
Imports CopyControllerMid
Imports HardwareLicense

' The control's own activation: with none on this machine it runs in demo mode.
Public Class ControlTests

    Public Sub New()
        ' xUnit makes a new instance for each test, so clearing the setting and RCKLIC.TXT here
        ' starts every test with no activation.
        SaveSetting("LanvoDor", "APP", "MYACT", "")
        File.Delete(Path.Combine(My.Application.Info.DirectoryPath, "RCKLIC.TXT"))
    End Sub

    <Fact>
    Public Sub CreatesWithPictureAndVersion()
        Dim control As New CopyController()
        Assert.NotNull(control.PictureBox1.Image)
        Assert.Equal("2.0", control.P_VersionNo)
    End Sub

    <Fact>
    Public Sub LoadsInDemoModeWithoutActivation()
        Dim control As New CopyController()
        Dim demoLine As String = ""
        ' Exactly one demo screen must open, and its LblDemoCopy must hold text, unlike the about
        ' box in ShowsAboutBoxWithoutDemoLine.
        Assert.Equal(1, Answering(Of FrmDemoScreen)(Sub(screen) demoLine = screen.LblDemoCopy.Text, AddressOf control.Load_TELTATRAProperty))
        Assert.NotEqual("", demoLine)
        Assert.Equal("DEMO", control.P_LicenseNo)
        Assert.Equal("0123456789ABCDEF01234567", control.P_ProgramID)
        Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZ", control.P_Sequence)
        Assert.Equal(1S, control.P_SoftwareID)
        Assert.Equal(23, Len(control.MyMidCode))
    End Sub

    <Fact>
    Public Sub RefusesStoredCodesThatAreNotActivations()
        Dim control As CopyController

        SaveSetting("LanvoDor", "APP", "MYACT", "ABCD-EFGHI-JKLMN-OPQRS")
        control = LoadedController()
        ' The stored code is still read into MyActCode, but the licence number stays DEMO.
        Assert.Equal("ABCD-EFGHI-JKLMN-OPQRS", control.MyActCode)
        Assert.Equal("DEMO", control.P_LicenseNo)

        SaveSetting("LanvoDor", "APP", "MYACT", "")
        ' The setting is emptied first so that only the licence file supplies the code.
        LicenseHelper.ReadOrWriteLicenseFile(False, "ZYXW-VUTSR-QPONM-LKJIH", True)
        control = LoadedController()
        Assert.Equal("ZYXW-VUTSR-QPONM-LKJIH", control.MyActCode)
        Assert.Equal("DEMO", control.P_LicenseNo)
    End Sub

    <Fact>
    Public Sub ShowsAboutBoxWithoutDemoLine()
        ' demoLine starts as x so that an empty result proves the label was cleared rather than
        ' left untouched.
        Dim caption As String = "", demoLine As String = "x"
        Assert.Equal(1, Answering(Of FrmDemoScreen)(Sub(screen)
                                                        caption = screen.lblCopyControlerVer.Text
                                                        demoLine = screen.LblDemoCopy.Text
                                                    End Sub, AddressOf New CopyController().ShowAboutBox))
        Assert.Equal("Copy Controller Ver 2.0", caption)
        Assert.Equal("", demoLine)
    End Sub

    <Fact>
    Public Sub MidDialogShowsMidAndTakesTypedCode()
        LoadedController()
        Dim shownMid As String = ""
        Dim dialog As New MidCodeForm()
        Answering(Of MidCodeForm)(Sub(form)
                                      shownMid = form.txtMidCode.Text
                                      form.txtActCode.Text = " ABCD-EFGHI-JKLMN-OPQRS "
                                      form.btnOk.PerformClick()
                                  End Sub, Sub() dialog.ShowDialog())
        Assert.Equal(LicenseHelper.LastErrorMessage, shownMid)
        Assert.Equal("ABCD-EFGHI-JKLMN-OPQRS", LicenseHelper.LastWarningMessage)
        ' The typed code is not an activation for this machine, so MyMidCalcul returns False and
        ' DefaultPrecision keeps 100.
        Assert.False(MyMidCalcul())
        Assert.Equal(100.0, LicenseHelper.DefaultPrecision)
    End Sub

    ' At design time the product key setters check each value and say what is wrong; in demo
    ' mode they also refuse any value but the demo one.
    <Fact>
    Public Sub DesignTimeSettersSayWhatIsWrong()
        Dim control As CopyController = LoadedController()
        control.IsFormLoaded = True
        For Each wrong As Action In {Sub() control.P_SoftwareID = 27, Sub() control.P_SoftwareID = 2,
                                     Sub() control.P_ProgramID = "0123", Sub() control.P_ProgramID = "0123456789ABCDEF0123456G",
                                     Sub() control.P_ProgramID = "FEDCBA9876543210FEDCBA98",
                                     Sub() control.P_Sequence = "ABC-", Sub() control.P_Sequence = "ABCA", Sub() control.P_Sequence = "ABC",
                                     Sub() control.P_Sequence = "ZYXWVUTSRQPONMLKJIHGFEDCBA"}
            ' Each wrong value must open exactly one form: software IDs 27 and 2; program IDs that
            ' are too short, not hex or not the demo one; and sequences with a dash, a repeat, too
            ' few letters or another order.
            Assert.Equal(1, Answering(Of Form)(Sub(message) Return, wrong))
        Next
        Assert.Equal(0, Answering(Of Form)(Sub(message) Return, Sub() control.P_ProgramID = "0123456789ABCDEF01234567"))
        Assert.Equal(0, Answering(Of Form)(Sub(message) Return, Sub() control.P_Sequence = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"))
    End Sub

End Class
