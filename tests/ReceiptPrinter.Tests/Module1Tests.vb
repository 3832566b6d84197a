''' <summary>
''' Checks the text conversions used for printing amounts and dates. Capital amounts put 零 where
''' places are skipped and end in 整 when there are no fractional units. Yen amounts are
''' right-aligned and digit runs are padded with zeros. Capital dates come back empty for input that
''' is not a date and can be split into year, month and day. Alignment codes map to StringFormat
''' settings and back unchanged.
''' </summary>
Public Class Module1Tests
    Inherits AddInTest

    <Fact>
    Sub CapitalAmountsWriteZerosAndUnits()
        Assert.Equal("壹仟零伍元贰角伍分", ToChineseCapitalAmount("1005.25"))
        Assert.Equal("壹拾贰元整", ToChineseCapitalAmount("12"))
        Assert.Equal("壹万元整", ToChineseCapitalAmount("10000"))
        Assert.Equal("伍元零伍分", ToChineseCapitalAmount("5.05"))
        Assert.Equal("伍分", ToChineseCapitalAmount("0.05"))
    End Sub

    <Fact>
    Sub DigitBoxesArePaddedToTheWidth()
        Assert.Equal("   ￥1250", PadAmountWithYen("12.5", 2))
        Assert.Equal("零零零叁肆零", ToChineseDigitsPadded("3.4", 0))
    End Sub

    <Fact>
    Sub DatesInCapitals()
        Assert.Equal("贰零贰肆年零壹拾月壹拾伍日", ToChineseDate("2024-10-15"))
        Assert.Equal("", ToChineseDate("not a date"))
        Dim d = SplitChineseDate("2024-03-20")
        Assert.Equal({"贰零贰肆", "零叁", "零贰拾"}, {d.Year, d.Month, d.Day})
    End Sub

    <Fact>
    Sub AlignmentCodesRoundTrip()
        Dim f = ToStringFormat("51")
        Assert.Equal(StringAlignment.Center, f.Alignment)
        Assert.Equal(StringAlignment.Center, f.LineAlignment)
        Assert.Equal(StringFormatFlags.LineLimit, f.FormatFlags)
        For Each code In {"10", "31", "50", "71", "90"}
            Assert.Equal(code, StringFormatToCode(ToStringFormat(code)))
        Next
    End Sub
End Class
