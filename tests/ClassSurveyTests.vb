Imports Xunit

''' <summary>
''' Checks ClassSurvey's angle, distance and rounding helpers against values worked by hand. Most
''' angles pass in and out in packed degrees.minutes-seconds form. GetDMS reports through the deg,
''' min and sec fields, so each test reads them before the next call overwrites them.
''' </summary>
Public Class ClassSurveyTests
    Private ReadOnly Survey As New ClassSurvey

    <Fact>
    Public Sub AlphaGivesTheAzimuthInEachQuadrantAndOnTheAxes()
        ' The result is packed degrees.minutes-seconds: atan(1/2) = 26.565051° = 26°33'54.18",
        ' written as 26.3354184. The azimuth turns from +x (the first coordinate) toward +y, so
        ' (-1, 1) is 135°.
        Assert.Equal(26.3354184, Survey.alpha(0, 0, 2, 1), 6)
        Assert.Equal(135.0, Survey.alpha(0, 0, -1, 1), 6)
        Assert.Equal(225.0, Survey.alpha(0, 0, -1, -1), 6)
        Assert.Equal(315.0, Survey.alpha(0, 0, 1, -1), 6)
        Assert.Equal(90.0, Survey.alpha(0, 0, 0, 5))
        Assert.Equal(270.0, Survey.alpha(0, 0, 0, -5))
        Assert.Equal(0.0, Survey.alpha(0, 0, 5, 0))
        Assert.Equal(180.0, Survey.alpha(0, 0, -5, 0))
        ' Two coincident points give 0 rather than an error.
        Assert.Equal(0.0, Survey.alpha(3, 3, 3, 3))
    End Sub

    <Fact>
    Public Sub GetzuojiaoGivesTheLeftAngleAcrossTheFullCircle()
        ' From the back point at 315° to the fore point at 45° the angle passes 360°.
        Assert.Equal(90.0, Survey.Getzuojiao(1, -1, 0, 0, 1, 1), 6)
        ' The pairs are back point, station and fore point. Here no wrap is needed: fore 315°
        ' minus back 45° is 270°.
        Assert.Equal(270.0, Survey.Getzuojiao(1, 1, 0, 0, 1, -1), 6)
    End Sub

    <Fact>
    Public Sub GetDistIsTheStraightLineDistance()
        ' The offsets are 4 - 1 = 3 and 6 - 2 = 4, so the distance is 5.
        Assert.Equal(5.0, Survey.GetDist(1, 2, 4, 6))
    End Sub

    <Fact>
    Public Sub AnglesConvertBetweenDegreesDmsAndSeconds()
        ' 0.5125° × 60 = 30.75', which is 30' plus 0.75 × 60 = 45", packed as 30.3045.
        Assert.Equal(30.3045, Survey.DegToDMS(30.5125), 9)
        Assert.Equal(30.5125, Survey.DMSToDeg(30.3045), 9)
        ' 10.29 is stored a little below itself: the minutes stay 29.
        Assert.Equal(10 + 29 / 60, Survey.DMSToDeg(10.29), 9)
        ' 30 × 3600 + 30 × 60 + 45 = 109845 seconds.
        Assert.Equal(109845.0, Survey.Dsec(30.3045), 6)
        Assert.Equal(30.3045, Survey.DD_MMSS(109845), 9)
        Assert.Equal(30.5125, Survey.FDEG(30.3045), 9)
        ' A single minute digit counts as tens: 30.3 is 30°30'.
        Assert.Equal(30.5, Survey.FDEG(30.3), 9)
        Assert.Equal(30.0, Survey.FDEG(30))
        Assert.Equal(109845.0, Survey.DMSGetD("30", "30", "45"))
    End Sub

    <Fact>
    Public Sub Angle2WritesTheAngleAndAng1ReadsItBack()
        ' Minutes and seconds always take two digits, as 05 and 09, and the sign goes in front of
        ' the degrees.
        Assert.Equal("30°30’45""", Survey.angle2(30.5125))
        Assert.Equal("30°05’09""", Survey.angle2(30 + 5 / 60 + 9 / 3600))
        Assert.Equal("-30°30’45""", Survey.angle2(-30.5125))
        ' Fractional seconds survive: 45.5" adds 45.5 / 3600 degrees.
        Assert.Equal(30 + 30 / 60 + 45.5 / 3600, Survey.ang1("30°30’45.5"""), 9)
        Assert.Equal(-30.5125, Survey.ang1("-30°30’45"""), 9)
    End Sub

    <Fact>
    Public Sub JwAndAbcRoundHalvesToEven()
        ' 0.125 and 0.375 are exact in binary, so these are true ties: they go to the even digit,
        ' giving 0.12 and 0.38.
        Assert.Equal(0.12, Survey.jw(0.125, 2))
        Assert.Equal(0.38, Survey.jw(0.375, 2))
        Assert.Equal(0.13, Survey.jw(0.126, 2))
        Assert.Equal(0.12, Survey.jw(0.124, 2))
        ' abc keeps four decimals, and on a 5 the last kept digit goes even: 5 becomes 6, and 4
        ' stays 4.
        Assert.Equal(1.2346, Survey.abc(1.23455))
        Assert.Equal(1.2344, Survey.abc(1.23445))
        Assert.Equal(1.2346, Survey.abc(1.23456))
        Assert.Equal(1.2345, Survey.abc(1.23454))
        ' A coordinate keeps all its digits.
        Assert.Equal(3512345.1235, Survey.abc(3512345.12346))
    End Sub

    <Fact>
    Public Sub GetDmsSplitsTheDirectionAndCarriesRoundedSeconds()
        Survey.GetDMS(120.153, 0, 0, True)
        ' The input 120.153 is 120°15'30". Minutes and seconds come back as two-digit strings.
        Assert.Equal({"120", "15", "30"}, {Survey.deg, Survey.min, Survey.sec})
        ' zy turns the direction by 180° either way.
        Survey.GetDMS(300.153, 1, 0, True)
        Assert.Equal({"120", "15", "30"}, {Survey.deg, Survey.min, Survey.sec})
        Survey.GetDMS(60.153, 1, 0, True)
        Assert.Equal({"240", "15", "30"}, {Survey.deg, Survey.min, Survey.sec})
        ' 59.6" rounds to 60", which carries into the minutes and on into the degrees.
        Survey.GetDMS(120.495960, 0, 0, True)
        Assert.Equal({"120", "50", "00"}, {Survey.deg, Survey.min, Survey.sec})
        Survey.GetDMS(120.595960, 0, 0, True)
        Assert.Equal({"121", "00", "00"}, {Survey.deg, Survey.min, Survey.sec})
    End Sub

    <Fact>
    Public Sub GetRndDistKeepsTheAskedDecimals()
        ' The third argument asks for 3 decimals. Without it, 4 are kept.
        Assert.Equal(123.457, Survey.GetRndDist(123.456789, 0, 3))
        Assert.Equal(123.4568, Survey.GetRndDist(123.456789, 0))
    End Sub
End Class
