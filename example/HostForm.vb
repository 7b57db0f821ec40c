Imports System
Imports System.Windows.Forms
Imports ZalviRo

' A host program's part: a form that holds a CopyController, loads it, and shows what it reads
' and makes on this machine.
Module Program
    <STAThread>
    Sub Main()
        Application.Run(New HostForm())
    End Sub
End Module

Class HostForm
    Inherits Form

    Private ReadOnly copyController As New CopyController()
    Private ReadOnly values As New Label With {.Dock = DockStyle.Fill, .Font = New System.Drawing.Font("Courier New", 10)}

    Sub New()
        Text = "Copy Controller host"
        ClientSize = New System.Drawing.Size(640, 160)
        Controls.Add(values)
        Controls.Add(copyController)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Without an activation of the control, this shows the demo screen first.
        copyController.Load_TELTATRAProperty()

        Dim mid As String = copyController.P_GetMID1
        Dim activation As String = copyController.M_GetAct1(mid)
        Dim uniqueID As String = "", softwareID As Short
        Dim result As Short = copyController.M_UnprotectAct1(activation, uniqueID, softwareID, Application.StartupPath)

        values.Text = String.Join(Environment.NewLine, {
            "Unique ID:       " & copyController.P_UniqueID & " (" & copyController.P_UniqueID_Type.ToString() & ")",
            "License no:      " & copyController.P_LicenseNo,
            "Version 1 MID:   " & mid,
            "Its activation:  " & activation,
            "M_UnprotectAct1: " & result})
    End Sub
End Class
