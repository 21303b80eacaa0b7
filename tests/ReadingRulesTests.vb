' The rules the live reading rests on: formMain.ExtractNumbers, and Timer1_Tick's unit search
' and conversions, fed one chunk of data as SerialPort1_DataReceived leaves it in RXBuffer.
Public Class ReadingRulesTests

    ''' <summary>
    ''' The form is never shown, so there is no Load, no port and no watcher thread. The private
    ''' fields are set as SerialPort1_DataReceived and the menus would leave them, and one tick is
    ''' run by reflection.
    ''' </summary>
    Private Shared Function Reading(ByVal data As String, ByVal unit As formMain.UM, Optional ByVal measuring As Boolean = True) As String
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using form As New formMain
            GetType(formMain).GetField("RXBuffer", flags).SetValue(form, data)
            GetType(formMain).GetField("SelectedUM", flags).SetValue(form, unit)
            GetType(formMain).GetField("Measuring", flags).SetValue(form, measuring)
            GetType(formMain).GetMethod("Timer1_Tick", flags).Invoke(form, {form.Timer1, EventArgs.Empty})
            Return form.lbMeasure.Text
        End Using
    End Function

    <Fact>
    Public Sub ExtractNumbersDropsUnitsAndSpacesAndTakesTheCultureSeparator()
        ' The culture is per thread, so it is restored for the tests that run next.
        Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
            Assert.Equal("1.25", formMain.ExtractNumbers("1.25 inches"))
            ' " IN" is dropped and the comma becomes the invariant culture's point: "0,5 IN" gives
            ' "0.5".
            Assert.Equal("0.5", formMain.ExtractNumbers("0,5 IN"))
            Assert.Equal("12.34", formMain.ExtractNumbers(" 12.34MM"))
            Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
            ' it-IT uses a comma, so the point in "12.34" becomes "12,34".
            Assert.Equal("12,34", formMain.ExtractNumbers("12.34mm"))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub TheUnitIsFoundInTheWholeData()
        ' Only the first line's value is shown, but "mm" found on the second line still gives it a
        ' unit.
        Assert.Equal("3.00mm", Reading("3.00" & vbCrLf & "4.00mm" & vbCrLf, formMain.UM.auto))
        Assert.Equal("2.5inch", Reading("2.5 IN" & vbCrLf, formMain.UM.auto))
        Assert.Equal("5.00", Reading("5.00" & vbCrLf, formMain.UM.auto))
        Assert.Equal("ERR", Reading("ERR" & vbCrLf, formMain.UM.auto))
        ' nothing is shown for an empty first line, a line whose CR has not arrived, or when not
        ' measuring
        Assert.Equal("not connected", Reading(vbCrLf & "5mm" & vbCrLf, formMain.UM.auto))
        ' The line has no CR yet, so nothing is shown.
        Assert.Equal("not connected", Reading(vbLf & "12.3", formMain.UM.auto))
        Assert.Equal("not connected", Reading("5mm" & vbCrLf, formMain.UM.auto, False))
    End Sub

    <Fact>
    Public Sub OnlyAValueInTheOtherUnitIsConverted()
        ' 2.5 × 25.4 = 63.5, shown as "63.50". Below, 25.4 / 25.4 = 1, shown as "1.0000".
        Assert.Equal("63.50mm", Reading("2.5inches" & vbCrLf, formMain.UM.mm))
        Assert.Equal("1.0000inch", Reading("25.4mm" & vbCrLf, formMain.UM.inch))
        Assert.Equal("7.5mm", Reading("7.5mm" & vbCrLf, formMain.UM.mm))
        Assert.Equal("2.5inch", Reading("2.5inch" & vbCrLf, formMain.UM.inch))
        ' A value with no unit is shown as it is, whatever unit is chosen.
        Assert.Equal("5.00", Reading("5.00" & vbCrLf, formMain.UM.inch))
    End Sub

End Class
