' Stand-in for the caliper interface board, which is not on these machines. It opens a
' pseudo-terminal, links its slave at /dev/ttyUSB0 (or the path given first) and answers the
' program's one-byte commands: F the interface id, I an info text, V a version, B a board name
' and C an acknowledgement, then a stream of the measurements given on the command line, one
' line every 200 ms. Another command byte, or the program closing the port, stops the stream.
' Each reply and line goes out in two pieces 120 ms apart, as a serial line may deliver it, and
' commands named by --silent= are left unanswered, as by a board that lacks them.
' Run as root: dotnet board.dll [/dev/ttyUSB0] [--silent=I] 12.34mm 0.4860inch
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Module Board

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100

    <DllImport("libc.so.6")> Private Function posix_openpt(ByVal flags As Integer) As Integer
    End Function
    <DllImport("libc.so.6")> Private Function grantpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc.so.6")> Private Function unlockpt(ByVal fd As Integer) As Integer
    End Function
    <DllImport("libc.so.6")> Private Function ptsname(ByVal fd As Integer) As IntPtr
    End Function
    <DllImport("libc.so.6")> Private Function read(ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
    End Function
    <DllImport("libc.so.6")> Private Function write(ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
    End Function

    Private Master As Integer
    Private Measures As String()
    ' Each command byte, and each read refused while no program holds the port, starts a new
    ' generation: a stream runs only while its own generation lasts.
    Private Generation As Integer

    Function Main(ByVal args As String()) As Integer
        Dim link As String = "/dev/ttyUSB0"
        If args.Length > 0 AndAlso args(0).StartsWith("/") Then
            link = args(0)
            args = args.Skip(1).ToArray()
        End If
        Dim silent As String = ""
        If args.Length > 0 AndAlso args(0).StartsWith("--silent=") Then
            silent = args(0).Substring(9)
            args = args.Skip(1).ToArray()
        End If
        If args.Length = 0 Then
            Console.Error.WriteLine("usage: board [port path] [--silent=commands] measure...   e.g. board 12.34mm 0.4860inch")
            Return 2
        End If
        Measures = args

        Master = posix_openpt(O_RDWR Or O_NOCTTY)
        If Master < 0 OrElse grantpt(Master) <> 0 OrElse unlockpt(Master) <> 0 Then
            Console.Error.WriteLine("no pseudo-terminal")
            Return 1
        End If
        File.Delete(link)
        File.CreateSymbolicLink(link, Marshal.PtrToStringAnsi(ptsname(Master)))
        Console.WriteLine("board on " & link)

        Dim command(0) As Byte
        Do
            Dim count As IntPtr = read(Master, command, New IntPtr(1))
            Interlocked.Increment(Generation)
            If count <> New IntPtr(1) Then
                ' The port is closed: the stream stops and the next Connect finds the board as new.
                Thread.Sleep(100)
                Continue Do
            End If
            If silent.Contains(Chr(command(0))) Then Continue Do
            Select Case Chr(command(0))
                Case "F"c : Send("BGDCI" & vbNullChar)
                Case "I"c : Send("Caliper interface stand-in" & vbNullChar)
                Case "V"c : Send("1.0" & vbNullChar)
                Case "B"c : Send("Stand-in board" & vbNullChar)
                Case "C"c
                    Send("OK" & vbNullChar)
                    Dim stream As New Thread(AddressOf SendMeasures)
                    stream.IsBackground = True
                    stream.Start(Generation)
            End Select
        Loop
    End Function

    Private Sub SendMeasures(ByVal generationStarted As Object)
        Dim i As Integer = 0
        Thread.Sleep(200)
        While Volatile.Read(Generation) = CInt(generationStarted)
            Send(Measures(i Mod Measures.Length) & vbCrLf)
            i += 1
            Thread.Sleep(200)
        End While
    End Sub

    Private Sub Send(ByVal text As String)
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(text)
        Dim half As Integer = bytes.Length \ 2
        write(Master, bytes, New IntPtr(half))
        Thread.Sleep(120)
        write(Master, bytes.Skip(half).ToArray(), New IntPtr(bytes.Length - half))
    End Sub

End Module
