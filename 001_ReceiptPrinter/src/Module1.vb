''' <summary>
''' Holds program-wide fields for printing and layout, such as printer name, print date, scale
''' factors, label rectangles and mm/pixel ratios, next to stateless formatting functions that read
''' none of them. The amount functions parse with Val and round to two decimals first. They then
''' format with a pattern, spell the amount out in capital numerals with units, or emit fen digits
''' padded to a fixed width. The date functions parse with CType, and most fall back to today's
''' date. ToStringFormat/StringFormatToCode and BoolToFlag/FlagToBool are paired text encoders for
''' saving settings.
''' </summary>
Module Module1
    Public Structure LabelPosition
        Dim name As String
        Dim X As Single
        Dim Y As Single
        Dim Width As Single
        Dim Height As Single
    End Structure
    ''' <summary>
    ''' Module fields are shared by the whole program, so a change made by one form is seen by every
    ''' other reader.
    ''' </summary>
    Public PrinterName As String
    Public PrintDate As Date
    Public IsAutoLayout As Boolean = False
    Public PrintTestEnabled As Boolean
    Public IsModified As Boolean
    Public ScaleX As Single = 1
    Public ScaleY As Single = 1
    Public ActiveCanvas As ImageViewer
    Public LabelPositions() As LabelPosition
    Public ShowSampleData As Boolean = False
    ''' <summary>
    ''' 96 / 25.4 is the pixel count per millimetre at 96 dots per inch, so 10 mm is about 37.8
    ''' pixels.
    ''' </summary>
    Public PixelsPerMmX As Single = 3.7795277
    Public PixelsPerMmY As Single = 3.7795277
    ''' <summary>
    ''' The reciprocal of PixelsPerMmX, computed as a Double: one pixel at 96 dpi is about 0.2646
    ''' mm.
    ''' </summary>
    Public MmPerPixelX As Double = 25.4 / 96
    Public MmPerPixelY As Double = 25.4 / 96
    '收益率取2位
    Public Function FormatRoundedTwoDecimals(ByVal d As Double) As String
        ' Math.Round rounds half to even by default, so 0.125 becomes 0.12, and the pattern always
        ' prints two decimals, so 3 becomes 3.00.
        d = Math.Round(d, 2)
        Return Format(d, "0.00")
    End Function
    '数字转换k位精度，移动转换经常使用
    Public Function FormatRoundedDigits(ByVal st As String, ByVal k As Short) As String
        Dim a As Double
        ' Val reads only the leading number, always with a period as the decimal point, and gives
        ' 0 for text that does not start with a number, so "1,234.5" yields 1. Math.Round rejects
        ' k below 0 or above 15.
        a = Math.Round(Val(st), k)
        ' With k = 0 the rounded value is printed as is; for example "6.5" rounds to even and
        ' gives "6".
        If k = 0 Then Return a.ToString
        ' Builds a pattern with k zeros after the point, so k = 3 turns "12.3456" into "12.346".
        Dim s As String = "0."
        For i As Short = 1 To k
            s += "0"
        Next
        Return Format(a, s)
    End Function
    '数字转换2位精度
    Public Function FormatAmount(ByVal st As String) As String
        Return FormatRoundedDigits(st, 2)
    End Function
    '数字转换2位精度，加人民币符号
    Public Function FormatYenAmount(ByVal st As String) As String
        ' Uses the same two-decimal rounding and adds the fullwidth yuan sign U+FFE5 in front, so
        ' "3.1" gives "￥3.10".
        Dim a As Double
        a = Math.Round(Val(st), 2)
        Return ChrW(&HFFE5) & Format(a, "0.00")
    End Function
    '数字转换中文大写
    Public Function ToChineseCapitalAmount(ByVal St As String) As String
        ' Digits covers 0–9. Weights gives the unit for each power of ten of the integer part,
        ' indices 0 to 11, so at most twelve integer digits get a unit.
        Dim Digits(10) As String, Weights(12) As String
        Dim i As Short, lCount As Short, lStr As String, lSign As Boolean, sValue As String
        Digits(0) = "零"
        Digits(1) = "壹"
        Digits(2) = "贰"
        Digits(3) = "叁"
        Digits(4) = "肆"
        Digits(5) = "伍"
        Digits(6) = "陆"
        Digits(7) = "柒"
        Digits(8) = "捌"
        Digits(9) = "玖"
        Weights(0) = "元"
        Weights(1) = "拾"
        Weights(2) = "佰"
        Weights(3) = "仟"
        Weights(4) = "万"
        Weights(5) = "拾"
        Weights(6) = "佰"
        Weights(7) = "仟"
        Weights(8) = "亿"
        Weights(9) = "拾"
        Weights(10) = "佰"
        Weights(11) = "仟"
        St = Math.Round(Val(St), 2).ToString
        ' Works on the amount in fen, at least two digits, so the last two characters are the jiao
        ' and fen digits. For example, 1005.25 becomes "100525" and 0.05 becomes "05".
        sValue = (Val(St) * 100.0#).ToString("00")
        lCount = sValue.Length
        lSign = False
        lStr = ""
        ' Each integer digit's power of ten is lCount - 2 - i, which indexes Weights. A zero at 元
        ' or 亿 still writes that unit, and at 万 too unless the whole 万 group is zero. Other zeros
        ' set lSign so the next non-zero digit gets a single 零, and 1005.25 gives 壹仟零伍元.
        For i = 1 To (lCount - 2)
            Dim x As Short
            x = Val(Mid(sValue, i, 1))
            If x = 0 Then
                If ((lCount - 2 - i = 4 And Not lStr.EndsWith("亿")) Or (lCount - 2 - i = 8) Or (lCount - 2 - i = 0)) Then
                    lStr = lStr & Weights(lCount - 2 - i)
                    lSign = False
                Else
                    lSign = True
                End If
            Else
                If lSign = True Then lStr = lStr & "零" & Digits(x) & Weights(lCount - 2 - i) Else lStr = lStr & Digits(x) & Weights(lCount - 2 - i)
                lSign = False
            End If
        Next
        ' After the loop i equals lCount - 1, so Mid at i and at i + 1 reads the jiao digit and
        ' the fen digit.
        lSign = False
        Dim j As Short
        j = Val(Mid(sValue, i, 1))
        ' A zero jiao after some integer text sets lSign so that a non-zero fen gets a 零 in front.
        ' With no integer text, as for 0.05, the result is just 伍分.
        If (j <> 0) Then
            lStr = lStr & Digits(j) & "角"
        ElseIf lStr <> "" Then
            lSign = True
        End If
        j = Val(Mid(sValue, i + 1, 1))
        If (j <> 0) Then
            If lSign = True Then lStr = lStr & "零" & Digits(j) & "分" Else lStr = lStr & Digits(j) & "分"
            lSign = False
        Else
            ' A zero fen always ends the text with 整. For example 1005.20 gives 壹仟零伍元贰角整, 1005.05
            ' gives 壹仟零伍元零伍分, and an amount of 0 gives only 整.
            lSign = True
        End If
        If lSign = True Then lStr = lStr & "整"
        Return lStr
    End Function
    '小写金额（以分为单位），不足位数时前面补人民币符号和空格
    Public Function PadAmountWithYen(ByVal St As String, ByVal xs As Short) As String
        ' Scales the rounded amount to fen with plain ToString. If that text is shorter than xs +
        ' 6 characters, a ￥ goes in front and spaces fill the left to exactly xs + 6. With xs = 2,
        ' 12.5 becomes "1250" and then "   ￥1250". Longer text comes back without the sign or
        ' padding.
        Dim sValue As String
        St = Math.Round(Val(St), 2).ToString
        sValue = (Val(St) * 100.0#).ToString
        If sValue.Length < xs + 6 Then sValue = ChrW(&HFFE5) & sValue
        For i As Short = sValue.Length To xs + 6 - 1
            sValue = " " & sValue
        Next
        Return sValue
    End Function
    '金额（以分为单位）逐位转换中文大写数字，不足位数时前面补“零”
    Public Function ToChineseDigitsPadded(ByVal St As String, ByVal xs As Short) As String
        ' Maps every fen digit to its capital numeral and left-pads with 零 to xs + 6 characters.
        ' With xs = 2, 12.5 gives 壹贰伍零 and then 零零零零壹贰伍零; a longer result is not cut.
        Dim digit(10) As String
        digit(0) = "零"
        digit(1) = "壹"
        digit(2) = "贰"
        digit(3) = "叁"
        digit(4) = "肆"
        digit(5) = "伍"
        digit(6) = "陆"
        digit(7) = "柒"
        digit(8) = "捌"
        digit(9) = "玖"
        Dim c As String, cc As String
        St = Math.Round(Val(St), 2).ToString
        c = (Val(St) * 100.0#).ToString
        Dim i As Short, x As Short
        cc = ""
        For i = 1 To c.Length
            x = Val(Mid(c, i, 1))
            cc = cc & digit(x)
        Next
        If cc.Length < xs + 6 Then cc = "零" & cc
        For i = cc.Length To xs + 6 - 1
            cc = "零" & cc
        Next
        Return cc
    End Function
    '年月日转换中文字符串
    Public Function FormatDateChinese(ByVal st As String) As String
        ' Text that does not parse, including an empty string, falls back to today's date instead
        ' of throwing. The parse uses the current culture, and the month and day carry no leading
        ' zero.
        Dim dt As Date
        dt = Nothing
        Try
            dt = CType(st, Date)
        Catch ex As Exception
            dt = Date.Now
        End Try
        Return dt.Year.ToString & "年" & dt.Month.ToString & "月" & dt.Day.ToString & "日"
    End Function
    '年月日转换中文字符串
    Public Function FormatDateDashed(ByVal st As String) As String
        ' Uses the same fallback as FormatDateChinese and joins the parts with the fullwidth
        ' hyphen U+FF0D.
        Dim dt As Date
        dt = Nothing
        Try
            dt = CType(st, Date)
        Catch ex As Exception
            dt = Date.Now
        End Try
        Return dt.Year.ToString & "－" & dt.Month.ToString & "－" & dt.Day.ToString
    End Function
    '年月日转换中文字符串
    Public Function FormatDateSpaced(ByVal st As String) As String
        ' Uses the same fallback; every part, the day included, is followed by an ideographic
        ' space U+3000.
        Dim dt As Date
        dt = Nothing
        Try
            dt = CType(st, Date)
        Catch ex As Exception
            dt = Date.Now
        End Try
        Return dt.Year.ToString & "　" & dt.Month.ToString & "　" & dt.Day.ToString & "　"
    End Function
    '年月日转换大写中文字符串
    Public Function ToChineseDate(ByVal st As String) As String
        ' Year digits are mapped one at a time. Months and days come from the dy table, where
        ' single digits and the values 10, 20 and 30 carry a leading 零, so month 10 is 零壹拾 and day
        ' 21 is 贰拾壹.
        Dim result = ""
        Dim dt As Date
        dt = Nothing
        Try
            ' If parsing fails, the Catch leaves result empty, so this returns "" rather than
            ' today's date.
            dt = CType(st, Date)
            Dim digit(10) As String
            digit(0) = "零"
            digit(1) = "壹"
            digit(2) = "贰"
            digit(3) = "叁"
            digit(4) = "肆"
            digit(5) = "伍"
            digit(6) = "陆"
            digit(7) = "柒"
            digit(8) = "捌"
            digit(9) = "玖"
            Dim yy As String, mm, dd As Integer
            yy = dt.Year.ToString
            mm = dt.Month
            dd = dt.Day
            For Each a As Char In yy
                result = result & digit(Val(a))
            Next
            result = result & "年"
            Dim dy(31) As String
            dy(0) = "零"
            dy(1) = "零壹"
            dy(2) = "零贰"
            dy(3) = "零叁"
            dy(4) = "零肆"
            dy(5) = "零伍"
            dy(6) = "零陆"
            dy(7) = "零柒"
            dy(8) = "零捌"
            dy(9) = "零玖"
            dy(10) = "零壹拾"
            dy(11) = "壹拾壹"
            dy(12) = "壹拾贰"
            dy(13) = "壹拾叁"
            dy(14) = "壹拾肆"
            dy(15) = "壹拾伍"
            dy(16) = "壹拾陆"
            dy(17) = "壹拾柒"
            dy(18) = "壹拾捌"
            dy(19) = "壹拾玖"
            dy(20) = "零贰拾"
            dy(21) = "贰拾壹"
            dy(22) = "贰拾贰"
            dy(23) = "贰拾叁"
            dy(24) = "贰拾肆"
            dy(25) = "贰拾伍"
            dy(26) = "贰拾陆"
            dy(27) = "贰拾柒"
            dy(28) = "贰拾捌"
            dy(29) = "贰拾玖"
            dy(30) = "零叁拾"
            dy(31) = "叁拾壹"
            result = result & dy(mm) & "月" & dy(dd) & "日"
        Catch ex As Exception
            dt = Date.Now
        End Try
        Return result
    End Function
    '年月日转换大写中文字符串
    Public Structure ChineseDate
        Dim Year As String
        Dim Month As String
        Dim Day As String
    End Structure
    ''' <summary>
    ''' Builds the same numerals as ToChineseDate but returns year, month and day separately,
    ''' without 年, 月 or 日. Unlike ToChineseDate, text that does not parse yields today's date.
    ''' </summary>
    Public Function SplitChineseDate(ByVal st As String) As ChineseDate
        Dim re As New ChineseDate
        re.Year = ""
        Dim dt As Date
        dt = Nothing
        Try
            dt = CType(st, Date)
        Catch ex As Exception
            dt = Date.Now
        End Try
        Dim digit(10) As String
        digit(0) = "零"
        digit(1) = "壹"
        digit(2) = "贰"
        digit(3) = "叁"
        digit(4) = "肆"
        digit(5) = "伍"
        digit(6) = "陆"
        digit(7) = "柒"
        digit(8) = "捌"
        digit(9) = "玖"
        Dim yy As String, mm, dd As Integer
        yy = dt.Year.ToString
        mm = dt.Month
        dd = dt.Day
        For Each a As Char In yy
            re.Year = re.Year & digit(Val(a))
        Next
        Dim dy(31) As String
        dy(0) = "零"
        dy(1) = "零壹"
        dy(2) = "零贰"
        dy(3) = "零叁"
        dy(4) = "零肆"
        dy(5) = "零伍"
        dy(6) = "零陆"
        dy(7) = "零柒"
        dy(8) = "零捌"
        dy(9) = "零玖"
        dy(10) = "零壹拾"
        dy(11) = "壹拾壹"
        dy(12) = "壹拾贰"
        dy(13) = "壹拾叁"
        dy(14) = "壹拾肆"
        dy(15) = "壹拾伍"
        dy(16) = "壹拾陆"
        dy(17) = "壹拾柒"
        dy(18) = "壹拾捌"
        dy(19) = "壹拾玖"
        dy(20) = "零贰拾"
        dy(21) = "贰拾壹"
        dy(22) = "贰拾贰"
        dy(23) = "贰拾叁"
        dy(24) = "贰拾肆"
        dy(25) = "贰拾伍"
        dy(26) = "贰拾陆"
        dy(27) = "贰拾柒"
        dy(28) = "贰拾捌"
        dy(29) = "贰拾玖"
        dy(30) = "零叁拾"
        dy(31) = "叁拾壹"
        re.Month = dy(mm)
        re.Day = dy(dd)
        Return re
    End Function
    '是或否的转换
    Public Function ToYesNo(ByVal st As String) As String
        ' Only "true", "True", "TRUE" and 是 map to 是; any other text, "1" or "tRue" included,
        ' gives 否.
        If st = "true" Or st = "True" Or st = "TRUE" Or st = "是" Then Return "是" Else Return "否"
    End Function
    '将布尔转换为文本型方法“BoolToFlag”、将文本型转换为布尔方法“FlagToBool”以及文本与StringFormat互相转换，方便保存
    Public Function ToStringFormat(ByVal st As String) As StringFormat
        ' The first character picks a cell in a 3 by 3 grid: 1–3 is the top row, 4–6 the middle,
        ' 7–9 the bottom, each row running left, centre, right. A second character of 1 sets
        ' LineLimit and anything else sets NoWrap, so "51" centres both ways with LineLimit. Any
        ' other first character keeps the default alignment.
        Dim i As Short
        Dim j As Short
        Dim re As New StringFormat
        i = Val(Mid(st, 1, 1))
        j = Val(Mid(st, 2, 1))
        Select Case i
            Case 1
                re.LineAlignment = StringAlignment.Near
                re.Alignment = StringAlignment.Near
            Case 2
                re.LineAlignment = StringAlignment.Near
                re.Alignment = StringAlignment.Center
            Case 3
                re.LineAlignment = StringAlignment.Near
                re.Alignment = StringAlignment.Far
            Case 4
                re.LineAlignment = StringAlignment.Center
                re.Alignment = StringAlignment.Near
            Case 5
                re.LineAlignment = StringAlignment.Center
                re.Alignment = StringAlignment.Center
            Case 6
                re.LineAlignment = StringAlignment.Center
                re.Alignment = StringAlignment.Far
            Case 7
                re.LineAlignment = StringAlignment.Far
                re.Alignment = StringAlignment.Near
            Case 8
                re.LineAlignment = StringAlignment.Far
                re.Alignment = StringAlignment.Center
            Case 9
                re.LineAlignment = StringAlignment.Far
                re.Alignment = StringAlignment.Far
        End Select
        If j = 1 Then re.FormatFlags = StringFormatFlags.LineLimit Else re.FormatFlags = StringFormatFlags.NoWrap
        Return re
    End Function
    '将布尔转换为文本型方法“BoolToFlag”、将文本型转换为布尔方法“FlagToBool”以及文本与StringFormat互相转换，方便保存
    Public Function StringFormatToCode(ByVal df As StringFormat) As String
        ' Reverses ToStringFormat: each of the nine alignment pairs stores its digit, and the
        ' integer assigned to the String re becomes digit text.
        Dim re As String = ""
        If df.LineAlignment = StringAlignment.Near And df.Alignment = StringAlignment.Near Then re = 1
        If df.LineAlignment = StringAlignment.Near And df.Alignment = StringAlignment.Center Then re = 2
        If df.LineAlignment = StringAlignment.Near And df.Alignment = StringAlignment.Far Then re = 3
        If df.LineAlignment = StringAlignment.Center And df.Alignment = StringAlignment.Near Then re = 4
        If df.LineAlignment = StringAlignment.Center And df.Alignment = StringAlignment.Center Then re = 5
        If df.LineAlignment = StringAlignment.Center And df.Alignment = StringAlignment.Far Then re = 6
        If df.LineAlignment = StringAlignment.Far And df.Alignment = StringAlignment.Near Then re = 7
        If df.LineAlignment = StringAlignment.Far And df.Alignment = StringAlignment.Center Then re = 8
        If df.LineAlignment = StringAlignment.Far And df.Alignment = StringAlignment.Far Then re = 9
        ' A flag combination such as LineLimit with NoClip does not equal LineLimit, so it is
        ' saved as 0 and reloads as NoWrap.
        If df.FormatFlags = StringFormatFlags.LineLimit Then
            re += "1"
        Else
            re += "0"
        End If
        Return re
    End Function
    '将布尔转换为文本型方法“BoolToFlag”、将文本型转换为布尔方法“FlagToBool”以及文本与StringFormat互相转换，方便保存
    Public Function BoolToFlag(ByVal tf As Boolean) As String
        If tf Then Return "1" Else Return "0"
    End Function
    '将布尔转换为文本型方法“BoolToFlag”、将文本型转换为布尔方法“FlagToBool”以及文本与StringFormat互相转换，方便保存
    Public Function FlagToBool(ByVal tf As String) As Boolean
        ' Only the exact text "1" is True; "true", " 1" or Nothing all give False.
        If tf = "1" Then Return True Else Return False
    End Function
End Module
