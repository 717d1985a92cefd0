''' <summary>The week rules that the week and day views rest on: week bounds and week numbers.</summary>
<Collection("WeekPlanner")>
Public Class WeekRuleTests
    <Fact>
    Public Sub WeekBoundsWithAndWithoutSundayFirst()
        ' Each case is date, Sunday-first flag and expected bounds: Wednesday 16 or Sunday 20
        ' gives Monday 14 to Sunday 20, while with Sunday first Wednesday 16 or Saturday 19 gives
        ' Sunday 13 to Saturday 19.
        Dim cases = {({#12/16/2026#, False, #12/14/2026#, #12/20/2026#}), ({#12/20/2026#, False, #12/14/2026#, #12/20/2026#}),
                     ({#12/16/2026#, True, #12/13/2026#, #12/19/2026#}), ({#12/19/2026#, True, #12/13/2026#, #12/19/2026#})}
        Try
            For Each c In cases
                datex = CDate(c(0)) : first = CBool(c(1))
                wochenGrenzen()
                Assert.Equal(CDate(c(2)).ToShortDateString(), montag)
                Assert.Equal(CDate(c(3)).ToShortDateString(), sonntag)
            Next
        Finally
            ' The shared first flag is reset even when an assertion fails, so later tests start
            ' with Monday weeks.
            first = False
        End Try
    End Sub

    <Fact>
    Public Sub WeekNumbersAtTheTurnOfTheYear()
        Try
            Sprache = 0
            Assert.Equal(53, WocheX(#12/31/2026#))
            Assert.Equal(53, WocheX(#1/3/2027#))
            Assert.Equal(1, WocheX(#1/4/2027#))
            Sprache = 1
            ' With Sprache at 1, the same Monday is numbered week 2 instead of week 1.
            Assert.Equal(2, WocheX(#1/4/2027#))
            Assert.Equal(53, WocheY(#1/1/2027#))
        Finally
            readSprache()
        End Try
    End Sub

    <Fact>
    Public Sub NewEntryTimesInTwelveHours()
        Assert.Equal("02:05 PM", convertzeit("14:05"))
    End Sub
End Class
