Imports HardwareLicense

Namespace CopyControllerMid
' Shows the control's MID (MyMidCode) and takes the activation code typed for it as MyActCode,
' which MyMidCalcul checks after the dialog closes.
Class MidCodeForm

    Private Sub MidCodeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMidCode.Text = LicenseHelper.LastErrorMessage
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        LicenseHelper.LastWarningMessage = Trim(txtActCode.Text)
        Close()
    End Sub

End Class
End Namespace
