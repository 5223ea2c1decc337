Option Explicit On
Option Strict On

Public Class C_DateWizard
   ''' <summary>
   ''' Instantiate this DateWizard object then access the properties to work with the date.
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub New()
      SetDefaultBaseDate()
      SetDefaultFiscalYear()
   End Sub


   ''' <summary>
   ''' Create this DateWizard using the passed base date. The object will access the DD, MM, YY of the parameter.
   ''' </summary>
   ''' <param name="baseDate"></param>
   ''' <remarks></remarks>
   Public Sub New(ByVal baseDate As Date)
      If IsDate(baseDate) Then
         _dteBaseDate = baseDate
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If
      SetDefaultFiscalYear()
   End Sub


   ''' <summary>
   ''' Create this DateWizard object using a number for the base month. This  begins the object using the  
   ''' 1st day of the base month and year of the base month. This is an alternate way of instantiating the 
   ''' DateWizard object.
   ''' </summary>
   ''' <param name="baseMonth"></param>
   ''' <remarks></remarks>
   Public Sub New(ByVal baseMonth As Integer)
      ' The day is 1 of the given month in the current year.
      Dim objDateFunctions As New C_DateFunctions

      If objDateFunctions.GoodDateElements(baseMonth, 1, Now.Year, True, True, True) Then
         _dteBaseDate = objDateFunctions.BuildDate(baseMonth.ToString, strONE, Now.Year.ToString)
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If

      objDateFunctions = Nothing

      SetDefaultFiscalYear()

   End Sub


   ''' <summary>
   ''' Create this DateWizard using the passed base month and base year. The day will be the 1st day
   ''' of this month/year. This is an alternative way of using the date wizard property to set the base date.
   ''' </summary>
   ''' <param name="baseMonth"></param>
   ''' <param name="baseYear"></param>
   ''' <remarks></remarks>
   Public Sub New(ByVal baseMonth As Integer, ByVal baseYear As Integer)
      Dim objDateFunctions As New C_DateFunctions

      If objDateFunctions.GoodDateElements(baseMonth, 1, baseYear, True, True, True) Then
         _dteBaseDate = objDateFunctions.BuildDate(baseMonth.ToString, strONE, baseYear.ToString)
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If

      objDateFunctions = Nothing

      SetDefaultFiscalYear()

   End Sub

   ''' <summary>
   ''' Create this DateWizard using a base month, day and year. This is an alternative way to have
   ''' the DateWizard instantiate the date.
   ''' </summary>
   ''' <param name="baseMonth"></param>
   ''' <param name="baseDay"></param>
   ''' <param name="baseYear"></param>
   ''' <remarks></remarks>
   Public Sub New(ByVal baseMonth As Integer, ByVal baseDay As Integer, ByVal baseYear As Integer)
      Dim objDateFunctions As New C_DateFunctions

      If objDateFunctions.GoodDateElements(baseMonth, baseDay, baseYear, True, True, True) Then
         _dteBaseDate = objDateFunctions.BuildDate(baseMonth.ToString, baseDay.ToString, baseYear.ToString)
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If

      objDateFunctions = Nothing

      SetDefaultFiscalYear()

   End Sub

   ''' <summary>
   ''' Instantiate this DateWizard object to the requested ordinal week and weekday for the month/year.
   ''' </summary>
   ''' <param name="baseMonth"></param>
   ''' <param name="baseOrdinalWeek">1 to 4</param>
   ''' <param name="baseWeekday">0 to 6 (sun to sat)</param>
   ''' <param name="baseYear"></param>
   ''' <remarks></remarks>
   Public Sub New(ByVal baseMonth As Integer, ByVal baseOrdinalWeek As Integer, ByVal baseWeekday As Integer, ByVal baseYear As Integer)


      Dim objDateFunctions As C_DateFunctions

      ' Defaults go first, so rejected input still leaves Now, a filled fiscal table and
      ' UsedDefaultDate True.
      SetDefaultBaseDate()
      SetDefaultFiscalYear()

      ' Only weeks 1 to 4 are accepted here, although SetOrdinalWeekAndDay also takes 5 for the
      ' last occurrence.
      Select Case baseOrdinalWeek
         Case 1 To 4
            Select Case baseWeekday
               Case 0 To 6
                  objDateFunctions = New C_DateFunctions

                  If objDateFunctions.GoodDateElements(baseMonth, 1, baseYear, True, True, True) Then
                     _dteBaseDate = objDateFunctions.BuildDate(baseMonth.ToString, strONE, baseYear.ToString)
                     SetOrdinalWeekAndDay(baseOrdinalWeek, baseWeekday)
                     ' This runs again because the first call built the fiscal years around Now,
                     ' not around the new base date.
                     SetDefaultFiscalYear()
                     ' This clears the flag that SetDefaultBaseDate raised. The time stamp stays
                     ' the one captured with Now.
                     _blnSetDefaultBasedate = False
                  End If

                  objDateFunctions = Nothing
            End Select

      End Select

   End Sub

   Public Sub New(ByVal sortDate As String)


      Dim dayPart As Integer
      Dim monthPart As Integer
      Dim yearPart As Integer
      Dim objDateFunctions As C_DateFunctions

      SetDefaultBaseDate()
      SetDefaultFiscalYear()

      ' The string is read as YYYYMMDD, the format SortDateString produces. For example,
      ' "20240315" gives month 3, day 15, year 2024. Any other length leaves the default date.
      Select Case sortDate.Length
         Case 8
            If Not IsNumeric(sortDate) Then Exit Select

            objDateFunctions = New C_DateFunctions
            monthPart = CType(sortDate.Substring(4, 2), Integer)
            dayPart = CType(sortDate.Substring(6, 2), Integer)
            yearPart = CType(sortDate.Substring(0, 4), Integer)

            If objDateFunctions.GoodDateElements(monthPart, dayPart, yearPart, True, True, True) Then
               _dteBaseDate = objDateFunctions.BuildDate(monthPart.ToString, dayPart.ToString, yearPart.ToString)
               SetDefaultFiscalYear()
               _blnSetDefaultBasedate = False
            End If

            objDateFunctions = Nothing

      End Select

   End Sub


   ''' <summary>
   ''' A Long argument is a full year-and-day value in the form JulianDate returns, such as 2024045.
   ''' </summary>
   Public Sub New(ByVal julianDate As Long)
      Dim objDateFunctions As New C_DateFunctions
      Dim dteReturnDate As Date

      If objDateFunctions.GoodJulianDate(julianDate, dteReturnDate) Then
         _dteBaseDate = dteReturnDate
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If

      objDateFunctions = Nothing

      SetDefaultFiscalYear()

   End Sub

   ''' <summary>
   ''' This overload is chosen only for a Short argument. An Integer literal selects the month
   ''' constructor instead. The value is taken as a day of the current year: day 45 in 2024 becomes
   ''' 2024045.
   ''' </summary>
   Public Sub New(ByVal julianDay As Short)
      Dim objDateFunctions As C_DateFunctions
      Dim dteReturnDate As Date
      Dim builder As New Text.StringBuilder(Now.Year.ToString)

      builder.Append(julianDay.ToString.PadLeft(3, "0"c))
      Dim julianDate As Long = CType(builder.ToString, Long)
      builder = Nothing

      objDateFunctions = New C_DateFunctions

      If objDateFunctions.GoodJulianDate(julianDate, dteReturnDate) Then
         _dteBaseDate = dteReturnDate
         SetTimestamp()
      Else
         SetDefaultBaseDate()
      End If

      objDateFunctions = Nothing

      SetDefaultFiscalYear()

   End Sub

   ''' <summary>
   ''' Adds the number of days to this DateWizard object. If the number is negative, the 
   ''' date is set backwards the number of days.
   ''' </summary>
   ''' <param name="numberOfDays"></param>
   ''' <remarks></remarks>
   Public Sub AddDays(ByVal numberOfDays As Integer)

      Dim intCurrentMonth As Integer
      Dim intCurrentYear As Integer

      If numberOfDays = 0 Then Exit Sub

      intCurrentMonth = BaseMonthNumber
      intCurrentYear = BaseYear

      _dteBaseDate = _dteBaseDate.AddDays(numberOfDays)

      ' When the move leaves the starting month or year, reassigning the same first fiscal month
      ' rebuilds the year table against the new base date, so quarters and fiscal years follow the
      ' date. Within one month the table is left as it is.
      If Not (BaseMonthNumber = intCurrentMonth And BaseYear = intCurrentYear) Then FirstFiscalMonth = _intQtr_Month(0)

   End Sub


   ''' <summary>
   ''' Adds the number of workdays to this DateWizard object. This routine only adds workdays. If 
   ''' provided, datesToSkip is an array of holiday dates to avoid.
   ''' </summary>
   ''' <param name="numberOfWorkdays"></param>
   ''' <param name="datesToSkip"></param>
   ''' <remarks>Negative integers move the date into the past. System defined "Workdays" are Monday
   ''' through Friday.</remarks>
   Public Sub AddWorkdays(ByVal numberOfWorkdays As Integer, Optional ByVal datesToSkip() As Date = Nothing)

      Dim iCount As Integer
      Dim intCurrentMonth As Integer
      Dim intCurrentYear As Integer
      Dim intMultiplier As Integer
      Dim intDaysToAdd As Integer
      Dim intWorkdayCounter As Integer
      Dim objDateFunctions As C_DateFunctions
      Dim blnIsSkippedDate As Boolean

      If numberOfWorkdays = 0 Then Exit Sub

      intDaysToAdd = numberOfWorkdays

      ' The sign sets the direction of each step. numberOfWorkdays is made positive so it can
      ' serve as the count to reach.
      If intDaysToAdd > 0 Then
         intMultiplier = 1
      ElseIf intDaysToAdd < 0 Then
         intMultiplier = -1
         numberOfWorkdays *= -1
      Else
         Exit Sub
      End If

      intCurrentMonth = BaseMonthNumber
      intCurrentYear = BaseYear
      intWorkdayCounter = 0

      objDateFunctions = New C_DateFunctions

      Do
         ' Stepping one day at a time through AddDays keeps the fiscal table rebuilt at each month
         ' change. The starting day is never counted.
         AddDays(intMultiplier)

         If objDateFunctions.IsWorkday(CInt(_dteBaseDate.DayOfWeek)) Then
            blnIsSkippedDate = False

            If Not (datesToSkip Is Nothing) Then
               For iCount = 0 To datesToSkip.GetUpperBound(0)
                  If IsDate(datesToSkip(iCount)) Then
                     If DateDiff(Microsoft.VisualBasic.DateInterval.Day, _dteBaseDate.Date, datesToSkip(iCount)) = 0 Then
                        blnIsSkippedDate = True
                        Exit For
                     End If
                  End If
               Next
            End If

            ' A skipped date moves the base date but does not count toward the total.
            If blnIsSkippedDate Then
                  Continue Do
            End If
            intWorkdayCounter += 1
            If intWorkdayCounter >= numberOfWorkdays Then Exit Do
         End If
      Loop

      objDateFunctions = Nothing

      If Not (BaseMonthNumber = intCurrentMonth And BaseYear = intCurrentYear) Then FirstFiscalMonth = _intQtr_Month(0)

   End Sub

   ''' <summary>
   ''' Adds the number of months to the DateWizard object.
   ''' </summary>
   ''' <param name="numberOfMonths">Optional number of months to add or subtract from the current month.</param>
   ''' <param name="lastDayInMonth">Optional flag to use the last day of month for new month.</param>
   ''' <remarks>Note that if the current day is not available in the new month, accessing the base
   ''' date will set the day to the last day in the month.
   ''' Negative numberOfMonths Integers go backwards in time.
   ''' Setting lastDayInMonth to True does what the params indicate.
   ''' </remarks>
   Public Sub AddMonths(ByVal numberOfMonths As Integer, Optional ByVal lastDayInMonth As Boolean = False)


      If numberOfMonths = 0 Then Exit Sub
      ' DateTime.AddMonths keeps the day where it exists and otherwise takes the last day of the
      ' target month. For example, 31 January 2024 plus one month gives 29 February 2024.
      _dteBaseDate = _dteBaseDate.AddMonths(numberOfMonths)

      ' This is applied after the move, so the result is the last day of the target month whatever
      ' the starting day was.
      If lastDayInMonth Then _dteBaseDate = LastDateInMonth

      FirstFiscalMonth = _intQtr_Month(0)

   End Sub


   ''' <summary>
   ''' Add a number of years to the DateWizard object.
   ''' </summary>
   ''' <param name="numberOfYears"></param>
   ''' <remarks>Use a negative integer to add years in the past.</remarks>
   Public Sub AddYears(ByVal numberOfYears As Integer)

      If numberOfYears = 0 Then Exit Sub

      ' DateTime.AddYears turns 29 February into 28 February in a non-leap target year.
      _dteBaseDate = _dteBaseDate.AddYears(numberOfYears)

      FirstFiscalMonth = _intQtr_Month(0)

   End Sub


   ''' <summary>
   ''' The date helpers never refresh the captured time; only construction and this call do.
   ''' </summary>
   Public Sub ResetTimestamp()
      SetTimestamp()

   End Sub


   Public Sub SetFirstWorkdayInMonth()
      Dim objDateFunctions As C_DateFunctions
      Dim dteWorkingDate As Date = FirstDateInMonth

      objDateFunctions = New C_DateFunctions

      Do Until objDateFunctions.IsWorkday(CInt(dteWorkingDate.DayOfWeek))
         dteWorkingDate = dteWorkingDate.AddDays(1)
      Loop

      objDateFunctions = Nothing

      _dteBaseDate = dteWorkingDate

   End Sub


   ''' <summary>
   ''' Weekday is 0 (Sunday) to 6 (Saturday). Other values leave the base date unchanged.
   ''' </summary>
   Public Sub SetLastWeekdayInMonth(ByVal weekday As Integer)

      Select Case weekday
         Case 0 To 6
         Case Else
            Exit Sub
      End Select

      Dim dteWorkingDate As Date = LastDateInMonth

      ' Every month has at least 28 days, so at most six steps back find the weekday inside the
      ' month.
      Do Until CInt(dteWorkingDate.DayOfWeek) = weekday
         dteWorkingDate = dteWorkingDate.AddDays(-1)
      Loop

      _dteBaseDate = dteWorkingDate

   End Sub


   Public Sub SetLastWorkdayInMonth()
      Dim objDateFunctions As C_DateFunctions
      Dim dteWorkingDate As Date = LastDateInMonth

      objDateFunctions = New C_DateFunctions

      Do Until objDateFunctions.IsWorkday(CInt(dteWorkingDate.DayOfWeek))
         dteWorkingDate = dteWorkingDate.AddDays(-1)
      Loop

      objDateFunctions = Nothing

      _dteBaseDate = dteWorkingDate

   End Sub


   Public Sub SetNextWorkday()
      Dim objDateFunctions As C_DateFunctions
      Dim intCurrentMonth As Integer = BaseMonthNumber
      Dim intCurrentYear As Integer = BaseYear

      objDateFunctions = New C_DateFunctions
      _dteBaseDate = objDateFunctions.NextWorkdate(_dteBaseDate, True)
      objDateFunctions = Nothing

      If Not (BaseMonthNumber = intCurrentMonth And BaseYear = intCurrentYear) Then FirstFiscalMonth = _intQtr_Month(0)

   End Sub


   Public Sub SetNthDayInMonth(ByVal dayNumber As Integer)
      Dim objDateFunctions As C_DateFunctions

      Select Case dayNumber
         ' The range is taken from the current base month before the day changes.
         Case 1 To NumberOfDaysInMonth
         Case Else
            Exit Sub
      End Select

      objDateFunctions = New C_DateFunctions
      _dteBaseDate = objDateFunctions.BuildDate(BaseMonthNumber.ToString, dayNumber.ToString, BaseYear.ToString)
      objDateFunctions = Nothing

   End Sub


   Public Sub SetNthWorkdayInMonth(ByVal workdayNumber As Integer)
      Dim dteWorkingDate As Date
      Dim objDateFunctions As C_DateFunctions
      Dim intWorkdayCounter As Integer

      Select Case workdayNumber
         ' Out-of-range numbers leave the base date unchanged. Counting starts at 1 for the first
         ' workdate of the month.
         Case 1 To NumberOfWorkdaysInMonth
         Case Else
            Exit Sub
      End Select

      dteWorkingDate = FirstWorkdateInMonth

      If workdayNumber > 1 Then
         intWorkdayCounter = 1
         objDateFunctions = New C_DateFunctions

         Do
            dteWorkingDate = objDateFunctions.NextWorkdate(dteWorkingDate, True)
            intWorkdayCounter += 1
            If intWorkdayCounter >= workdayNumber Then Exit Do
         Loop

         objDateFunctions = Nothing
      End If

      _dteBaseDate = dteWorkingDate

   End Sub


   Public Sub SetOrdinalWeekAndDay(ByVal weekNumber As Integer, ByVal weekdayNumber As Integer)
      Dim dteWorkingDate As Date

      Select Case weekNumber
         Case 1 To 5
            Select Case weekdayNumber
               Case 0 To 6
               Case Else
                  Exit Sub
            End Select

            Select Case weekNumber
               Case 5
                  SetLastWeekdayInMonth(weekdayNumber)
               Case Else
                  dteWorkingDate = FirstDateInMonth

                  Do Until CInt(dteWorkingDate.DayOfWeek) = weekdayNumber
                     dteWorkingDate = dteWorkingDate.AddDays(1)
                  Loop

                  ' The first matching weekday falls on day 1 to 7, so adding up to three weeks
                  ' ends on day 28 at most and never leaves the month. Because of this, the fiscal
                  ' table needs no rebuild.
                  _dteBaseDate = dteWorkingDate.AddDays((weekNumber - 1) * 7)
            End Select

      End Select

   End Sub


   Public Sub SetPreviousWorkday()
      Dim objDateFunctions As C_DateFunctions
      Dim intCurrentMonth As Integer = BaseMonthNumber
      Dim intCurrentYear As Integer = BaseYear

      objDateFunctions = New C_DateFunctions
      _dteBaseDate = objDateFunctions.PreviousWorkdate(_dteBaseDate, True)
      objDateFunctions = Nothing

      If Not (BaseMonthNumber = intCurrentMonth And BaseYear = intCurrentYear) Then FirstFiscalMonth = _intQtr_Month(0)

   End Sub


   ''' <summary>
   ''' This gives HHmmss from the time captured by SetTimestamp, not from the current clock. Hours
   ''' run 0 to 23, so 9:05:07 gives "090507".
   ''' </summary>
   Private Function CurrentTimestamp() As String
      Dim sbReturnString As New System.Text.StringBuilder(_intBaseHour.ToString.PadLeft(2, CType(strZERO, Char)))

      With sbReturnString
         .Append(_intBaseMinute.ToString.PadLeft(2, CType(strZERO, Char)))
         .Append(_intBaseSecond.ToString.PadLeft(2, CType(strZERO, Char)))
      End With

      CurrentTimestamp = sbReturnString.ToString

      sbReturnString = Nothing

   End Function


   ''' <summary>
   ''' Verifies that a given month number (1 to 3), within the base month's quarter, can return a valid month 
   ''' number and year number.
   ''' </summary>
   ''' <param name="monthInQuarter"></param>
   ''' <param name="fiscalYear"></param>
   ''' <param name="fiscalMonth"></param>
   ''' <returns>True if valid month in quarter request. Both return args will be -1 if False is returned.</returns>
   ''' <remarks></remarks>
   Private Function GoodFiscalMonth(ByVal monthInQuarter As Integer, ByRef fiscalMonth As Integer, ByRef fiscalYear As Integer) As Boolean

      Dim currentMonth As Integer
      Dim delta As Integer

      GoodFiscalMonth = False

      fiscalMonth = -1
      fiscalYear = -1

      Select Case monthInQuarter
         Case 1, 2, 3

            ' monthInQuarter plus delta is the array index. Quarter 1 maps months 1 to 3 to
            ' indexes 0 to 2, quarter 2 to 3 to 5, and so on. For example, quarter 3, month 2
            ' gives index 7.
            Select Case BaseQuarterNumber
               Case 1
                  delta = -1  ' The array is zero-based
               Case 2
                  delta = 2
               Case 3
                  delta = 5
               Case 4
                  delta = 8
            End Select

            fiscalMonth = _intQtr_Month(monthInQuarter + delta)
            fiscalYear = _intQtr_Year(monthInQuarter + delta)
            GoodFiscalMonth = True

      End Select

   End Function

   ''' <summary>
   ''' dayPart must exist in the base month. The callers pass only "1" and "15", which every month
   ''' has.
   ''' </summary>
   Private Function GetStringDate(ByRef dayPart As String) As String
      ' Assume that a valid date part is passed

      Dim objDateFunctions As New C_DateFunctions

      GetStringDate = CType(objDateFunctions.BuildDate(_dteBaseDate.Month.ToString, dayPart, _dteBaseDate.Year.ToString), String)

      objDateFunctions = Nothing

   End Function

   ''' <summary>
   ''' December wraps to January of the next year.
   ''' </summary>
   Private Sub IncrementFiscalMonth(ByRef monthNumber As Integer, ByRef yearNumber As Integer)


      monthNumber += 1

      If monthNumber > 12 Then
         monthNumber = 1
         yearNumber += 1

      End If

   End Sub

   Private Sub SetDefaultBaseDate()

      ' Now carries the time of day into the base date.
      _dteBaseDate = Now
      SetTimestamp()
      _blnSetDefaultBasedate = True

   End Sub

   ''' <summary>
   ''' New arrays are filled from the current base date. Call this only after _dteBaseDate is set,
   ''' or the fiscal years belong to the wrong date.
   ''' </summary>
   Private Sub SetDefaultFiscalYear()

      _intQtr_Month = New Integer(11) {}
      _intQtr_Year = New Integer(11) {}
      FirstFiscalMonth = intDefaultFirstFiscalMonth

   End Sub

   Private Sub SetTimestamp()
      Dim dteNow As Date = Now

      _intBaseHour = dteNow.Hour
      _intBaseMinute = dteNow.Minute
      _intBaseSecond = dteNow.Second

   End Sub


   ''' <summary>
   ''' Read-write property; use to set or get the base date object. 
   ''' </summary>
   ''' <value>Set a date in MM/DD/YYYY format.</value>
   ''' <returns>A valid gregorian date.</returns>
   ''' <remarks></remarks>
   Public Property BaseDate() As Date

      Get
         Return _dteBaseDate
      End Get

      Set(ByVal value As Date)
         Dim intCurrentMonth As Integer
         Dim intCurrentYear As Integer

         If IsDate(value) Then

            intCurrentMonth = BaseMonthNumber
            intCurrentYear = BaseYear

            _dteBaseDate = value

            ' The fiscal table is rebuilt only when the new value is in another month or year.
            If Not (BaseMonthNumber = intCurrentMonth And BaseYear = intCurrentYear) Then FirstFiscalMonth = _intQtr_Month(0)

         End If
      End Set

   End Property


   ''' <summary>
   ''' Returns the base date day number.
   ''' </summary>
   ''' <value></value>
   ''' <returns>Returns a day number that corresponds to the base date.</returns>
   ''' <remarks></remarks>
   Public ReadOnly Property BaseDayInMonth() As Integer
      Get
         BaseDayInMonth = _dteBaseDate.Day
      End Get
   End Property


   ''' <summary>
   ''' Returns the base workday number in the month.
   ''' </summary>
   ''' <value></value>
   ''' <returns>Returns -1 if the base date is a weekend; otherwise, returns a number that corresponds 
   ''' to the nth workday in the month. Use with caution as it alters but restores the base date.</returns>
   ''' <remarks></remarks>
   Public ReadOnly Property BaseWorkdayInMonth() As Integer
      Get
         Dim dteOriginalBase As Date
         Dim iCount As Integer

         Dim intNumberOfDays As Integer

         ' A non-workday returns -1 before the base date is touched.
         If Not IsWorkday() Then Return -1

         dteOriginalBase = _dteBaseDate
         intNumberOfDays = BaseDayInMonth

         SetNthDayInMonth(dayNumber:=1)

         BaseWorkdayInMonth = 0

         ' Counts workdays from day 1 through the base day inclusive, moving the base date. The
         ' base date is put back through BaseDate, which rebuilds the fiscal table when the count
         ' stepped into the next month.
         For iCount = 1 To intNumberOfDays
            If IsWorkday() Then BaseWorkdayInMonth += 1
            AddDays(1)
         Next

         BaseDate = dteOriginalBase

      End Get
   End Property

   Public ReadOnly Property BaseDayInWeek() As Integer
      Get
         BaseDayInWeek = CInt(_dteBaseDate.DayOfWeek)
      End Get
   End Property

   Public ReadOnly Property BaseDayInYear() As Integer

      Get
         BaseDayInYear = _dteBaseDate.DayOfYear
      End Get
   End Property

   Public ReadOnly Property BaseMonthNumber() As Integer
      Get
         BaseMonthNumber = _dteBaseDate.Month
      End Get
   End Property


   ''' <summary>
   ''' Returns the quarter number in the fiscal year.
   ''' </summary>
   ''' <value></value>
   ''' <returns>Returns a quarter number between 1 and 4. Access the FirstFiscalMonth property to 
   ''' change the start of the fiscal year.</returns>
   ''' <remarks>Default start of fiscal year is January.</remarks>
   Public ReadOnly Property BaseQuarterNumber() As Integer

      Get
         ' Once FirstFiscalMonth has been set, the table holds each calendar month exactly once,
         ' so one of the four cases always matches.
         Select Case BaseMonthNumber
            Case _intQtr_Month(0), _intQtr_Month(1), _intQtr_Month(2)
               BaseQuarterNumber = 1
            Case _intQtr_Month(3), _intQtr_Month(4), _intQtr_Month(5)
               BaseQuarterNumber = 2
            Case _intQtr_Month(6), _intQtr_Month(7), _intQtr_Month(8)
               BaseQuarterNumber = 3
            Case _intQtr_Month(9), _intQtr_Month(10), _intQtr_Month(11)
               BaseQuarterNumber = 4
         End Select
      End Get

   End Property

   Public ReadOnly Property BaseWeekInMonth() As Integer
      Get
         Dim iDayNumber As Integer

         BaseWeekInMonth = 0

         iDayNumber = BaseDayInMonth

         ' This is the ceiling of day divided by seven: days 1 to 7 give 1, days 8 to 14 give 2,
         ' days 29 to 31 give 5. It does not follow calendar rows. For example, day 15 gives 3.
         Do
            BaseWeekInMonth += 1
            iDayNumber -= 7
         Loop Until iDayNumber <= 0

      End Get
   End Property

   Public ReadOnly Property BaseYear() As Integer
      Get
         BaseYear = _dteBaseDate.Year
      End Get
   End Property

   Public ReadOnly Property FirstDateInMonth() As Date

      Get
         Dim objDateFunctions As C_DateFunctions

         objDateFunctions = New C_DateFunctions
         FirstDateInMonth = objDateFunctions.BuildDate(BaseMonthNumber.ToString, strONE, _
                                                         BaseYear.ToString)
         objDateFunctions = Nothing
      End Get
   End Property

   ''' <summary>
   ''' Returns the first date of fiscal quarter's month, given the number of a month of the fiscal quarter.
   ''' </summary>
   ''' <param name="monthInQuarter"></param>
   ''' <value></value>
   ''' <returns>Returns first date in the month number of the fiscal quarter,</returns>
   ''' <remarks>If the input number is out-of-bounds, returns an empty date.</remarks>
   Public ReadOnly Property FirstDateInQuarterMonth(Optional ByVal monthInQuarter As Integer = 1) As Date

      Get
         Dim newFiscalMonth As Integer
         Dim newFiscalYear As Integer
         Dim objDateFunctions As C_DateFunctions

         ' The quarter month can fall in a different calendar year from the base date, so the year
         ' comes from the fiscal table. An out-of-range month gives the default Date.
         If GoodFiscalMonth(monthInQuarter:=monthInQuarter, fiscalMonth:=newFiscalMonth, fiscalYear:=newFiscalYear) Then
            objDateFunctions = New C_DateFunctions
            FirstDateInQuarterMonth = objDateFunctions.BuildDate(newFiscalMonth.ToString, strONE, _
                                                                  newFiscalYear.ToString)
            objDateFunctions = Nothing
         Else
            FirstDateInQuarterMonth = Nothing
         End If
      End Get

   End Property

   Public ReadOnly Property FirstDateInWeek() As Date

      Get
         FirstDateInWeek = BaseDate
         ' Weeks start on Sunday. The base date moves back by its DayOfWeek number; for example, a
         ' Wednesday (3) goes back three days.
         If FirstDateInWeek.DayOfWeek > DayOfWeek.Sunday Then FirstDateInWeek = FirstDateInWeek.AddDays(CType(FirstDateInWeek.DayOfWeek * -1, Double))


      End Get
   End Property


   ''' <summary>
   ''' Read-write property;  first month in financial year. Sets the first month in the fiscal year. See also 
   ''' FirstFiscalMonthAndYear.
   ''' </summary>
   ''' <value>Returns the number of the first month in the fiscal year.</value>
   ''' <returns>Ranges 1 through 12 for January through December.</returns>
   ''' <remarks></remarks>
   Public Property FirstFiscalMonth() As Integer

      Get
         Return _intQtr_Month(0)
      End Get

      Set(ByVal value As Integer)
         Dim iMonth As Integer
         Dim iYear As Integer
         Dim iCount As Integer

         ' Values outside 1 to 12 are ignored. Assigning the current first month again re-derives
         ' every year for the present base date; other members rely on this to rebuild the table.
         Select Case value
            Case 1 To 12
               _intQtr_Month(0) = value

               ' The fiscal year began in the base year when its first month is on or before the
               ' base month, otherwise in the year before. For example, a first month of 10 and a
               ' base date of March 2024 gives 10/2023.
               If _intQtr_Month(0) <= BaseMonthNumber Then
                  _intQtr_Year(0) = BaseYear
               Else
                  _intQtr_Year(0) = BaseYear - 1
               End If

               iMonth = _intQtr_Month(0)
               iYear = _intQtr_Year(0)

               For iCount = 1 To 11
                  IncrementFiscalMonth(iMonth, iYear)

                  _intQtr_Month(iCount) = iMonth
                  _intQtr_Year(iCount) = iYear
               Next

         End Select

      End Set

   End Property

   Public ReadOnly Property FirstFiscalMonthAndYear() As String

      Get
         Dim sbDate As New System.Text.StringBuilder(_intQtr_Month(0).ToString)

         With sbDate
            .Append(strFORWARD_SLASH)
            .Append(_intQtr_Year(0).ToString)
         End With

         FirstFiscalMonthAndYear = sbDate.ToString

         sbDate = Nothing

      End Get

   End Property

   Public ReadOnly Property FirstWorkdateInMonth() As Date
      Get
         Dim objDateFunctions As New C_DateFunctions

         FirstWorkdateInMonth = objDateFunctions.NextWorkdate(FirstDateInMonth, False)
         objDateFunctions = Nothing

      End Get
   End Property

   Public ReadOnly Property FirstWorkdateInWeek() As Date

      Get
         FirstWorkdateInWeek = BaseDate
         ' Sunday moves forward to the following Monday, while other days move back to the Monday
         ' of their week. For example, a Thursday (4) goes back three days. FirstDateInWeek
         ' instead treats Sunday as the first day.
         Select Case FirstWorkdateInWeek.DayOfWeek
            Case DayOfWeek.Sunday
               FirstWorkdateInWeek = FirstWorkdateInWeek.AddDays(1)
            Case DayOfWeek.Monday
            Case Else
               FirstWorkdateInWeek = FirstWorkdateInWeek.AddDays((CType(FirstWorkdateInWeek.DayOfWeek, Double) - 1) * -1)
         End Select


      End Get
   End Property

   ''' <summary>
   ''' Tests BaseDate for a leap year.
   ''' </summary>
   ''' <returns>True is basedate represents a work in a leap year.</returns>
   ''' <remarks></remarks>
   Public Function IsLeapYear() As Boolean

      IsLeapYear = False

      ' Gregorian rule: 2024 and 2000 are leap years, 1900 is not.
      If _dteBaseDate.Year Mod 4 = 0 Then

         ' Year is divisible by four; may be leap year

         If _dteBaseDate.Year Mod 400 = 0 Then
            IsLeapYear = True
         ElseIf _dteBaseDate.Year Mod 100 = 0 Then
            ' not a leap year
         Else
            IsLeapYear = True
         End If

      End If

   End Function

   ''' <summary>
   ''' Returns the weekday state of the base date
   ''' </summary>
   ''' <returns>True if the base date is a workday; false otherwise.</returns>
   ''' <remarks></remarks>
   Public Function IsWorkday() As Boolean

      Dim objDateFunctions As New C_DateFunctions
      Return objDateFunctions.IsWorkday(BaseDayInWeek)

   End Function


   ''' <summary>
   ''' The year is followed by the three-digit day of the year. For example, 14 February 2024 gives
   ''' 2024045.
   ''' </summary>
   Public ReadOnly Property JulianDate() As Long
      Get
         Dim sbReturnString As New System.Text.StringBuilder(BaseYear.ToString)

         With sbReturnString
            .Append(JulianDay)
         End With

         JulianDate = CType(sbReturnString.ToString, Long)

         sbReturnString = Nothing

      End Get
   End Property

   Public ReadOnly Property JulianDay() As String

      Get
         ' The day is padded to three digits, so 1 January gives "001". The highest value is 366.
         JulianDay = BaseDayInYear.ToString.PadLeft(3, CType(strZERO, Char))
      End Get
   End Property

   Public ReadOnly Property LastDateInMonth() As Date
      Get
         Dim dateFunc As New C_DateFunctions

         LastDateInMonth = dateFunc.BuildDate(BaseMonthNumber.ToString, NumberOfDaysInMonth.ToString, _
                                                   BaseYear.ToString)
         dateFunc = Nothing
      End Get
   End Property

   ''' <summary>
   ''' Returns the last day of a given month in the fiscal quarter based upon the base date.
   ''' </summary>
   ''' <param name="monthInQuarter"></param>
   ''' <value></value>
   ''' <returns>(Read-only): Last day in a given month of the fiscal quarter. Returns an empty date 
   ''' if the argument is out-of-bounds.</returns>
   ''' <remarks></remarks>
   Public ReadOnly Property LastDateInQuarterMonth(Optional ByVal monthInQuarter As Integer = 3) As Date

      Get
         Dim newFiscalMonth As Integer
         Dim newFiscalYear As Integer
         Dim objDateFunctions As C_DateFunctions

         If GoodFiscalMonth(monthInQuarter:=monthInQuarter, fiscalMonth:=newFiscalMonth, fiscalYear:=newFiscalYear) Then
            objDateFunctions = New C_DateFunctions
            LastDateInQuarterMonth = objDateFunctions.BuildDate(newFiscalMonth.ToString, _
                                                                 Date.DaysInMonth(newFiscalYear, newFiscalMonth).ToString, newFiscalYear.ToString)
            objDateFunctions = Nothing
         Else
            LastDateInQuarterMonth = Nothing
         End If
      End Get

   End Property

   Public ReadOnly Property LastDateInWeek() As Date

      Get
         LastDateInWeek = BaseDate

         Select Case LastDateInWeek.DayOfWeek
            Case DayOfWeek.Saturday
            Case Else
               ' Moves forward to Saturday by 6 minus DayOfWeek; for example, a Tuesday (2) moves
               ' four days.
               LastDateInWeek = LastDateInWeek.AddDays(6 - CType(LastDateInWeek.DayOfWeek, Double))
         End Select

      End Get
   End Property

   Public ReadOnly Property LastWorkdateInMonth() As Date
      Get
         Dim objDateFunctions As New C_DateFunctions

         LastWorkdateInMonth = objDateFunctions.PreviousWorkdate(LastDateInMonth, False)
         objDateFunctions = Nothing

      End Get
   End Property

   ''' <summary>
   ''' Returns the last workday of a given month in the fiscal quarter based upon the base date.
   ''' </summary>
   ''' <param name="monthInQuarter"></param>
   ''' <value></value>
   ''' <returns>(Read-only): Last workday of a given month of the fiscal quarter. Returns an empty date 
   ''' if LastDateInQuarterMonth returns that value.</returns>
   ''' <remarks>Workdays are 'official' workdays; namely, Monday through Friday.</remarks>
   Public ReadOnly Property LastWorkdateInQuarterMonth(Optional ByVal monthInQuarter As Integer = 3) As Date

      Get
         Dim dteWorkdate As Date
         Dim objDateFunctions As C_DateFunctions

         dteWorkdate = LastDateInQuarterMonth(monthInQuarter)
         ' Nothing here is the default Date, the value LastDateInQuarterMonth returns for an
         ' out-of-range month.
         If dteWorkdate <> Nothing Then
            objDateFunctions = New C_DateFunctions
            dteWorkdate = objDateFunctions.PreviousWorkdate(dteWorkdate, False)
            objDateFunctions = Nothing
         End If

         LastWorkdateInQuarterMonth = dteWorkdate
      End Get

   End Property

   Public ReadOnly Property LastWorkdateInWeek() As Date


      Get
         LastWorkdateInWeek = BaseDate
         ' Saturday goes back to the Friday before, while Sunday to Thursday move forward to the
         ' Friday ahead by 5 minus DayOfWeek. For example, Sunday moves forward five days.
         Select Case LastWorkdateInWeek.DayOfWeek
            Case DayOfWeek.Friday
            Case DayOfWeek.Saturday
               LastWorkdateInWeek = LastWorkdateInWeek.AddDays(-1)
            Case Else
               LastWorkdateInWeek = LastWorkdateInWeek.AddDays(5 - CType(LastWorkdateInWeek.DayOfWeek, Double))
         End Select

      End Get
   End Property

   Public ReadOnly Property MonthName() As String

      Get
         Dim objDateFunctions As New C_DateFunctions

         MonthName = objDateFunctions.MonthName(BaseMonthNumber)

         objDateFunctions = Nothing
      End Get

   End Property

   Public ReadOnly Property MonthNameAbbrev() As String
      Get
         Dim objDateFunctions As New C_DateFunctions

         MonthNameAbbrev = objDateFunctions.MonthNameAbbrev(BaseMonthNumber)

         objDateFunctions = Nothing

      End Get
   End Property

   Public ReadOnly Property NumberOfDaysInMonth() As Integer

      Get
         NumberOfDaysInMonth = Date.DaysInMonth(BaseYear, BaseMonthNumber)

      End Get
   End Property

   Public ReadOnly Property NumberOfWorkdaysInMonth() As Integer

      Get
         Dim iDayNumber As Integer
         Dim objDateFunctions As C_DateFunctions
         Dim dteWorkingDate As Date

         NumberOfWorkdaysInMonth = 0
         objDateFunctions = New C_DateFunctions

         For iDayNumber = 1 To Date.DaysInMonth(BaseYear, BaseMonthNumber)

            dteWorkingDate = objDateFunctions.BuildDate(BaseMonthNumber.ToString, iDayNumber.ToString, BaseYear.ToString)

            If objDateFunctions.IsWorkday(CType(dteWorkingDate.DayOfWeek, Integer)) Then NumberOfWorkdaysInMonth += 1

         Next

         objDateFunctions = Nothing

      End Get
   End Property

   Public ReadOnly Property Next1stOr15th() As Date

      Get
         Dim strReturnDate As String
         Dim firstOfMonth As String
         Dim fifteenthOfMonth As String

         firstOfMonth = GetStringDate(strONE)
         fifteenthOfMonth = GetStringDate(strFIFTEEN)

         ' Before the 15th, the result is the base date itself when it is the 1st, and otherwise
         ' the 15th. On the 15th it is the 15th itself. After the 15th it is the 1st of the next
         ' month. The dates pass through strings, so formatting and parsing both rely on the
         ' current culture.
         Select Case DateDiff(Microsoft.VisualBasic.DateInterval.Day, BaseDate, CDate(fifteenthOfMonth))
            Case Is > 0
               If DateDiff(Microsoft.VisualBasic.DateInterval.Day, BaseDate, CDate(firstOfMonth)) = 0 Then
                  strReturnDate = firstOfMonth
               Else
                  strReturnDate = fifteenthOfMonth
               End If
            Case 0
               strReturnDate = fifteenthOfMonth
            Case Is < 0
               Dim dteTemp As Date

               dteTemp = CType(firstOfMonth, Date)
               dteTemp = dteTemp.AddMonths(1)
               strReturnDate = dteTemp.ToShortDateString
         End Select

         Next1stOr15th = CType(strReturnDate, Date)

      End Get
   End Property

   Public ReadOnly Property OrdinalDayInMonth() As String
      Get
         Dim objDateFunctions As New C_DateFunctions

         OrdinalDayInMonth = objDateFunctions.OrdinalNumber(BaseDayInMonth)
         objDateFunctions = Nothing

      End Get
   End Property

   Public ReadOnly Property OrdinalMonthNumber() As String
      Get
         Dim objDateFunctions As New C_DateFunctions

         OrdinalMonthNumber = objDateFunctions.OrdinalNumber(BaseMonthNumber)
         objDateFunctions = Nothing

      End Get
   End Property

    Public ReadOnly Property OrdinalQuarterNumber() As String
        Get
            Dim objDateFunctions As New C_DateFunctions

            OrdinalQuarterNumber = objDateFunctions.OrdinalNumber(BaseQuarterNumber)
            objDateFunctions = Nothing

        End Get
    End Property

    Public ReadOnly Property OrdinalWeekNumber() As String

        Get
            Dim objDateFunctions As New C_DateFunctions

            OrdinalWeekNumber = objDateFunctions.OrdinalNumber(BaseWeekInMonth)
            objDateFunctions = Nothing

        End Get
    End Property

    Public ReadOnly Property Previous1stOr15th() As Date

        Get
            Dim strReturnDate As String
            Dim firstOfMonth As String
            Dim fifteenthOfMonth As String

            firstOfMonth = GetStringDate(strONE)
            fifteenthOfMonth = GetStringDate(strFIFTEEN)

            ' Before the 15th, including on the 1st, this returns the 1st. From the 15th onward it
            ' returns the 15th. It never reaches back into the previous month.
            If DateDiff(Microsoft.VisualBasic.DateInterval.Day, BaseDate.Date, CDate(fifteenthOfMonth)) > 0 Then
                strReturnDate = firstOfMonth
            Else
                strReturnDate = fifteenthOfMonth
            End If

            Previous1stOr15th = CType(strReturnDate, Date)

        End Get
    End Property

    Public ReadOnly Property WeekdayDate(ByVal weekdayNumber As Integer) As Date

        Get
            ' 0 (Sunday) to 6 (Saturday) within the Sunday-start week. Other values give the
            ' default Date.
            Select Case weekdayNumber
                Case 0
                    Return FirstDateInWeek
                Case 1 To 6
                    Return FirstDateInWeek.AddDays(weekdayNumber)
                Case Else
                    Return Nothing
            End Select

        End Get
    End Property

    Public ReadOnly Property WeekdayName() As String

        Get
            Dim objDateFunctions As New C_DateFunctions

            WeekdayName = objDateFunctions.WeekdayName(BaseDayInWeek)

            objDateFunctions = Nothing
        End Get

    End Property

    Public ReadOnly Property WeekdayNameAbbrev() As String

        Get
            Dim objDateFunctions As New C_DateFunctions

            WeekdayNameAbbrev = objDateFunctions.WeekdayNameAbbrev(BaseDayInWeek)

            objDateFunctions = Nothing
        End Get

    End Property


    ''' <summary>
    ''' This gives YYYYMMDD, so 5 March 2024 becomes "20240305". The year is not padded, so years
    ''' below 1000 give a shorter string.
    ''' </summary>
    Public ReadOnly Property SortDateString() As String


        Get
            Dim builder As New Text.StringBuilder(CStr(BaseYear))

            With builder
                .Append(CStr(BaseMonthNumber).PadLeft(2, CChar(strZERO)))
                .Append(CStr(BaseDayInMonth).PadLeft(2, CChar(strZERO)))
            End With

            SortDateString = builder.ToString()
            builder = Nothing

        End Get
    End Property

    ''' <summary>
    ''' This gives 14 characters, YYYYMMDDHHmmss, joining the base date to the captured time rather
    ''' than to the base date's own time.
    ''' </summary>
    Public ReadOnly Property SortDateTimeString() As String
        Get
            Dim builder As New Text.StringBuilder(SortDateString)

            With builder
                .Append(CurrentTimestamp())
            End With

            SortDateTimeString = builder.ToString()
            builder = Nothing

        End Get
    End Property

    Public ReadOnly Property TimeStampString() As String

        Get
            TimeStampString = CurrentTimestamp()
        End Get

    End Property


    Public ReadOnly Property UsedDefaultDate() As Boolean

        Get
            UsedDefaultDate = _blnSetDefaultBasedate
        End Get


    End Property

    Private _dteBaseDate As Date
   Private _intBaseHour As Integer
   Private _intBaseMinute As Integer
   Private _intBaseSecond As Integer

   ''' <summary>
   ''' Twelve fiscal months in order, starting at FirstFiscalMonth at index 0, each paired with its
   ''' calendar year in _intQtr_Year at the same index. For example, with a first fiscal month of 7
   ''' and a base date in March 2024, index 0 is 7/2023 and index 6 is 1/2024.
   ''' </summary>
   Private _intQtr_Month() As Integer
   Private _intQtr_Year() As Integer
   ''' <summary>
   ''' This is True only when a constructor fell back to Now.
   ''' </summary>
   Private _blnSetDefaultBasedate As Boolean = False
   Private intDefaultFirstFiscalMonth As Integer = 1

   Private Const strFIFTEEN As String = "15"
   Private Const strFORWARD_SLASH As String = "/"
   Private Const strONE As String = "1"
   Private Const strPOUND_SIGN As String = "#"
   Private Const strZERO As String = "0"
End Class
