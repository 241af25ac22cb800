''' <summary>
''' The opened leveling observations that LevelClass exports: the stations read, the grade's
''' tolerances and the second-order records taken on a PDA.
''' </summary>
Public Class SurveyNet
    ''' <summary>One station of the opened leveling observations.</summary>
    Public Structure LevelStation
        Public iLineNum As Integer, iStaNum As Integer
        Public strStName As String, strEndName As String
        Public dDistB1 As Double, dDistB2 As Double, dDistF1 As Double, dDistF2 As Double
        Public dBack1 As Double, dBack2 As Double, dFront1 As Double, dFront2 As Double
        Public tmObs As Date
        Public iZjd As Integer
        Public dHighBk As Double, dHighFk As Double
    End Structure

    ''' <summary>The grade's tolerances: distances in m, reading differences in mm.</summary>
    Public Structure DegreeInfo
        Public dPreLen As Double, dDistFB As Double, dDistFBAll As Double
        Public dMainAssDif As Double, dMainAssDifHigh As Double
    End Structure

    ''' <summary>A station of a second-order leveling record taken on a PDA. Readings are whole
    ''' numbers of their last recorded digit (153420 is 1.53420 m), distances in m.</summary>
    Public Structure WFSZRecord
        Public hsign As String, qsign As String
        Public hhei As Integer, hhong As Integer, qhei As Integer, qhong As Integer
        Public hl As Double, ql As Double
    End Structure

    Public Structure LevelInfor
        Public YiQi As String, BianHao As String, GuanCe As String, JiLu As String
        Public TianQi As String, ChengXiang As String, TuZhi As String
    End Structure

    ''' <summary>ChangShu1 is the staff constant K in reading units ("301550" is 3.01550 m);
    ''' JFCha and JFGc are limits in mm.</summary>
    Public Structure LevelSet
        Public ChangShu1 As String
        Public JFCha As Double, JFGc As Double
    End Structure

    Public Shared m_iOpenFileType As Integer
    Public LvStationArr As New ArrayList
    Public LvStat() As LevelStation
    Public SDegreeInfo() As DegreeInfo

    Public WFSZstruct() As WFSZRecord
    Public LevelInforStru As LevelInfor
    Public LevelSetStru As LevelSet
    Public startDate As Date, endDate As Date
    ''' <summary>Set by JudgeNum: decimals of the back and fore readings, and the back and fore
    ''' staff constants in reading units.</summary>
    Public shw1 As Double, qsw1 As Double, cshu1 As Double, cshu2 As Double

    ''' <summary>The station's height difference: the mean of the two back-minus-fore readings,
    ''' rounded to n decimals.</summary>
    Public Function CalLevelDis(ByVal dBack1 As Double, ByVal dBack2 As Double, ByVal dFront1 As Double, ByVal dFront2 As Double, ByVal n As Integer) As Double
        Return jw(((dBack1 - dFront1) + (dBack2 - dFront2)) / 2, n)
    End Function

    ''' <summary>Judges the decimals of station i's readings from its auxiliary readings, which
    ''' hold one digit before the point, and takes both staff constants from ChangShu1.</summary>
    Public Sub JudgeNum(ByVal i As Integer)
        shw1 = Len(CStr(WFSZstruct(i).hhong)) - 1
        qsw1 = Len(CStr(WFSZstruct(i).qhong)) - 1
        cshu1 = Val(LevelSetStru.ChangShu1)
        cshu2 = cshu1
    End Sub
End Class
