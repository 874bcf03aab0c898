Imports M4CustomLibrary.Conditions
Imports M4CustomLibrary.GroupReader
Imports M4CustomLibrary.SearchParameters

Public Class PlugInTests
    <Fact>
    Public Sub AfternoonConditionFollowsTheClock()
        ' Afternoon means strictly after 12:00, so 12:30 gives 12.5 hours and True, while exactly
        ' noon gives False.
        Assert.Equal(Now.TimeOfDay.TotalHours > 12, New AfternoonCondition().MeetsCondition(Nothing, Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub GroupReaderGivesTheWeekdayGroup()
        ' Expects exactly one role: the weekday name followed by Group, such as MondayGroup.
        Assert.Equal({Now.DayOfWeek.ToString() & "Group"}, New DayOfWeekGroupReader().GetRoles("Anyone"))
    End Sub

    <Fact>
    Public Sub DateInPastParameterRefusesFutureDatesAndNonDates()
        Dim parameter As New DateInPastParameter
        parameter.ValidateInput(Now.AddDays(-1), Nothing)
        ' A future date must throw a plain Exception with this exact text, while text that is not
        ' a date must throw FormatException.
        Assert.Equal("Please select a date in the past.", Assert.Throws(Of Exception)(Sub() parameter.ValidateInput(Now.AddDays(1), Nothing)).Message)
        Assert.Throws(Of FormatException)(Sub() parameter.ValidateInput("no date", Nothing))
    End Sub
End Class
