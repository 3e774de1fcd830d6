Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports PixelConverterConfig_Tool

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Form1 as the program shows it, driven through its controls. Under Mono, message boxes and file
' dialogs are forms in Application.OpenForms: a timer answers them as a user would, keeping the
' texts of the message boxes and typing FileName into the next file dialog.
Friend NotInheritable Class Window
    Implements IDisposable

    Shared Sub New()
        Launcher.StartDataReceivedLoop()
    End Sub

    Public ReadOnly Form As New Form1()
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Captions As New List(Of String)
    Public FileName As String
    Private WithEvents Answerer As New Windows.Forms.Timer With {.Interval = 50}

    Public Sub New()
        Form.Show()
        Answerer.Start()
    End Sub

    Private Sub Answerer_Tick(sender As Object, e As EventArgs) Handles Answerer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If dialog.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)))
                Captions.Add(dialog.Text)
                dialog.Close()
            ElseIf dialog IsNot Form AndAlso FileName IsNot Nothing Then
                Dim controls As List(Of Control) = dialog.Controls.Cast(Of Control)().ToList()
                Dim label As Control = controls.First(Function(c) c.Text = "File name:")
                controls.OfType(Of ComboBox)().First(Function(c) c.Top = label.Top).Text = FileName
                FileName = Nothing
                controls.OfType(Of Button)().First(Function(c) c.Text = "Save" OrElse c.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    Public Sub Connect(ByVal port As String)
        Form.PortsRefresh.PerformClick()
        Form.ComPorts.SelectedItem = port
        Form.ConnectButton.PerformClick()
    End Sub

    ' Lets the window handle its events until the condition holds or the time has passed.
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 10) As Boolean
        Dim until As Date = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Stop()
        Form.Close()
        Form.Dispose()
    End Sub
End Class
