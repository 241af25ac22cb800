' The calling program's part: it holds a small leveling run and a page of PDA records, hands
' them to LevelClass for the three exports, and asks ClassSurvey for an azimuth and a left angle.
Imports System.IO

Module Program
    <STAThread>
    Sub Main(ByVal args() As String)
        Dim folder As String = If(args.Length > 0, args(0), Environment.CurrentDirectory)
        Directory.CreateDirectory(folder)
        Dim level As New LevelClass
        ' Line 1 runs BM1 - TP1 - BM2 with an intermediate point Z1 seen from TP1; line 2 runs BM2 - TP2 - BM3.
        level.LvStat = {
            Station(1, 1, "BM1", "TP1", 1.42318, 1.21054, 0, 50.0),
            Station(1, 2, "TP1", "Z1", 1.38802, 1.6021, 1, 50.21264),
            Station(1, 3, "TP1", "BM2", 1.38802, 1.10437, 0, 50.21264),
            Station(2, 1, "BM2", "TP2", 1.51126, 1.70348, 0, 50.49629),
            Station(2, 2, "TP2", "BM3", 1.29784, 1.32011, 0, 50.30407)}
        level.LvStationArr.AddRange(level.LvStat)
        level.SDegreeInfo = {New SurveyNet.DegreeInfo With {.dPreLen = 1, .dDistFB = 1.5, .dDistFBAll = 6, .dMainAssDif = 0.4, .dMainAssDifHigh = 0.6}}

        ' A page of second-order records taken on a PDA, staff constant K = 3.01550 m.
        ReDim level.WFSZstruct(9)
        For i = 0 To 9
            Dim back As Integer = 135210 + 1370 * i, front As Integer = 121480 + 910 * i
            level.WFSZstruct(i) = New SurveyNet.WFSZRecord With {.hsign = "P" & i, .qsign = "P" & (i + 1),
                .hhei = back, .hhong = back + 301550 + (i Mod 3), .qhei = front, .qhong = front + 301550 - (i Mod 2),
                .hl = 40.2 + i, .ql = 39.8 + i}
        Next
        level.LevelInforStru = New SurveyNet.LevelInfor With {.YiQi = "DS05", .BianHao = "400173", .GuanCe = "陈  东",
            .JiLu = "罗  兵", .TianQi = "晴", .ChengXiang = "清晰", .TuZhi = "砂土"}
        level.LevelSetStru = New SurveyNet.LevelSet With {.ChangShu1 = "301550", .JFCha = 0.4, .JFGc = 0.6}
        level.startDate = New Date(2026, 5, 12, 8, 30, 0)
        level.endDate = New Date(2026, 5, 12, 10, 5, 0)

        level.ExportExcelRcdFileZH(Path.Combine(folder, "RecordBook.xml"))
        level.ExportNewExcelRcdFileZH(Path.Combine(folder, "RecordBookTCMS.xml"))
        level.ExportPDA2Excel(Path.Combine(folder, "PDARecord.xml"))
        Console.WriteLine("Workbooks written to " & folder)

        Dim survey As New ClassSurvey
        Console.WriteLine("Azimuth BM1 to BM2: " & survey.angle2(survey.DMSToDeg(survey.alpha(1000, 2000, 1120.5, 2090.25))))
        Console.WriteLine("Left angle at BM2 from BM1 to BM3: " & survey.angle2(survey.DMSToDeg(survey.Getzuojiao(1000, 2000, 1120.5, 2090.25, 1080.75, 2230.4))))
    End Sub

    Private Function Station(ByVal line As Integer, ByVal number As Integer, ByVal fromPoint As String, ByVal toPoint As String,
                             ByVal back As Double, ByVal front As Double, ByVal intermediate As Integer, ByVal height As Double) As SurveyNet.LevelStation
        Return New SurveyNet.LevelStation With {.iLineNum = line, .iStaNum = number, .strStName = fromPoint, .strEndName = toPoint,
            .dDistB1 = 35.2 + number, .dDistB2 = 35.3 + number, .dDistF1 = 34.8 + number, .dDistF2 = 34.9 + number,
            .dBack1 = back, .dBack2 = back + 0.00004, .dFront1 = front, .dFront2 = front + 0.00002,
            .tmObs = New Date(2026, 5, 12, 7 + line, 10 * number, 0), .iZjd = intermediate,
            .dHighBk = height, .dHighFk = height + back - front}
    End Function
End Module
