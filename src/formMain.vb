''' <summary>
''' Connects to a caliper interface on a serial port, collects its identity text into
''' GlobalVars.CaliperInfo, and then shows its readings in a label, converted to the unit the user
''' picked. The port name comes from the COM submenu that ComList builds on load and on refresh, and
''' the connect routine reads that name from the status bar text. RXBuffer is shared state: the
''' DataReceived handler fills it on the port's worker thread. The connect routine clears it before
''' each command and reads the reply back, and Timer1 parses it into the display. The timer starts
''' only after the handshake succeeds, and it is stopped on disconnect or close.
''' </summary>
Public Class formMain

    ''' <summary>
    ''' Cleared before each command during connect so that only that command's reply is read; while
    ''' measuring, the receive handler trims it down to the newest line.
    ''' </summary>
    Private RXBuffer As String = ""

    ''' <summary>
    ''' Set only after connect finishes; it switches the receive handler into trimming mode and
    ''' gates every timer update.
    ''' </summary>
    Private Measuring As Boolean = False

    ''' <summary>
    ''' The unit the user asked for; auto shows the number with whatever unit the incoming line
    ''' carries.
    ''' </summary>
    Private SelectedUM As UM
    Enum UM As Byte
        auto = 0
        mm = 1
        inch = 2
    End Enum

    Private Sub formMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Display updates stop before the port closes.
        Timer1.Stop()
        If SerialPort1.IsOpen Then SerialPort1.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the COM submenu from the system's port names and preselects the last one; with no
    ''' ports found, Connect is disabled.
    ''' </summary>
    Private Sub ComList()

        Dim array As New ArrayList

        'clean com list
        For i As Integer = 0 To mnCom.DropDownItems.Count - 1
            ' Always removes index 0 because the collection shrinks; the loop bound was fixed at
            ' the starting count, so every item goes.
            mnCom.DropDownItems.RemoveAt(0)
        Next

        For i As Integer = 0 To My.Computer.Ports.SerialPortNames.Count - 1
            array.Add(My.Computer.Ports.SerialPortNames.Item(i))
        Next

        If array.Count = 0 Then
            MessageBox.Show("No COM ports available on this computer" & vbCrLf & _
                            "OR Interface not connected." & vbCrLf & "If you're using ad usb interface, please connect it, wait about 5 seconds" & vbCrLf & "The press Settings/Refresh Com list", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mnConnect.Enabled = False
            stCom.Text = "No Com available"
        Else
            For i As Integer = 0 To array.Count - 1
                Dim thisTSM As New ToolStripMenuItem
                thisTSM.Text = array.Item(i)
                mnCom.DropDownItems.Add(thisTSM)
                thisTSM.CheckOnClick = True
                ' The shared click handler keeps a single port checked and copies its name to
                ' stCom, which becomes the PortName on connect.
                AddHandler thisTSM.Click, AddressOf TSM_Com_Click
            Next
            Dim TSM As ToolStripMenuItem
            ' The last name listed is the default, for example COM3 when the names are COM1 and
            ' COM3.
            TSM = mnCom.DropDownItems.Item(array.Count - 1)
            TSM.Checked = True
            stCom.Text = TSM.Text
            mnConnect.Enabled = True
        End If

    End Sub

    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName

        ' No readings are shown until a connection succeeds.
        Timer1.Stop()

        lbMeasure.Text = "not connected"
        SelectedUM = UM.auto
        stUMSelected.Text = "auto"

        ComList()

    End Sub

    Private Sub TSM_Com_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim thisTSM As ToolStripMenuItem
        thisTSM = sender

        stCom.Text = thisTSM.Text

        ' Everything is unchecked and the sender is then checked, so clicking an already checked
        ' item leaves it checked rather than toggling it off.
        For Each itm As ToolStripMenuItem In mnCom.DropDownItems
            itm.Checked = False
        Next

        thisTSM.Checked = True

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnExit.Click
        Me.Close()
    End Sub

    Private Sub mnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnConnect.Click

        Dim Test As String
        Dim isCaliper As Boolean
        Dim Deadline As Date

        ' The menu caption doubles as the connection state, because it only becomes Disconnect
        ' after a successful handshake.
        If mnConnect.Text = "&Connect" Then

            Me.Cursor = Cursors.WaitCursor
            '------------
            'com setup
            '------------
            With SerialPort1
                .PortName = stCom.Text
                .BaudRate = 115200
                .DataBits = 8
                .StopBits = System.IO.Ports.StopBits.One
                .Parity = System.IO.Ports.Parity.None
                .Handshake = System.IO.Ports.Handshake.None
                ' Code page 28591 is ISO-8859-1, which maps each byte 0 to 255 to the character
                ' with the same code, so replies pass through unchanged.
                .Encoding = System.Text.Encoding.GetEncoding(28591)

                Try
                    .Open()
                Catch ex As Exception
                    Me.Cursor = Cursors.Arrow
                    MessageBox.Show("Error opening " & stCom.Text & vbCrLf & "Com doesn't exists?", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' On an open failure nothing else has changed yet, so returning leaves the
                    ' form in its disconnected state.
                    Exit Sub
                End Try

            End With

            '----------------------------------
            'check if is connected a digimatic caliper
            '----------------------------------  
            RXBuffer = ""
            SerialPort1.Write("U")

            System.Threading.Thread.Sleep(150)

            ' The reply to "U" is thrown away; only the reply to the following "F" is checked.
            RXBuffer = ""
            SerialPort1.Write("F")

            ' The probe uses a fixed wait rather than watching for the NUL terminator.
            System.Threading.Thread.Sleep(600)

            Test = PurgeString(RXBuffer)

            isCaliper = False

            ' The purged reply must match exactly; anything else closes the port and aborts the
            ' connect.
            If Test = "BGDCI" Then
                isCaliper = True
            End If

            If Not isCaliper Then
                Me.Cursor = Cursors.Arrow
                MessageBox.Show("No valid interface connected on port " & stCom.Text, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                SerialPort1.Close()
                Exit Sub
            End If

            '------------
            'read Caliper informations
            '-------------
            RXBuffer = ""
            SerialPort1.Write("I")
            ' Each reply read this way is NUL-terminated: it is awaited until the buffer ends in
            ' NUL or for 600 ms, and what has arrived by then is used.
            Deadline = Now.AddMilliseconds(600)
            While Not RXBuffer.EndsWith(Chr(0)) And Now < Deadline
                System.Threading.Thread.Sleep(10)
            End While
            GlobalVars.CaliperInfo = RXBuffer.Replace(Chr(0), "") & vbCrLf

            GlobalVars.CaliperInfo = GlobalVars.CaliperInfo & "Firmware version: "

            RXBuffer = ""
            SerialPort1.Write("F")
            Deadline = Now.AddMilliseconds(600)
            While Not RXBuffer.EndsWith(Chr(0)) And Now < Deadline
                System.Threading.Thread.Sleep(10)
            End While
            ' With an F reply of "1.2" and a V reply of "3", the info line reads "Firmware
            ' version: 1.2-3".
            GlobalVars.CaliperInfo = GlobalVars.CaliperInfo & PurgeString(RXBuffer)

            RXBuffer = ""
            SerialPort1.Write("V")
            Deadline = Now.AddMilliseconds(600)
            While Not RXBuffer.EndsWith(Chr(0)) And Now < Deadline
                System.Threading.Thread.Sleep(10)
            End While
            GlobalVars.CaliperInfo = GlobalVars.CaliperInfo & "-" & PurgeString(RXBuffer) & vbCrLf

            RXBuffer = ""
            SerialPort1.Write("B")
            Deadline = Now.AddMilliseconds(600)
            While Not RXBuffer.EndsWith(Chr(0)) And Now < Deadline
                System.Threading.Thread.Sleep(10)
            End While
            Test = PurgeString(RXBuffer)
            GlobalVars.CaliperInfo = GlobalVars.CaliperInfo & "Board: " & PurgeString(RXBuffer)
            ' The B reply goes both into the info text and onto the status bar.
            stBoard.Text = Test

            RXBuffer = ""
            ' The C reply is awaited but then discarded by the clear below.
            SerialPort1.Write("C")
            Deadline = Now.AddMilliseconds(600)
            While Not RXBuffer.EndsWith(Chr(0)) And Now < Deadline
                System.Threading.Thread.Sleep(10)
            End While

            ' Measuring begins with an empty buffer, so stale handshake text is never shown as a
            ' reading.
            RXBuffer = ""

            '------------------
            'Contiunus measuring start
            '------------------
            Measuring = True

            ' The port menus are locked while connected, so the port cannot be changed under an
            ' open connection.
            mnCom.Enabled = False
            mnRefreshCom.Enabled = False
            mnConnect.Text = "&Disconnect"

            Timer1.Start()

            Me.Cursor = Cursors.Arrow

        Else

            ' Close errors are ignored so that the disconnected UI state is always restored.
            Try
                SerialPort1.Close()
            Catch
            End Try

            lbMeasure.Text = "not connected"

            GlobalVars.CaliperInfo = "Caliper not connected"

            mnCom.Enabled = True
            mnRefreshCom.Enabled = True
            mnConnect.Text = "&Connect"
            mnCom.Enabled = True
            Timer1.Stop()
            Measuring = False

        End If
        
    End Sub

    'when data arrives to pc, readed and stored in RXBuffer string
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' For example, a buffer of "12.34mm" CR "12.3" keeps only "12.3" before the new data is
        ' appended; with no CR, LastIndexOf returns -1, so the whole buffer is kept. Exceptions,
        ' such as reading while the port closes, are swallowed.
        Try
            ' Each chunk is appended, so a reply or line split across several events arrives
            ' whole. While measuring, the lines complete up to the last CR are dropped first, so
            ' the buffer holds the latest line. This handler runs on the port's worker thread.
            RXBuffer = If(Measuring, RXBuffer.Substring(RXBuffer.LastIndexOf(Chr(13)) + 1), RXBuffer) & SerialPort1.ReadExisting()
        Catch ex As Exception

        End Try
    End Sub

    'when timer goes, show measures (continous measures)
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        'delete the >00.01................... prompt char
        Dim RXB_sx As String = RXBuffer.Split(vbCr)(0)

        ' The text before the first CR is the newest complete line, because the receive handler
        ' already dropped older ones; for example, "12.34mm" CR gives "12.34mm".
        RXB_sx = PurgeString(RXB_sx)

        ' This stays at auto (0) when no unit text is found.
        Dim thisUM As UM

        ' A line is shown only once its CR has arrived.
        If Measuring = True And RXB_sx.Length > 0 And RXBuffer.Contains(vbCr) Then

            ' The unit is looked for in the whole buffer, not just the line, and mm wins when both
            ' units appear.
            If RXBuffer.Contains("mm") Or RXBuffer.Contains("MM") Then
                thisUM = UM.mm
            ElseIf RXBuffer.Contains("inch") Or RXBuffer.Contains("INCH") Or RXBuffer.Contains("in") Or RXBuffer.Contains("IN") Or RXBuffer.Contains("inches") Or RXBuffer.Contains("INCHES") Then
                thisUM = UM.inch
            End If

            ' Unit letters and spaces are removed and the decimal mark is set to the current
            ' culture's separator, so IsNumeric and CDbl parse it.
            RXB_sx = ExtractNumbers(RXB_sx)

            ' Text that is not numeric skips conversion and is still shown as it stands below.
            If IsNumeric(RXB_sx) Then

                Dim MeasureNum As Double = CDbl(RXB_sx)

                If SelectedUM = UM.auto Then
                    If thisUM = UM.inch Then
                        RXB_sx = RXB_sx & "inch"
                    ElseIf thisUM = UM.mm Then
                        RXB_sx = RXB_sx & "mm"
                    End If

                    lbMeasure.Text = RXB_sx

                ElseIf SelectedUM = UM.mm Then

                    If thisUM = UM.mm Then
                        RXB_sx = RXB_sx & "mm"
                    ElseIf thisUM = UM.inch Then
                        ' For example, 1.5 inch becomes 38.1, shown as "38.10mm".
                        MeasureNum = MeasureNum * 25.4
                        RXB_sx = String.Format("{0:0.00}", MeasureNum) & "mm"
                    End If

                ElseIf SelectedUM = UM.inch Then

                    If thisUM = UM.inch Then
                        RXB_sx = RXB_sx & "inch"
                    ElseIf thisUM = UM.mm Then
                        ' For example, 25.4 mm becomes 1, shown as "1.0000inch".
                        MeasureNum = MeasureNum / 25.4
                        RXB_sx = String.Format("{0:0.0000}", MeasureNum) & "inch"
                    End If

                End If

            End If

            ' A line with no recognised unit is shown as the bare number, whatever unit is
            ' selected.
            lbMeasure.Text = RXB_sx

        End If

    End Sub

    ''' <summary>
    ''' delete unwanted chars like CR, LF, \0x00 from StrIn
    ''' </summary>

    Private Function PurgeString(ByVal StrIn As String) As String

        StrIn = StrIn.Replace(Chr(13), "")
        StrIn = StrIn.Replace(Chr(10), "")
        StrIn = StrIn.Replace(Chr(0), "")
        ' Trim also removes surrounding spaces, while spaces inside the text are kept.
        StrIn = StrIn.Trim

        Return StrIn

    End Function

    ''' <summary>
    ''' show Help/About dialog
    ''' </summary>

    Private Sub mnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnAbout.Click
        ' The dialog is modal, so the form waits until it is closed.
        formAbout.ShowDialog()
    End Sub

    Private Sub mnUmMillimeters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnUmMillimeters.Click
        ' The three unit handlers keep exactly one unit item checked; the choice applies from the
        ' next timer tick.
        mnUmMillimeters.Checked = True
        mnUmInches.Checked = False
        mnUmAuto.Checked = False

        SelectedUM = UM.mm

        stUMSelected.Text = "mm"

    End Sub

    Private Sub mnUmAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnUmAuto.Click
        mnUmAuto.Checked = True
        mnUmInches.Checked = False
        mnUmMillimeters.Checked = False

        SelectedUM = UM.auto

        stUMSelected.Text = "auto"

    End Sub

    Private Sub mnUmInches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnUmInches.Click
        mnUmInches.Checked = True
        mnUmAuto.Checked = False
        mnUmMillimeters.Checked = False

        SelectedUM = UM.inch

        stUMSelected.Text = "inch"

    End Sub

    ''' <summary>
    ''' delete all whitespace like (space, tabs, lf ..) and measure units 
    ''' and replace comma or dot with numberformatinfo separator
    ''' </summary>

    Public Shared Function ExtractNumbers(ByVal expr As String) As String

        ' The current culture's decimal separator is read here so that the result matches what
        ' CDbl expects.
        Dim nsep As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        ' Longer forms are removed before "in", otherwise "inches" would leave "ches"; Replace
        ' here is case-sensitive, hence the separate upper-case passes.
        expr = Replace(expr, "inches", "")
        expr = Replace(expr, "inch", "")
        expr = Replace(expr, "in", "")
        expr = Replace(expr, "INCHES", "")
        expr = Replace(expr, "INCH", "")
        expr = Replace(expr, "IN", "")
        expr = Replace(expr, "mm", "")
        expr = Replace(expr, "MM", "")

        expr = Replace(expr, " ", "")
        ' Both comma and dot become the culture separator, so "12,34" and "12.34" parse the same
        ' way.
        expr = Replace(expr, ",", nsep)
        expr = Replace(expr, ".", nsep)

        Return expr

    End Function

    ''' <summary>
    ''' Refresh com list by clicking on settings/refresh com list
    ''' </summary>

    Private Sub mnRefreshCom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnRefreshCom.Click
        ' Refresh is disabled while connected, so the list is only rebuilt when no port is open.
        ComList()
    End Sub
End Class
