Imports M4CustomLibrary.Validations

''' <summary>
''' The row holds both fields under the keys start and end. xUnit makes a new instance per test, so
''' each test starts with empty values.
''' </summary>
Public Class ValidationTests
    Private ReadOnly start As New EmployField(New AccessField("start", "Start"))
    Private ReadOnly [end] As New EmployField(New AccessField("end", "End"))
    Private ReadOnly row As New EmployRow("Period", start, [end])

    Private Shared Function Messages(field As EmployField) As String()
        Return field.ValidationResults.Select(Function(r) r.Message).ToArray()
    End Function

    <Fact>
    Public Sub BothOrNoneFlagsTheEmptyFieldWhileOnlyOneHasAValue()
        ' The value is set before Attach, so the validation that Attach triggers already sees one
        ' filled field and one empty field.
        start.FieldValue.Value = "x"
        Dim validation As New BothOrNoneIsNullValidation With {
            .Field1Key = "start", .Field2Key = "end",
            .MessageField1 = "[Field1Name] needs [Field2Name]", .MessageField2 = "[Field2Name] needs [Field1Name]"}
        validation.Attach(row)
        ' [Field1Name] and [Field2Name] are replaced by the headers, and only the empty field gets
        ' a message.
        Assert.Equal({"End needs Start"}, Messages([end]))
        Assert.Empty(Messages(start))

        [end].FieldValue.Value = "y"
        ' Once both fields have a value, the message on end is removed again.
        Assert.Empty(Messages([end]))

        ' An empty string counts as no value, the same as Nothing, so now start is the one
        ' flagged.
        start.FieldValue.Value = ""
        Assert.Equal({"Start needs End"}, Messages(start))
        Assert.Empty(Messages([end]))

        [end].FieldValue.Value = Nothing
        ' With neither field filled, no field keeps a message.
        Assert.Empty(Messages(start))
    End Sub

    <Theory>
    <InlineData(Nothing, "end")>
    <InlineData("start", "none")>
    Public Sub BothOrNoneThrowsForAnUnsetOrUnknownKey(field1Key As String, field2Key As String)
        Dim validation As New BothOrNoneIsNullValidation With {.Field1Key = field1Key, .Field2Key = field2Key}
        Assert.Throws(Of Exception)(Sub() validation.Attach(row))
    End Sub

    <Fact>
    Public Sub ExcludeStringFlagsTheExcludedTextInAnyCase()
        Dim validation As New ExcludeStringValidation With {.ExcludedString = "N/A", .Message = "[FieldName] must not be N/A"}
        validation.Attach(start)
        Assert.Empty(Messages(start))

        start.FieldValue.Value = "n/a"
        ' The lower-case n/a still matches N/A, and [FieldName] becomes the header Start.
        Assert.Equal({"Start must not be N/A"}, Messages(start))

        start.FieldValue.Value = "2024"
        Assert.Empty(Messages(start))
    End Sub
End Class
