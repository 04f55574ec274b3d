' Date ranges with an optional open end, plus helpers that cut a range at given dates or at year
' boundaries and find the range that holds a date. An unset end is stored as Nothing in an Object
' field and read as DateTime.MaxValue. Open periods therefore cover every later date in Covers and
' Overlaps, while Duration reports Nothing for them.
Namespace Schedule

    <Serializable()> Public Class Period

        Protected m_StartDt As DateTime
        ''' <summary>
        ''' Object so that Nothing can mark an open end; the EndDate setter always stores a boxed
        ''' DateTime.
        ''' </summary>
        Protected m_EndDt As Object = Nothing


        ''' <summary>
        ''' Split one period into peiods
        ''' </summary>
        ''' <param name="startDate">Start date of the period</param>
        ''' <param name="cutOffDates">Cutoff date</param>
        ''' <returns>Splitted periods</returns>
        Public Shared Function Split(ByVal startDate As DateTime, _
                                     ByVal cutOffDates() As DateTime) As Period()

            Dim PeriodStart As DateTime
            Dim I As Integer
            Dim ar As New ArrayList
            Dim P As Period


            PeriodStart = startDate
            ' Cut-offs are expected ascending; one earlier than the current start is skipped.
            ' Example: start 1 Jan with cut-offs 31 Mar and 30 Jun gives 1 Jan to 31 Mar and 1 Apr
            ' to 30 Jun, and nothing after the last cut-off is returned.
            For I = 0 To cutOffDates.Length - 1
                If PeriodStart.CompareTo(cutOffDates(I)) <= 0 Then
                    P = New Period(PeriodStart)
                    P.EndDate = cutOffDates(I)
                    ' The next period starts the day after the cut-off, so inclusive ends leave no
                    ' gap and no shared day.
                    PeriodStart = cutOffDates(I).AddDays(1)
                    ar.Add(P)
                End If
            Next
            Return ar.ToArray(GetType(Period))
        End Function

        ''' <summary>
        ''' Split one period into peiods according to years
        ''' </summary>
        ''' <param name="date1">Start or End date of the period</param>
        ''' <param name="date2">Start or End date of the period</param>
        ''' <returns>Splitted periods</returns>
        Public Shared Function SplitByYear(ByVal date1 As DateTime, _
                                           ByVal date2 As DateTime) As Period()

            Dim PeriodStart As DateTime
            Dim PeriodEnd As DateTime
            Dim I As Integer
            Dim ar As New ArrayList
            Dim P As Period

            PeriodStart = date1
            PeriodEnd = date2
            ' Dates may arrive in either order but are swapped only when the years differ, so
            ' same-year input is returned as given even if date1 is later.
            If Not Year(date1) = Year(date2) Then
                If Year(date1) > Year(date2) Then
                    PeriodStart = date2
                    PeriodEnd = date1
                End If

                ' Example: 15 Mar of year Y to 10 Feb of Y+2 gives 15 Mar to 31 Dec of Y, all of
                ' Y+1, then 1 Jan to 10 Feb of Y+2.
                For I = Year(PeriodStart) To Year(PeriodEnd)
                    If Not I = Year(PeriodEnd) Then
                        ' The day before the next 1 January is 31 December of year I.
                        ar.Add(New Period(PeriodStart, New Date(I + 1, 1, 1).AddDays(-1)))
                        PeriodStart = New Date(I + 1, 1, 1)
                    Else
                        ar.Add(New Period(PeriodStart, PeriodEnd))
                    End If
                    PeriodStart = New Date(I + 1, 1, 1)
                Next
            Else
                P = New Period(date1, date2)
                ar.Add(P)
            End If
            Return ar.ToArray(GetType(Period))
        End Function

        Public Shared Function FindPeriod(ByVal theDate As DateTime, _
                                          ByVal periods() As Period) As Period

            Dim Prd As Period

            ' The first covering period in array order wins; Nothing when none covers the date,
            ' and a Nothing array throws.
            For Each Prd In periods
                If Prd.Covers(theDate) Then Return Prd
            Next

            Return Nothing
        End Function


        Public Sub New(ByVal startDate As DateTime)

            m_StartDt = startDate
        End Sub

        Public Sub New(ByVal startDate As DateTime, _
                       ByVal endDate As DateTime)

            m_StartDt = startDate
            m_EndDt = endDate
        End Sub

        Public Sub ResetEndDate()

            m_EndDt = Nothing
        End Sub


        Public Property StartDate() As DateTime
            Get
                Return m_StartDt
            End Get
            Set(ByVal Value As DateTime)
                m_StartDt = Value
            End Set
        End Property

        Public Property EndDate() As DateTime
            Get
                If m_EndDt Is Nothing Then
                    Return DateTime.MaxValue
                Else
                    Return m_EndDt
                End If
            End Get
            Set(ByVal Value As DateTime)
                m_EndDt = Value
            End Set
        End Property

        Public ReadOnly Property Duration() As Object
            Get
                ' Nothing for an open period, so callers must check before converting the result.
                If m_EndDt Is Nothing Then Return Nothing
                Return DateUtility.CountDaysBetween(m_StartDt, m_EndDt)
            End Get
        End Property


        Public Function Overlaps(ByVal othPrd As Period) As Boolean

            ' Disjoint test first, with inclusive bounds, so periods sharing a single day overlap;
            ' any pair that passes it returns True through one of the later branches.
            If EndDate < othPrd.StartDate Or StartDate > othPrd.EndDate Then
                Return False
            ElseIf StartDate <= othPrd.StartDate AndAlso EndDate >= othPrd.StartDate Then
                Return True
            ElseIf StartDate >= othPrd.StartDate AndAlso EndDate <= othPrd.EndDate Then
                Return True
            ElseIf StartDate <= othPrd.EndDate And EndDate >= othPrd.EndDate Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function Covers(ByVal theDate As DateTime) As Boolean

            ' Inclusive at both ends and compared with time of day, so 10:00 on the end day falls
            ' outside a period whose end is midnight of that day.
            If theDate >= StartDate AndAlso theDate <= EndDate Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Function Covers(ByVal thePeriod As Period) As Boolean

            ' Containment is inclusive; an open other period is covered only if this period is
            ' open too.
            If thePeriod.StartDate >= StartDate AndAlso thePeriod.EndDate <= EndDate Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

End Namespace
