Imports System.IO
Imports System.Threading

' The device stand-in of stubs/Device, run as the program's user runs it, linked at Port. Its
' output lines are kept.
Friend NotInheritable Class Device
    Implements IDisposable

    Public Const Port As String = "/dev/ttyUSB9"
    Public ReadOnly MemoryFile As String = Path.GetTempFileName()
    Private ReadOnly Output As New List(Of String)
    Private ReadOnly Process As New Process()

    Public Sub New()
        Process.StartInfo = New ProcessStartInfo("mono", "PixelConverterDevice.exe " & Port & " " & MemoryFile) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        ' Lines arrive on another thread while tests poll Lines, hence the lock; a null Data marks
        ' the end of the stream and is skipped.
        AddHandler Process.OutputDataReceived, Sub(sender, e)
                                                   SyncLock Output
                                                       If e.Data IsNot Nothing Then Output.Add(e.Data)
                                                   End SyncLock
                                               End Sub
        Process.Start()
        Process.BeginOutputReadLine()
        ' Waits up to ten seconds for the first line, the 'ready' line printed once the link
        ' exists, so a test can open Port at once; on timeout it returns anyway.
        Dim until As Date = Date.Now.AddSeconds(10)
        Do Until Lines.Length > 0 OrElse Date.Now > until
            Thread.Sleep(10)
        Loop
    End Sub

    Public ReadOnly Property Lines As String()
        Get
            SyncLock Output
                Return Output.ToArray()
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Kill()
        Process.WaitForExit()
        File.Delete(Port)
        File.Delete(MemoryFile)
    End Sub
End Class
