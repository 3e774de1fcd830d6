' Stand-in for the DMX pixel converter, not the real device. It opens a pseudo-terminal, links its
' slave at a /dev path (default /dev/ttyUSB0) and answers the frames that Form1.vb sends, as
' Serial_DataReceived reads them. A BREAK does not cross a pseudo-terminal, so frames are told
' apart by their first byte. It prints one line for each frame it understood.
' Usage: mono PixelConverterDevice.exe [port link] [file for the flashed memory]
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Public Module PixelConverterDevice

    <DllImport("libc", SetLastError:=True)> Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function open(ByVal path As String, ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function read(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function write(ByVal fd As Integer, ByVal buf() As Byte, ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function symlink(ByVal target As String, ByVal link As String) As Integer
    End Function
    <DllImport("libc")> Private Function unlink(ByVal path As String) As Integer
    End Function

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100

    Public Master As Integer
    Private Received(4095) As Byte
    Private ReceivedCount As Integer
    Private ReceivedPos As Integer

    ' Kept settings in the order the 'L' reply sends them: start address high and low (zero-based),
    ' colours, segment length high and low, refresh mode.
    Private Settings() As Byte = {0, 0, 3, 0, 1, 0}
    Private Dmx(512) As Byte

    ' Bootloader side
    Private Const PageSize As Integer = 128
    Private Memory(65535) As Byte
    Private MemoryTop As Integer = 0
    Private MemoryFile As String

    Sub Main(ByVal args() As String)
        Dim link As String = If(args.Length > 0, args(0), "/dev/ttyUSB0")
        MemoryFile = If(args.Length > 1, args(1), "flash.bin")
        For i As Integer = 0 To Memory.Length - 1
            Memory(i) = &HFF
        Next

        Console.WriteLine("ready: " & link & " -> " & OpenPseudoTerminal(link))

        Do
            Dim first As Byte = NextByte()
            Select Case first
                Case &HB4
                    NextBytes(1)
                    Console.WriteLine("identify")
                    Send(New Byte() {Asc("J"), &H0, &H13})
                Case &HA5
                    Config(NextBytes(6))
                Case &HC3
                    NextBytes(1)
                    Console.WriteLine("load: start " & (Settings(0) * 256 + Settings(1) + 1) & ", colours " & Settings(2) & ", segment length " & (Settings(3) * 256 + Settings(4)) & ", mode " & Settings(5))
                    Send(New Byte() {Asc("L")}.Concat(Settings).ToArray())
                Case &H0
                    DmxFrame(NextBytes(512))
                Case &H99
                    NextBytes(1)
                    Console.WriteLine("bootloader start")
                    SendPacket(&HA0, New Byte() {&H13, &H0})
                    SendPacket(&HFE, Encoding.ASCII.GetBytes("1.0"))
                    SendPacket(&HA3, BitConverter.GetBytes(PageSize))
                    SendPacket(&HA2, New Byte() {})
                Case &H98
                    BootloaderPacket()
                Case Else
                    Console.WriteLine("unknown byte 0x" & first.ToString("X2"))
            End Select
        Loop
    End Sub

    ' Opens a pseudo-terminal as Master and links its slave at link; returns the slave's path.
    Public Function OpenPseudoTerminal(ByVal link As String) As String
        Master = posix_openpt(O_RDWR Or O_NOCTTY)
        If Master < 0 OrElse grantpt(Master) <> 0 OrElse unlockpt(Master) <> 0 Then Throw New IOException("no pseudo-terminal")
        Dim slave As String = Marshal.PtrToStringAnsi(ptsname(Master))
        ' The slave stays open here as well, so the master never reads a hang-up between two
        ' connections of the program.
        open(slave, O_RDWR Or O_NOCTTY)
        unlink(link)
        If symlink(slave, link) <> 0 Then Throw New IOException("cannot link " & link & ", error " & Marshal.GetLastWin32Error())
        Return slave
    End Function

    Private Sub Config(ByVal v() As Byte)
        Dim start As Integer = v(0) * 256 + v(1)
        Dim colours As Integer = v(2)
        Dim segment As Integer = v(3) * 256 + v(4)
        Dim mode As Integer = v(5)
        Dim valid As Boolean = start >= 1 AndAlso start <= 512 AndAlso colours >= 1 AndAlso colours <= 6 AndAlso
            mode <= 4 AndAlso segment >= 1 AndAlso segment <= Math.Floor(1125 * 2 ^ mode / colours)
        Console.WriteLine("config: start " & start & ", colours " & colours & ", segment length " & segment & ", mode " & mode & If(valid, ", kept", ", refused"))
        If valid Then
            Settings = New Byte() {CByte((start - 1) >> 8), CByte((start - 1) And 255), v(2), v(3), v(4), v(5)}
        End If
        Send(New Byte() {Asc("K"), If(valid, CByte(170), CByte(0))})
    End Sub

    Private Sub DmxFrame(ByVal channels() As Byte)
        Dim changed As New StringBuilder
        For c As Integer = 1 To 512
            If Dmx(c) <> channels(c - 1) Then changed.Append(" " & c & "=" & channels(c - 1))
            Dmx(c) = channels(c - 1)
        Next
        Console.WriteLine("dmx:" & changed.ToString())
    End Sub

    ' Packet between two 0x98: direction, command, length low and high, checksum, data. Inside it
    ' 0x66 0x01 stands for 0x98 and 0x66 0x02 for 0x66.
    Private Sub BootloaderPacket()
        Dim p As New List(Of Byte)
        Do
            Dim b As Byte = NextByte()
            If b = &H98 Then Exit Do
            If b = &H66 Then b = If(NextByte() = 1, CByte(&H98), CByte(&H66))
            p.Add(b)
        Loop
        If p.Count < 5 Then
            Console.WriteLine("short packet")
            Exit Sub
        End If
        Dim command As Byte = p(1)
        Dim data() As Byte = p.Skip(5).ToArray()
        Select Case command
            Case &HB3
                If data.Length <> PageSize + 2 OrElse (p(4) + data.Sum(Function(x) CInt(x))) Mod 256 <> 0 Then
                    Console.WriteLine("page refused: bad length or checksum")
                    SendPacket(&HA9, New Byte() {1})
                Else
                    Dim address As Integer = data(0) + data(1) * 256
                    Array.Copy(data, 2, Memory, address, PageSize)
                    MemoryTop = Math.Max(MemoryTop, address + PageSize)
                    Console.WriteLine("page at address " & address)
                    SendPacket(&HA2, New Byte() {})
                End If
            Case &HB2
                File.WriteAllBytes(MemoryFile, Memory.Take(MemoryTop).ToArray())
                Console.WriteLine("end of upload: " & MemoryTop & " bytes written to " & MemoryFile)
                SendPacket(&HA1, New Byte() {})
            Case Else
                Console.WriteLine("unknown command 0x" & command.ToString("X2"))
        End Select
    End Sub

    Private Sub SendPacket(ByVal command As Byte, ByVal data() As Byte)
        Send(Packet(command, data))
    End Sub

    ' A packet from the device: checksum + sum of the data bytes = 0 mod 256.
    Public Function Packet(ByVal command As Byte, ByVal data() As Byte) As Byte()
        Dim sum As Integer = data.Sum(Function(x) CInt(x))
        Dim body() As Byte = New Byte() {&H1, command, CByte(data.Length And 255), CByte(data.Length >> 8), CByte((256 - sum Mod 256) Mod 256)}.Concat(data).ToArray()
        Dim frame As New List(Of Byte) From {&H98}
        For Each b As Byte In body
            If b = &H98 Then
                frame.AddRange(New Byte() {&H66, &H1})
            ElseIf b = &H66 Then
                frame.AddRange(New Byte() {&H66, &H2})
            Else
                frame.Add(b)
            End If
        Next
        frame.Add(&H98)
        Return frame.ToArray()
    End Function

    Public Sub Send(ByVal bytes() As Byte)
        write(Master, bytes, New IntPtr(bytes.Length))
    End Sub

    Private Function NextByte() As Byte
        While ReceivedPos >= ReceivedCount
            ReceivedCount = read(Master, Received, New IntPtr(Received.Length)).ToInt32()
            ReceivedPos = 0
            If ReceivedCount < 0 Then Throw New IOException("read error " & Marshal.GetLastWin32Error())
        End While
        ReceivedPos += 1
        Return Received(ReceivedPos - 1)
    End Function

    Private Function NextBytes(ByVal count As Integer) As Byte()
        Dim bytes(count - 1) As Byte
        For i As Integer = 0 To count - 1
            bytes(i) = NextByte()
        Next
        Return bytes
    End Function

End Module
