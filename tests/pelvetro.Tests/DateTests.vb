''' <summary>
''' The library's jobs through its public calls. Dates are read and written under en-US, as the
''' library's own string round trips follow the current culture.
''' </summary>
Public Class DateTests

    ''' <summary>
    ''' One helper instance serves every call in a test; xUnit builds a fresh DateTests, and so runs
    ''' the constructor again, for each test.
    ''' </summary>
    Private ReadOnly fn As New C_DateFunctions

    Public Sub New()
        ' String arguments such as "3/5/2024" and rewritten strings such as the one checked in
        ' DateStringOK are only parsed and compared correctly under en-US, so the culture is reset
        ' before every test, including after the test that switches it to de-DE.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    <Fact>
    Public Sub BuildDateRollsOverOutOfRangeParts()
        ' Out-of-range parts roll over instead of failing: month 13 of 2024 becomes January 2025,
        ' and day 0 of March becomes the last day of February, the 29th in the leap year 2024.
        Assert.Equal(#1/1/2025#, fn.BuildDate("13", "1", "2024"))
        Assert.Equal(#2/29/2024#, fn.BuildDate("3", "0", "2024"))
    End Sub

    <Fact>
    Public Sub GoodDateElementsStopsAtTheFirstBadPart()
        ' The three flags are ByRef outputs, one per part, and they are rewritten on every call.
        Dim m, d, y As Boolean
        Assert.True(fn.GoodDateElements(2, 29, 2024, m, d, y))
        Assert.False(fn.GoodDateElements(2, 30, 2023, m, d, y))
        Assert.Equal({True, False, True}, {m, d, y})
        Assert.False(fn.GoodDateElements(13, 1, 2024, m, d, y))
        Assert.Equal({False, False, False}, {m, d, y})
        ' Month 1 passes and year 1699 fails, yet the day flag is also False although every month
        ' has a 1st, so the year is judged before the day.
        Assert.False(fn.GoodDateElements(1, 1, 1699, m, d, y))
        Assert.Equal({True, False, False}, {m, d, y})
    End Sub

    <Fact>
    Public Sub DateStringOKRewritesAGoodStringAndAcceptsAnOptionalEmptyOne()
        Dim text As String = "2024-03-05"
        ' The string is passed ByRef and comes back rewritten from ISO form into the en-US short
        ' date.
        Assert.True(fn.DateStringOK(text, "start"))
        Assert.Equal("3/5/2024", text)
        Dim empty As String = ""
        ' False as the third argument lets an empty string pass, and it is left empty.
        Assert.True(fn.DateStringOK(empty, "end", False))
        Assert.Equal("", empty)
    End Sub

    <Fact>
    Public Sub InDateRangeHasInclusiveAndOpenBounds()
        ' Both bounds are inclusive; an empty start or end leaves that side open, both empty
        ' accepts any date, and a start after the end accepts nothing.
        Assert.True(fn.InDateRange("3/1/2024", "3/31/2024", "3/1/2024"))
        Assert.True(fn.InDateRange("3/1/2024", "3/31/2024", "3/31/2024"))
        Assert.False(fn.InDateRange("3/1/2024", "3/31/2024", "4/1/2024"))
        Assert.True(fn.InDateRange("", "3/31/2024", "1/1/1900"))
        Assert.False(fn.InDateRange("3/1/2024", "", "2/29/2024"))
        Assert.False(fn.InDateRange("3/31/2024", "3/1/2024", "3/15/2024"))
        Assert.True(fn.InDateRange("", "", "1/1/1900"))
    End Sub

    <Fact>
    Public Sub DateRangesOverlapCountsTouchingRangesAndOpenEnds()
        ' Ranges that share only the day 1/10 count as overlapping, while ranges one day apart do
        ' not; Nothing as an end or start leaves that range open on that side.
        Assert.True(fn.DateRangesOverlap(#1/1/2024#, #1/10/2024#, #1/10/2024#, #1/20/2024#))
        Assert.False(fn.DateRangesOverlap(#1/1/2024#, #1/9/2024#, #1/10/2024#, #1/20/2024#))
        Assert.True(fn.DateRangesOverlap(#1/1/2024#, Nothing, #6/1/2030#, #6/2/2030#))
        Assert.True(fn.DateRangesOverlap(#3/1/2024#, #3/5/2024#, Nothing, #3/1/2024#))
    End Sub

    <Fact>
    Public Sub InternalFormRoundTrips()
        ' The time of day is dropped and the date is wrapped in # signs, which InternalToDate
        ' reads back.
        Assert.Equal("#3/5/2024#", fn.DateToInternal(#3/5/2024 10:30:00 AM#))
        Assert.Equal(#12/31/9998#, fn.InternalToDate("#12/31/9998#"))
    End Sub

    <Fact>
    Public Sub CalcDateIntervalSplitsYearsMonthsWeeksAndDays()
        ' Whole years are taken first, then whole months, then weeks, then leftover days:
        ' 1/15/2020 plus 3 years is 1/15/2023, plus 2 months is 3/15/2023, leaving 5 days.
        Dim span As C_DateInterval = fn.CalcDateInterval(#1/15/2020#, #3/20/2023#)
        Assert.Equal({3, 2, 0, 5}, {span.Years, span.Months, span.Weeks, span.Days})
        ' One month from 1/31/2024 lands on 2/29, not 3/1, leaving 12 days to 3/12, which is 1
        ' week and 5 days.
        span = fn.CalcDateInterval(#1/31/2024#, #3/12/2024#)
        Assert.Equal({0, 1, 1, 5}, {span.Years, span.Months, span.Weeks, span.Days})
        ' An end before the start gives all zeros rather than negative parts.
        span = fn.CalcDateInterval(#3/20/2023#, #1/15/2020#)
        Assert.Equal({0, 0, 0, 0}, {span.Years, span.Months, span.Weeks, span.Days})
    End Sub

    <Fact>
    Public Sub GoodJulianDateReadsYearAndDayOfYear()
        Dim result As Date
        ' The number is read as a four-digit year followed by a three-digit day of the year: in
        ' 2024, day 60 is 31 January days plus 29 February days, so 2/29.
        Assert.True(fn.GoodJulianDate(2024060, result))
        Assert.Equal(#2/29/2024#, result)
        Assert.True(fn.GoodJulianDate(2023366, result))
        Assert.Equal(#12/31/2023#, result)
        ' A six-digit number fails, and the ByRef result is reset to Nothing.
        Assert.False(fn.GoodJulianDate(202460, result))
        Assert.Equal(Nothing, result)
        ' Day 367, day 0 and year 1699 are all refused.
        Assert.False(fn.GoodJulianDate(2024367, result))
        Assert.False(fn.GoodJulianDate(2024000, result))
        Assert.False(fn.GoodJulianDate(1699001, result))
    End Sub

    <Fact>
    Public Sub WizardReadsAndWritesJulianDates()
        Dim wizard As New C_DateWizard(2024045L)
        Assert.Equal(#2/14/2024#, wizard.BaseDate)
        Assert.Equal(2024045L, wizard.JulianDate)
        ' JulianDay is the day part as a three-digit, zero-padded string.
        Assert.Equal("045", wizard.JulianDay)
        ' Day 400 cannot be read, so the wizard falls back to its default date and flags it.
        Assert.True(New C_DateWizard(2024400L).UsedDefaultDate)
    End Sub

    <Fact>
    Public Sub WorkdatesSkipWeekends()
        ' 3/9/2024 is a Saturday, so the next workdate is Monday; a Friday is returned as is
        ' unless True forces a move past it.
        Assert.Equal(#3/11/2024#, fn.NextWorkdate(#3/9/2024#))
        Assert.Equal(#3/8/2024#, fn.NextWorkdate(#3/8/2024#))
        Assert.Equal(#3/11/2024#, fn.NextWorkdate(#3/8/2024#, True))
        Assert.Equal(#3/8/2024#, fn.PreviousWorkdate(#3/10/2024#))
        Assert.Equal(#3/7/2024#, fn.PreviousWorkdate(#3/8/2024#, True))
    End Sub

    <Fact>
    Public Sub AddWorkdaysCountsOnlyWorkdaysThatAreNotSkipped()
        Dim wizard As New C_DateWizard(#3/8/2024#)
        ' From Friday 3/8: Monday 3/11 is in the skip list and not counted, Tuesday 3/12 counts 1
        ' and Wednesday 3/13 counts 2.
        wizard.AddWorkdays(2, {#3/11/2024#})
        Assert.Equal(#3/13/2024#, wizard.BaseDate)
        ' The skip list is not kept between calls, so going back three from 3/13 counts 3/12, 3/11
        ' and 3/8.
        wizard.AddWorkdays(-3)
        Assert.Equal(#3/8/2024#, wizard.BaseDate)
        wizard.AddWorkdays(-6)
        Assert.Equal(#2/29/2024#, wizard.BaseDate)
        Assert.Equal("1/2024", wizard.FirstFiscalMonthAndYear)
        wizard = New C_DateWizard(#3/8/2024 10:00:00 AM#)
        ' The skip date matches 3/12 although the base has a time of day, and the 10:00 time is
        ' kept on the result.
        wizard.AddWorkdays(2, {#3/12/2024#})
        Assert.Equal(#3/13/2024 10:00:00 AM#, wizard.BaseDate)
    End Sub

    <Fact>
    Public Sub WorkdaysInAMonth()
        Dim wizard As New C_DateWizard(#3/20/2024#)
        ' March 2024 starts on a Friday and has 10 weekend days, leaving 21 workdays; 3/20 is the
        ' 14th of them, and the query leaves BaseDate unchanged.
        Assert.Equal(21, wizard.NumberOfWorkdaysInMonth)
        Assert.Equal(14, wizard.BaseWorkdayInMonth)
        Assert.Equal(#3/20/2024#, wizard.BaseDate)
        wizard.SetNthWorkdayInMonth(3)
        Assert.Equal(#3/5/2024#, wizard.BaseDate)
        ' There is no 22nd workday in March, so the date stays at 3/5.
        wizard.SetNthWorkdayInMonth(22)
        Assert.Equal(#3/5/2024#, wizard.BaseDate)
        ' A weekend base date has no workday position and gives -1.
        Assert.Equal(-1, New C_DateWizard(#3/9/2024#).BaseWorkdayInMonth)
        wizard = New C_DateWizard(#12/31/2024#)
        Assert.Equal(22, wizard.BaseWorkdayInMonth)
        Assert.Equal("1/2024", wizard.FirstFiscalMonthAndYear)
    End Sub

    <Fact>
    Public Sub NthDayInMonthFindsTheWeekdayAndRejectsBadParts()
        ' The arguments are month, ordinal, weekday numbered from 0 for Sunday, and year: February
        ' 2024 starts on a Thursday, so its Tuesdays are the 6th and the 13th.
        Assert.Equal(#2/13/2024#, fn.NthDayInMonth(2, 2, 2, 2024))
        Assert.Equal(#3/31/2024#, fn.NthDayInMonth(3, 5, 0, 2024))
        Assert.Equal(#9/30/2024#, fn.NthDayInMonth(9, 5, 1, 2024))
        Assert.Equal(Nothing, fn.NthDayInMonth(13, 1, 0, 2024))
        Assert.Equal(Nothing, fn.NthDayInMonth(3, 6, 0, 2024))
        Assert.Equal(Nothing, fn.NthDayInMonth(3, 1, 7, 2024))
        Assert.Equal(Nothing, fn.NthDayInMonth(3, 1, 0, 1699))
    End Sub

    <Fact>
    Public Sub OrdinalWeekdayConstructorAndLastWeekday()
        Dim wizard As New C_DateWizard(3, 2, 2, 2024)
        Assert.Equal(#3/12/2024#, wizard.BaseDate)
        Assert.False(wizard.UsedDefaultDate)
        ' March 2024 has only four Tuesdays (5, 12, 19, 26), so the wizard falls back to its
        ' default date.
        Assert.True(New C_DateWizard(3, 5, 2, 2024).UsedDefaultDate)
        wizard.SetLastWeekdayInMonth(5)
        Assert.Equal(#3/29/2024#, wizard.BaseDate)
        ' Weekday 7 is outside 0 to 6 and leaves the date unchanged.
        wizard.SetLastWeekdayInMonth(7)
        Assert.Equal(#3/29/2024#, wizard.BaseDate)
    End Sub

    <Fact>
    Public Sub OrdinalNumbersTakeTheirSuffix()
        ' 11, 12 and 13 take "th" despite their last digits, while 22 and 101 follow their last
        ' digit.
        Dim numbers() As Integer = {1, 2, 3, 4, 11, 12, 13, 22, 101}
        Dim expected() As String = {"1st", "2nd", "3rd", "4th", "11th", "12th", "13th", "22nd", "101st"}
        For i As Integer = 0 To numbers.Length - 1
            Assert.Equal(expected(i), fn.OrdinalNumber(numbers(i)))
        Next
    End Sub

    <Fact>
    Public Sub NamesFollowTheCurrentCulture()
        Dim german As New CultureInfo("de-DE")
        Thread.CurrentThread.CurrentCulture = german
        ' Names come from the current culture; months are numbered from 1 and weekdays from 0, and
        ' out-of-range numbers give an empty string.
        Assert.Equal("März", fn.MonthName(3))
        Assert.Equal("Dienstag", fn.WeekdayName(2))
        Assert.Equal(german.DateTimeFormat.GetAbbreviatedMonthName(3), fn.MonthNameAbbrev(3))
        Assert.Equal(german.DateTimeFormat.GetAbbreviatedDayName(DayOfWeek.Tuesday), fn.WeekdayNameAbbrev(2))
        Assert.Equal("März", New C_DateWizard(#3/12/2024#).MonthName)
        Assert.Equal("", fn.MonthName(13))
        Assert.Equal("", fn.MonthNameAbbrev(0))
        Assert.Equal("", fn.WeekdayName(7))
        Assert.Equal("", fn.WeekdayNameAbbrev(-1))
    End Sub

    <Fact>
    Public Sub FiscalQuartersFollowTheFirstFiscalMonth()
        Dim wizard As New C_DateWizard(#3/15/2024#)
        wizard.FirstFiscalMonth = 10
        ' With a fiscal year starting in October, 3/15/2024 falls in the year that began 10/2023,
        ' and January to March is its second quarter.
        Assert.Equal("10/2023", wizard.FirstFiscalMonthAndYear)
        Assert.Equal(2, wizard.BaseQuarterNumber)
        Assert.Equal(#1/1/2024#, wizard.FirstDateInQuarterMonth(1))
        ' With no argument the last month of the quarter is used; its 3/31 is a Sunday, so the
        ' last workdate is Friday 3/29.
        Assert.Equal(#3/31/2024#, wizard.LastDateInQuarterMonth())
        Assert.Equal(#3/29/2024#, wizard.LastWorkdateInQuarterMonth(3))
        ' Quarter month numbers outside 1 to 3 give Nothing.
        Assert.Equal(Nothing, wizard.FirstDateInQuarterMonth(4))
        Assert.Equal(Nothing, wizard.LastWorkdateInQuarterMonth(0))
        wizard.FirstFiscalMonth = 13
        ' Setting month 13 is ignored and keeps the earlier value.
        Assert.Equal(10, wizard.FirstFiscalMonth)
    End Sub

    <Fact>
    Public Sub FiscalTableFollowsTheDateIntoAnotherYear()
        Dim wizard As New C_DateWizard(#3/15/2024#)
        wizard.FirstFiscalMonth = 10
        ' Moving seven months to 10/15/2024 refreshes the fiscal year, so October to December
        ' becomes quarter 1 and its third month ends 12/31.
        wizard.AddMonths(7)
        Assert.Equal("10/2024", wizard.FirstFiscalMonthAndYear)
        Assert.Equal(1, wizard.BaseQuarterNumber)
        Assert.Equal(#12/31/2024#, wizard.LastDateInQuarterMonth(3))
        wizard.AddYears(1)
        Assert.Equal("10/2025", wizard.FirstFiscalMonthAndYear)
        ' Assigning BaseDate directly also refreshes the fiscal year.
        wizard.BaseDate = #1/10/2024#
        Assert.Equal("10/2023", wizard.FirstFiscalMonthAndYear)
    End Sub

    <Fact>
    Public Sub MovingTheWizardKeepsValidDates()
        Dim wizard As New C_DateWizard(#2/28/2024#)
        wizard.AddDays(1)
        Assert.Equal(#2/29/2024#, wizard.BaseDate)
        wizard.AddYears(1)
        ' 2/29 plus one year has no 2/29, so it lands on 2/28/2025.
        Assert.Equal(#2/28/2025#, wizard.BaseDate)
        wizard = New C_DateWizard(#1/31/2024#)
        wizard.AddMonths(1)
        Assert.Equal(#2/29/2024#, wizard.BaseDate)
        wizard = New C_DateWizard(#2/10/2024#)
        ' True snaps the result to the last day of the target month.
        wizard.AddMonths(1, True)
        Assert.Equal(#3/31/2024#, wizard.BaseDate)
        wizard.AddMonths(-2, True)
        Assert.Equal(#1/31/2024#, wizard.BaseDate)
    End Sub

    <Fact>
    Public Sub WeekBoundsStartOnSundayAndWorkweeksOnMonday()
        Dim wednesday As New C_DateWizard(#3/6/2024#)
        ' Weeks run Sunday to Saturday and workweeks Monday to Friday, and the weekend days map
        ' into the workweek of their own Sunday-started week.
        Assert.Equal(#3/3/2024#, wednesday.FirstDateInWeek)
        Assert.Equal(#3/9/2024#, wednesday.LastDateInWeek)
        Assert.Equal(#3/4/2024#, wednesday.FirstWorkdateInWeek)
        Assert.Equal(#3/8/2024#, wednesday.LastWorkdateInWeek)
        Assert.Equal(#3/5/2024#, wednesday.WeekdayDate(2))
        Assert.Equal(Nothing, wednesday.WeekdayDate(7))
        Dim sunday As New C_DateWizard(#3/3/2024#)
        Assert.Equal(#3/4/2024#, sunday.FirstWorkdateInWeek)
        Assert.Equal(#3/8/2024#, sunday.LastWorkdateInWeek)
        Dim saturday As New C_DateWizard(#3/9/2024#)
        Assert.Equal(#3/4/2024#, saturday.FirstWorkdateInWeek)
        Assert.Equal(#3/8/2024#, saturday.LastWorkdateInWeek)
    End Sub

    <Fact>
    Public Sub FirstAndFifteenth()
        ' A 1st or 15th is returned as is; after the 15th, the next one is the 1st of the
        ' following month.
        Assert.Equal(#3/1/2024#, New C_DateWizard(#3/1/2024#).Next1stOr15th)
        Assert.Equal(#3/15/2024#, New C_DateWizard(#3/10/2024#).Next1stOr15th)
        Assert.Equal(#3/15/2024#, New C_DateWizard(#3/15/2024#).Next1stOr15th)
        Assert.Equal(#4/1/2024#, New C_DateWizard(#3/20/2024#).Next1stOr15th)
        Assert.Equal(#3/1/2024#, New C_DateWizard(#3/14/2024#).Previous1stOr15th)
        ' The time of day is dropped from the result.
        Assert.Equal(#3/1/2024#, New C_DateWizard(#3/14/2024 10:00:00 AM#).Previous1stOr15th)
        Assert.Equal(#3/15/2024#, New C_DateWizard(#3/20/2024#).Previous1stOr15th)
    End Sub

    <Fact>
    Public Sub LeapYears()
        ' Century years are leap only when divisible by 400.
        Assert.False(New C_DateWizard(#3/1/1900#).IsLeapYear())
        Assert.True(New C_DateWizard(#3/1/2000#).IsLeapYear())
        Assert.True(New C_DateWizard(#3/1/2024#).IsLeapYear())
        Assert.False(New C_DateWizard(#3/1/2023#).IsLeapYear())
    End Sub

    <Fact>
    Public Sub SortStringsRoundTrip()
        Dim wizard As New C_DateWizard(#3/5/2024#)
        Assert.Equal("20240305", wizard.SortDateString)
        ' The date-time form is the eight-digit date followed by six more characters.
        Assert.Equal(14, wizard.SortDateTimeString.Length)
        Assert.StartsWith("20240305", wizard.SortDateTimeString)
        Dim read As New C_DateWizard("20240305")
        Assert.Equal(#3/5/2024#, read.BaseDate)
        Assert.False(read.UsedDefaultDate)
        ' Month 13, a seven-digit string, and a letter O in place of a zero all fall back to the
        ' default date.
        Assert.True(New C_DateWizard("20241305").UsedDefaultDate)
        Assert.True(New C_DateWizard("2024035").UsedDefaultDate)
        Assert.True(New C_DateWizard("2024O305").UsedDefaultDate)
    End Sub

End Class
