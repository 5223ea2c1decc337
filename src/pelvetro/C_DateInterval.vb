''' <summary>
''' Holder for a span split into whole years, months, weeks and leftover days, each starting at
''' zero. CalcDateInterval fills it and leaves all four parts at zero when the end date comes before
''' the start; the properties store any value set, without checks.
''' </summary>
Public Class C_DateInterval

#Region "Private Data Elements"
    Private _intYears As Integer = 0
    Private _intMonths As Integer = 0
    Private _intWeeks As Integer = 0
    Private _intDays As Integer = 0
#End Region

    Public Property Years() As Integer
        Get
            Return _intYears
        End Get

        Set(ByVal value As Integer)
            _intYears = value
        End Set
    End Property

    Public Property Months() As Integer
        Get
            Return _intMonths
        End Get

        Set(ByVal value As Integer)
            _intMonths = value
        End Set
    End Property

    Public Property Weeks() As Integer
        Get
            Return _intWeeks
        End Get

        Set(ByVal value As Integer)
            _intWeeks = value
        End Set
    End Property

    Public Property Days() As Integer
        Get
            Return _intDays
        End Get

        Set(ByVal value As Integer)
            _intDays = value
        End Set
    End Property

End Class
