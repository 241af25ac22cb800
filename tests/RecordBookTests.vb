Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Builds two short levelling lines in memory and runs each record-book export through Run, which
''' answers the export's dialog and collects the captions of any message boxes it closes. The tests
''' then read each workbook back by a sheet name made of the line number and its end points. Tests
''' run one at a time, as the assembly attribute sets, so that the shared SurveyNet.m_iOpenFileType
''' and the process-wide form list that Run watches are not touched by two tests at once.
''' </summary>
Public Class RecordBookTests
    ''' <summary>Line 1 runs BM1 - TP1 - BM2 with the intermediate point Z1 seen from TP1; line 2
    ''' runs BM2 - TP2 - BM3. scale is the reading unit of the opened file.</summary>
    Private Shared Function TwoLines(Optional ByVal scale As Double = 1) As LevelClass
        Dim level As New LevelClass
        ' The heights chain through dHighFk = height + back - front: 50 + 1.42318 - 1.21054 =
        ' 50.21264 at TP1, then + 1.38802 - 1.10437 = 50.49629 at BM2, then 50.30407 at TP2 and
        ' 50.2818 at BM3.
        level.LvStat = {
            Station(1, 1, "BM1", "TP1", 1.42318, 1.21054, 40, 50.0, scale),
            Station(1, 2, "TP1", "Z1", 1.38802, 1.6021, 30, 50.21264, scale, 1),
            Station(1, 3, "TP1", "BM2", 1.38802, 1.10437, 35, 50.21264, scale),
            Station(2, 1, "BM2", "TP2", 1.51126, 1.70348, 45, 50.49629, scale),
            Station(2, 2, "TP2", "BM3", 1.29784, 1.32011, 50, 50.30407, scale)}
        level.LvStationArr.AddRange(level.LvStat)
        ' dPreLen equals the factor Station multiplied the readings by, so dividing type-11
        ' readings by it gives back the metre values written here.
        level.SDegreeInfo = {New SurveyNet.DegreeInfo With {.dPreLen = scale, .dDistFB = 1.5, .dDistFBAll = 6, .dMainAssDif = 0.4, .dMainAssDifHigh = 0.6}}
        Return level
    End Function

    Private Shared Function Station(ByVal line As Integer, ByVal number As Integer, ByVal fromPoint As String, ByVal toPoint As String, ByVal back As Double,
                                    ByVal front As Double, ByVal dist As Double, ByVal height As Double, ByVal scale As Double, Optional ByVal intermediate As Integer = 0) As SurveyNet.LevelStation
        ' Second readings sit 0.04 mm above the first on the back staff and 0.02 mm on the front.
        ' The mean back distance is dist + 0.1 and the mean front is dist - 0.9, so each station
        ' adds 1 m of sight-distance difference.
        Return New SurveyNet.LevelStation With {.iLineNum = line, .iStaNum = number, .strStName = fromPoint, .strEndName = toPoint, .iZjd = intermediate,
            .dDistB1 = dist, .dDistB2 = dist + 0.2, .dDistF1 = dist - 1, .dDistF2 = dist - 0.8,
            .dBack1 = back * scale, .dBack2 = (back + 0.00004) * scale, .dFront1 = front * scale, .dFront2 = (front + 0.00002) * scale,
            .dHighBk = height, .dHighFk = height + back - front}
    End Function

    <Fact>
    Public Sub ExportExcelRcdFileZHWritesOneSheetALineWithSumsAndSummary()
        Dim workbook = NewWorkbookPath()
        Assert.Empty(Run(Sub() TwoLines().ExportExcelRcdFileZH(workbook)))

        Dim line1 = ReadSheet(workbook, "1 BM1至BM2")
        Assert.Equal({1.0, 2.0, 3.0}, {line1.Cells(9, 1).Value, line1.Cells(12, 1).Value, line1.Cells(15, 1).Value})
        Assert.Equal(1.42318, line1.Cells(9, 5).Value)
        ' Each is the mean of both reading pairs: (0.21264 + 0.21266) / 2 = 0.21265, then -0.21407
        ' and 0.28366.
        Assert.Equal({0.21265, -0.21407, 0.28366}, {line1.Cells(10, 8).Value, line1.Cells(13, 8).Value, line1.Cells(16, 8).Value})
        ' The remark sum runs over TP1 and is written and reset at Z1 and at BM2, in the station's
        ' merged remark cell.
        Assert.Null(line1.Cells(9, 9).Value)
        ' At Z1 the sum is 0.21265 - 0.21407 = -0.00142. After the reset, BM2 holds only station
        ' 3's 0.28366.
        Assert.Equal({-0.00142, 0.28366}, {line1.Cells(12, 9).Value, line1.Cells(15, 9).Value})
        ' Running sight-distance difference: 1 m a station.
        Assert.Equal(3.0, CDbl(line1.Cells(17, 4).Value), 9)
        Assert.Equal(New Object() {"BM1", "BM2"}, {line1.Cells(18, 3).Value, line1.Cells(19, 3).Value})
        ' 3.0 is the distance-difference total. The first distances give 39 + 29 + 34 = 102 m and
        ' 40 + 30 + 35 = 105 m, in km 0.102 and 0.105, together 0.207. 0.28224 sums all three
        ' height differences, Z1's included.
        Assert.Equal({3.0, 0.102, 0.28224, 0.105, 0.207},
                     {line1.Cells(19, 6).Value, line1.Cells(20, 3).Value, line1.Cells(20, 6).Value, line1.Cells(21, 3).Value, line1.Cells(21, 6).Value})

        Dim line2 = ReadSheet(workbook, "2 BM2至BM3")
        ' -0.19221 is the mean of -0.19222 and -0.1922. The remark cell sums the two stations:
        ' -0.19221 - 0.02226 = -0.21447.
        Assert.Equal({-0.19221, -0.02226, -0.21447}, {line2.Cells(10, 8).Value, line2.Cells(13, 8).Value, line2.Cells(12, 9).Value})
        Assert.Equal(-0.21447, line2.Cells(17, 6).Value)
    End Sub

    <Fact>
    Public Sub ExportNewExcelRcdFileZHGivesAnIntermediatePointItsOwnRows()
        Dim workbook = NewWorkbookPath()
        Assert.Empty(Run(Sub() TwoLines().ExportNewExcelRcdFileZH(workbook)))

        Dim line1 = ReadSheet(workbook, "1 BM1至BM2")
        ' 50.21264 is TP1's height, 50 + 1.42318 - 1.21054.
        Assert.Equal({0.21265, 50.21264}, {line1.Cells(9, 8).Value, line1.Cells(9, 10).Value})
        Assert.Equal("中间点法", line1.Cells(11, 1).Value)
        ' 1.38804 is the mean of the back readings 1.38802 and 1.38806. 1.6021 is the first front
        ' reading, and 29 is dDistF1 = 30 - 1.
        Assert.Equal({" Z1", 1.38804, 1.6021, -0.21407, 29.0},
                     {line1.Cells(12, 3).Value, line1.Cells(12, 4).Value, line1.Cells(12, 5).Value, line1.Cells(12, 8).Value, line1.Cells(12, 9).Value})
        ' The station after the point continues column D's sum from the first station's row.
        Assert.Equal({3.0, 0.28366}, {line1.Cells(13, 1).Value, line1.Cells(14, 8).Value})
        Assert.Equal(2.0, CDbl(line1.Cells(15, 4).Value), 9)
        ' The summary's distances leave the intermediate point out.
        Assert.Equal(New Object() {"BM1", "BM2"}, {line1.Cells(16, 3).Value, line1.Cells(17, 3).Value})
        ' Only stations 1 and 3 count. The mean distances are 39.1 + 34.1 = 73.2 m and 40.1 + 35.1
        ' = 75.2 m, so the km values are 0.0732 and 0.0752, with 0.1484 in all, and the difference
        ' total is 2.
        Assert.Equal({2.0, 0.0732, 0.0752, 0.1484}, {line1.Cells(17, 6).Value, line1.Cells(18, 3).Value, line1.Cells(19, 3).Value, line1.Cells(19, 6).Value})

        Dim line2 = ReadSheet(workbook, "2 BM2至BM3")
        Assert.Equal({-0.19221, -0.02226}, {line2.Cells(9, 8).Value, line2.Cells(12, 8).Value})
        ' 累计高差 runs from this line's start point BM2 to BM3, not from the first line's BM1.
        Assert.Equal("累计高差", line2.Cells(16, 5).Value)
        ' BM3's height, 50.2818, minus BM2's 50.49629 gives -0.21449. That comes from the first
        ' readings, not from the mean sum -0.21447.
        Assert.Equal(50.2818 - 50.49629, CDbl(line2.Cells(16, 6).Value), 9)
    End Sub

    <Fact>
    Public Sub ReadingsOfAType11FileAreScaledByDPreLen()
        Try
            SurveyNet.m_iOpenFileType = 11
            ' Both exports of one LevelClass: each scales the readings, and leaves them as read.
            Dim book = NewWorkbookPath(), tcms = NewWorkbookPath(), level = TwoLines(100000)
            Assert.Empty(Run(Sub() level.ExportExcelRcdFileZH(book)))
            Assert.Empty(Run(Sub() level.ExportNewExcelRcdFileZH(tcms)))
            Dim sheet = ReadSheet(book, "1 BM1至BM2")
            ' The older export puts station 1 on rows 9 and 10, and the newer one on rows 8 and 9.
            Assert.Equal({1.42318, 1.21054, 0.21265}, {sheet.Cells(9, 5).Value, sheet.Cells(10, 5).Value, sheet.Cells(10, 8).Value})
            sheet = ReadSheet(tcms, "1 BM1至BM2")
            Assert.Equal({1.42318, 1.21054, 0.21265}, {sheet.Cells(8, 5).Value, sheet.Cells(9, 5).Value, sheet.Cells(9, 8).Value})
            ' The stored reading is still 1.42318 × 100000 after both exports, so neither export
            ' changed it.
            Assert.Equal(142318.0, level.LvStat(0).dBack1, 6)
        Finally
            ' The reset sits in Finally so that later tests see type 0 even when an assert fails.
            SurveyNet.m_iOpenFileType = 0
        End Try
    End Sub

    <Theory>
    <InlineData("comboBoxWeather")>
    <InlineData("comboBoxWindDir")>
    <InlineData("comboBoxPerChk")>
    <InlineData("textEqpType")>
    Public Sub ADialogWithARequiredFieldEmptyWritesNoWorkbook(ByVal field As String)
        Dim workbook = NewWorkbookPath()
        ' Clearing one required field should raise exactly one message box, which Run closes, and
        ' leave no workbook file.
        Dim closed = Run(Sub() TwoLines().ExportExcelRcdFileZH(workbook), Sub(dialog) dialog.Controls.Find(field, True)(0).Text = "")
        Assert.Single(closed)
        Assert.False(File.Exists(workbook))
    End Sub
End Class
