Imports Dmemo

''' <summary>
''' Checks three things: how GetDateTimeString splits a note's prefix into date and time parts, how
''' getViewString removes that prefix, and how setNextFDT picks a note's next flash time from those
''' parts. A part left as Nothing repeats, so a lone minute recurs every hour. A complete date
''' flashes only once, and a note with no parts never flashes.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub PrefixPartsAreParsed()
        Dim g As New GetDateTimeString("9:5")
        ' Single digits are padded to two.
        Assert.Equal({"09", "05"}, {g.mHourString, g.mMinutesString})
        g = New GetDateTimeString("5")
        ' A lone number is read as minutes.
        Assert.Equal({Nothing, "05"}, {g.mHourString, g.mMinutesString})
        g = New GetDateTimeString((Now.Year + 1) & "/2/3 10:30")
        Assert.Equal({(Now.Year + 1).ToString, "02", "03", "10", "30"},
                     {g.mYearString, g.mMonthString, g.mDayString, g.mHourString, g.mMinutesString})
        ' A year already past is dropped, but the month and day are kept.
        g = New GetDateTimeString("2000/12/3")
        Assert.Equal({Nothing, "12", "03"}, {g.mYearString, g.mMonthString, g.mDayString})
        g = New GetDateTimeString("12/40")
        ' Day 40 is invalid, so both the month and the day are discarded.
        Assert.Equal({Nothing, Nothing}, {g.mMonthString, g.mDayString})
        g = New GetDateTimeString("水　7:00")
        ' Weekdays are numbered from Sunday as 0, as in DayOfWeek, and a full-width space also
        ' works as a separator.
        Assert.Equal({"3", "07", "00"}, {g.mWeekDayString, g.mHourString, g.mMinutesString})
        g = New GetDateTimeString("thu 7:00")
        Assert.Equal("4", g.mWeekDayString)
        g = New GetDateTimeString("Saturday 7:00")
        Assert.Equal("6", g.mWeekDayString)
        g = New GetDateTimeString("t 9:00")
        ' The single letter "t" could mean either Tuesday or Thursday and "tx" matches no day, so
        ' the weekday is Nothing while the time is still parsed.
        Assert.Equal({Nothing, "09"}, {g.mWeekDayString, g.mHourString})
        g = New GetDateTimeString("tx 9:00")
        Assert.Equal({Nothing, "09"}, {g.mWeekDayString, g.mHourString})
        g = New GetDateTimeString("")
        Assert.Equal({Nothing, Nothing, Nothing}, {g.mDayString, g.mHourString, g.mMinutesString})
    End Sub

    <Fact>
    Public Sub ViewStringDropsOnlyTheLeadingPrefix()
        ' Only a prefix at the very start is dropped, and it ends at the first ">"; a prefix with
        ' no closing bracket is kept.
        Assert.Equal("a>b", getViewString("<F>a>b"))
        Assert.Equal("memo <1:00>", getViewString("memo <1:00>"))
        Assert.Equal("<open", getViewString("<open"))
    End Sub

    Private Function NextFlash(ByVal y As String, ByVal mo As String, ByVal d As String,
                               ByVal wd As String, ByVal h As String, ByVal mi As String) As Date
        Dim f As New mForm With {.mFYear = y, .mFMonth = mo, .mFDay = d,
                                 .mFWeekDay = wd, .mFHour = h, .mFMin = mi}
        Dim found As Boolean = Main().setNextFDT(f)
        ' setNextFDT's return value must agree with whether a time was found, that is, whether it
        ' is not Date.MaxValue.
        Assert.Equal(found, f.mFlashDT <> Date.MaxValue)
        Return f.mFlashDT
    End Function

    <Fact>
    Public Sub PartsNotGivenRepeat()
        Dim t As Date = NextFlash(Nothing, Nothing, Nothing, Nothing, Nothing, "30")
        Assert.Equal(30, t.Minute)
        Assert.InRange(t, Now, Now.AddHours(1))
        t = NextFlash(Nothing, Nothing, Nothing, Nothing, "10", "15")
        Assert.Equal({10, 15}, {t.Hour, t.Minute})
        Assert.InRange(t, Now, Now.AddDays(1))
        t = NextFlash(Nothing, Nothing, Nothing, "3", "08", Nothing)
        Assert.Equal(DayOfWeek.Wednesday, t.DayOfWeek)
        Assert.Equal(New TimeSpan(8, 0, 0), t.TimeOfDay)
        Assert.InRange(t, Now, Now.AddDays(7))
        ' Given only day 31, months without a 31st are skipped, so the result is at most two
        ' months away, at 0:00.
        t = NextFlash(Nothing, Nothing, "31", Nothing, Nothing, Nothing)
        Assert.Equal({31, 0}, {t.Day, t.Hour})
        Assert.InRange(t, Now, Now.AddMonths(2))
        ' Given 29 February, the result falls in a leap year; the eight-year range allows for a
        ' century year that is not a leap year.
        t = NextFlash(Nothing, "02", "29", Nothing, Nothing, Nothing)
        Assert.True(Date.IsLeapYear(t.Year))
        Assert.InRange(t, Now, Now.AddYears(8))
    End Sub

    <Fact>
    Public Sub FullDateFlashesOnceAndNoPartsNever()
        Dim y As String = (Now.Year + 3).ToString
        ' When the hour is given and the minutes are not, the minutes become 0, and a complete
        ' future date is used exactly.
        Assert.Equal(New Date(Now.Year + 3, 1, 2, 9, 0, 0), NextFlash(y, "01", "02", Nothing, "09", Nothing))
        ' 1 January of this year at 0:00 has already passed, and a complete date does not repeat,
        ' so it never flashes.
        Assert.Equal(Date.MaxValue, NextFlash(Now.Year.ToString, "01", "01", Nothing, Nothing, Nothing))
        Assert.Equal(Date.MaxValue, NextFlash(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
    End Sub
End Class
