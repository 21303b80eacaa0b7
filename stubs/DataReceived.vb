' Stand-in for the SerialPort.DataReceived event, which Mono never raises on Linux. Compiled into
' the program only when it is not built on Windows: from the form's load on, a background
' thread calls SerialPort1_DataReceived whenever SerialPort1 is open and has bytes waiting, as
' the framework's event thread does on Windows.
Partial Class formMain

    Private Sub formMain_LoadDataReceived(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim watcher As New System.Threading.Thread(AddressOf WatchSerialPort1)
        watcher.IsBackground = True
        watcher.Start()
    End Sub

    Private Sub WatchSerialPort1()
        Do Until IsDisposed
            Try
                If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then SerialPort1_DataReceived(SerialPort1, Nothing)
            Catch
            End Try
            System.Threading.Thread.Sleep(10)
        Loop
    End Sub

End Class
