Namespace CopyControllerMid
' Shown in demo mode, and with LblDemoCopy cleared as the about box.
Class FrmDemoScreen

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Close()
    End Sub

End Class
End Namespace
