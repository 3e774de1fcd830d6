' Stand-in launcher, not part of the program. Mono's SerialPort never raises DataReceived (its
' internal OnDataReceived has no caller), so Form1's Serial_DataReceived would never run. This
' starts a loop that raises it, then runs the program's own entry point, so the program runs as
' built.
Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms

Public Module Launcher

    <STAThread>
    Sub Main(ByVal args() As String)
        StartDataReceivedLoop()
        GetType(PixelConverterConfig_Tool.Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {args})
    End Sub

    ' For each open form, finds its open SerialPort fields with bytes waiting and calls that port's
    ' OnDataReceived on the form's thread.
    Public Sub StartDataReceivedLoop()
        Dim raise As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim args As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {SerialData.Chars}, Nothing)
        Dim loopThread As New Thread(
            Sub()
                Do
                    Thread.Sleep(10)
                    Try
                        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                            For Each field As FieldInfo In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                                Dim port As SerialPort = TryCast(field.GetValue(f), SerialPort)
                                If port IsNot Nothing AndAlso port.IsOpen AndAlso port.BytesToRead > 0 Then
                                    f.Invoke(Sub() raise.Invoke(port, New Object() {args}))
                                End If
                            Next
                        Next
                    Catch ex As Exception
                        Console.Error.WriteLine(ex)
                    End Try
                Loop
            End Sub)
        loopThread.IsBackground = True
        loopThread.Start()
    End Sub

End Module
