Imports Xunit

Public Class PdaExportTests
    ''' <summary>16 stations A0 - A16: two pages, the second ending inside its left half. The
    ''' auxiliary reading of station 1's back staff is 0.02 mm above base + K.</summary>
    Private Shared Function SixteenStations() As LevelClass
        Dim level As New LevelClass
        ReDim level.WFSZstruct(15)
        For i = 0 To 15
            Dim back As Integer = 140000 + 100 * i, front As Integer = 120000 + 50 * i
            level.WFSZstruct(i) = New SurveyNet.WFSZRecord With {.hsign = "A" & i, .qsign = "A" & (i + 1),
                .hhei = back, .hhong = back + 301550 + If(i = 0, 2, 0), .qhei = front, .qhong = front + 301550, .hl = 40.5, .ql = 40}
        Next
        level.LevelInforStru = New SurveyNet.LevelInfor With {.YiQi = "DS05", .BianHao = "400173", .GuanCe = "陈  东", .JiLu = "罗  兵", .TianQi = "晴", .ChengXiang = "清晰", .TuZhi = "砂土"}
        level.LevelSetStru = New SurveyNet.LevelSet With {.ChangShu1 = "301550", .JFCha = 0.4, .JFGc = 0.6}
        level.startDate = New Date(2026, 5, 12, 8, 30, 0)
        level.endDate = New Date(2026, 5, 12, 10, 5, 0)
        Return level
    End Function

    <Fact>
    Public Sub ExportPDA2ExcelFillsTheTemplatePageByPage()
        Dim workbook = NewWorkbookPath()
        Assert.Empty(Run(Sub() SixteenStations().ExportPDA2Excel(workbook)))
        Dim sheet = ReadSheet(workbook, "模板")

        Assert.Equal(New Object() {"仪器类型：DS05 400173", "测  自：A0", "至：A16", "2026-5-12", "观 测 者：陈  东", "始：8：30：0"},
                     {sheet.Cells(1, 1).Value, sheet.Cells(1, 6).Value, sheet.Cells(1, 9).Value, sheet.Cells(1, 21).Value, sheet.Cells(2, 1).Value, sheet.Cells(2, 9).Value})
        Assert.Equal("测站编号", sheet.Cells(4, 1).Value)
        ' Station 1: readings in metres, K + base - auxiliary in 0.01 mm, both height differences and their mean.
        Assert.Equal(New Object() {1.0, "A0", 1.4, 4.41552, "A1", 1.2, 4.2155},
                     {sheet.Cells(9, 1).Value, sheet.Cells(9, 7).Value, sheet.Cells(9, 8).Value, sheet.Cells(9, 9).Value, sheet.Cells(10, 7).Value, sheet.Cells(10, 8).Value, sheet.Cells(10, 9).Value})
        Assert.Equal(-2.0, CDbl(sheet.Cells(9, 10).Value), 6)
        Assert.Equal(0.0, CDbl(sheet.Cells(10, 10).Value), 6)
        Assert.Equal(0.2, CDbl(sheet.Cells(11, 8).Value), 9)
        Assert.Equal(0.20002, CDbl(sheet.Cells(11, 9).Value), 9)
        Assert.Equal(-2.0, CDbl(sheet.Cells(11, 10).Value), 6)
        Assert.Equal(0.20001, sheet.Cells(12, 8).Value)
        ' Station 8 opens the right half and station 15 the second page; the distance total, 0.5 m a station, runs on.
        Assert.Equal(New Object() {8.0, "A7", 40.5, 40.0}, {sheet.Cells(9, 13).Value, sheet.Cells(9, 19).Value, sheet.Cells(11, 14).Value, sheet.Cells(11, 16).Value})
        Assert.Equal(4.0, CDbl(sheet.Cells(12, 16).Value), 9)
        Assert.Equal(7.0, CDbl(sheet.Cells(36, 16).Value), 9)
        Assert.Equal(New Object() {15.0, "A14", 16.0, "A16"}, {sheet.Cells(37, 1).Value, sheet.Cells(37, 7).Value, sheet.Cells(41, 1).Value, sheet.Cells(42, 7).Value})
        Assert.Equal(7.5, CDbl(sheet.Cells(40, 4).Value), 9)
        Assert.Equal(8.0, CDbl(sheet.Cells(44, 4).Value), 9)
        ' The run ends inside the second page's left half: no block for a 17th station, nor a right half.
        Assert.Null(sheet.Cells(45, 1).Value)
        Assert.Null(sheet.Cells(37, 13).Value)
    End Sub
End Class
