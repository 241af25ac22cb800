' Exports the leveling records in LvStat to a new Excel workbook laid out as a level record book,
' with one worksheet per line number. The single method first takes weather, staff and date
' details from a dialog. It then walks the records in order. A change of iLineNum adds and formats
' a sheet. A normal station fills three rows with formulas and threshold highlighting. A run of
' intermediate points fills a header row plus one row per point. A line's last record adds a
' summary block. Option Strict Off lets objexcelBook, typed Object, take late-bound calls such as
' SaveAs and Worksheets.Add.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Excel
Partial Public Class LevelClass
	Inherits SurveyNet

#Region "导出处理程序区"
	''' <summary>
	''' Saves a new workbook to strFileOut, then fills it in the open Excel session. Nothing is
	''' created if the dialog is not confirmed with OK or there are no records.
	''' </summary>
	Public Sub ExportNewExcelRcdFileZH(ByVal strFileOut As String)
		'******************************************
		'输出用中华工程测量管理软件(TCMS)导出的Excel测量数据文件
		'外业记录结果
		'******************************************
		Dim iZjdCnt As Integer = 0
		Dim bIsChangeLine As Boolean = False '是否换线
		' Only indices 0 to 6 reach the sheet: 1 goes to J2, 0 to B3, 3 to F3, 4 to H3 and 2 to
		' J3, while 5 and 6 go to the footer under each summary.
		Dim strRcdStr(14) As String
		Dim dtmObs As Date
		' iLastLineNo is the line number of the sheet being filled, and the summary reuses it to
		' choose which records to total.
		Dim iLastLineNo, iStat, iStaCount, iCnt As Integer
		Dim dDist As Double
		Dim frmRcdObsInfor As New DiniObsInfor

		If frmRcdObsInfor.ShowDialog() <> Windows.Forms.DialogResult.OK Then
			Exit Sub
		End If

		strRcdStr(0) = frmRcdObsInfor.comboBoxWeather.Text
		strRcdStr(1) = frmRcdObsInfor.comboBoxImage.Text
		strRcdStr(2) = frmRcdObsInfor.comboBoxTerrene.Text
		strRcdStr(3) = frmRcdObsInfor.comboBoxWind.Text
		strRcdStr(4) = frmRcdObsInfor.comboBoxWindDir.Text
		strRcdStr(5) = frmRcdObsInfor.comboBoxPerObs.Text
		strRcdStr(6) = frmRcdObsInfor.comboBoxPerRcd.Text
		strRcdStr(7) = frmRcdObsInfor.comboBoxPerChk.Text
		strRcdStr(8) = frmRcdObsInfor.textEqpType.Text
		strRcdStr(9) = frmRcdObsInfor.comboBoxEqpDeg.Text
		strRcdStr(10) = frmRcdObsInfor.textRuleFNum.Text
		strRcdStr(11) = frmRcdObsInfor.textRuleFCons.Text
		strRcdStr(12) = frmRcdObsInfor.textRuleBNum.Text
		strRcdStr(13) = frmRcdObsInfor.textRuleBCons.Text
		dtmObs = frmRcdObsInfor.dateTimeObs.Value

		'将观测数据表格化处理
		Call LvStationArr.TrimToSize()
		' iStaCount comes from LvStationArr, but the loop reads LvStat with the same indices, so
		' LvStat must hold at least iStaCount entries.
		iStaCount = LvStationArr.Count

		If iStaCount <= 0 Then
			Exit Sub
		End If

		Dim ObjExcel As Microsoft.Office.Interop.Excel.Application
		Dim objexcelBook As Object '工作簿 
		Dim objexcelBookSheet As Worksheet '工作表

		' iEndY is the row cursor. After a normal station it points at that station's difference
		' row, and after an intermediate point it points at that point's row.
		Dim iEndY As Integer

		Dim strDtm As String
		Dim dLevelDist As Double
		Dim dSumFrontDist As Double
		' Set when a sheet starts and read when the line closes, for the summary's start name and
		' start height.
		Dim iLineStaInx As Integer
		Dim dSumBackDist As Double

		'******************************************
		'******************************************
		' The export reads and scales a copy of LvStat; the readings as opened are put back below.
		Dim lvStatRead() As LevelStation = Me.LvStat
		Try
			Me.LvStat = Me.LvStat.Clone()
			iLastLineNo = 0
			iLineStaInx = 0

			strDtm = dtmObs.ToLongDateString

			'实例化应用程序对象
			ObjExcel = CreateObject("Excel.Application")

			ObjExcel.Visible = True
			'实例化工作簿
			objexcelBook = ObjExcel.Workbooks.Add
			' SaveAs runs before any cell is written. This fixes the workbook's path, and the
			' sheets filled below stay open in the visible Excel window.
			objexcelBook.SaveAs(strFileOut)

			'工作表引用
			objexcelBookSheet = ObjExcel.ActiveWorkbook.ActiveSheet

			'********************************************************************
			'初始化单元格
			'********************************************************************
			For iStat = 0 To iStaCount - 1
				' The division goes to the export's copy of LvStat; the stored readings are left as
				' they were opened.
				If m_iOpenFileType = 11 And Me.SDegreeInfo(0).dPreLen = 100000 Then '索佳格式，单位为米。转换为毫米
					' The readings are divided by dPreLen. For example, 123456 becomes 1.23456.
					' Each record is visited once, so it is scaled only once.
					Me.LvStat(iStat).dBack1 = Me.LvStat(iStat).dBack1 / Me.SDegreeInfo(0).dPreLen
					Me.LvStat(iStat).dBack2 = Me.LvStat(iStat).dBack2 / Me.SDegreeInfo(0).dPreLen
					Me.LvStat(iStat).dFront1 = Me.LvStat(iStat).dFront1 / Me.SDegreeInfo(0).dPreLen
					Me.LvStat(iStat).dFront2 = Me.LvStat(iStat).dFront2 / Me.SDegreeInfo(0).dPreLen
				End If

				' A new sheet starts whenever the line number changes. iLastLineNo starts at 0, so
				' leading records with line number 0 go to the workbook's initial sheet.
				If Me.LvStat(iStat).iLineNum <> iLastLineNo Then
					' Worksheets.Add activates the new sheet. Re-reading ActiveSheet is what sends
					' the following writes to it rather than to the previous line's sheet.
					objexcelBook.Worksheets.Add()
					objexcelBookSheet = ObjExcel.ActiveWorkbook.ActiveSheet

					objexcelBookSheet.Cells(1, 1) = "电子水准测量记录手簿"
					objexcelBookSheet.Cells(2, 1) = "测自："
					objexcelBookSheet.Cells(2, 3) = "至："
					objexcelBookSheet.Cells(2, 5) = "日期："
					objexcelBookSheet.Cells(2, 7) = "仪器："
					objexcelBookSheet.Cells(2, 9) = "成像："
					objexcelBookSheet.Cells(2, 10) = strRcdStr(1)

					objexcelBookSheet.Cells(3, 1) = "天气："
					objexcelBookSheet.Cells(3, 2) = strRcdStr(0)
					objexcelBookSheet.Cells(3, 3) = "温度："
					objexcelBookSheet.Cells(3, 5) = "风力："
					objexcelBookSheet.Cells(3, 6) = strRcdStr(3)
					objexcelBookSheet.Cells(3, 7) = "风向："
					objexcelBookSheet.Cells(3, 8) = strRcdStr(4)
					objexcelBookSheet.Cells(3, 9) = "土质："
					objexcelBookSheet.Cells(3, 10) = strRcdStr(2)

					objexcelBookSheet.Cells(4, 1) = "测  站"
					objexcelBookSheet.Cells(4, 2) = "视准点"
					objexcelBookSheet.Cells(4, 3) = "视距读数"
					objexcelBookSheet.Cells(4, 5) = "标尺读数"
					objexcelBookSheet.Cells(4, 7) = "读数差(mm)"
					objexcelBookSheet.Cells(4, 8) = "高差(m)"
					objexcelBookSheet.Cells(4, 9) = "距离(m)"
					objexcelBookSheet.Cells(4, 10) = "高程(m)"

					objexcelBookSheet.Cells(5, 2) = "后视"
					objexcelBookSheet.Cells(5, 3) = "后距1"
					objexcelBookSheet.Cells(5, 4) = "后距2"
					objexcelBookSheet.Cells(5, 5) = "后尺读数1"
					objexcelBookSheet.Cells(5, 6) = "后尺读数2"

					objexcelBookSheet.Cells(6, 2) = "前视"
					objexcelBookSheet.Cells(6, 3) = "前距1"
					objexcelBookSheet.Cells(6, 4) = "前距2"
					objexcelBookSheet.Cells(6, 5) = "前尺读数1"
					objexcelBookSheet.Cells(6, 6) = "前尺读数2"

					objexcelBookSheet.Cells(7, 3) = "视距差(m)"
					objexcelBookSheet.Cells(7, 4) = "累计差(m)"
					objexcelBookSheet.Cells(7, 5) = "高差(m)"
					objexcelBookSheet.Cells(7, 6) = "高差(m)"

					'合并单元格
					objexcelBookSheet.Range("A1:J1", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("A4:A7", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("C4:D4", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("E4:F4", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("J4:J7", Type.Missing).MergeCells = (True)

					objexcelBookSheet.Range("G4:G7", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("H4:H7", Type.Missing).MergeCells = (True)
					objexcelBookSheet.Range("I4:I7", Type.Missing).MergeCells = (True)

					'设置对齐方式
					objexcelBookSheet.Range("A1", "J1").Font.Bold = True
					objexcelBookSheet.Range("A1", "J1").Font.Size = 16
					objexcelBookSheet.Range("A1", "J1").VerticalAlignment = XlVAlign.xlVAlignCenter
					objexcelBookSheet.Range("A1", "J1").HorizontalAlignment = XlHAlign.xlHAlignCenter
					' Rows 2 to 9 get the body font and centering here. Station rows below 9 get
					' their own formatting as they are written.
					objexcelBookSheet.Range("A2", "J9").Font.Name = "宋体"
					objexcelBookSheet.Range("A2", "J9").Font.Bold = False
					objexcelBookSheet.Range("A2", "J9").Font.Size = 10
					objexcelBookSheet.Range("A2", "J9").VerticalAlignment = XlVAlign.xlVAlignCenter
					objexcelBookSheet.Range("A2", "J9").HorizontalAlignment = XlHAlign.xlHAlignCenter

					' Updating this before the next record stops further records of the same line
					' from adding another sheet.
					iLastLineNo = Me.LvStat(iStat).iLineNum

					'设置列宽
					objexcelBookSheet.Range("A1", "I8").Columns.ColumnWidth = 7.5
					' These width ranges overlap, so later calls win. The final widths are A 7.5,
					' B and C 8.29, D and E 9.29, F 8.29, G 8.39, H 8.29, I 7.0 and J 8.64.
					objexcelBookSheet.Range("B1", "I8").Columns.ColumnWidth = 8.29
					objexcelBookSheet.Range("D1", "E8").Columns.ColumnWidth = 9.29
					objexcelBookSheet.Range("G1", "G8").Columns.ColumnWidth = 8.39
					objexcelBookSheet.Range("I1", "I8").Columns.ColumnWidth = 7.0
					objexcelBookSheet.Range("J1", "J8").Columns.ColumnWidth = 8.64

					objexcelBookSheet.Range("G4", "G7").WrapText = True
					objexcelBookSheet.Range("A1", "J1").RowHeight = 22
					' A4:J10 gets a medium outer border and thin inner lines.
					objexcelBookSheet.Range("A4:J10", Type.Missing).Borders.LineStyle = (XlLineStyle.xlContinuous)
					objexcelBookSheet.Range("A4:J10", Type.Missing).Borders.Weight = (XlBorderWeight.xlMedium)
					objexcelBookSheet.Range("A4:J10", Type.Missing).Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A4:J10", Type.Missing).Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A4:J10", Type.Missing).VerticalAlignment = XlVAlign.xlVAlignCenter

					' Per-line counters restart here. iEndY = 0 marks that the line's first row is
					' not yet placed.
					' iLineStaInx is the index of this line's first record. It drives the row offset
					' and the summary's start point.
					iLineStaInx = iStat
					iEndY = 0
				End If

				' An iZjd of 1 marks an intermediate point. Any other value is written as a normal
				' station using three rows: back sight, fore sight and differences.
				If Me.LvStat(iStat).iZjd <> 1 Then
					'仪器站别
					If iEndY = 0 Then
						' A line's first station starts at row 8. The offset from iLineStaInx only
						' matters if the line begins with intermediate points. Later stations just
						' follow the previous difference row.
						iEndY = (iStat - iLineStaInx) * 3 + 8
					Else
						iEndY = iEndY + 1
					End If

					' Back-sight distances go to C:D at 3 decimals and readings to E:F at 5
					' decimals. The fore-sight row below uses the same columns.
					objexcelBookSheet.Cells(iEndY, 1) = Me.LvStat(iStat).iStaNum
					objexcelBookSheet.Cells(iEndY, 2) = " " & Me.LvStat(iStat).strStName
					objexcelBookSheet.Cells(iEndY, 3) = Me.LvStat(iStat).dDistB1.ToString("F3")
					objexcelBookSheet.Cells(iEndY, 4) = Me.LvStat(iStat).dDistB2.ToString("F3")
					objexcelBookSheet.Cells(iEndY, 5) = Me.LvStat(iStat).dBack1.ToString("F5")
					objexcelBookSheet.Cells(iEndY, 6) = Me.LvStat(iStat).dBack2.ToString("F5")

					'输出直接视准点
					objexcelBookSheet.Cells(iEndY + 1, 2) = " " & Me.LvStat(iStat).strEndName
					objexcelBookSheet.Cells(iEndY + 1, 3) = Me.LvStat(iStat).dDistF1.ToString("F3")
					objexcelBookSheet.Cells(iEndY + 1, 4) = Me.LvStat(iStat).dDistF2.ToString("F3")
					objexcelBookSheet.Cells(iEndY + 1, 5) = Me.LvStat(iStat).dFront1.ToString("F5")
					objexcelBookSheet.Cells(iEndY + 1, 6) = Me.LvStat(iStat).dFront2.ToString("F5")

					objexcelBookSheet.Cells(iEndY + 1, 9) = ((Me.LvStat(iStat).dDistB1 + Me.LvStat(iStat).dDistB2 + Me.LvStat(iStat).dDistF1 + Me.LvStat(iStat).dDistF2) / 2).ToString("F4")
					dLevelDist = Me.CalLevelDis(Me.LvStat(iStat).dBack1, Me.LvStat(iStat).dBack2, Me.LvStat(iStat).dFront1, Me.LvStat(iStat).dFront2, 5)
					objexcelBookSheet.Cells(iEndY + 1, 8) = (dLevelDist).ToString("F5")

					objexcelBookSheet.Cells(iEndY + 1, 10) = Me.LvStat(iStat).dHighFk.ToString("F5")

					' This is true only for the line's first record. It alone writes the start
					' height and begins the cumulative column D from its own value.
					If iStat - iLineStaInx = 0 Then
						' Only the first station shows a back-row height. Each later station's
						' starting height is the J value on the previous fore-sight row.
						objexcelBookSheet.Cells(iEndY, 10) = Me.LvStat(iStat).dHighBk.ToString("F5")

						'this barr is first station
						objexcelBookSheet.Cells(iEndY + 2, 3) = "=C" & iEndY & "-C" & iEndY + 1
						' The old rules are deleted before adding, so FormatConditions(1) is the
						' rule just added. ColorIndex 7 fills the cell when its absolute value
						' exceeds dDistFB. For example, a dDistFB of 1.5 gives "=ABS($C$10)>1.5".
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($C$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dDistFB.ToString("F1"))
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						' At the first station the running total equals the station's own
						' difference, so D repeats C's formula. D is checked against dDistFBAll
						' instead of dDistFB.
						objexcelBookSheet.Cells(iEndY + 2, 4) = "=C" & iEndY & "-C" & iEndY + 1
						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($D$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dDistFBAll.ToString("F1"))
						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Cells(iEndY + 2, 5) = "=E" & iEndY & "-E" & iEndY + 1
						objexcelBookSheet.Cells(iEndY + 2, 6) = "=F" & iEndY & "-F" & iEndY + 1

						' G holds reading 2 minus reading 1, scaled by 1000. For example, 1.23460
						' and 1.23456 give 0.04. The back and fore rows are checked against
						' dMainAssDif.
						objexcelBookSheet.Cells(iEndY, 7) = "=(F" & iEndY & "-E" & iEndY & ")*1000"
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Cells(iEndY + 1, 7) = "=(F" & iEndY + 1 & "-E" & iEndY + 1 & ")*1000"
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY + 1 & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						'//计算最近三站高差
						objexcelBookSheet.Cells(iEndY + 2, 7) = "=(F" & iEndY + 2 & "-E" & iEndY + 2 & ")*1000"
						' The difference row's G compares the two difference columns F and E, and
						' it is checked against dMainAssDifHigh.
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dMainAssDifHigh.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Range("I" & iEndY & ":" & "I" & iEndY + 2, (Type.Missing)).VerticalAlignment = XlVAlign.xlVAlignBottom
						objexcelBookSheet.Range("A" & iEndY & ":" & "B" & iEndY + 3, (Type.Missing)).HorizontalAlignment = XlHAlign.xlHAlignCenter
					Else
						' For later stations, C is still this station's own back-minus-fore
						' distance. Only column D links back to an earlier row.
						objexcelBookSheet.Cells(iEndY + 2, 3) = "=C" & iEndY & "-C" & iEndY + 1
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($C$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dDistFB.ToString("F1"))
						objexcelBookSheet.Range("C" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						' When the previous record is a normal station, iZjdCnt is 0 after the
						' reset below, so iEndY - 1 is that station's difference row.
						If Not (Me.LvStat(iStat - 1).iZjd = 1) Then
							' Column D keeps a running sum by adding this station's C difference
							' to the previous station's D cell. iZjdCnt counts the intermediate
							' rows written since that station, so the offset steps back over them.
							' Example: the previous difference row is r+2, and two intermediate
							' rows (r+4, r+5) follow. This station then starts at r+6, and 6-2-2
							' points back to r+2.
							objexcelBookSheet.Cells(iEndY + 2, 4) = "=D" & iEndY - iZjdCnt - 1 & "+C" & iEndY + 2
						Else
							' After intermediate points, the extra 1 steps over the run's header
							' row as well as the intermediate rows counted in iZjdCnt.
							objexcelBookSheet.Cells(iEndY + 2, 4) = "=D" & iEndY - iZjdCnt - 2 & "+C" & iEndY + 2
						End If

						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($D$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dDistFBAll.ToString("F1"))
						objexcelBookSheet.Range("D" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Cells(iEndY + 2, 5) = "=E" & iEndY & "-E" & iEndY + 1
						objexcelBookSheet.Cells(iEndY + 2, 6) = "=F" & iEndY & "-F" & iEndY + 1

						objexcelBookSheet.Cells(iEndY, 7) = "=(F" & iEndY & "-E" & iEndY & ")*1000"
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Cells(iEndY + 1, 7) = "=(F" & iEndY + 1 & "-E" & iEndY + 1 & ")*1000"
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY + 1 & ")>" & Me.SDegreeInfo(0).dMainAssDif.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY + 1, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						'//计算最近三站高差
						objexcelBookSheet.Cells(iEndY + 2, 7) = "=(F" & iEndY + 2 & "-E" & iEndY + 2 & ")*1000"
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions.Delete()
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlExpression, Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlEqual, "=ABS($G$" & iEndY + 2 & ")>" & Me.SDegreeInfo(0).dMainAssDifHigh.ToString("F1"))
						objexcelBookSheet.Range("G" & iEndY + 2, (Type.Missing)).FormatConditions(1).Interior.ColorIndex = 7

						objexcelBookSheet.Range("I" & iEndY & ":" & "I" & iEndY + 2, (Type.Missing)).VerticalAlignment = XlVAlign.xlVAlignBottom
						objexcelBookSheet.Range("A" & iEndY & ":" & "B" & iEndY + 3, (Type.Missing)).HorizontalAlignment = XlHAlign.xlHAlignCenter
					End If

					' Column A is merged over the three rows so the station number spans its
					' block. The borders then frame the block.
					objexcelBookSheet.Range("A" & iEndY & ":" & "A" & iEndY + 2, (Type.Missing)).Merge(0)

					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 2, (Type.Missing)).Borders.LineStyle = (XlLineStyle.xlContinuous)
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 2, (Type.Missing)).Borders.Weight = (XlBorderWeight.xlMedium)
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 2, (Type.Missing)).Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 2, (Type.Missing)).Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A" & iEndY & ":" & "B" & iEndY + 2, (Type.Missing)).VerticalAlignment = XlVAlign.xlVAlignCenter

					iZjdCnt = 0
					iEndY = iEndY + 2
				Else
					' The header row is written only for the first point of a run. It sits right
					' below the previous station's difference row, and it needs an earlier record
					' at iStat - 1.
					iEndY = iEndY + 1

					If Not (Me.LvStat(iStat - 1).iZjd = 1) Then
						objexcelBookSheet.Cells(iEndY, 1) = "中间点法"
						objexcelBookSheet.Cells(iEndY, 2) = "后视点"
						objexcelBookSheet.Cells(iEndY, 3) = "中间点"
						objexcelBookSheet.Cells(iEndY, 4) = "后视点读数"
						objexcelBookSheet.Cells(iEndY, 5) = "中间点读数"
						iEndY = iEndY + 1
					End If

					objexcelBookSheet.Cells(iEndY, 2) = " " & Me.LvStat(iStat).strStName

					' For example, back readings of 1.23456 and 1.23460 give 1.23458.
					objexcelBookSheet.Cells(iEndY, 4) = ((Me.LvStat(iStat).dBack1 + Me.LvStat(iStat).dBack2) / 2).ToString("F5")

					objexcelBookSheet.Cells(iEndY, 3) = " " & Me.LvStat(iStat).strEndName
					objexcelBookSheet.Cells(iEndY, 5) = (Me.LvStat(iStat).dFront1).ToString("F5")
					objexcelBookSheet.Cells(iEndY, 9) = (Me.LvStat(iStat).dDistF1).ToString("F3")
					objexcelBookSheet.Cells(iEndY, 10) = (Me.LvStat(iStat).dHighFk).ToString("F5")

					dLevelDist = Me.CalLevelDis(Me.LvStat(iStat).dBack1, Me.LvStat(iStat).dBack2, Me.LvStat(iStat).dFront1, Me.LvStat(iStat).dFront2, 5)
					objexcelBookSheet.Cells(iEndY, 8) = (dLevelDist).ToString("F5")

					If Not (Me.LvStat(iStat + 1).iZjd = 1) Then
						' iEndY - iZjdCnt - 1 is the header row of this run of intermediate points.
						' The block is merged and bordered only once the next record is a normal
						' station.
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "A" & iEndY, (Type.Missing)).Merge(0)
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "J" & iEndY, (Type.Missing)).Borders.LineStyle = (XlLineStyle.xlContinuous)
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "J" & iEndY, (Type.Missing)).Borders.Weight = (XlBorderWeight.xlMedium)
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "J" & iEndY, (Type.Missing)).Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "J" & iEndY, (Type.Missing)).Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
						objexcelBookSheet.Range("A" & iEndY - iZjdCnt - 1 & ":" & "J" & iEndY, (Type.Missing)).VerticalAlignment = XlVAlign.xlVAlignCenter
					End If

					iZjdCnt = iZjdCnt + 1
				End If


				' The last record always closes the current sheet. Otherwise the line closes when
				' the next record has a different line number.
				If iStat = iStaCount - 1 Then
					bIsChangeLine = True
				ElseIf iStat < iStaCount Then
					If Me.LvStat(iStat).iLineNum <> Me.LvStat(iStat + 1).iLineNum Then
						bIsChangeLine = True
					End If
				End If

				If bIsChangeLine Then
					' The summary block starts one row below the last row written: the difference
					' row or the last intermediate row.
					iEndY = iEndY + 1
					' Excel rejects sheet names over 31 characters, so the name is cut to 31. One
					' already used in the workbook throws here and ends the export in the Catch.
					objexcelBookSheet.Name = Left(iLastLineNo & " " & Me.LvStat(iLineStaInx).strStName & "至" & Me.LvStat(iStat).strEndName, 31)

					' Row 2's start and end names are filled in only now, because the line's end
					' point is known only at its last record.
					objexcelBookSheet.Cells(2, 2) = Me.LvStat(iLineStaInx).strStName '测段起点
					objexcelBookSheet.Cells(2, 4) = Me.LvStat(iStat).strEndName '测段终点

					dSumFrontDist = 0
					dSumBackDist = 0
					' This loop scans the whole array rather than iLineStaInx..iStat. Any normal
					' station with this line number is counted, wherever it sits, while
					' intermediate points are left out.
					For iCnt = 0 To UBound(Me.LvStat, 1)
						If Me.LvStat(iCnt).iLineNum = iLastLineNo And Not Me.LvStat(iCnt).iZjd = 1 Then
							' Each record adds the mean of its two distances divided by 1000. For
							' example, 30.2 and 30.4 add 0.0303, shown beside the label km.
							dSumFrontDist = dSumFrontDist + (Me.LvStat(iCnt).dDistF1 + Me.LvStat(iCnt).dDistF2) / 2000
							dSumBackDist = dSumBackDist + (Me.LvStat(iCnt).dDistB1 + Me.LvStat(iCnt).dDistB2) / 2000
						End If
					Next

					' Text format keeps start and end point names as written, so names that look
					' numeric are not turned into numbers.
					objexcelBookSheet.Range("C" & iEndY & ":" & "C" & (iEndY + 1), Type.Missing).NumberFormatLocal = "@"
					objexcelBookSheet.Cells(iEndY, 1) = "测段计算"
					objexcelBookSheet.Cells(iEndY, 2) = "测段起点"
					objexcelBookSheet.Cells(iEndY, 3) = Me.LvStat(iLineStaInx).strStName

					' The back total minus the front total, times 1000. For example, 0.5012 and
					' 0.5007 give 0.50, shown beside the label m.
					dDist = (dSumBackDist - dSumFrontDist) * 10 ^ 3

					objexcelBookSheet.Cells(iEndY + 1, 2) = "测段终点"
					objexcelBookSheet.Cells(iEndY + 1, 3) = Me.LvStat(iStat).strEndName
					objexcelBookSheet.Cells(iEndY + 1, 5) = "累计视距差"
					objexcelBookSheet.Cells(iEndY + 1, 6) = dDist.ToString("F2")
					objexcelBookSheet.Cells(iEndY + 1, 7) = "m"

					objexcelBookSheet.Cells(iEndY + 2, 2) = "累计前距"
					objexcelBookSheet.Cells(iEndY + 2, 3) = dSumFrontDist.ToString("F5")
					objexcelBookSheet.Cells(iEndY + 2, 4) = "km"

					objexcelBookSheet.Cells(iEndY + 2, 5) = "累计高差"
					objexcelBookSheet.Cells(iEndY + 2, 6) = (Me.LvStat(iStat).dHighFk - Me.LvStat(iLineStaInx).dHighBk)
					objexcelBookSheet.Cells(iEndY + 2, 7) = "m"

					' The line length is the sum of the back and front totals, in the same units
					' as those totals.
					dDist = dSumFrontDist + dSumBackDist

					objexcelBookSheet.Cells(iEndY + 3, 2) = "累计后距"
					objexcelBookSheet.Cells(iEndY + 3, 3) = dSumBackDist.ToString("F5")
					objexcelBookSheet.Cells(iEndY + 3, 4) = "km"
					objexcelBookSheet.Cells(iEndY + 3, 5) = "测段距离"
					objexcelBookSheet.Cells(iEndY + 3, 6) = dDist.ToString("F5")
					objexcelBookSheet.Cells(iEndY + 3, 7) = "km"

					' The footer row sits below the bordered block. The date in H is the long date
					' string taken from the dialog, merged across H:I.
					objexcelBookSheet.Cells(iEndY + 4, 1) = "观测："
					objexcelBookSheet.Cells(iEndY + 4, 2) = strRcdStr(5)
					objexcelBookSheet.Cells(iEndY + 4, 4) = "复核："
					objexcelBookSheet.Cells(iEndY + 4, 5) = strRcdStr(6)
					objexcelBookSheet.Cells(iEndY + 4, 8) = strDtm

					objexcelBookSheet.Range("H" & iEndY + 4 & ":" & "I" & iEndY + 4, Type.Missing).Merge(0)

					objexcelBookSheet.Range("A" & iEndY & ":" & "A" & iEndY + 3, Type.Missing).Merge(0)

					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).Font.Size = 10
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).Borders.LineStyle = (XlLineStyle.xlContinuous)
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).Borders.Weight = (XlBorderWeight.xlMedium)
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
					objexcelBookSheet.Range("A" & iEndY & ":" & "J" & iEndY + 3, Type.Missing).HorizontalAlignment = XlHAlign.xlHAlignCenter

					' The formats start at row 8 because data rows begin there. They run to the
					' summary's first row.
					objexcelBookSheet.Range("C8:D" & iEndY, Type.Missing).NumberFormatLocal = ("0.000_ ")
					objexcelBookSheet.Range("E8:F" & iEndY, Type.Missing).NumberFormatLocal = ("0.00000_ ")
					objexcelBookSheet.Range("G8:G" & iEndY, Type.Missing).NumberFormatLocal = ("0.00_ ")
					objexcelBookSheet.Range("H8:H" & iEndY, Type.Missing).NumberFormatLocal = ("0.00000_ ")
					objexcelBookSheet.Range("J8:J" & iEndY, Type.Missing).NumberFormatLocal = ("0.00000_ ")
					objexcelBookSheet.Range("F" & iEndY + 2 & ":F" & iEndY + 3, Type.Missing).NumberFormatLocal = ("0.00000_ ")

					'设置行高
					objexcelBookSheet.Range("A2", "J" & iEndY).RowHeight = 12.75 '行高 

					' Height and font apply down to the summary's first row. Alignment below
					' reaches five rows further, to cover the summary and footer.
					objexcelBookSheet.Range("A2", "J" & iEndY).Font.Size = 10

					objexcelBookSheet.Range("A2", "J" & iEndY + 5).VerticalAlignment = XlVAlign.xlVAlignCenter
					objexcelBookSheet.Range("A2", "J" & iEndY + 5).HorizontalAlignment = XlHAlign.xlHAlignCenter

					' PageSetup margins are in points.
					objexcelBookSheet.PageSetup.TopMargin = (72.57142857142857)
					objexcelBookSheet.PageSetup.BottomMargin = (72.57142857142857)
					objexcelBookSheet.PageSetup.LeftMargin = (54.85714285714285)
					objexcelBookSheet.PageSetup.RightMargin = (42.857142857142854)

					' Row 1, the merged title, repeats at the top of each printed page of the
					' sheet.
					objexcelBookSheet.PageSetup.PrintTitleRows = "$1:$1" '设置重复行的行标
				End If

				' Cleared every pass so only a line's last record writes its summary.
				bIsChangeLine = False
			Next

			' UserControl hands the Excel instance to the user, so it stays open with the filled
			' workbook after this method returns.
			ObjExcel.Visible = True
			ObjExcel.UserControl = True
		Catch myError As Exception
			' On any failure, the error message and the exception's Source are shown, and the
			' export stops. Sheets already written stay in the open Excel window.
			Dim sTmp As String

			sTmp = "Error: "
			sTmp = sTmp & myError.Message
			sTmp = sTmp & " Line: " & myError.Source

			MessageBox.Show(sTmp, "Error")
		End Try
		' Restores the array reference saved before the Try, so the scaling above does not carry
		' past the export.
		Me.LvStat = lvStatRead
	End Sub
#End Region
End Class
