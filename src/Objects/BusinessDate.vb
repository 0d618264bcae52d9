Namespace Objects
    ''' <summary>
    ''' Days on which the gateway does not settle: New Year's Day, Memorial Day, Independence Day,
    ''' Labor Day, Thanksgiving and Christmas.
    ''' </summary>
    Public Class BusinessDate
        Public Function IsHoliday(ByVal value As Date) As Boolean
            Select Case value.Month
                Case 1
                    Return value.Day = 1
                Case 5
                    ' The last Monday of May
                    Return value.DayOfWeek = DayOfWeek.Monday AndAlso value.Day > 24
                Case 7
                    Return value.Day = 4
                Case 9
                    ' The first Monday of September
                    Return value.DayOfWeek = DayOfWeek.Monday AndAlso value.Day <= 7
                Case 11
                    ' The fourth Thursday of November
                    Return value.DayOfWeek = DayOfWeek.Thursday AndAlso value.Day > 21 AndAlso value.Day <= 28
                Case 12
                    Return value.Day = 25
            End Select
            Return False
        End Function
    End Class
End Namespace
