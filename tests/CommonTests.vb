''' <summary>
''' The date, number, unit and text helpers of common.vb.
''' </summary>
Public Class CommonTests
    <Fact>
    Public Sub DatesFromMay2019AreReiwa()
        Dim st As ST_DATE
        ' With st left empty, Cmn_GetDate must succeed and report Reiwa, the era of every date
        ' from May 2019 on.
        Assert.True(Cmn_GetDate(st))
        Assert.Equal("令和", st.gengo)
        st = New ST_DATE With {.year = 2019, .month = 5, .day = 1}
        Cmn_GetWarekiData(st)
        Assert.Equal("R1", st.gen & st.nen)
        ' Reiwa 1 is 2019, so Reiwa 8 is 2026.
        Assert.True(Cmn_GetYMDFromString("令和8年12月16日", st))
        Assert.Equal(2026, st.year)
    End Sub

    <Fact>
    Public Sub GoingBackPastMidnightEndsOnTheRightMinute()
        Dim st As New ST_DATE With {.year = 2026, .month = 12, .day = 16, .hour = 0, .minute = 10}
        ' Eleven minutes back from 00:10 on the 16th crosses midnight and lands on 23:59 of the
        ' 15th.
        Cmn_GetBackTime(st, 11)
        Assert.Equal("15 23:59", st.day & " " & st.hour & ":" & st.minute)
    End Sub

    <Fact>
    Public Sub MillimetresBecomePoints()
        ' 10 mm is 10 / 25.4 inch, and at 72 points per inch that is 28.346, compared to two
        ' decimals.
        Assert.Equal(28.35, CDbl(mmtop(10)), 2)
    End Sub

    <Fact>
    Public Sub TextWithoutDigitsIsNoNumber()
        For Each s As String In {"", "-", "."}
            Assert.True(Com_CheckClm(s, 2))
        Next
        Assert.False(Com_CheckClm("-9.5", 2))
    End Sub

    <Fact>
    Public Sub TagsWithEventHandlersLoseTheirMarkup()
        ' A tag with an on-event attribute gets its opening bracket swapped for a fullwidth one,
        ' and a tag without such an attribute comes back unchanged.
        Assert.Equal("＜img src=""a.png"" onerror=""alert(1)"">", cmn_SanitizeHTMLMore("<img src=""a.png"" onerror=""alert(1)"">"))
        Assert.Equal("＜b onclick=x>", cmn_SanitizeHTMLMore("<b onclick=x>"))
        Assert.Equal("<img src=""a.png"">", cmn_SanitizeHTMLMore("<img src=""a.png"">"))
    End Sub
End Class
