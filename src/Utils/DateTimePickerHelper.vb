' Applies the DateTimeHelper functions to a DateTimePicker, using its check box as the "no value"
' flag. The setters write Value and Checked. The getters return DateTime.MinValue when the picker
' shows an unchecked check box. Otherwise they return the picker's time on a base date.
Namespace Utils
Public Class DateTimePickerHelper
    Inherits DateTimeHelper

#Region "Set functions"

    ''' <summary>
    ''' Unlike the overload below, this one does not check for a missing picker.
    ''' </summary>
    Public Overloads Sub SetTimePart(ByVal dateTimePicker As DateTimePicker, ByVal hour As Integer, ByVal minute As Integer, ByVal second As Integer)
        dateTimePicker.Value = SetTimePart(dateTimePicker.Value, hour, minute, second)
    End Sub

    Public Overloads Sub SetTimePart(ByVal dateTimePicker As DateTimePicker, ByVal sourceDateTime As DateTime)
        If IsNothing(dateTimePicker) Then Exit Sub
        ' DateTime is a value type, so IsNothing and IsDate both pass here and only the comparison
        ' decides. A source equal to NullValue compares as 0, which unchecks the picker and leaves
        ' Value unchanged.
        If _
            Not IsNothing(sourceDateTime) AndAlso _
            IsDate(sourceDateTime) AndAlso _
            DateTime.Compare(sourceDateTime, NullValue) > 0 _
        Then
            dateTimePicker.Checked = True
            dateTimePicker.Value = SetTimePart(dateTimePicker.Value, sourceDateTime)
        Else
            dateTimePicker.Checked = False
        End If
    End Sub

#End Region

#Region "Get functions"

    Public Overloads Function GetTimePart(ByVal dateTimePicker As DateTimePicker) As Date
        Dim result As DateTime = DateTime.MinValue

        ' With no check box shown, the picker always counts as having a value.
        If (Not dateTimePicker.ShowCheckBox OrElse dateTimePicker.Checked) AndAlso _
               Not IsNothing(dateTimePicker.Value) AndAlso _
               IsDate(dateTimePicker.Value) Then

            result = New DateTime()

            result = result.AddHours(dateTimePicker.Value.Hour)

            result = result.AddMinutes(dateTimePicker.Value.Minute)

            result = result.AddSeconds(dateTimePicker.Value.Second)

            Return result

        Else
            Return result
        End If
    End Function

    Public Function GetTimePartForSql(ByVal dateTimePicker As DateTimePicker) As Date
        ' Uses SeedDateForTime as the base date, so stored times share one fixed day.
        Return GetTimePartForSql(dateTimePicker, SeedDateForTime)
    End Function

    Public Function GetTimePartForSql(ByVal dateTimePicker As DateTimePicker, ByVal seedDate As DateTime) As Date
        Dim result As DateTime = DateTime.MinValue

        If (Not dateTimePicker.ShowCheckBox OrElse dateTimePicker.Checked) AndAlso _
               Not IsNothing(dateTimePicker.Value) AndAlso _
               IsDate(dateTimePicker.Value) Then

            ' seedDate is a DateTime and never Nothing, so the seedDate passed in is always used.
            ' For example, a picker at 09:15:30 gives 09:15:30 on the seed's day.
            result = CType(IIf(IsNothing(seedDate), SeedDateForTime, seedDate), Date)

            result = result.AddHours(dateTimePicker.Value.Hour)
            result = result.AddMinutes(dateTimePicker.Value.Minute)
            result = result.AddSeconds(dateTimePicker.Value.Second)

            Return result

        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Moves the picker's Value onto NullValue's day while keeping its hour, minute and second.
    ''' </summary>
    Public Overloads Sub ResetDatePart(ByVal dateTimePicker As DateTimePicker)
        Dim r As DateTime = NullValue

        dateTimePicker.Value = r.AddHours(dateTimePicker.Value.Hour) _
                .AddMinutes(dateTimePicker.Value.Minute) _
                .AddSeconds(dateTimePicker.Value.Second)
    End Sub

#End Region

End Class
End Namespace
