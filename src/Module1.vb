''' <summary>
''' Converts survey angles between decimal degrees, a packed D.MMSS double (30.3045 meaning
''' 30°30′45″), total seconds and degree-minute-second text, and uses these conversions to compute
''' bearings, station angles, distances and randomly perturbed simulated readings. alpha returns
''' bearings in packed form. Getzuojiao passes two of them through Dsec to subtract in seconds, then
''' packs the result with DD_MMSS. GetDMS chains Dsec, GetRand, DD_MMSS and DMSToDeg, and writes its
''' result as text into the shared module fields deg, min and sec, so callers must read these before
''' the next call.
''' </summary>
Module Module1
    ''' <summary>
    ''' Written by GetDMS, which overwrites all three on each call: deg unpadded, min and sec as
    ''' two-digit text.
    ''' </summary>
    Public deg As String, min As String, sec As String
    '角度换算成弧度
    Function DegreeToRadian(ByVal angle As Double) As Double
        Return angle * PI() / 180
    End Function

    '圆周率的值定义（双精度）
    Function PI() As Double
        ' Atan(1) is π/4, so this gives π at double precision.
        PI = Math.Atan(1) * 4
    End Function

    'alpha为方向角，当已知坐标点Ａ(X1,Y1)和坐标点Ｂ(X2,Y2)
    Public Function alpha(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim a3 As Double, x3 As Double, y3 As Double

        ' The bearing is measured from the +X axis toward +Y, in decimal degrees, and is packed
        ' only at the end.
        x3 = X2 - X1
        y3 = Y2 - Y1

        ' A zero X difference is handled here because Atan(y3/x3) would divide by zero; coincident
        ' points give 0.
        If x3 = 0 Then
            If y3 > 0 Then
                alpha = 90
            ElseIf y3 = 0 Then
                alpha = 0
            Else
                alpha = 270
            End If
        Else
            ' a3 is the acute angle to the X axis (0 to 90). The quadrant tests below turn it into
            ' 0 to 360, e.g. (0,0) to (1,2) gives 63.4349° in the first quadrant.
            a3 = Math.Abs(Math.Atan(y3 / x3) * 180 / PI())     '计算象限角 (degrees)
        End If

        If y3 > 0 And x3 > 0 Then : alpha = a3             '第一象限
        ElseIf y3 > 0 And x3 < 0 Then : alpha = 180 - a3              '                      第二象限
        ElseIf y3 < 0 And x3 < 0 Then : alpha = 180 + a3             '                      第三象限
        ElseIf y3 < 0 And x3 > 0 Then : alpha = 360 - a3             '                      第四象限
        End If

        ' A zero Y difference with nonzero X matches no quadrant test, so it is set here: 0 toward
        ' +X and 180 toward −X.
        If y3 = 0 Then
            If x3 >= 0 Then : alpha = 0
            Else : alpha = 180

            End If
        End If

        ' The example above becomes about 63.26058, that is 63°26′05.8″.
        alpha = DegToDMS(alpha)

    End Function
    '十进制角度转度分秒（十进制角度有效位为7位(最大为2411.8551547）
    Public Function DegToDMS(ByVal x As Double) As Double  '十进制角度转度分秒（最后一位若是5，分秒为(30,14,45,0)
        ' The fraction is split into whole minutes (placed as hundredths) and the remaining
        ' seconds (as ten-thousandths): 30.5125 → 30 + 30/100 + 45/10000 = 30.3045.
        DegToDMS = Int(x) + Int((x - Int(x)) * 60) / 100 + ((x - Int(x)) * 60 - Int((x - Int(x)) * 60)) * 60 / 10000
    End Function

    '求十进制角度输入格式中分量，秒
    Public Function Dsec(ByVal x As Double) As Double    '求“度分秒”中分量，秒
        Dim du As Integer, ss As Double, fen As Double, miao As Double
        du = Int(x)                                     '度
        ' ss holds MM.SS. The tiny offset keeps a value such as 29.9999999 from dropping to 29
        ' minutes.
        ss = (x - du) * 100                                '分钟((小数点后2位，精确到分钟)
        fen = Int(ss + 0.000005)             '秒(小数点后4位,精确到秒)
        If fen > 60 Then
            ' The warning does not stop the calculation; the value is still returned.
            MsgBox(" 方向值分数有错误！请重输")
        End If
        miao = (x * 10000 - du * 10000 - fen * 100)     '求分量
        If miao > 60 Then
            MsgBox(" 方向值秒数有错误！请重输")
        End If

        ' For 30.3045: 45 + 30×60 + 30×3600 = 109845 seconds.
        Dsec = miao + fen * 60 + du * 3600
    End Function

    '度分秒角到度分格式化函数
    Public Function DD_MMSS(ByVal x As Double) As Double
        Dim dd As Integer, rest As Double, mm As Double, seconds As Double
        ' This is the inverse of Dsec: 109845 → 30 degrees, rest 1845 → 30 minutes, 45 seconds →
        ' 30.3045. Fractional seconds stay in the last places.
        dd = Int(x / 3600)
        rest = x - dd * 3600
        mm = Int(rest / 60)
        seconds = rest - mm * 60

        DD_MMSS = dd + mm / 100 + seconds / 10000
    End Function

    '输出角度，第二参数为秒分位数
    Function angle2(ByVal angle3 As Double, Optional ByVal intFillLen As Integer = 2) As String   '角度，秒的位数
        ' The input is decimal degrees, not packed: 30.5125 gives d0 30, fen 30.75, fen1 30 and
        ' sec2 45, so the text reads 30°30’45" in the form that ang1 parses back.
        Dim ddo As String, d0 As Integer, fen As Double, sec2 As Double, fen1 As Integer
        If angle3 < 0 Then
            ' For a negative angle, only the degrees carry the sign (a "-" put in front when they
            ' are 0). Minutes and seconds come from the absolute value.
            d0 = -Int(Math.Abs(angle3))
        Else
            d0 = Int(angle3)
        End If
        fen = (Math.Abs(angle3) - Math.Abs(d0)) * 60
        fen1 = Int(fen)
        sec2 = (fen - fen1) * 60

        ' Seconds keep intFillLen decimals, but Str prints no trailing zeros, so 45.00 appears as
        ' 45.
        sec2 = Math.Round(sec2, intFillLen)
        ' Seconds that round up to 60 carry into the minutes, and minutes into the degrees.
        If sec2 >= 60 Then sec2 = sec2 - 60 : fen1 = fen1 + 1
        If fen1 >= 60 Then fen1 = 0 : d0 = d0 + If(angle3 < 0, -1, 1)
        If sec2 < 10 And sec2 >= 1 Then
            ddo = "0" & Trim(Str(sec2)) & Chr(34)
        ElseIf sec2 < 1 Then
            ' Str writes 0 as "0" and 0.5 as ".5".
            ddo = "00" & Trim(Str(sec2)).TrimStart("0"c) & Chr(34)
            If intFillLen = 0 Then
                ddo = "00"
            End If
        Else
            ddo = Trim(Str(sec2)) & Chr(34)
        End If


        If fen1 < 10 Then
            angle2 = Trim(Str(d0)) & ChrW(176) & "0" & Trim(Str(fen1)) & ChrW(8217) & ddo
        Else
            angle2 = Trim(Str(d0)) & ChrW(176) & Trim(Str(fen1)) & ChrW(8217) & ddo
        End If
        ' Under one degree the degrees are 0, which carries no sign.
        If angle3 < 0 And d0 = 0 Then angle2 = "-" & angle2
    End Function

    Function ang1(ByVal ang3 As String) As Double
        Dim d0 As String, m0 As String, sec0 As String

        ' Expects degrees before °, exactly two minute digits, ’, then the seconds and one closing
        ' mark, which the length count leaves out. 30°30’45" yields 30, 30 and 45, giving 30.5125.
        d0 = Left(ang3, ang3.IndexOf("°"))

        m0 = ang3.Substring(ang3.IndexOf("°") + 1, 2)
        sec0 = (ang3.Substring(ang3.IndexOf("°") + 4, Len(ang3) - ang3.IndexOf("’") - 2))

        ' The string parts are converted to numbers implicitly. A negative angle's minutes and
        ' seconds take the sign of its degrees.
        ang1 = d0 + If(d0.StartsWith("-"), -1, 1) * (m0 / 60 + sec0 / 3600)

        Return (ang1)
    End Function

    '度分秒角到度格式化函数
    Function DMSToDeg(ByVal x As Double) As Double
        ' This reverses DegToDMS. For example, 30.3045 gives 30 + 30/60 + 45/3600 = 30.5125°. As in
        ' Dsec, the small offset keeps a value such as 19.9999999 from losing a whole minute.
        DMSToDeg = Int(x) + Int((x - Int(x)) * 100 + 0.000005) / 60 + ((x - Int(x)) * 100 - Int((x - Int(x)) * 100 + 0.000005)) * 100 / 3600
    End Function

    '四舍六入函数
    Public Function jw(ByVal x As Double, ByVal n As Integer) As Double
        ' Rounds to n decimals, with halves going to the even neighbour: 0.375, n=2 → 37.5 → 37 is
        ' odd → 0.38. 0.125 → 12.5 → 0.12. The scaled value must fit in Integer, and only an x1 of
        ' exactly 0.5 counts as a half.
        x = x * 10 ^ n
        Dim x0 As Integer, x1 As Double, x2 As Double
        x0 = Int(x)
        x1 = x - x0

        x2 = x0 Mod 2

        If x1 > 0.5 Then
            x0 = x0 + 1
        ElseIf x1 = 0.5 And x2 = 1 Then
            x0 = x0 + 1
        Else
            x0 = Int(x)
        End If
        jw = x0 / 10 ^ n
    End Function

    '高斯坐标dms格式的输出处理
    Public Function spaDFM(ByVal H2 As Double) As String
        Dim x, x01 As Double, x00 As String
        x = ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100     '取横坐标的秒分量，并判断是否为零
        x01 = Math.Abs(x - Int(x + 0.00000001))

        If x01 > 0.0001 Then
            ' Output is degrees×10000, minutes×100 and the seconds, separated by two spaces:
            ' 30.3045 gives 300000, 3000 and about 45.
            x00 = Int(H2) * 10000 & "  " & Int((H2 - Int(H2)) * 100) * 100 & "  " & ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100
        Else
            x00 = Int(H2) * 10000 & "  " & Int((H2 - Int(H2)) * 100) * 100 & "  " & ((H2 - Int(H2)) * 100 - Int((H2 - Int(H2)) * 100)) * 100
        End If

        Return (x00)
    End Function

    '把“度.分秒”格式的角度转化为十进制角度
    Public Function FDEG(ByVal x As Double) As Double
        Dim ax, s1, s2, s3, s4 As String, l As Integer
        If x >= 0 Then
            ax = Str(x)
            s1 = Trim(ax)
            ' The packed value is split as text: 30.3045 → "30", "30", "45" → 30 + 0.5 + 0.0125 =
            ' 30.5125. A third seconds digit counts as tenths of a second, and 30.3 means 30°30′.
            l = InStr(s1, ".") - 1
            If l >= 0 Then
                s2 = Mid(s1, 1, l)
                s3 = Mid(s1, l + 2, 2)
                s4 = Mid(s1, l + 4, 3)
                FDEG = Val(s2) + Val(s3) / 10 ^ Len(s3) / 0.6 + Val(s4) / 10 ^ Len(s4) / 36
            ElseIf l = -1 Then
                FDEG = Val(s1)
            End If
        Else
            ' Negative input only warns, and the function returns 0.
            MsgBox("角度输入有错误，请检查")
        End If

    End Function

    '弧度转化函数
    Function Fhd(ByVal x As Double) As Double
        Fhd = x * PI() / 180
        Return (Fhd)
    End Function

    '坐标处理函数
    Function abc(ByVal x As Double) As Double
        Dim int0 As Decimal, int1 As Long
        Dim s1, s2, s3 As String, d As Integer, d0 As Long
        int0 = x * 10000
        int1 = Int(int0)
        s1 = Str(x)
        s2 = Trim(s1)
        ' Appending "." puts the point of a whole number past its end, so Mid returns empty and d
        ' is 0.
        d0 = InStr(s2 & ".", ".")
        ' This reads the fifth decimal digit from the text form and rounds to four decimals,
        ' half-to-even. A whole number has none.
        s3 = Mid(s2, d0 + 5, 1)
        d = Val(s3)
        ' int1 is x truncated to four decimals and d is the fifth digit: 2.00017 gives 20001 and
        ' 7, so the result rounds up to 2.0002.
        If d > 5 Then
            abc = (int1 + 1) / 10000
        ElseIf d = 5 And int1 Mod 2 <> 0 Then
            abc = (int1 + 1) / 10000
        Else
            abc = int1 / 10000
        End If
        If d < 5 Or d = 0 Then
            abc = int1 / 10000
        End If
        Return (abc)
    End Function

    '一测站的角度计算
    Public Function Getzuojiao(ByVal Xh As Double, ByVal Yh As Double, ByVal Xz As Double, ByVal Yz As Double, ByVal Xq As Double, ByVal Yq As Double) As Double

        Dim angle1 As Double, angle2 As Double

        ' Bearings from the station (Xz,Yz) to the back point h and to the forward point q are
        ' taken in seconds, so that they can be subtracted directly.
        angle1 = Dsec(alpha(Xz, Yz, Xh, Yh))
        angle2 = Dsec(alpha(Xz, Yz, Xq, Yq))

        ' A negative difference wraps by 1296000 s (360°). With 30.3045 to h and 10.0000 to q:
        ' 36000 − 109845 + 1296000 = 1222155 s, packed as 339.2915.
        If angle2 - angle1 < 0 Then : Getzuojiao = angle2 - angle1 + 360 * 3600
        Else : Getzuojiao = angle2 - angle1
        End If

        Getzuojiao = DD_MMSS(Getzuojiao)
    End Function


    '计算两点点的距离
    Public Function GetDist(ByVal Xa As Double, ByVal Ya As Double, ByVal Xb As Double, ByVal Yb As Double) As Double
        GetDist = Math.Sqrt((Xa - Xb) * (Xa - Xb) + (Ya - Yb) * (Ya - Yb))
    End Function

    '在x附近产生±dx范围内的随机值
    Function GetRand(ByVal x As Double, ByVal dx As Double) As Double
        ' Rnd lies in [0,1), so the result lies in [x − dx, x + dx).
        GetRand = (Rnd() - 0.5) * 2 * dx + x
    End Function

    '角度小于180度的，加减180度后的角度产生。
    Function GetDMS(ByVal angle As Double, Optional ByVal zy As Integer = 0, Optional ByVal wc As Double = 3, Optional ByVal rs As Boolean = False) As Boolean
        Dim de As Double, d As Integer, dm As Double, m As Integer, s As Double, sm As Integer
        ' angle is packed D.MMSS. A nonzero zy adds or removes 180° to give the opposite-face
        ' reading.
        If zy = 0 Then
            de = angle
        Else
            If angle > 180 Then
                de = angle - 180
            Else : de = angle + 180
            End If
        End If
        ' wc is in seconds. The perturbed total is wrapped into one turn of 1296000 s before it is
        ' repacked and converted to decimal degrees.
        de = GetRand(Dsec(de), wc)
        If de < 0 Then
            de = de + 1296000
        ElseIf de > 1296000 Then
            de = de - 1296000
        End If
        de = DMSToDeg(DD_MMSS(de))   '度化为秒再转换为度

        If de < 0 Then
            d = -Int(Math.Abs(de))
        Else
            d = Int(de)
        End If
        deg = Trim(Str(d))                 '度保存在‘deg’参数中
        dm = (Math.Abs(de) - Math.Abs(d)) * 60
        ' Seconds are truncated to whole seconds unless rs is set.
        m = Int(dm)
        s = (dm - m) * 60
        sm = Int(s)
        If rs = True Then                             '四舍六入后保存
            ' s10 is the first decimal of the seconds: 45.6 → 46, 45.5 → 46 (45 is odd), and 44.5
            ' stays 44.
            Dim s10 As Integer = Int((s - sm) * 10 + 0.000001)
            If s10 > 5 Then s = s + 1
            If s10 = 5 Then
                If sm Mod 2 <> 0 Then s = s + 1
            End If
            sm = Int(s)
        End If

        ' Rounding can reach 60 seconds, which carries into the minutes and then into the degrees.
        If sm >= 60 Then
            s = s - 60 : sm = 0 : m = m + 1
        End If
        If m >= 60 Then
            m = 0 : d = d + 1
        End If
        deg = Trim(Str(d))
        sm = Int(s)

        If sm < 10 And sm >= 1 Then
            sec = "0" & Trim(Str(sm))           '秒保存在‘sec’参数中
        ElseIf sm < 1 Then
            sec = "00"
        Else : sec = Trim(Str(sm))
        End If
        If m < 10 Then '分保存在‘min’参数中
            min = "0" & Trim(Str(m))
        Else : min = Trim(Str(m))
        End If

    End Function

    'DMS格式角度转化为秒
    Function DMSGetD(ByVal du As String, ByVal fei As String, ByVal miao As String) As Double
        Dim d, f As Integer, m As Integer
        ' Dim d, f As Integer makes both Integer, so each text part becomes a whole number.
        ' ("30","30","45") → 109845, the same as Dsec(30.3045).
        d = du : f = fei : m = miao
        DMSGetD = m + (f * 60.0) + (d * 3600.0)
    End Function

    '得到一个近似设定坐标的测量边长
    Public Function GetRndDist(ByVal dist As Double, Optional ByVal wc As Double = 0.001) As Double
        ' Perturbs the distance by up to ±wc and keeps four decimals.
        GetRndDist = Math.Round(GetRand(dist, wc), 4)
    End Function

    Function test(ByVal strInput As String, ByVal intFillLen As Integer, ByVal strFillString As String, Optional ByVal blnFillBefore As Boolean = True) As String
        Dim N As Integer
        ' Input longer than intFillLen is returned unchanged, and input of equal length gets no
        ' padding. StrDup repeats only the first character of strFillString.
        If intFillLen < Len(strInput) Then : test = strInput : Exit Function ' 如果超过指定长度则不处理
        End If
        If blnFillBefore Then
            N = intFillLen - Len(strInput)                             '              向前补白
            test = StrDup(N, strFillString) & strInput
        Else
            N = intFillLen - Len(strInput)                             '              向后补白
            test = strInput & StrDup(N, strFillString)
        End If
    End Function


    '小数部分在右面补0到指定位数
    Public Function testnum(ByVal strInput As Double, Optional ByVal intFillLen As Integer = 3) As String
        ' A whole number gets a trailing point for the padding to count from: 12 → "12." →
        ' "12.000", and 12.5 → "12.500" with the default of three.
        If strInput - Int(strInput) < 0.00000001 Then
            testnum = strInput & "."
        Else : testnum = strInput
        End If
        ' A number with more decimals than intFillLen is left as it is.
        testnum = testnum & StrDup(Math.Max(0, intFillLen + testnum.IndexOf(".") + 1 - Len(testnum)), "0")

        Return testnum
    End Function
End Module
