' Calendar helpers for building, validating, comparing and naming dates. Dates pass between the
' methods in several forms: number strings joined by BuildDate, pound-delimited M/D/YYYY text
' written by DateToInternal and read back by InternalToDate, culture-formatted short date strings
' parsed by InDateRange, and seven-digit year-plus-day numbers read by GoodJulianDate.
' DateRangesOverlap fills unset range ends through CheckForNothingDate and InternalToDate, then
' tests each endpoint with InDateRange. CalcDateInterval takes off whole years and then months
' using NumberOfMonths, and splits the remaining days into weeks and days. The only instance state
' is a DateTimeFormatInfo that SetDateTimeFormat refreshes from the current culture before every
' month or weekday name lookup.
Option Strict On
Option Explicit On

Imports System
Imports System.Windows.Forms


''' <summary>
''' Callers set no data on an instance, so one instance can serve every method, and the name lookups
''' need no prior setup because each one refreshes the shared format field itself.
''' </summary>
Public Class C_DateFunctions

#Region "Private Data Elements"
    ''' <summary>
    ''' Culture date format used by the month and weekday name methods; it stays Nothing until
    ''' SetDateTimeFormat runs and is replaced on each lookup.
    ''' </summary>
    Dim dateTimeFormat As System.Globalization.DateTimeFormatInfo
    ''' <summary>
    ''' Pieces of the internal date text, e.g. #3/7/2024#; strONE also serves as January and day one
    ''' in GoodJulianDate and as the last digit tested in OrdinalNumber.
    ''' </summary>
    Private Const strFORWARD_SLASH As String = "/"
    Private Const strONE As String = "1"
    Private Const strPOUND_SIGN As String = "#"
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Each part is parsed with CInt, so non-numeric text throws, and DateSerial rolls out-of-range
    ''' parts over, e.g. month 13 of 2023 gives January 2024. The result goes through its OLE
    ''' Automation double and back before it is returned.
    ''' </summary>
    Public Function BuildDate(ByVal dateMonth As String, ByVal dateDay As String, ByVal dateYear As String) As Date
        Dim dateToConvert As Date
        Dim fltVBformat As Double

        dateToConvert = DateSerial(CInt(dateYear), CInt(dateMonth), CInt(dateDay))
        fltVBformat = dateToConvert.ToOADate()
        Return Date.FromOADate(fltVBformat)

    End Function

    ''' <summary>
    ''' Splits the span into whole years, then whole months, then weeks and leftover days, moving
    ''' fromDate past each part before measuring the next. Example: 1/15/2020 to 3/20/2021 is 14
    ''' months, so 1 year and fromDate 1/15/2021; then 2 months to 3/15/2021; then 5 days, giving 1
    ''' year, 2 months, 0 weeks, 5 days.
    ''' </summary>
    Public Function CalcDateInterval(ByVal fromDate As Date, ByVal thruDate As Date) As C_DateInterval
        Dim calcWorkspace As C_DateInterval
        Dim workNbrWeeks As Integer
        Dim workNbrDays As Integer
        Dim workNbrMonths As Integer
        Dim numberOfYears As Integer
        Dim workNbrDaysLeft As Integer

        calcWorkspace = New C_DateInterval

        ' A thruDate before fromDate yields all four parts at zero rather than negative counts.
        If (DateDiff(DateInterval.Day, fromDate, thruDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0) Then
            Return calcWorkspace 'Return an empty interval
        End If

        workNbrMonths = NumberOfMonths(fromDate, thruDate)
        If (workNbrMonths >= 12) Then
            ' Only whole years move fromDate; e.g. 27 months gives 2 years, and the leftover 3
            ' months are counted again below from the shifted date.
            numberOfYears = (workNbrMonths - (workNbrMonths Mod 12)) \ 12
            fromDate = fromDate.AddYears(numberOfYears)
        Else
            numberOfYears = 0
        End If

        ' Counted again after the year shift so Months leaves out the whole years already taken;
        ' zero leaves fromDate unchanged.
        workNbrMonths = NumberOfMonths(fromDate, thruDate)
        If (workNbrMonths > 0) Then
            fromDate = fromDate.AddMonths(workNbrMonths)
        End If

        ' Days after the last whole month; seven or more are split into weeks, e.g. 17 days gives
        ' 2 weeks and 3 days.
        workNbrDays = CInt(DateDiff(DateInterval.Day, fromDate, thruDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
        If (workNbrDays > 6) Then
            workNbrDaysLeft = workNbrDays Mod 7
            workNbrWeeks = (workNbrDays - workNbrDaysLeft) \ 7
        Else
            workNbrDaysLeft = workNbrDays
            workNbrWeeks = 0
        End If

        With calcWorkspace
            .Years = numberOfYears
            .Months = workNbrMonths
            .Weeks = workNbrWeeks
            .Days = workNbrDaysLeft
        End With

        Return calcWorkspace

    End Function

    ''' <summary>
    ''' Ranges count as overlapping when either end of one lies inside the other, which also covers
    ''' one range wholly containing the other. Example: 1/1 to 1/10 against 1/5 to 1/20 overlaps
    ''' because 1/5 lies in the first range. Ends are passed as short date strings, so any time of
    ''' day is dropped.
    ''' </summary>
    Public Function DateRangesOverlap(ByVal rangeOneStart As Date, ByVal rangeOneEnd As Date, ByVal rangeTwoStart As Date, ByVal rangeTwoEnd As Date) As Boolean
        Dim strMinDate As String
        Dim strMaxDate As String
        Dim retVal As Boolean

        ' Unset starts become 1/1/1700 and unset ends 12/31/9998, the same year limits
        ' GoodDateElements accepts, so a missing end leaves that side of the range open. The
        ' strings use the internal form InternalToDate reads.
        strMinDate = "#1/1/1700#"
        strMaxDate = "#12/31/9998#"

        CheckForNothingDate(rangeOneStart, strMinDate)
        CheckForNothingDate(rangeTwoStart, strMinDate)
        CheckForNothingDate(rangeOneEnd, strMaxDate)
        CheckForNothingDate(rangeTwoEnd, strMaxDate)

        retVal = False

        ' InDateRange returns False when its range ends before it starts, so a reversed range
        ' matches no endpoint here.
        If (InDateRange(rangeOneStart.ToShortDateString, rangeOneEnd.ToShortDateString, rangeTwoStart.ToShortDateString) _
            Or InDateRange(rangeOneStart.ToShortDateString, rangeOneEnd.ToShortDateString, rangeTwoEnd.ToShortDateString)) Then
            retVal = True
        Else
            If (InDateRange(rangeTwoStart.ToShortDateString, rangeTwoEnd.ToShortDateString, rangeOneStart.ToShortDateString) _
                Or InDateRange(rangeTwoStart.ToShortDateString, rangeTwoEnd.ToShortDateString, rangeOneEnd.ToShortDateString)) Then
                retVal = True
            End If
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Validates typed date text and warns through a message box on failure. A valid string is
    ''' rewritten in place to the current culture's short date form; an empty optional string is
    ''' accepted and left as is.
    ''' </summary>
    Public Function DateStringOK(ByRef dateString As String, ByVal dateName As String, Optional ByVal dateRequired As Boolean = True) As Boolean
        Dim returnDate As Date

        If dateRequired Then
            'The input string must have a valid date

            If (dateString.Length <= 0) Then
                MessageBox.Show("A " & dateName & " date is required", "Date Missing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

        Else
            'The input string may be optional
            If (dateString.Length <= 0) Then
                Return True
            End If

        End If

        ' IsDate and CDate follow the current culture, so text such as 3/7/2024 may read as March
        ' or July depending on settings.
        If IsDate(dateString) Then
            dateString = CDate(dateString).ToShortDateString()

        Else
            MessageBox.Show("The " & dateName & " date is not a valid date", "Date Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes M/D/YYYY between pound signs with no zero padding, e.g. March 7, 2024 becomes
    ''' #3/7/2024#; InternalToDate reads this form back.
    ''' </summary>
    Public Function DateToInternal(ByVal dateToConvert As Date) As String
        Dim strInternal As System.Text.StringBuilder
        strInternal = New System.Text.StringBuilder(strPOUND_SIGN)
        With strInternal
            'Date is enclosed in pound signs

            .Append(dateToConvert.Month.ToString) 'Month, no leading zero
            .Append(strFORWARD_SLASH)
            .Append(dateToConvert.Day.ToString) 'Day, no leading zero
            .Append(strFORWARD_SLASH)
            .Append(dateToConvert.Year.ToString) 'Year
            .Append(strPOUND_SIGN)

            Return .ToString()
        End With

    End Function

    ''' <summary>
    ''' Checks month, then year, then day, and stops at the first failure; all ByRef flags are reset
    ''' first, so checks never reached stay False. Example: month 13 with a valid year leaves
    ''' goodYear False as well.
    ''' </summary>
    Public Function GoodDateElements(ByVal monthElement As Integer, ByVal dayElement As Integer, ByVal yearElement As Integer, Optional ByRef goodMonth As Boolean = True, Optional ByRef goodDay As Boolean = True, Optional ByRef goodYear As Boolean = True) As Boolean
        Dim goodVal As Boolean

        goodMonth = False
        goodDay = False
        goodYear = False

        goodVal = False

        Select Case monthElement
            Case 1 To 12
                goodMonth = True
            Case Else
                Return goodVal
        End Select

        Select Case yearElement
            Case 1700 To 9998
                goodYear = True
            Case Else
                Return goodVal
        End Select

        ' Day is tested last because DaysInMonth needs a valid month and year; e.g. February 2024
        ' allows 1 to 29.
        Select Case dayElement
            Case 1 To Date.DaysInMonth(yearElement, monthElement)
                goodDay = True
            Case Else
                Return goodVal
        End Select

        goodVal = True
        Return goodVal

    End Function

    ''' <summary>
    ''' Reads a seven-digit YYYYDDD number, such as 2024060, as day 60 of 2024. On any format or
    ''' range failure it returns False with returnDate left at the default Date.
    ''' </summary>
    Public Function GoodJulianDate(ByVal julianDate As Long, ByRef returnDate As Date) As Boolean
        Dim validDate As Boolean
        Dim count As Integer
        Dim jYr As Integer
        Dim jDay As Integer
        Dim monthDays As Integer
        Dim dateCount As Integer

        validDate = False
        returnDate = Nothing

        If (julianDate <= 0) Then
            Return validDate
        End If

        'Get the year and day in year
        With julianDate.ToString
            If (.Length <> 7) Then 'Length must be 7
                Return validDate
            End If

            If Not IsNumeric(.ToString) Then 'Must end in a numeric value
                Return validDate
            End If

            jYr = CInt(.Substring(0, 4)) '4-digit year

            'Must fall between 1/1/1700 and 12/31/9998
            Select Case (jYr)
                Case 1700 To 9998
                    'Ok
                Case Else
                    Return validDate
            End Select

            jDay = CInt(.Substring(4, 3)) '3-digit day in the year

            'Must fall between 1 and 366
            Select Case (jDay)
                Case 1 To 366
                    'Ok
                Case Else
                    Return validDate
            End Select

        End With

        'Build the date from the julian year and day
        returnDate = BuildDate(strONE, strONE, jYr.ToString)

        ' Walks month by month from January 1, subtracting each month's length until the day fits.
        ' Example: 2024060 subtracts January's 31 to leave 29, which fits February 2024, giving
        ' February 29. Thirteen passes leave room for day 366 to spill into the next January.
        For count = 1 To 13
            monthDays = Date.DaysInMonth(returnDate.Year, returnDate.Month)
            If (jDay > monthDays) Then
                jDay -= monthDays 'Subtract the number of days in this month
                returnDate = returnDate.AddMonths(1) 'Add a month to the return date

            Else
                If (jDay > 1) Then
                    returnDate = returnDate.AddDays(jDay - 1) 'Add the remaining days
                End If

                Exit For

            End If

        Next

        ' Pulls a spilled date back into jYr: day 366 of a non-leap year reaches January 1 of the
        ' next year, so it ends as December 31.
        While (returnDate.Year > jYr)
            returnDate = returnDate.AddDays(-1) 'Subtract a day from the return date
        End While

        Return True

    End Function

    ''' <summary>
    ''' Tests testDate against bounds given as text; a bound that is not a valid date leaves that
    ''' side open. Both bounds invalid returns True, both valid but reversed returns False, and an
    ''' invalid testDate is replaced by the current date and time. Both ends are inclusive, since a
    ''' day difference of zero passes.
    ''' </summary>
    Public Function InDateRange(ByVal fromDate As String, ByVal toDate As String, ByVal testDate As String) As Boolean
        Dim blFromDateValid As Boolean
        Dim blToDateValid As Boolean
        Dim dtFrom, dtTo As Date
        Dim dtTest As Date

        If (IsDate(fromDate) = True) Then
            dtFrom = CDate(fromDate)
            blFromDateValid = True
        Else
            blFromDateValid = False
        End If

        If (IsDate(toDate) = True) Then
            dtTo = CDate(toDate)
            blToDateValid = True
        Else
            blToDateValid = False
        End If

        If (blFromDateValid = False) And (blToDateValid = False) Then
            'No valid dates specified - error - return true for calling functions
            Return True
        ElseIf (blFromDateValid = True) And (blToDateValid = True) Then
            'Both dates valid - check for a valid range
            If (DateDiff(DateInterval.Day, dtFrom, dtTo, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0) Then
                'Invalid range - return false so calling functions know
                Return False
            End If
        End If

        'Get the test date to compare
        If IsDate(testDate) Then
            dtTest = CDate(testDate)
        Else
            dtTest = Date.Now
        End If

        If (blFromDateValid = True) And (blToDateValid = False) Then
            If (DateDiff(DateInterval.Day, dtFrom, dtTest, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0) Then
                'Date falls at or after FROM date
                Return True
            Else
                Return False
            End If
        ElseIf (blFromDateValid = True) And (blToDateValid = True) Then
            If (DateDiff(DateInterval.Day, dtFrom, dtTest, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0) And (DateDiff(DateInterval.Day, dtTest, dtTo, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0) Then
                'Date is at or after the From date AND at or before the To date
                Return True
            Else
                Return False
            End If
        Else
            ' Reached only when just the To bound is valid, because the both-invalid case returned
            ' earlier.
            If (DateDiff(DateInterval.Day, dtTest, dtTo, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) >= 0) Then
                'Date is at or before the To date
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Expects exactly #M/D/YYYY#: the pound sign is cut from the first part and from the end of
    ''' the last, e.g. #3/7/2024# gives BuildDate("3", "7", "2024"). Text with fewer than three
    ''' slash-separated parts throws on indexing.
    ''' </summary>
    Public Function InternalToDate(ByVal stringToConvert As String) As Date
        Dim arrInternal() As String

        arrInternal = Split(stringToConvert, strFORWARD_SLASH)
        'Month
        'Day
        'Year

        Return BuildDate(arrInternal(0).Substring(1), arrInternal(1), arrInternal(2).Substring(0, arrInternal(2).Length - 1))

    End Function

    ''' <summary>
    ''' Numbers follow System.DayOfWeek, where Sunday is 0 and Saturday 6, so only 1 to 5 count as
    ''' workdays; holidays are not considered.
    ''' </summary>
    Public Function IsWorkday(ByVal weekdayNumber As Integer) As Boolean
        Select Case weekdayNumber
            Case DayOfWeek.Monday To DayOfWeek.Friday
                Return True

            Case Else
                Return False

        End Select

    End Function

    ''' <summary>
    ''' Returns the current culture's full month name for 1 to 12 and an empty string for any other
    ''' number.
    ''' </summary>
    Public Function MonthName(ByVal monthNbr As Integer) As String

        Select Case monthNbr

            Case 1 To 12
                SetDateTimeFormat()

                Return dateTimeFormat.GetMonthName(monthNbr)

            Case Else
                'Invalid month number
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Same as MonthName but returns the culture's abbreviated name.
    ''' </summary>
    Public Function MonthNameAbbrev(ByVal monthNbr As Integer) As String

        Select Case monthNbr

            Case 1 To 12
                SetDateTimeFormat()

                Return dateTimeFormat.GetAbbreviatedMonthName(monthNbr)

            Case Else
                'Invalid month number
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Returns startDate itself when it falls Monday to Friday, unless forceNextDate moves it a day
    ''' first. Example: Saturday gives Monday, and Friday with forceNextDate also gives Monday.
    ''' </summary>
    Public Function NextWorkdate(ByVal startDate As Date, Optional ByVal forceNextDate As Boolean = False) As Date

        If forceNextDate Then startDate = startDate.AddDays(1)
        While Not IsWorkday(CInt(startDate.DayOfWeek))
            startDate = startDate.AddDays(1)
        End While

        Return startDate

    End Function

    ''' <summary>
    ''' Any argument outside its range returns the default Date instead of throwing: month 1 to 12,
    ''' ordinalWeek 1 to 5, weekday 0 to 6 in DayOfWeek numbering, year 1700 to 9998. A baseYear of
    ''' -1 means the current year.
    ''' </summary>
    Public Function NthDayInMonth(ByVal baseMonth As Integer, ByVal ordinalWeek As Integer, ByVal weekday As Integer, Optional ByVal baseYear As Integer = -1) As Date
        Dim returnDate As Date
        Dim year As Integer
        Dim workDateWizard As C_DateWizard

        returnDate = Nothing

        Select Case baseMonth
            Case 1 To 12
                'Proceed
            Case Else
                Return returnDate          'Invalid month
        End Select

        Select Case ordinalWeek
            Case 1 To 5
                'Proceed

            Case Else
                Return returnDate
        End Select

        Select Case weekday
            Case 0 To 6
                'Proceed

            Case Else
                Return returnDate

        End Select

        Select Case baseYear
            Case -1
                year = Date.Now.Year

            Case Else
                year = baseYear

                Select Case year
                    Case 1700 To 9998
                    Case Else
                        Return returnDate
                End Select

        End Select

        ' The date itself comes from C_DateWizard; this method only validates the arguments and
        ' returns its BaseDate after SetOrdinalWeekAndDay.
        workDateWizard = New C_DateWizard(baseMonth, year)
        workDateWizard.SetOrdinalWeekAndDay(ordinalWeek, weekday)
        returnDate = workDateWizard.BaseDate
        workDateWizard = Nothing

        Return returnDate

    End Function

    ''' <summary>
    ''' DateDiff counts month boundaries crossed, not full months, so the count drops by one when
    ''' adding it to fromDate goes past thruDate. Example: 1/31/2024 to 2/1/2024 crosses one
    ''' boundary, but 1/31 plus one month is 2/29, past 2/1, so the result is 0. Zero or negative
    ''' counts return 0.
    ''' </summary>
    Private Function NumberOfMonths(ByVal fromDate As Date, ByVal thruDate As Date) As Integer
        Dim numberMonths As Integer
        Dim workDate As Date

        numberMonths = CInt(DateDiff(DateInterval.Month, fromDate, thruDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

        If (numberMonths <= 0) Then
            Return 0
        End If

        workDate = fromDate.AddMonths(numberMonths)

        If (DateDiff(DateInterval.Day, workDate, thruDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0) Then
            'thruDate is earlier in the month than fromDate
            numberMonths -= 1
        End If

        Return numberMonths

    End Function

    ''' <summary>
    ''' Picks the suffix from the last digit, except 11 to 13, which keep th; e.g. 2 gives 2nd, 12
    ''' gives 12th, 23 gives 23rd.
    ''' </summary>
    Public Function OrdinalNumber(ByVal baseNbr As Integer) As String
        Dim numberAsString As String
        Dim strReturn As String
        Dim strOrdinal As String
        Dim workStg As System.Text.StringBuilder

        numberAsString = baseNbr.ToString()
        strOrdinal = "th"

        Select Case baseNbr
            Case 11 To 13
                'These three end in "th"

            Case Else
                Select Case numberAsString.Substring(numberAsString.Length - 1, 1)
                    Case strONE
                        strOrdinal = "st"
                    Case "2"
                        strOrdinal = "nd"
                    Case "3"
                        strOrdinal = "rd"
                End Select
        End Select

        workStg = New System.Text.StringBuilder(numberAsString)
        With workStg
            .Append(strOrdinal)
            strReturn = .ToString()
        End With

        Return strReturn

    End Function

    ''' <summary>
    ''' Mirror of NextWorkdate moving backwards; Sunday gives Friday, as does Monday with
    ''' forcePrevDate.
    ''' </summary>
    Public Function PreviousWorkdate(ByVal startDate As Date, Optional ByVal forcePrevDate As Boolean = False) As Date

        If forcePrevDate Then startDate = startDate.AddDays(-1)
        While Not IsWorkday(CInt(startDate.DayOfWeek))
            startDate = startDate.AddDays(-1)
        End While

        Return startDate

    End Function

    ''' <summary>
    ''' Weekday follows DayOfWeek numbering, 0 for Sunday through 6 for Saturday; names come from
    ''' the current culture, and anything outside 0 to 6 gives an empty string.
    ''' </summary>
    Public Function WeekdayName(ByVal weekday As Integer) As String

        Select Case weekday
            Case 0 To 6 'weekday is a day of the week
                SetDateTimeFormat()
                Return dateTimeFormat.GetDayName(CType(weekday, DayOfWeek))

            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Same as WeekdayName but returns the abbreviated name.
    ''' </summary>
    Public Function WeekdayNameAbbrev(ByVal weekday As Integer) As String

        Select Case weekday
            Case 0 To 6 'weekday is a day of the week
                SetDateTimeFormat()
                Return dateTimeFormat.GetAbbreviatedDayName(CType(weekday, DayOfWeek))

            Case Else
                Return ""

        End Select

    End Function

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds a new CultureInfo from the current culture's name on every call, so a culture change
    ''' between calls is picked up by the next name lookup.
    ''' </summary>
    Private Sub SetDateTimeFormat()
        Dim currentCulture As System.Globalization.CultureInfo
        Dim workCultureInfo As System.Globalization.CultureInfo

        currentCulture = System.Globalization.CultureInfo.CurrentCulture
        workCultureInfo = New System.Globalization.CultureInfo(currentCulture.Name)
        dateTimeFormat = workCultureInfo.DateTimeFormat
        currentCulture = Nothing
        workCultureInfo = Nothing

    End Sub

    ''' <summary>
    ''' An unset Date parameter holds the default value, which is what Nothing compares equal to;
    ''' only then is it replaced with the date parsed from stringDate.
    ''' </summary>
    Private Sub CheckForNothingDate(ByRef testDate As Date, ByVal stringDate As String)

        If (testDate = Nothing) Then
            testDate = InternalToDate(stringDate)
        End If

    End Sub

#End Region

End Class
