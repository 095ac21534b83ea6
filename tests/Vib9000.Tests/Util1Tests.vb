' The decoding rules of Util1 that every job reading logger data rests on.
Imports Vib9000

''' <summary>
''' Each test checks Util1's decoders against hand-worked byte values, so a changed expectation here
''' means every caller's output changes too.
''' </summary>
Public Class Util1Tests

    <Test>
    Public Sub ValuesAndUnitsFollowTheUnitFlag()
        ' 1000 counts: mm/s, g, mm and VDV scale differently; the high nibble is channel B's.
        Assert.That(CSng(Util1.evalue(3, 232, 1)), [Is].EqualTo(25.0F).Within(0.001))
        ' Bytes 3 and 232 give 3 * 256 + 232 = 1000 counts; flag 1 gives 1000 / 40 = 25 and flag 4
        ' gives 1000 / 160 = 6.25.
        Assert.That(CSng(Util1.evalue(3, 232, &H20)), [Is].EqualTo(2.5F).Within(0.001))
        Assert.That(CSng(Util1.evalue(3, 232, 4)), [Is].EqualTo(6.25F).Within(0.001))
        Assert.That(CSng(Util1.evalue(3, 232, &H80)), [Is].EqualTo(1.0F).Within(0.001))
        ' With no unit flag set, the raw count comes back unscaled.
        Assert.That(CSng(Util1.evalue(3, 232, 0)), [Is].EqualTo(1000.0F))
        Assert.That(Util1.EUnits("", 1), [Is].EqualTo(" mms" & ChrW(8315) & ChrW(185)))
        Assert.That(Util1.EUnits("", &H20), [Is].EqualTo(" g"))
        Assert.That(Util1.EUnits("", &H40), [Is].EqualTo(" mm"))
        Assert.That(Util1.EUnits("x", 0), [Is].EqualTo("x"))
        ' The VDV unit's exponent under a culture that writes -1,75.
        Dim keep = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is switched so the exponent must still be written with a middle dot, not the
        ' culture's comma.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.That(Util1.EUnits("", 8), [Is].EqualTo(" ms" & ChrW(8315) & ChrW(185) & ChrW(183) & ChrW(8311) & ChrW(8309)))
        Finally
            ' The culture is restored in Finally so a failed assertion does not leave later tests
            ' on this thread under de-DE.
            Threading.Thread.CurrentThread.CurrentCulture = keep
        End Try
    End Sub

    <Test>
    Public Sub EventTypeAndChannels()
        ' The trailing space in the single-trigger text is part of the expected value.
        Assert.That(Util1.Etype(&H1F), [Is].EqualTo("Trigger A "))
        Assert.That(Util1.Etype(&H92), [Is].EqualTo("Trig. A, Trig. B"))
        Assert.That(Util1.Etype(&H30), [Is].EqualTo("Continuous B"))
        Assert.That(Util1.Etype(&H0), [Is].EqualTo(""))
        Assert.That(Util1.EChanCount(&H1), [Is].EqualTo(3))
        Assert.That(Util1.EChanCount(&H2 Or &H4 Or &H8), [Is].EqualTo(8))
        Assert.That(Util1.Echan(&H1 Or &H4 Or &H40), [Is].EqualTo("CH A, AOP, GPS"))
        Assert.That(Util1.Echan(&H3), [Is].EqualTo("CH A+B"))
    End Sub

    <Test>
    Public Sub SizesVoltsDatesAndTimes()
        Assert.That(Util1.Ememsize(&H3), [Is].EqualTo(384))
        Assert.That(Util1.Ememsize(&H82), [Is].EqualTo(128))
        Assert.That(Util1.Ememsize(&H42), [Is].EqualTo(64))
        Assert.That(Util1.Evolt(1200), [Is].EqualTo("External"))
        Assert.That(Util1.Evolt(657), [Is].EqualTo("6"))
        ' The date and time bytes are BCD: &H15 reads as 15. The hour is not padded, but minutes
        ' and seconds are.
        Assert.That(Util1.Edate(&H15, &H12, &H26), [Is].EqualTo("15/12 /2026"))
        Assert.That(Util1.Etime(&H9, &H5, &H30), [Is].EqualTo("9:05:30"))
        ' One hour, one minute and one second: 3600 + 60 + 1 = 3661.
        Assert.That(Util1.Esecond(&H1, &H1, &H1), [Is].EqualTo(3661))
    End Sub

    <Test>
    Public Sub ChecksumBcdAndDecibels()
        ' Indices 0 to 2 sum to 0 + 67 + 50 = 117.
        Dim b() As Byte = {0, 67, 50, 0}
        ' Sums from index 0 to the count given, modulo 256.
        Assert.That(Util1.csumbyte(b, 2), [Is].EqualTo(117))
        ' 200 + 100 = 300, and 300 mod 256 = 44.
        Assert.That(Util1.csumbyte(New Byte() {200, 100}, 1), [Is].EqualTo(44))
        ' BCD puts the tens digit in the high nibble, so 59 becomes &H59.
        Assert.That(Util1.DecimaltoBCD(59), [Is].EqualTo(&H59))
        Assert.That(Util1.BCDtoDecimal(&H59), [Is].EqualTo(59))
        Assert.That(Util1.Patodb(8000), [Is].EqualTo(152))
        Assert.That(Util1.Patodb(1000), [Is].EqualTo(133))
        Assert.That(Util1.Patodb(10), [Is].EqualTo(100))
    End Sub
End Class
