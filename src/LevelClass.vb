' Builds a levelling field record sheet in Excel from the station array WFSZstruct and the header
' data in LevelInforStru, starting from a template workbook. Each page holds 14 stations: 7 down
' the left half (columns A–J) and 7 down the right half (columns M–V), with 4 rows per station.
' Raw readings are written as values, while the check differences and running distance totals are
' written as Excel formulas. A computed check that exceeds a tolerance in LevelSetStru is coloured
' red. JudgeNum must run for a station before its readings are scaled.
Imports Survey.Module1
Imports System.Math
Imports errcls.clsErr
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.Office.Interop


Partial Public Class LevelClass
    Inherits SurveyNet

    Public Sub ExportPDA2Excel(ByVal strFileOut As String)
 
        ' Directory part of the output path, including the trailing backslash; InStrRev returns 0
        ' when there is none, which gives an empty string.
        Dim strPath As String = strFileOut.Substring(0, InStrRev(strFileOut, "\"))
        Dim oldDir As String = Environment.CurrentDirectory
        Dim oExcel As Excel.Application
        Dim oBook As Object
        Dim oSheet As Excel.Worksheet

        ' Start a new workbook
        oExcel = CreateObject("Excel.Application")
        oExcel.Visible = True
        ' The template is opened and then saved under strFileOut straight away, so all later
        ' writes go to the new file and not to the template.
        oBook = oExcel.Workbooks.Open(System.Windows.Forms.Application.StartupPath & "\二等水准测量记录表格0929.xlt")
        oBook.SaveAs(strFileOut)
        oSheet = oExcel.ActiveWorkbook.Sheets("模板")
        oExcel.ActiveWindow.View = Excel.XlWindowView.xlPageBreakPreview

        ' The header runs from the first station's back mark to the last station's fore mark;
        ' UBound picks the last element.
        oSheet.Cells(1, 9) = "至：" & WFSZstruct(UBound(WFSZstruct)).qsign
        oSheet.Cells(1, 1) = "仪器类型：" & LevelInforStru.YiQi & " " & LevelInforStru.BianHao
        oSheet.Cells(1, 6) = "测  自：" & WFSZstruct(0).hsign
        oSheet.Cells(1, 21) = startDate.Year & "-" & startDate.Month & "-" & startDate.Day
        oSheet.Cells(2, 1) = "观 测 者：" & LevelInforStru.GuanCe
        oSheet.Cells(2, 6) = "记录者：" & LevelInforStru.JiLu
        oSheet.Cells(2, 9) = "始：" & startDate.Hour & "：" & startDate.Minute & "：" & startDate.Second
        oSheet.Cells(2, 12) = "末：" & endDate.Hour & "：" & endDate.Minute & "：" & endDate.Second
        oSheet.Cells(2, 18) = "天    气：" & LevelInforStru.TianQi
        oSheet.Cells(2, 21) = "成  像：" & LevelInforStru.ChengXiang
        oSheet.Cells(3, 1) = "温    度："
        oSheet.Cells(3, 6) = "云  量："
        oSheet.Cells(3, 9) = "风向风速："

        oSheet.Cells(3, 12) = "土质：" & LevelInforStru.TuZhi
        oSheet.Cells(3, 18) = "太阳方向："
        oSheet.Cells(3, 21) = "第  页   共  页"
        Dim page As Integer
        Dim raw As Integer
        Dim raw1 As Integer
        Dim pagenum As Integer
        ' Page count is the ceiling of stations/14; for example, UBound 29 gives 30 stations,
        ' Int(30/14)=2, and the remainder of 2 adds a third page.
        pagenum = Int((UBound(WFSZstruct) + 1) / 14)
        If (UBound(WFSZstruct) + 1) Mod 14 > 0 Then pagenum = pagenum + 1
        Dim writeflag As Boolean = True
        ' Readings columns on the first page get a number format whose decimal count depends on
        ' the digit count of ChangShu1; later pages inherit it through the block copy below.
        oSheet.Range("H9:I36,T9:U36").NumberFormatLocal = test("0.", Len(CStr(Int(Val(LevelSetStru.ChangShu1)))) + 1, "0", False) & "_ "
        Try
            For page = 0 To (pagenum - 1)
                If page < (pagenum - 1) Then
                    ' Before the current page is filled, its still-blank 28-row block is copied to
                    ' the next page's position. This makes the next page's template rows exist.
                    ' The last page is not copied.
                    oSheet.Range("a" & CStr(page * 28 + 9) & ":w" & CStr(page * 28 + 36)).Copy()
                    oSheet.Range("A" & CStr(page * 28 + 37)).Select()
                    oSheet.Paste()
                End If
                oSheet.Range("a" & CStr(page * 28 + 24)).Activate()
                Dim semiw As Integer = 0
                ' raw 1–7 fill the left half and raw 8–14 fill the right half of the same 28 rows.
                For raw = 1 To 14

                    If raw > 7 Then
                        writeflag = False
                    Else
                        writeflag = True
                    End If
                    ' semiw counts stations written in the current half and is reset at 7. This
                    ' makes raw 8 land back on the page's first data row.
                    If semiw Mod 7 = 0 Then
                        semiw = 0
                    End If

                    ' Top row of the station's 4-row block; for example, page 1 with semiw 3 gives
                    ' 28+9+12 = 49.
                    raw1 = page * 28 + 9 + semiw * 4

                    ' The station index is page*14-1+raw, and this test is true only while that
                    ' index is at most UBound. This stops output after the last station on the
                    ' final page.
                    If writeflag And (page * 14 + (raw - 2)) < UBound(WFSZstruct) Then
                        JudgeNum(page * 14 - 1 + raw)
                        ' JudgeNum runs first for this station. shw1 and qsw1 are then used as
                        ' exponents and replaced by the scale factors 10^n that the readings are
                        ' divided by.
                        shw1 = 10 ^ shw1
                        qsw1 = 10 ^ qsw1

                        'format the data cells
                        oSheet.Cells(raw1, 1) = page * 14 + raw
                        oSheet.Cells(raw1, 7) = WFSZstruct(page * 14 - 1 + raw).hsign
                        If WFSZstruct(page * 14 - 1 + raw).hhei > 0 Then oSheet.Cells(raw1, 8) = (WFSZstruct(page * 14 - 1 + raw).hhei / shw1).ToString("F5")
                        If WFSZstruct(page * 14 - 1 + raw).hhong > 0 Then oSheet.Cells(raw1, 9) = (WFSZstruct(page * 14 - 1 + raw).hhong / shw1).ToString("F5")
                        ' Row 1 is the back sight. Column J is computed as (black + cshu1/scale −
                        ' red) × scale, and it turns red when a hundredth of it exceeds JFCha.
                        oSheet.Cells(raw1, 10) = "=(H" & CStr(raw1) & "+" & CStr(cshu1 / shw1) & "-I" & CStr(raw1) & ")*" & CStr(shw1)
                        If Abs(oSheet.Cells(raw1, 10).value / 100) > LevelSetStru.JFCha Then oSheet.Range("J" & CStr(raw1)).Font.ColorIndex = 3

                        oSheet.Cells(raw1 + 1, 7) = WFSZstruct(page * 14 - 1 + raw).qsign

                        oSheet.Cells(raw1 + 1, 8) = (WFSZstruct(page * 14 - 1 + raw).qhei / qsw1).ToString("F5")
                        oSheet.Cells(raw1 + 1, 9) = (WFSZstruct(page * 14 - 1 + raw).qhong / qsw1).ToString("F5")
                        oSheet.Cells(raw1 + 1, 10) = "=(H" & CStr(raw1 + 1) & "+" & CStr(cshu2 / qsw1) & "-I" & CStr(raw1 + 1) & ")*" & CStr(qsw1) ' 小计
                        If Abs(oSheet.Cells(raw1 + 1, 10).value / 100) > LevelSetStru.JFCha Then oSheet.Range("J" & CStr(raw1 + 1)).Font.ColorIndex = 3
                        ' Row 3 holds the difference between the black and red height differences.
                        ' It is compared against JFGc rather than JFCha.
                        oSheet.Cells(raw1 + 2, 10) = "=(H" & CStr(raw1 + 2) & "-I" & CStr(raw1 + 2) & ")*" & CStr(shw1)
                        If Abs(oSheet.Cells(raw1 + 2, 10).value2) / 100.0 > LevelSetStru.JFGc Then oSheet.Range("J" & CStr(raw1 + 2)).Font.ColorIndex = 3
                        oSheet.Cells(raw1 + 2, 2) = (WFSZstruct(page * 14 - 1 + raw).hl).ToString("F1")
                        oSheet.Cells(raw1 + 2, 4) = (WFSZstruct(page * 14 - 1 + raw).ql).ToString("F1")

                        oSheet.Cells(raw1 + 2, 8) = "=H" & CStr(raw1) & "-H" & CStr(raw1 + 1)
                        ' The red difference is corrected by the difference between the two
                        ' constants so that it is comparable with the black difference in column
                        ' H.
                        oSheet.Cells(raw1 + 2, 9) = "=I" & CStr(raw1) & "-I" & CStr(raw1 + 1) & "+" & CStr((cshu2 - cshu1) / qsw1)
                        ' Row 4 stores the mean of the black and red differences as a fixed value,
                        ' rounded through jw and not as a formula.
                        oSheet.Cells(raw1 + 3, 8) = jw((oSheet.Cells(raw1 + 2, 8).value + oSheet.Cells(raw1 + 2, 9).value) / 2, Len(CStr(Int(Val(cshu1)))) - 1).ToString("F5")

                        If semiw = 0 Then
                            ' Column B of row 4 is the back-minus-fore distance. Column D carries
                            ' the running total of these distances.
                            oSheet.Cells(raw1 + 3, 2) = "=B" & CStr(raw1 + 2) & "-D" & CStr(raw1 + 2)
                            oSheet.Cells(raw1 + 3, 4) = "=B" & CStr(raw1 + 3)
                            If page > 0 Then
                                ' On later pages the running total continues from column P one row
                                ' above this block. That cell is the previous page's last
                                ' right-half total at row (page-1)*28+36.
                                oSheet.Cells(raw1 + 3, 4) = "=P" & CStr(raw1 - 1) & "+B" & CStr(raw1 + 3)
                            End If
                        Else
                            oSheet.Cells(raw1 + 3, 2) = "=B" & CStr(raw1 + 2) & "-D" & CStr(raw1 + 2)
                            ' Within a half, the total adds onto the previous station's total in
                            ' column D, four rows up.
                            oSheet.Cells(raw1 + 3, 4) = "=D" & CStr(raw1 - 1) & "+B" & CStr(raw1 + 3)
                        End If
                        semiw = semiw + 1
                    ElseIf Not writeflag And (page * 14 + (raw - 2)) < UBound(WFSZstruct) Then

                        JudgeNum(page * 14 - 1 + raw)
                        shw1 = 10 ^ shw1
                        qsw1 = 10 ^ qsw1
                        oSheet.Cells(raw1, 13) = page * 14 + raw
                        oSheet.Cells(raw1, 19) = WFSZstruct(page * 14 - 1 + raw).hsign
                        If WFSZstruct(page * 14 - 1 + raw).hhei > 0 Then oSheet.Cells(raw1, 20) = (WFSZstruct(page * 14 - 1 + raw).hhei / shw1).ToString("F5")
                        If WFSZstruct(page * 14 - 1 + raw).hhong > 0 Then oSheet.Cells(raw1, 21) = (WFSZstruct(page * 14 - 1 + raw).hhong / shw1).ToString("F5")

                        oSheet.Cells(raw1, 22) = "=(T" & CStr(raw1) & "+" & CStr(cshu1 / shw1) & "-U" & CStr(raw1) & ")*" & CStr(shw1)
                        If Abs(oSheet.Cells(raw1, 22).value / 100) > LevelSetStru.JFCha Then oSheet.Range("V" & CStr(raw1)).Font.ColorIndex = 3

                        oSheet.Cells(raw1 + 1, 19) = WFSZstruct(page * 14 - 1 + raw).qsign

                        oSheet.Cells(raw1 + 1, 20) = (WFSZstruct(page * 14 - 1 + raw).qhei / qsw1).ToString("F5")
                        oSheet.Cells(raw1 + 1, 21) = (WFSZstruct(page * 14 - 1 + raw).qhong / qsw1).ToString("F5")

                        oSheet.Cells(raw1 + 1, 22) = "=(T" & CStr(raw1 + 1) & "+" & CStr(cshu2 / qsw1) & "-U" & CStr(raw1 + 1) & ")*" & CStr(qsw1) ' 小计
                        If Abs(oSheet.Cells(raw1 + 1, 22).value / 100) > LevelSetStru.JFCha Then oSheet.Range("V" & CStr(raw1 + 1)).Font.ColorIndex = 3

                        oSheet.Cells(raw1 + 2, 22) = "=(T" & CStr(raw1 + 2) & "-U" & CStr(raw1 + 2) & ")*" & CStr(shw1)
                        If Abs(oSheet.Cells(raw1 + 2, 22).value / 100.0) > LevelSetStru.JFGc Then oSheet.Range("V" & CStr(raw1 + 2)).Font.ColorIndex = 3

                        oSheet.Cells(raw1 + 2, 14) = (WFSZstruct(page * 14 - 1 + raw).hl).ToString("F1")
                        oSheet.Cells(raw1 + 2, 16) = (WFSZstruct(page * 14 - 1 + raw).ql).ToString("F1")
                        oSheet.Cells(raw1 + 2, 20) = "=T" & CStr(raw1) & "-T" & CStr(raw1 + 1)
                        oSheet.Cells(raw1 + 2, 21) = "=U" & CStr(raw1) & "-U" & CStr(raw1 + 1) & "+" & CStr((cshu2 - cshu1) / qsw1)
                        oSheet.Cells(raw1 + 3, 20) = jw((oSheet.Cells(raw1 + 2, 20).value + oSheet.Cells(raw1 + 2, 21).value) / 2, Len(CStr(Int(Val(cshu1)))) - 1).ToString("F5")

                        If semiw = 0 Then
                            oSheet.Cells(raw1 + 3, 14) = "=N" & CStr(raw1 + 2) & "-P" & CStr(raw1 + 2)
                            ' The first right-half station continues from the left half's last
                            ' total. That total sits in D at raw1+27, the page's row 36.
                            oSheet.Cells(raw1 + 3, 16) = "=N" & CStr(raw1 + 3) & "+D" & CStr(raw1 + 27)
                        Else
                            oSheet.Cells(raw1 + 3, 14) = "=N" & CStr(raw1 + 2) & "-P" & CStr(raw1 + 2)
                            oSheet.Cells(raw1 + 3, 16) = "=P" & CStr(raw1 - 1) & "+N" & CStr(raw1 + 3)
                        End If
                        semiw = semiw + 1

                    End If

                Next
                ' writeflag is reset so that the next page starts on the left half.
                writeflag = True
            Next page
            oSheet.Range("a1").Activate()
        Catch e As System.Exception
            ' Error-handling routine.
            Dim MsgTxt As String
            ' Put together a string that contains the relevant
            ' information about the error.
            MsgTxt = "Error: "
            MsgTxt = MsgTxt & e.Message
            ' e.Source is reported under the "Line:" label. Any exception stops the remaining
            ' pages, and the workbook stays open with whatever was already written.
            MsgTxt = MsgTxt & " Line: " & e.Source
            MessageBox.Show(MsgTxt, "Error")
        End Try

        ' The window returns to normal view whether or not an exception occurred. Excel is left
        ' open and visible.
        oExcel.ActiveWindow.View = Excel.XlWindowView.xlNormalView

    End Sub


End Class
