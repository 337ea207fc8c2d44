''' <summary>Runs the device stand-in of stubs/ on a virtual port for one test.</summary>
Friend NotInheritable Class DeviceStandIn
    Implements IDisposable

    Public Const Port As String = "/dev/ttyUSB9"
    Public ReadOnly StatePath As String = Path.GetTempFileName()
    Private ReadOnly device As Process

    ''' <param name="state">The channel code and the baud rate's position, as the device stores them.</param>
    Public Sub New(state As String)
        File.WriteAllText(StatePath, state)
        File.Delete(Port)
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Wrs232Device.exe")
        device = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", exe, Port, StatePath)) With {.UseShellExecute = False})
        Dim waited = Stopwatch.StartNew()
        While Not File.Exists(Port)
            If device.HasExited OrElse waited.Elapsed.TotalSeconds > 20 Then Throw New IOException("the device stand-in did not start")
            Threading.Thread.Sleep(50)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        device.Kill()
        device.WaitForExit()
        File.Delete(Port)
        File.Delete(StatePath)
    End Sub
End Class
