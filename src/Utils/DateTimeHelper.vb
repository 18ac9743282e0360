' Helpers that replace or isolate the clock part of a DateTime. The set functions shift the hour,
' minute and second by subtracting and adding, so milliseconds carry over. The get functions
' rebuild the time on DateTime.MinValue's date.
Namespace Utils
Public Class DateTimeHelper
#Region "Properties"
    ''' <summary>
    ''' Null value for DateTime. Useful to represent nothing into a date control.
    ''' </summary>
    Public Shared ReadOnly Property NullValue() As DateTime
        Get
            ' Used as a sentinel. DateTimePickerHelper treats any value on or before it as no
            ' date.
            Return DateSerial(1900, 1, 1)
        End Get
    End Property
    ''' <summary>
    ''' Seed date to guarantee same day for time
    ''' </summary>
    Public Shared ReadOnly Property SeedDateForTime() As DateTime
        Get
            Return New DateTime(1901, 1, 1)
        End Get
    End Property
#End Region

#Region "Set functions"

    ''' <summary>
    ''' For example, a value at 14:30:45.250 with (8, 0, 0) becomes 08:00:00.250 on the same day. An
    ''' hour of 25 would roll over to 01:00 on the next day.
    ''' </summary>
    Public Function SetTimePart(ByVal dateTime As DateTime, ByVal hour As Integer, ByVal minute As Integer, ByVal second As Integer) As Date

        Dim destValue As DateTime = dateTime

        destValue = destValue.AddHours(-1 * destValue.Hour)
        destValue = destValue.AddHours(hour)

        destValue = destValue.AddMinutes(-1 * destValue.Minute).AddMinutes(minute)
        destValue = destValue.AddSeconds(-1 * destValue.Second).AddSeconds(second)

        SetTimePart = destValue

    End Function

    Public Function SetTimePart(ByVal destDateTime As DateTime, ByVal sourceDateTime As DateTime) As Date
        Return SetTimePart(destDateTime, sourceDateTime.Hour, sourceDateTime.Minute, sourceDateTime.Second)
    End Function

    ''' <summary>
    ''' New Date is DateTime.MinValue, so only the hour, minute and second survive. Milliseconds are
    ''' dropped.
    ''' </summary>
    Public Function ResetDatePart(ByVal dateTime As DateTime) As Date
        Dim r As New Date

        Return r.AddHours(dateTime.Hour) _
                .AddMinutes(dateTime.Minute) _
                .AddSeconds(dateTime.Second)

    End Function

    ''' <summary>
    ''' Returns midnight of the same day.
    ''' </summary>
    Public Function ResetTimePart(ByVal dateTime As DateTime) As Date
        Return dateTime.Date
    End Function

#End Region

#Region "Get functions"

    Public Function GetTimePart(ByVal d As DateTime) As Date
        Dim result As DateTime = DateTime.MinValue

        result = result.AddHours(d.Hour)

        result = result.AddMinutes(d.Minute)

        result = result.AddSeconds(d.Second)

        GetTimePart = result
    End Function

#End Region

End Class
End Namespace
