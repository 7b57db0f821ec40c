Imports System.IO
Imports CopyControllerMid

' Helpers of the tests: modal forms block the test that opens them, so these answer and close
' them; the WMI stand-in reads the file that UseStandIn writes.
Friend Module Dialogs

    ' Runs body, and hands each form of type T that it shows to answer, then closes that form.
    ' Returns how many such forms were shown.
    Public Function Answering(Of T As Form)(ByVal answer As Action(Of T), ByVal body As Action) As Integer
        Dim shown As Integer = 0
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each open As Form In Application.OpenForms
                    If TypeOf open Is T AndAlso open.Visible Then
                        shown += 1
                        answer(CType(open, T))
                        If open.Visible Then open.Close()
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
        Return shown
    End Function

    ' A control loaded as a host loads it, with the demo screen it shows closed.
    Public Function LoadedController() As CopyController
        Dim control As New CopyController()
        Assert.Equal(1, Answering(Of FrmDemoScreen)(Sub(screen) Return, AddressOf control.Load_TELTATRAProperty))
        Return control
    End Function

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Points the WMI stand-in at a new file holding these objects.
    Public Sub UseStandIn(ByVal ParamArray objects As String())
        Dim file As String = Path.Combine(NewFolder(), "wmi.txt")
        System.IO.File.WriteAllLines(file, objects)
        Environment.SetEnvironmentVariable("WMI_STANDIN_FILE", file)
    End Sub

End Module
