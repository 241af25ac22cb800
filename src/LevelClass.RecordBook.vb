' Writes the loaded leveling stations into a new Excel workbook as a Chinese second-order
' electronic leveling field book, with one worksheet per line number. A dialog first collects
' weather, personnel and instrument details. The stations are then walked in order, and each
' change of iLineNum opens a new sheet with a fixed header in rows 1 to 8. Each station fills
' three rows from row 9 with its readings, the computed height difference, and live Excel formulas
' whose conditional formats colour values over the SDegreeInfo(0) limits. After the last station
' of a line, a block of section totals is appended and the sheet is named.
Imports Microsoft.Office.Interop

Partial Public Class LevelClass
    Inherits SurveyNet

#Region "导出excel记录及表格"
    ''' <summary>
    ''' 导出到excel文件,中文标示
    ''' </summary>
    Public Sub ExportExcelRcdFileZH(ByVal strFileOut As String)
        ' Running totals for the current sheet. dSumDifH is the whole line's height difference,
        ' and dSumDifHSinceBm is the part since the last end point whose name lacks "TP". The
        ' distance sums are in km. All of them are zeroed whenever a new sheet starts.
        Dim dSumDifH As Double, dSumDifHSinceBm As Double
        ' dSectionSum is reused in the summary block: first as the back-minus-front distance in
        ' metres, then as front plus back in km.
        Dim dSumFrontDist As Double, dSumBackDist As Double, dSectionSum As Double

        ' isCollected marks the station that ends a line, so the summary block is written right
        ' after it; it is cleared at the end of every iteration.
        Dim objDiniObsInfor As New DiniObsInfor, isCollected As Boolean = False
        ' Cancelling the dialog returns before LvStat is touched or Excel is started.
        If objDiniObsInfor.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim dtmObs As Date
        ' Slots are fixed positions that the sheet-writing code reads back by index. For example,
        ' slot 4 follows 风向 in row 3 of each header, and slot 5 follows 观测 in each summary footer.
        Dim strRcdArr(14) As String
        strRcdArr(0) = objDiniObsInfor.comboBoxWeather.Text
        strRcdArr(1) = objDiniObsInfor.comboBoxImage.Text
        strRcdArr(2) = objDiniObsInfor.comboBoxTerrene.Text
        strRcdArr(3) = objDiniObsInfor.comboBoxWind.Text
        strRcdArr(4) = objDiniObsInfor.comboBoxWindDir.Text

        strRcdArr(5) = objDiniObsInfor.comboBoxPerObs.Text
        strRcdArr(6) = objDiniObsInfor.comboBoxPerRcd.Text
        strRcdArr(7) = objDiniObsInfor.comboBoxPerChk.Text

        strRcdArr(8) = objDiniObsInfor.textEqpType.Text
        strRcdArr(9) = objDiniObsInfor.comboBoxEqpDeg.Text
        strRcdArr(10) = objDiniObsInfor.textRuleFNum.Text
        strRcdArr(11) = objDiniObsInfor.textRuleFCons.Text
        strRcdArr(12) = objDiniObsInfor.textRuleBNum.Text
        strRcdArr(13) = objDiniObsInfor.textRuleBCons.Text

        ' Only the date part is used later, as the long date string written in each summary
        ' footer.
        dtmObs = objDiniObsInfor.dateTimeObs.Value

        Me.LvStationArr.TrimToSize()
        ' The loop indexes LvStat from 0 to this count minus one, so LvStat needs at least this
        ' many entries, in line order.
        Dim iStaCount As Integer = Me.LvStationArr.Count
        ' With no stations the method returns before Excel is started.
        If iStaCount <= 0 Then Exit Sub
        Dim xlApp As Excel.Application
        ' The export reads and scales a copy of LvStat; the readings as opened are put back below.
        Dim lvStatRead() As LevelStation = Me.LvStat
        Try
            Me.LvStat = Me.LvStat.Clone()
            Dim xlWorkBook As Object
            Dim xlWorkSheet As Excel.Worksheet
            Dim iRowInx As Integer, iSheetStaInx As Integer
            ' iLastLineNo is the line number of the current sheet, and iLineStaInx is the LvStat
            ' index of that line's first station; both drive row placement and the summary.
            ' Because iLastLineNo starts at 0, a first station whose iLineNum is 0 opens no new
            ' sheet, and its rows go onto the workbook's initial sheet without the header.
            Dim iLastLineNo As Integer = 0, iLineStaInx As Integer = 0, strDtm As String
            Dim dLevelDist As Double

            ' Long date in the current culture's format, written to the footer of every summary
            ' block.
            strDtm = dtmObs.ToLongDateString
            dSumFrontDist = 0
            dSumBackDist = 0

            dSumDifH = 0
            dLevelDist = 0
            dSumDifHSinceBm = 0

            ' CreateObject starts a new Excel instance through COM. It is made visible at once, so
            ' the sheets appear as they are built.
            xlApp = CreateObject("Excel.Application")
            xlApp.Visible = True

            xlWorkBook = xlApp.Workbooks.Add()
            ' SaveAs writes the still-empty workbook to strFileOut and binds the open workbook to
            ' that path. The sheets are built afterwards in the open Excel window.
            xlWorkBook.SaveAs(strFileOut)
            ' Starting sheet, used only when the first station's line number equals the initial
            ' iLastLineNo of 0.
            xlWorkSheet = xlApp.ActiveWorkbook.ActiveSheet
            ' Stations are expected grouped by line. A line number that comes back after another
            ' line starts a second sheet for it.
            For iSheetStaInx = 0 To iStaCount - 1

                ' When the opened file is type 11 and dPreLen is 100000, the four staff readings
                ' are divided by dPreLen, in the export's copy of LvStat.
                If SurveyNet.m_iOpenFileType = 11 And Me.SDegreeInfo(0).dPreLen = 100000 Then
                    Me.LvStat(iSheetStaInx).dBack1 = Me.LvStat(iSheetStaInx).dBack1 / Me.SDegreeInfo(0).dPreLen
                    Me.LvStat(iSheetStaInx).dBack2 = Me.LvStat(iSheetStaInx).dBack2 / Me.SDegreeInfo(0).dPreLen
                    Me.LvStat(iSheetStaInx).dFront1 = Me.LvStat(iSheetStaInx).dFront1 / Me.SDegreeInfo(0).dPreLen
                    Me.LvStat(iSheetStaInx).dFront2 = Me.LvStat(iSheetStaInx).dFront2 / Me.SDegreeInfo(0).dPreLen
                End If

                ' Trace: for stations with line numbers 1, 1, 2, sheets start at LvStat indexes 0
                ' and 2.
                If Me.LvStat(iSheetStaInx).iLineNum <> iLastLineNo Then '如果iLineNo与上一次不等，则为新的一页
                    ' Worksheets.Add with no arguments inserts the sheet before the active one and
                    ' activates it. ActiveSheet therefore picks up the new sheet, and the sheets
                    ' end up in reverse line order.
                    xlWorkBook.Worksheets.Add()
                    xlWorkSheet = xlApp.ActiveWorkbook.ActiveSheet

                    ' Rows 1 to 8 form the fixed header. Row 2 holds placeholders for the start
                    ' and end points, and row 4 placeholders for the times; both are filled in
                    ' when the line ends. Rows 3 and 4 carry the weather and instrument details,
                    ' and rows 5 to 8 hold the column captions for the three rows each station
                    ' uses.
                    xlWorkSheet.Cells(1, 4) = "二等电子水准测量记录手簿"
                    '*****************************天气等信息的设置*****************************
                    xlWorkSheet.Cells(2, 2) = "测"
                    xlWorkSheet.Cells(2, 3) = "环"
                    xlWorkSheet.Cells(2, 4) = "线"
                    xlWorkSheet.Cells(2, 5) = "自"
                    xlWorkSheet.Cells(2, 6) = "至"

                    xlWorkSheet.Cells(3, 1) = "天气："
                    xlWorkSheet.Cells(3, 2) = strRcdArr(0)
                    xlWorkSheet.Cells(3, 3) = "风向：" & strRcdArr(4)
                    xlWorkSheet.Cells(3, 4) = "风力：" & strRcdArr(3)
                    xlWorkSheet.Cells(3, 5) = "土质："
                    xlWorkSheet.Cells(3, 6) = strRcdArr(2)
                    xlWorkSheet.Cells(3, 8) = "成像："
                    xlWorkSheet.Cells(3, 9) = strRcdArr(1)

                    xlWorkSheet.Cells(4, 1) = "仪器："
                    xlWorkSheet.Cells(4, 2) = strRcdArr(8)
                    xlWorkSheet.Cells(4, 3) = "观测时刻"
                    xlWorkSheet.Cells(4, 4) = "始"
                    xlWorkSheet.Cells(4, 5) = " "
                    xlWorkSheet.Cells(4, 6) = "末"
                    xlWorkSheet.Cells(4, 7) = " "

                    xlWorkSheet.Cells(5, 1) = "测  站"
                    xlWorkSheet.Cells(5, 2) = "视准点"
                    xlWorkSheet.Cells(5, 3) = "视距读数"
                    xlWorkSheet.Cells(5, 5) = "标尺读数"
                    xlWorkSheet.Cells(5, 7) = "读数差(mm)"
                    xlWorkSheet.Cells(5, 8) = "高差(m)"
                    xlWorkSheet.Cells(5, 9) = "备注"

                    xlWorkSheet.Cells(6, 2) = "后视"
                    xlWorkSheet.Cells(6, 3) = "后距1"
                    xlWorkSheet.Cells(6, 4) = "后距2"
                    xlWorkSheet.Cells(6, 5) = "后尺读数1"
                    xlWorkSheet.Cells(6, 6) = "后尺读数2"

                    xlWorkSheet.Cells(7, 2) = "前视"
                    xlWorkSheet.Cells(7, 3) = "前距1"
                    xlWorkSheet.Cells(7, 4) = "前距2"
                    xlWorkSheet.Cells(7, 5) = "前尺读数1"
                    xlWorkSheet.Cells(7, 6) = "前尺读数2"

                    xlWorkSheet.Cells(8, 2) = "中视"
                    xlWorkSheet.Cells(8, 3) = "视距差(m)"
                    xlWorkSheet.Cells(8, 4) = "累计差(m)"
                    xlWorkSheet.Cells(8, 5) = "高差(m)"
                    xlWorkSheet.Cells(8, 6) = "高差(m)"
                    ' These merges shape the caption block: the title spans D:G, the station
                    ' caption runs down A5:A8, and the reading-difference, height-difference and
                    ' remark captions run down G, H and I.
                    xlWorkSheet.Range("D1:G1").MergeCells = True
                    xlWorkSheet.Range("A5:A8").MergeCells = True

                    xlWorkSheet.Range("C5:D5").MergeCells = True
                    xlWorkSheet.Range("E5:F5").MergeCells = True
                    xlWorkSheet.Range("G4:H4").MergeCells = True
                    xlWorkSheet.Range("G5:G8").MergeCells = True
                    xlWorkSheet.Range("H5:H8").MergeCells = True
                    xlWorkSheet.Range("I5:I8").MergeCells = True

                    '*****************************设置标题格式*****************************
                    xlWorkSheet.Range("A1", "D1").Font.Bold = True
                    xlWorkSheet.Range("A1", "D1").Font.Size = 14
                    xlWorkSheet.Range("A1", "D1").VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                    ' The caption block uses a 10-point regular font, centred both ways; only
                    ' G4:H4 is left-aligned, for the end time.
                    xlWorkSheet.Range("A5", "I8").Font.Name = "楷体"
                    xlWorkSheet.Range("A5", "I8").Font.Bold = False
                    xlWorkSheet.Range("A5", "I8").Font.Size = 10
                    xlWorkSheet.Range("A5", "I8").VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    xlWorkSheet.Range("A5", "I8").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    xlWorkSheet.Range("G4", "H4").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    xlWorkSheet.Range("A5", "I8").Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                    xlWorkSheet.Range("A5", "I8").Borders.Weight = Excel.XlBorderWeight.xlMedium
                    ' The outer edge stays medium and the inner grid becomes thin.
                    xlWorkSheet.Range("A5", "I8").Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                    xlWorkSheet.Range("A5", "I8").Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin

                    '*****************************初始赋值和间隔表格宽度的设置*****************************
                    iLastLineNo = Me.LvStat(iSheetStaInx).iLineNum
                    ' The widths apply to whole columns, so the station rows and the summary below
                    ' inherit them.
                    xlWorkSheet.Range("A1", "A8").Columns.ColumnWidth = 7
                    xlWorkSheet.Range("B1", "B8").Columns.ColumnWidth = 6.75
                    xlWorkSheet.Range("C1", "C8").Columns.ColumnWidth = 7.5
                    xlWorkSheet.Range("D1", "D8").Columns.ColumnWidth = 7.5
                    xlWorkSheet.Range("E1", "E8").Columns.ColumnWidth = 9
                    xlWorkSheet.Range("F1", "F8").Columns.ColumnWidth = 9
                    xlWorkSheet.Range("G1", "G8").Columns.ColumnWidth = 7
                    xlWorkSheet.Range("H1", "H8").Columns.ColumnWidth = 9
                    xlWorkSheet.Range("I1", "I8").Columns.ColumnWidth = 9
                    xlWorkSheet.Range("G5", "G8").WrapText() = True   '设置自动换行

                    ' Resetting the sums means each sheet's summary covers only its own line.
                    ' iLineStaInx makes the row formula below count from this station.
                    dSumFrontDist = 0
                    dSumBackDist = 0
                    dSumDifH = 0
                    dLevelDist = 0
                    dSumDifHSinceBm = 0
                    iLineStaInx = iSheetStaInx
                End If
                ' Example: for a line starting at LvStat index 4, station index 6 gives (6-4)*3+9
                ' = 15. Its rows are 15 (back), 16 (front) and 17 (formulas).
                iRowInx = (iSheetStaInx - iLineStaInx) * 3 + 9  '从第9行开始,每站占三行
                xlWorkSheet.Cells(iRowInx, 1) = Me.LvStat(iSheetStaInx).iStaNum    '文字标示'测站号
                xlWorkSheet.Cells(iRowInx, 2) = " " & Me.LvStat(iSheetStaInx).strStName  '写入测站点名

                ' The first row holds the back distances in C and D and the back readings in E and
                ' F; the second row holds the same for the front staff.
                xlWorkSheet.Cells(iRowInx, 3) = Me.LvStat(iSheetStaInx).dDistB1.ToString("F1")  '写入数据
                xlWorkSheet.Cells(iRowInx, 4) = Me.LvStat(iSheetStaInx).dDistB2.ToString("F1")
                xlWorkSheet.Cells(iRowInx, 5) = Me.LvStat(iSheetStaInx).dBack1.ToString("F5")
                xlWorkSheet.Cells(iRowInx, 6) = Me.LvStat(iSheetStaInx).dBack2.ToString("F5")

                xlWorkSheet.Cells(iRowInx + 1, 2) = " " & Me.LvStat(iSheetStaInx).strEndName   '写入测站点名
                xlWorkSheet.Cells(iRowInx + 1, 3) = Me.LvStat(iSheetStaInx).dDistF1.ToString("F1")  '写入数据
                xlWorkSheet.Cells(iRowInx + 1, 4) = Me.LvStat(iSheetStaInx).dDistF2.ToString("F1")
                xlWorkSheet.Cells(iRowInx + 1, 5) = Me.LvStat(iSheetStaInx).dFront1.ToString("F5")
                xlWorkSheet.Cells(iRowInx + 1, 6) = Me.LvStat(iSheetStaInx).dFront2.ToString("F5")

                ' CalLevelDis receives the four staff readings and 5. Its result is shown under
                ' the 高差(m) caption in the front row and added to both height sums.
                dLevelDist = CalLevelDis(Me.LvStat(iSheetStaInx).dBack1, Me.LvStat(iSheetStaInx).dBack2, Me.LvStat(iSheetStaInx).dFront1, Me.LvStat(iSheetStaInx).dFront2, 5)

                xlWorkSheet.Cells(iRowInx + 1, 8) = dLevelDist.ToString("F5")
                dSumDifH += dLevelDist
                dSumDifHSinceBm += dLevelDist

                ' Only when the end point name lacks "TP" is the running sum written to the remark
                ' column and reset. Consecutive "TP" points keep accumulating. It goes in the first
                ' row, which the merged remark cell below keeps, and shows at its bottom.
                If Me.LvStat(iSheetStaInx).strEndName.IndexOf("TP") < 0 Then
                    xlWorkSheet.Cells(iRowInx, 9) = dSumDifHSinceBm.ToString("F5")
                    dSumDifHSinceBm = 0
                End If

                '******小计******
                '设置视距差的公式：如果是本页的第一站，则设置公式
                If iSheetStaInx - iLineStaInx = 0 Then
                    ' C of the third row is back distance minus front distance; for example, 30.2
                    ' and 29.8 give 0.4.
                    xlWorkSheet.Cells(iRowInx + 2, 3) = "=C" & iRowInx & "-C" & iRowInx + 1
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions.Delete()
                    ' An xlExpression condition is decided by its formula text alone, and the
                    ' operator argument is ignored. The limit is baked in as text; for example,
                    ' dDistFB 1.5 gives =ABS($C$11)>1.5, and colour index 7 fills the cell while
                    ' that is true.
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($C$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dDistFB.ToString("F1"))
                    ' Item(1) is the condition just added, because Delete cleared any earlier one
                    ' on this cell first.
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7

                    xlWorkSheet.Cells(iRowInx + 2, 4) = "=C" & iRowInx & "-C" & iRowInx + 1
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions.Delete()
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($D$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dDistFBAll.ToString("F1"))
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7

                    ' E and F of the third row are the height differences from the first and
                    ' second readings, each computed as back minus front.
                    xlWorkSheet.Cells(iRowInx + 2, 5) = "=E" & iRowInx & "-E" & iRowInx + 1
                    xlWorkSheet.Cells(iRowInx + 2, 6) = "=F" & iRowInx & "-F" & iRowInx + 1
                    ' G on the back and front rows is the second reading minus the first, times
                    ' 1000 to give mm, and is checked against dMainAssDif. G on the third row, the
                    ' gap between the two height differences, is checked against dMainAssDifHigh.
                    xlWorkSheet.Cells(iRowInx, 7) = "=(F" & iRowInx & "-E" & iRowInx & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions.Item(1).Interior.ColorIndex = 7

                    xlWorkSheet.Cells(iRowInx + 1, 7) = "=(F" & iRowInx + 1 & "-E" & iRowInx + 1 & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx + 1 & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions.Item(1).Interior.ColorIndex = 7

                    xlWorkSheet.Cells(iRowInx + 2, 7) = "=(F" & iRowInx + 2 & "-E" & iRowInx + 2 & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dMainAssDifHigh.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7  '改变颜色显示

                    '******累计******
                    dSumFrontDist += Me.LvStat(iSheetStaInx).dDistF1 / 1000
                    dSumBackDist += Me.LvStat(iSheetStaInx).dDistB1 / 1000

                Else '不是本页的第一站，输出累计差
                    xlWorkSheet.Cells(iRowInx + 2, 3) = "=C" & iRowInx & "-C" & iRowInx + 1
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions.Delete()
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($C$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dDistFB.ToString("F1"))
                    xlWorkSheet.Range("C" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7

                    '累计视距差，每次都要输出累计视距差,与上一测站相关
                    xlWorkSheet.Cells(iRowInx + 2, 4) = "=D" & (iRowInx - 1) & "+C" & iRowInx + 2
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions.Delete()
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($D$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dDistFBAll.ToString("F1"))
                    xlWorkSheet.Range("D" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7 '改变颜色显示

                    xlWorkSheet.Cells(iRowInx + 2, 5) = "=E" & iRowInx & "-E" & iRowInx + 1
                    xlWorkSheet.Cells(iRowInx + 2, 6) = "=F" & iRowInx & "-F" & iRowInx + 1

                    xlWorkSheet.Cells(iRowInx, 7) = "=(F" & iRowInx & "-E" & iRowInx & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx).FormatConditions.Item(1).Interior.ColorIndex = 7 '改变颜色显示

                    xlWorkSheet.Cells(iRowInx + 1, 7) = "=(F" & iRowInx + 1 & "-E" & iRowInx + 1 & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx + 1 & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx + 1).FormatConditions.Item(1).Interior.ColorIndex = 7

                    xlWorkSheet.Cells(iRowInx + 2, 7) = "=(F" & iRowInx + 2 & "-E" & iRowInx + 2 & ")*1000"
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions.Delete()
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions().Add(Excel.XlFormatConditionType.xlExpression, Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iRowInx + 2 & ")>" & Me.SDegreeInfo(0).dMainAssDifHigh.ToString("F1"))
                    xlWorkSheet.Range("G" & iRowInx + 2).FormatConditions.Item(1).Interior.ColorIndex = 7

                    '******累计******
                    dSumFrontDist += Me.LvStat(iSheetStaInx).dDistF1 / 1000
                    dSumBackDist += Me.LvStat(iSheetStaInx).dDistB1 / 1000
                End If

                ' Merge(0) passes Across as False, so the three remark cells of the station become
                ' one tall cell.
                xlWorkSheet.Range("I" & iRowInx & ":I" & (iRowInx + 2)).Merge(0)
                xlWorkSheet.Range("I" & iRowInx & ":I" & (iRowInx + 2)).VerticalAlignment = Excel.XlVAlign.xlVAlignBottom
                ' The centring reaches one row into the next station's block; that station's own
                ' formatting then covers the row again.
                xlWorkSheet.Range("A" & iRowInx & ":B" & (iRowInx + 3)).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                xlWorkSheet.Range("A" & iRowInx & ":A" & (iRowInx + 2)).Merge(0)

                ' Each station block gets the same medium outer and thin inner borders as the
                ' caption block.
                xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 2)).Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 2)).Borders.Weight = Excel.XlBorderWeight.xlMedium
                xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 2)).Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 2)).Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
                xlWorkSheet.Range("A" & iRowInx & ":B" & (iRowInx + 2)).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                '******统计******
                If iSheetStaInx = iStaCount - 1 Then
                    isCollected = True
                Else
                    If iSheetStaInx < iStaCount Then
                        If Me.LvStat(iSheetStaInx).iLineNum <> Me.LvStat(iSheetStaInx + 1).iLineNum Then
                            isCollected = True
                        End If
                    End If
                End If

                ' The header placeholders are filled with the first station's start name and time
                ' and the last station's end name and time.
                If isCollected = True Then  '写入标题的一些信息
                    xlWorkSheet.Cells(2, 5) = "自 " & Me.LvStat(iLineStaInx).strStName
                    xlWorkSheet.Cells(2, 6) = "至 " & Me.LvStat(iSheetStaInx).strEndName
                    xlWorkSheet.Cells(4, 5) = Me.LvStat(iLineStaInx).tmObs.ToLongTimeString
                    xlWorkSheet.Cells(4, 7) = Me.LvStat(iSheetStaInx).tmObs.ToLongTimeString

                    ' Example: when the last station is 3 after the line's first, (3)*3+9+3 = 21.
                    ' The summary then takes rows 21 to 25, just below the station blocks.
                    iRowInx = (iSheetStaInx - iLineStaInx) * 3 + 9 + 3  '到最后一页
                    ' Excel rejects sheet names longer than 31 characters, so the name is cut to 31.
                    ' Names containing : \ / ? * [ ], or already used in the workbook, throw here and
                    ' the Catch ends the whole export.
                    xlWorkSheet.Name = Left(iLastLineNo & " " & Me.LvStat(iLineStaInx).strStName & "至" & Me.LvStat(iSheetStaInx).strEndName, 31)

                    ' Text format keeps the point names in C from being converted to numbers by
                    ' Excel.
                    xlWorkSheet.Range("C" & iRowInx & ":C" & (iRowInx + 1)).NumberFormatLocal = "@"    '将数据格式设置为文本
                    xlWorkSheet.Cells(iRowInx, 1) = "测段计算"
                    xlWorkSheet.Cells(iRowInx, 2) = "测段起点"
                    xlWorkSheet.Cells(iRowInx, 3) = Me.LvStat(iLineStaInx).strStName
                    ' The km sums are turned back into metres. For example, back 0.612 km and
                    ' front 0.608 km give 4.0 m.
                    dSectionSum = (dSumBackDist - dSumFrontDist) * 1000

                    xlWorkSheet.Cells(iRowInx + 1, 2) = "测段终点"
                    xlWorkSheet.Cells(iRowInx + 1, 3) = Me.LvStat(iSheetStaInx).strEndName
                    xlWorkSheet.Cells(iRowInx + 1, 5) = "累计视距差"
                    xlWorkSheet.Cells(iRowInx + 1, 6) = dSectionSum.ToString("F1")
                    xlWorkSheet.Cells(iRowInx + 1, 7) = "m"

                    xlWorkSheet.Cells(iRowInx + 2, 2) = "累计前距"
                    xlWorkSheet.Cells(iRowInx + 2, 3) = dSumFrontDist.ToString("F3")
                    xlWorkSheet.Cells(iRowInx + 2, 4) = "km"
                    xlWorkSheet.Cells(iRowInx + 2, 5) = "累计高差"
                    xlWorkSheet.Cells(iRowInx + 2, 6) = dSumDifH.ToString("F5")
                    xlWorkSheet.Cells(iRowInx + 2, 7) = "m"
                    ' dSectionSum now becomes the section length in km; for example, 0.608 + 0.612
                    ' gives 1.220.
                    dSectionSum = dSumFrontDist + dSumBackDist

                    xlWorkSheet.Cells(iRowInx + 3, 2) = "累计后距"
                    xlWorkSheet.Cells(iRowInx + 3, 3) = dSumBackDist.ToString("F3")
                    xlWorkSheet.Cells(iRowInx + 3, 4) = "km"
                    xlWorkSheet.Cells(iRowInx + 3, 5) = "测段距离"
                    xlWorkSheet.Cells(iRowInx + 3, 6) = dSectionSum.ToString("F3")
                    xlWorkSheet.Cells(iRowInx + 3, 7) = "km"

                    ' The footer row sits under the bordered block, whose borders cover only the
                    ' first four summary rows.
                    xlWorkSheet.Cells(iRowInx + 4, 1) = "观测："
                    xlWorkSheet.Cells(iRowInx + 4, 2) = strRcdArr(5)
                    xlWorkSheet.Cells(iRowInx + 4, 4) = "复核："
                    xlWorkSheet.Cells(iRowInx + 4, 5) = strRcdArr(6)
                    xlWorkSheet.Cells(iRowInx + 4, 8) = strDtm    '合并单元格问题

                    xlWorkSheet.Range("H" & (iRowInx + 4) & ":I" & (iRowInx + 4)).Merge(0)
                    ' Column A is merged over the four summary rows, so the 测段计算 label spans the
                    ' whole block.
                    xlWorkSheet.Range("A" & (iRowInx) & ":A" & (iRowInx + 3)).Merge(0)
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).Font.Size = 10
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).Borders.Weight = Excel.XlBorderWeight.xlMedium
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).Borders(Excel.XlBordersIndex.xlInsideHorizontal).Weight = Excel.XlBorderWeight.xlThin
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).Borders(Excel.XlBordersIndex.xlInsideVertical).Weight = Excel.XlBorderWeight.xlThin
                    xlWorkSheet.Range("A" & iRowInx & ":I" & (iRowInx + 3)).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    ' The number formats run from row 9 through the summary's first row. The
                    ' trailing "_ " pads one space's width after each number.
                    xlWorkSheet.Range("C" & 9 & ":D" & (iRowInx)).NumberFormatLocal = "0.0_ "   '设置数据为1位小数
                    xlWorkSheet.Range("E" & 9 & ":F" & (iRowInx)).NumberFormatLocal = "0.00000_ "   '设置数据为5位小数
                    xlWorkSheet.Range("G" & 9 & ":G" & (iRowInx)).NumberFormatLocal = "0.00_ "   '设置数据为2位小数
                    xlWorkSheet.Range("H" & 9 & ":I" & (iRowInx)).NumberFormatLocal = "0.00000_ "   '设置数据为5位小数
                End If
                ' The flag is cleared every station, so the next line's summary waits for that
                ' line's own last station.
                isCollected = False '统计完成，重置
            Next '不断循环添加工作表

            ' UserControl hands the instance to the user, so Excel stays open after this method's
            ' reference goes away.
            xlApp.Visible = True
            xlApp.UserControl = True
        Catch ex As Exception
            ' Any failure, including a COM error from Excel, ends the whole export with a message
            ' box. Sheets already built stay open in Excel.
            Dim error_string As String = "Error: "
            error_string = error_string & ex.Message
            error_string = error_string & " Line: "
            error_string = error_string & ex.Source
            MessageBox.Show(error_string, "Error")
        End Try
        ' This runs after both the normal path and the Catch, because the Catch does not rethrow.
        Me.LvStat = lvStatRead
    End Sub
#End Region

End Class
