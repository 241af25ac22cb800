''' <summary>
''' Provides surveying angle and coordinate helpers. They convert between decimal degrees, packed
''' DDD.MMSS numbers, total seconds and degree-minute-second text, and compute bearings, left angles
''' and distances between plane points. They also produce randomly perturbed simulated observations.
''' Packed values pass through Dsec into seconds for arithmetic, come back through DD_MMSS, and
''' DMSToDeg turns them into decimal degrees, as Getzuojiao and GetDMS both do. The public deg, min
''' and sec strings hold GetDMS's output, so read them only after a GetDMS call.
''' </summary>
Public Class ClassSurvey
    Public deg$
    Public min$
    Public sec$

    '- 角度弧度转换
    '- 输入：	angle		角度
    '- 返回：	angle		弧度
    Public Function DegreeToRadian(ByVal angle As Double) As Double
        Return angle * PI() / 180
    End Function

    '- 圆周率 π
    Public Function PI() As Double
        ' Atan(1) is π/4, so multiplying by 4 gives π.
        Return Math.Atan(1) * 4
    End Function

    '- 计算方向角
    '- 输入：	X1		起点的X坐标
    '- 		Y1		起点的Y坐标
    '- 		X2		终点的X坐标
    '- 		Y2		终点的Y坐标
    '- 返回：	方向角
    Function alpha(ByVal X1 As Double, ByVal Y1 As Double, _
                   ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim ret As Double
        Dim tmp As Double
        Dim dX As Double, dY As Double

        ' Bearings are measured from the X axis toward the Y axis; for example (0,0) to (1,1)
        ' gives dX=1, dY=1, tmp=45, first quadrant, so 45.
        dX = X2 - X1	'增量
        dY = Y2 - Y1

        '终点与起点在同一铅垂线上
        '並輸出 铅垂线上的象限角
        '向上
        If dX = 0 Then
            If dY > 0 Then
                ret = 90
                '重合
            ElseIf dY = 0 Then
                ret = 0
                '向下
            Else
                ret = 270
            End If
        Else
            ' tmp is always the acute angle, from 0 to 90; the sign tests below place it in the
            ' right quadrant.
            tmp = Math.Abs(Math.Atan(dY / dX) * 180 / PI())	'取得非铅垂线上点出位置的角度
        End If

        '當dY＞ 0及dX ＞0  往 第一象限
        If dY > 0 And dX > 0 Then
            ret = tmp
            '當dY＞ 0及dX ＜0  往 第二象限
        ElseIf dY > 0 And dX < 0 Then
            ret = 180 - tmp

            '當dY＜ 0及dX ＜0  往 第三象限
        ElseIf dY < 0 And dX < 0 Then
            ret = 180 + tmp
            '當dY＜ 0及dX ＞0  往 第四象限
        ElseIf dY < 0 And dX > 0 Then
            ret = 360 - tmp

        End If
        '判定若dY=0，則方向角為0或180
        If dY = 0 Then
            If dX >= 0 Then
                ret = 0
            Else
                ret = 180
            End If
        End If
        ' The result is packed DDD.MMSS, not decimal degrees, so callers pass it to Dsec or
        ' DMSToDeg before doing arithmetic.
        Return DegToDMS(ret)	'輸出方向角
    End Function

    '将Degree转化为Degree.MMSS
    Function DegToDMS(ByVal x As Double) As Double
        ' Example: 30.504167 has 30.25 minutes, giving 30 + 0.30 + 15 seconds × 0.0001 = 30.3015.
        DegToDMS = Int(x) + Int((x - Int(x)) * 60) / 100 + ((x - Int(x)) * 60 - Int((x - Int(x)) * 60)) * 60 / 10000
    End Function

    '   将DMS化为秒
    Public Function Dsec(ByVal x As Double) As Double
        Dim d As Integer, s1 As Double, m As Double
        Dim s As Double
        d = Int(x)
        s1 = (x - d) * 100
        ' The 0.000005 keeps float error from turning a minute value such as 29.99999 into 29.
        m = Int(s1 + 0.000005)
        ' The message only warns; the function still returns a value.
        If m > 60 Then MsgBox(" 方向值分数有错误！请重输")
        s = x * 10000 - d * 10000 - m * 100
        If s > 60 Then MsgBox(" 方向值秒数有错误！请重输")
        ' Example: 30.3015 gives d=30, m=30, s=15, so 15 + 1800 + 108000 = 109815 seconds, the
        ' inverse of DD_MMSS.
        Dsec = s + m * 60 + d * 3600
    End Function
    '   将秒转成DDMMSS
    Public Function DD_MMSS(ByVal x As Double) As Double
        ' 109815 seconds gives 30.3015.
        Dim d As Integer, rest As Double, m As Double
        d = Int(x / 3600)
        rest = x - d * 3600
        m = Int(rest / 60)
        Dim s As Double
        s = rest - m * 60
        ' Fractional seconds stay in the digits after the fourth decimal place.
        DD_MMSS = d + m / 100 + s / 10000
    End Function

    '将角度以String格式输出
    Function angle2(ByVal angle3 As Double) As String
        Dim Du As Integer

        Dim Fen As Double
        Dim Fen1 As Integer
        Dim m As Double
        ' Only the degrees carry the sign; minutes and seconds come from the absolute value.
        If angle3 < 0 Then
            Du = -Int(Math.Abs(angle3))
        Else
            Du = Int(angle3)
        End If
        Fen = (Math.Abs(angle3) - Math.Abs(Du)) * 60
        Fen1 = Int(Fen)
        m = Math.Round((Fen - Fen1) * 60, 2)
        ' Seconds that round up to 60 carry into the minutes, and minutes into the degrees.
        If m >= 60 Then m = m - 60 : Fen1 = Fen1 + 1
        If Fen1 >= 60 Then Fen1 = 0 : Du = Du + If(angle3 < 0, -1, 1)
        ' The seconds are padded to two whole digits; for example 30.5 gives 30°30’00".
        If m < 10 And m >= 1 Then
            angle2 = "0" & Trim(Str(m)) & """"
        ElseIf m < 1 Then
            ' Str writes 0 as "0" and 0.5 as ".5".
            angle2 = "00" & Trim(Str(m)).TrimStart("0"c) & """"
        Else
            angle2 = Trim(Str(m)) & """"
        End If
        If Fen1 < 10 Then
            angle2 = Trim(Str(Du)) & "°" & "0" & Trim(Str(Fen1)) & "’" & angle2
        Else
            angle2 = Trim(Str(Du)) & "°" & Trim(Str(Fen1)) & "’" & angle2
        End If
        ' Under one degree the degrees are 0, which carries no sign.
        If angle3 < 0 And Du = 0 Then angle2 = "-" & angle2


    End Function

    '将字符角度转化为double
    Function ang1(ByVal ang3 As String) As Double
        Dim strdu As String
        Dim strfen As String
        Dim strmiao As String
        ' Expects the layout angle2 writes: the minutes are the two characters after °, and the
        ' seconds run from the fourth character after ° up to, but not including, the final mark,
        ' so "30°30’00"" yields "30", "30", "00".
        strdu = Left(ang3, ang3.IndexOf("°"))
        strfen = ang3.Substring(ang3.IndexOf("°") + 1, 2)
        strmiao = ang3.Substring(ang3.IndexOf("°") + 4, Len(ang3) - ((ang3.IndexOf("’")) + 2))
        ' A negative angle's minutes and seconds take the sign of its degrees.
        Dim sign As Integer = If(strdu.StartsWith("-"), -1, 1)

        Return (CDbl(strdu) + sign * (CDbl(strfen) / 60 + CDbl(strmiao) / 3600))
    End Function

    '   将DMS化为Deg
    Public Function DMSToDeg(ByVal x As Double) As Double
        ' Example: 30.3015 gives 30 + 30/60 + 15/3600 = 30.504167. As in Dsec, the 0.000005
        ' keeps minutes such as 28.999999 from float error counting as 28.
        DMSToDeg = Int(x) + Int((x - Int(x)) * 100 + 0.000005) / 60 + ((x - Int(x)) * 100 - _
               Int((x - Int(x)) * 100 + 0.000005)) * 100 / 3600
    End Function


    '   将DMS整数化<0.5的舍去，>0.5的进位，=0.5的采取奇进偶舍
    Public Function jw(ByVal x As Double, ByVal n As Integer) As Double
        ' Rounds x to n decimals, with halves going to the even neighbour; for example jw(1.5, 0)
        ' gives 2 and jw(0.5, 0) gives 0.
        Dim i As Integer, j As Double
        x = x * 10 ^ n
        i = Int(x)
        j = x - i
        Dim j2 As Double
        j2 = i Mod 2
        If j > 0.5 Then
            i = i + 1
        ElseIf j = 0.5 And j2 = 1 Then
            i = i + 1
        Else
            i = Int(x)
        End If
        jw = i / (10 ^ n)
    End Function

    '将角度化为DDD.MMSSssss 的形式
    Public Function spaDFM(ByVal H2 As Double) As String
        Dim ssss As Double
        ' ssss is the part of the value beyond whole seconds.
        ssss = ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100
        ssss = Math.Abs(ssss - Int(ssss + Math.Pow(10, -8)))
        If ssss > 0.0001 Then
            ' Returns three space-separated numbers: degrees × 10000, minutes × 100, and seconds
            ' including any fraction.
            Return Int(H2) * 10000 & "  " & Int((H2 - Int(H2)) * 100) * 100 & "  " & _
            ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100
        Else
            Return Int(H2) * 10000 & "  " & Int((H2 - Int(H2)) * 100) * 100 & "  " & _
            ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100
        End If

    End Function

    Public Function FDEG(ByVal x As Double) As Double

        Dim s As String, s1 As String
        Dim i As Integer
        Dim s2 As String
        Dim s3 As String
        ' Reads the packed value as text: the first two decimal digits are minutes and the next
        ' three are seconds. For 30.3015, 0.30/0.6 = 0.5° and 0.15/36 = 15/3600°, giving
        ' 30.504167.
        If x >= 0 Then
            s = Str(x)
            s1 = Trim(s)
            i = InStr(s1, ".") - 1
            If i >= 0 Then
                s2 = Mid(s1, 1, i)
                s3 = Mid(s1, i + 2, 2)
                Dim s4 = Mid(s1, i + 4, 3)
                FDEG = Val(s2) + Val(s3) / (10 ^ Len(s3)) / 0.6 + Val(s4) / (10 ^ Len(s4)) / 36
            ElseIf i = -1 Then
                FDEG = Val(s1)
            End If
        Else
            ' After the message, the function returns 0, the default value.
            MsgBox("角度输入有错误，请检查")
        End If
    End Function

    Public Function Fhd(ByVal x As Double) As Double

        ' Gives the same result as DegreeToRadian.
        Fhd = x * PI() / 180
    End Function

    Public Function abc(ByVal x As Double) As Double
        Dim ff As Decimal
        Dim m As Long
        Dim d As Integer
        Dim s As String
        Dim as1 As String
        Dim as2 As String
        Dim s1 As Long
        Dim s2 As Long
        ff = x * 10 ^ 4
        m = Int(ff)
        s = Str(x)
        as1 = Trim(s)
        ' Appending "." lets InStr find a position even when Str prints no decimal point.
        s1 = InStr(as1 & ".", ".")
        ' The fifth decimal digit, read from the text, decides rounding at four places, half to
        ' even. If there is no fifth digit, as in a whole number, the value is truncated.
        as2 = Mid(as1, s1 + 5, 1)
        d = Val(as2)
        If d > 5 Then
            abc = (m + 1) / 10 ^ 4
        End If
        If d = 5 Then
            s2 = m Mod 2
            If s2 <> 0 Then
                abc = (m + 1) / 10 ^ 4
            Else
                abc = m / 10 ^ 4
            End If
        End If
        ' A missing digit reads as 0 through Val and lands here. Example: 1.23455 gives m=12345
        ' and d=5, and m is odd, so the result is 1.2346.
        If d < 5 Or d = 0 Then
            abc = m / 10 ^ 4
        End If
    End Function

    '计算左角，当前视向方向角为Xh,Yh,终点为Xz,Yz,水平角预估定点为Xq,Yq
    Function Getzuojiao(ByVal Xh As Double, ByVal Yh As Double, _
                        ByVal Xz As Double, ByVal Yz As Double, _
                        ByVal Xq As Double, ByVal Yq As Double) As Double
        Dim a1 As Double
        Dim a2 As Double
        Dim tmp As Double
        ' Both directions are taken from the point Xz,Yz and converted to seconds, so they can be
        ' subtracted.
        a1 = Dsec(alpha(Xz, Yz, Xh, Yh))
        a2 = Dsec(alpha(Xz, Yz, Xq, Yq))
        If a2 - a1 < 0 Then
            ' 1296000 is 360 × 3600; for example a1=350° and a2=10° gives −340°, which wraps to
            ' 20°.
            tmp = a2 - a1 + 1296000
        Else
            tmp = a2 - a1
        End If
        Return DD_MMSS(tmp)
    End Function

    Public Function GetDist(ByVal Xa As Double, ByVal Ya As Double, _
                    ByVal Xb As Double, ByVal Yb As Double) As Double
        Return System.Math.Sqrt((Xa - Xb) * (Xa - Xb) + (Ya - Yb) * (Ya - Yb))
    End Function

    '产生随机数，新值在[x-dx, x+dx]之间
    Public Function GetRand(ByVal x As Double, ByVal dx As Double) As Double
        Dim R As Double
        ' Randomize reseeds from the timer on each call. Rnd lies in [0,1), so the offset lies in
        ' [−dx, dx).
        Randomize()
        R = (Microsoft.VisualBasic.Rnd() - 0.5) * 2 * dx + x
        Return R
    End Function

    '产生随机DMS角，zy=0下视，其他为上视，允许误差不超过wc（秒）
    Function GetDMS(ByVal angle As Double, Optional ByVal zy As Integer = 0, Optional ByVal wc As Double = 3, Optional ByVal rs As Boolean = False) As Boolean
        Dim ang As Double
        Dim du As Integer
        Dim fen As Double
        Dim fen1 As Integer
        Dim m As Integer
        Dim n As Integer
        Dim remiao As Double '分钟数有小数部分的时候，秒处理

        ' A nonzero zy turns the angle through 180° to the reverse direction.
        If zy = 0 Then
            ang = angle	'下视
        Else
            If angle > 180 Then
                ang = angle - 180	'上视
            Else
                ang = angle + 180
            End If
        End If

        ' The angle is read as packed DDD.MMSS, so the noise wc is in seconds.
        ang = GetRand(Dsec(ang), wc)	'先把DMS化为Dsec，并在其基础上产生随机数
        ' Wraps the noisy value back into one full turn of seconds.
        If ang < 0 Then
            ang = ang + 1296000
        ElseIf ang > 1296000 Then
            ang = ang - 1296000
        End If
        ' Goes through packed form to decimal degrees so it can be split into degrees, minutes and
        ' seconds below.
        ang = DMSToDeg(DD_MMSS(ang))

        If ang < 0 Then
            du = -Int(Math.Abs(ang))
        Else
            du = Int(ang)
        End If
        deg = Trim(Str(du))
        fen = (Math.Abs(ang) - Math.Abs(du)) * 60
        fen1 = Int(fen)
        remiao = (fen - fen1) * 60

        m = Int(remiao)
        ' With rs set, seconds round to whole seconds, using only the tenths digit, with halves
        ' going to even.
        If rs Then
            '考虑到精度，在计算到下一位，
            n = Int((remiao - m) * 10 + 0.000001)
            If n > 5 Then
                remiao = remiao + 1
            ElseIf n = 5 Then
                If m Mod 2 <> 0 Then
                    remiao = remiao + 1
                End If
            End If
        End If
        m = Int(remiao)
        ' Seconds that reach 60 after rounding carry into the minutes, and minutes carry into the
        ' degrees.
        If m >= 60 Then
            m = 0
            remiao = remiao - 60
            fen1 = fen1 + 1
        End If
        If fen1 >= 60 Then
            fen1 = 0
            du = du + 1
        End If
        deg = Trim(Str(du))	'deg应该是度的意思:DEGREE
        m = Int(remiao)
        If m < 10 And m >= 1 Then
            sec = "0" & Trim(Str(m))	'sec应该界秒的意思
        ElseIf m < 1 Then
            sec = "00"
        Else
            sec = Trim(Str(m))
        End If

        If fen1 < 10 Then
            min = "0" & Trim(Str(fen1))	'min是分钟的意思
        Else
            min = Trim(Str(fen1))
        End If
    End Function

    Function DMSGetD(ByVal du As String, ByVal fei As String, _
                    ByVal miao As String) As Double
        Dim _du As Integer
        Dim _fei As Integer
        Dim _miao As Integer
        ' The parts are added as total seconds on Dsec's scale, so "30", "30", "15" gives 109815.
        _du = CInt(du)
        _fei = CInt(fei)
        _miao = CInt(miao)
        Return _miao + _fei * 60.0 + _du * 3600.0
    End Function


    '产生随机的观测值（距离），新值在[dist-wc, dist+wc]之间，ws是小数点后有效位数
    Public Function GetRndDist(ByVal dist As Double, _
                Optional ByVal wc As Double = 0.001, _
                    Optional ByVal ws As Integer = 4) As Double
        ' Example: dist=100 with the defaults gives a value within 0.001 of 100, rounded to four
        ' decimals.
        Return Math.Round(GetRand(dist, wc), ws)
    End Function
End Class
