' formMain as the program creates it, driven through its menus, with the board stand-in
' (stubs/board, sending 10mm and 1.25inch, each reply and line in two pieces) on /dev/ttyUSB0
' and the modem-line shim preloaded: the README's test command builds both.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' An xUnit class fixture: xUnit builds one for the whole FormMainTests class, so every test shares
''' this board process, and it is killed once all of them have run. Tests also run one at a time, so
''' no two forms contend for /dev/ttyUSB0.
''' </summary>
Public Class BoardFixture
    Implements IDisposable

    ''' <summary>
    ''' The board cycles through the measures after the port path, so a connected form alternates
    ''' between 10mm and 1.25inch, one line every 200 ms.
    ''' </summary>
    Private ReadOnly Board As Process = Start("/dev/ttyUSB0 10mm 1.25inch")

    ' Starts a board stand-in on the port given first, and waits for the port.
    Public Shared Function Start(ByVal arguments As String) As Process
        Dim port As String = arguments.Split(" "c)(0)
        ' The old link is deleted first, so that the wait below ends only once the new board
        ' process has made its own link.
        File.Delete(port)
        Dim board As Process = Process.Start("dotnet", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/board/bin/Debug/net10.0/board.dll") & " " & arguments)
        ' This waits at most 20 seconds and then returns, whether or not the link has appeared.
        SpinWait.SpinUntil(Function() File.Exists(port), 20000)
        Return board
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Board.Kill()
    End Sub

End Class

''' <summary>
''' xUnit creates a new instance for each test, so every test gets a fresh formMain and disposes of
''' it afterwards.
''' </summary>
Public Class FormMainTests
    Implements IClassFixture(Of BoardFixture), IDisposable

    Private ReadOnly Form As New formMain

    Public Sub New()
        ' Showing the form raises Load. That fills the port menu and, on non-Windows builds,
        ' starts the thread that raises SerialPort1_DataReceived.
        Form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        ' as at a new start of the program
        GlobalVars.CaliperInfo = "Caliper not connected"
    End Sub

    ' Links a port name to a device and lists it.
    Private Sub Link(ByVal port As String, ByVal device As String)
        ' -sfn replaces an existing link. WaitForExit makes sure the link exists before the
        ' refresh lists the ports again.
        Process.Start("ln", "-sfn " & device & " " & port).WaitForExit()
        Form.mnRefreshCom.PerformClick()
    End Sub

    Private Function Ports() As ToolStripMenuItem()
        Return Form.mnCom.DropDownItems.Cast(Of ToolStripMenuItem).ToArray()
    End Function

    ' Clicks an item that opens a modal dialog, and closes the dialog (About by its OK button)
    ' once it shows.
    Private Function Dialog(ByVal item As ToolStripMenuItem) As Form
        Dim shown As Form = Nothing
        Dim closer As New Windows.Forms.Timer With {.Interval = 100}
        ' ShowDialog blocks inside PerformClick but runs its own message loop. This Windows Forms
        ' timer ticks on that loop, finds the modal form and closes it, so PerformClick can
        ' return.
        AddHandler closer.Tick, Sub()
                                    ' Only a form shown by ShowDialog is Modal, so the main form
                                    ' is never picked.
                                    shown = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal)
                                    If shown Is Nothing Then Return
                                    closer.Stop()
                                    ' About's OK hides it rather than closing it, so the returned
                                    ' form's labels can still be read afterwards.
                                    If TypeOf shown Is formAbout Then CType(shown, formAbout).btOK.PerformClick() Else shown.Close()
                                End Sub
        closer.Start()
        item.PerformClick()
        ' If no dialog opened, the timer is still running. Disposing of it here keeps it from
        ' closing a dialog opened later. In that case shown stays Nothing.
        closer.Dispose()
        Return shown
    End Function

    ' Mono's message box draws its text: it is read from the box's own field.
    Private Function Message(ByVal item As ToolStripMenuItem) As String
        Dim box As Form = Dialog(item)
        ' The result is the field's Object value, passed back as the message text.
        Return box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
    End Function

    Private Sub Choose(ByVal port As String)
        ' First throws if no listed item has this text, so a new port must be linked and the list
        ' refreshed before it can be chosen.
        Ports.First(Function(p) p.Text = port).PerformClick()
    End Sub

    Private Sub Connect()
        Choose("/dev/ttyUSB0")
        ' A successful Connect opens no dialog. An error box would be caught by Dialog and would
        ' fail this check.
        Assert.Null(Dialog(Form.mnConnect))
    End Sub

    Private Function Shows(ByVal text As String) As Boolean
        Dim until As Date = Now.AddSeconds(5)
        ' DoEvents lets Timer1's ticks run on this thread. With the board's 200 ms lines, each
        ' value is due well within the 5 seconds.
        While Form.lbMeasure.Text <> text AndAlso Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return Form.lbMeasure.Text = text
    End Function

    <Fact>
    Public Sub StartShowsNotConnectedAndPreselectsTheLastPort()
        Assert.Equal("DigitalCaliperReadout", Form.Text)
        Assert.Equal("not connected", Form.lbMeasure.Text)
        Assert.Equal(IO.Ports.SerialPort.GetPortNames(), Ports.Select(Function(p) p.Text))
        ' At start, exactly one port is checked: the last one listed.
        Assert.Equal({Ports.Last}, Ports.Where(Function(p) p.Checked))
        Assert.Equal(Ports.Last.Text, Form.stCom.Text)
        Assert.Equal("auto", Form.stUMSelected.Text)
        Assert.False(Form.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub RefreshComListRebuildsTheList()
        Try
            Link("/dev/ttyUSB7", "/dev/null")
            Assert.Equal(IO.Ports.SerialPort.GetPortNames(), Ports.Select(Function(p) p.Text))
            Assert.Contains("/dev/ttyUSB7", Ports.Select(Function(p) p.Text))
            ' Refreshing checks the last port again, here the new /dev/ttyUSB7.
            Assert.Equal({Ports.Last}, Ports.Where(Function(p) p.Checked))
            Assert.True(Form.mnConnect.Enabled)
        Finally
            File.Delete("/dev/ttyUSB7")
        End Try
    End Sub

    <Fact>
    Public Sub ChoosingAComPortChecksOnlyThatOne()
        Dim first As ToolStripMenuItem = Ports.First
        first.PerformClick()
        Assert.Equal({first}, Ports.Where(Function(p) p.Checked))
        Assert.Equal(first.Text, Form.stCom.Text)
    End Sub

    <Fact>
    Public Sub ChoosingAMeasureUnitChecksOnlyThatOne()
        Dim units As ToolStripMenuItem() = {Form.mnUmAuto, Form.mnUmMillimeters, Form.mnUmInches}
        ' The clicks run in this order so that each one moves the check to a new item, ending on
        ' auto, the starting unit.
        For Each unit In {Form.mnUmInches, Form.mnUmMillimeters, Form.mnUmAuto}
            unit.PerformClick()
            Assert.Equal({unit}, units.Where(Function(u) u.Checked))
            Assert.Equal({"auto", "mm", "inch"}(Array.IndexOf(units, unit)), Form.stUMSelected.Text)
        Next
    End Sub

    <Fact>
    Public Sub AboutShowsNotConnectedAndOkClosesIt()
        Dim about As formAbout = Dialog(Form.mnAbout)
        Assert.Equal("DigitalCaliperReadout", about.lbName.Text)
        Assert.Equal("Version 1.0.0.0", about.lbVersion.Text)
        Assert.Equal("Caliper not connected", about.lbInfo.Text)
        Assert.False(about.Visible)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Form.mnExit.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub ConnectShowsTheBoardAndLocksThePortMenus()
        Connect()
        Assert.Equal("Stand-in board", Form.stBoard.Text)
        Assert.Equal("&Disconnect", Form.mnConnect.Text)
        Assert.False(Form.mnCom.Enabled)
        Assert.False(Form.mnRefreshCom.Enabled)
        Assert.Equal("Caliper interface stand-in" & vbCrLf & "Firmware version: BGDCI-1.0" & vbCrLf & "Board: Stand-in board", CType(Dialog(Form.mnAbout), formAbout).lbInfo.Text)
        ' a board that leaves I unanswered: its wait ends, and the rest is read
        Form.mnConnect.PerformClick()
        ' A second board, started after the first port was disconnected, on its own link and with
        ' one measure.
        Dim silent As Process = BoardFixture.Start("/dev/ttyUSB6 --silent=I 5mm")
        Try
            Form.mnRefreshCom.PerformClick()
            Choose("/dev/ttyUSB6")
            Assert.Null(Dialog(Form.mnConnect))
            Assert.Equal(vbCrLf & "Firmware version: BGDCI-1.0" & vbCrLf & "Board: Stand-in board", CType(Dialog(Form.mnAbout), formAbout).lbInfo.Text)
            Assert.True(Shows("5mm"))
        Finally
            silent.Kill()
            File.Delete("/dev/ttyUSB6")
        End Try
    End Sub

    <Fact>
    Public Sub LiveReadingFollowsTheValuesInTheChosenUnit()
        Connect()
        Assert.True(Shows("10mm"))
        Assert.True(Shows("1.25inch"))
        Form.mnUmMillimeters.PerformClick()
        ' 1.25 inch × 25.4 = 31.75 mm, shown with two decimals. The 10mm line is already in mm and
        ' passes unchanged.
        Assert.True(Shows("31.75mm"))
        Assert.True(Shows("10mm"))
        Form.mnUmInches.PerformClick()
        ' 10 mm / 25.4 = 0.39370…, shown with four decimals.
        Assert.True(Shows("0.3937inch"))
        Assert.True(Shows("1.25inch"))
    End Sub

    <Fact>
    Public Sub ConnectWhereItCannotWorkSaysWhy()
        Try
            Link("/dev/ttyUSB8", "/nonexistent")
            Choose("/dev/ttyUSB8")
            Assert.StartsWith("Error opening /dev/ttyUSB8", Message(Form.mnConnect))
            ' a pseudo-terminal master: it opens, and nothing answers
            Link("/dev/ttyUSB9", "/dev/ptmx")
            Choose("/dev/ttyUSB9")
            Assert.Equal("No valid interface connected on port /dev/ttyUSB9", Message(Form.mnConnect))
            Assert.False(Form.SerialPort1.IsOpen)
            Assert.Equal("&Connect", Form.mnConnect.Text)
        Finally
            File.Delete("/dev/ttyUSB8")
            File.Delete("/dev/ttyUSB9")
        End Try
    End Sub

    <Fact>
    Public Sub DisconnectRestoresTheStateAndConnectWorksAgain()
        ' Connecting again works because the board stops its stream when the port closes and
        ' answers the next F as new.
        Connect()
        Form.mnConnect.PerformClick()
        Assert.Equal("not connected", Form.lbMeasure.Text)
        Assert.Equal("&Connect", Form.mnConnect.Text)
        Assert.True(Form.mnCom.Enabled AndAlso Form.mnRefreshCom.Enabled)
        Assert.False(Form.SerialPort1.IsOpen)
        Assert.Equal("Caliper not connected", CType(Dialog(Form.mnAbout), formAbout).lbInfo.Text)
        Assert.False(Form.Timer1.Enabled)
        Connect()
        Assert.True(Shows("10mm"))
    End Sub

    <Fact>
    Public Sub ExitWhileConnectedStopsTheTimerAndClosesThePort()
        Connect()
        Form.mnExit.PerformClick()
        Assert.False(Form.Timer1.Enabled)
        Assert.False(Form.SerialPort1.IsOpen)
    End Sub

End Class
