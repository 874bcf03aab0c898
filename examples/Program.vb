Imports M4.ApplicationModel
Imports M4.DataAdapter
Imports M4.EmployModel
Imports M4.ExportAdapter

''' <summary>
''' Example host: creates a plug-in of M4CustomLibrary by its type name, as the host's configuration
''' names it, sets its configured properties and calls it through the host's interface.
''' Usage: M4Example.exe TypeName [Property=Value ...] [-- value ...]
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        If args.Length = 0 Then
            Console.WriteLine("Usage: M4Example.exe TypeName [Property=Value ...] [-- value ...]")
            Return 2
        End If
        Dim split = Array.IndexOf(args, "--")
        ' Settings are the arguments between the type name and "--". For T A=1 -- x, split is 2
        ' and Skip(1).Take(1) keeps A=1; without "--", Take(args.Length) keeps all the rest.
        Dim settings = args.Skip(1).Take(If(split < 0, args.Length, split - 1))
        Dim values = If(split < 0, New String() {}, args.Skip(split + 1).ToArray())
        Try
            ' GetType needs the namespace-qualified name and gives Nothing for an unknown one. A
            ' missing assembly throws instead and ends in the Catch below.
            Dim type = Assembly.Load("M4CustomLibrary").GetType(args(0))
            If type Is Nothing Then
                Console.WriteLine("M4CustomLibrary has no class " & args(0) & ".")
                Return 1
            End If
            ' CreateInstance needs a public parameterless constructor; a type without one throws,
            ' and the Catch reports it.
            Dim plugIn = Activator.CreateInstance(type)
            For Each setting In settings
                ' Splitting into at most two parts keeps any further "=" in the value, so
                ' Message=a=b sets Message to a=b. A setting without "=" has no parts(1) and
                ' throws.
                Dim parts = setting.Split({"="c}, 2)
                Dim [property] = type.GetProperty(parts(0))
                If [property] Is Nothing Then Throw New ArgumentException(type.Name & " has no property " & parts(0) & ".")
                ' The invariant culture makes text such as 3.5 convert the same way on any
                ' machine; text that does not convert throws.
                [property].SetValue(plugIn, Convert.ChangeType(parts(1), [property].PropertyType, CultureInfo.InvariantCulture))
            Next
            Return Run(plugIn, values)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Only the first interface that matches, in this order, is called. Returns 1 when none matches
    ''' and 0 otherwise.
    ''' </summary>
    Private Function Run(plugIn As Object, values As String()) As Integer
        If TypeOf plugIn Is ICustomCondition Then
            Console.WriteLine(DirectCast(plugIn, ICustomCondition).MeetsCondition(Nothing, Nothing, Nothing))
        ElseIf TypeOf plugIn Is IGroupReader Then
            ' The first value is the user name, or Nothing when no value follows "--".
            Console.WriteLine(String.Join(", ", DirectCast(plugIn, IGroupReader).GetRoles(values.FirstOrDefault())))
        ElseIf TypeOf plugIn Is ICustomSearchParameters Then
            For Each value In values
                ' The host's date field hands on a Date where the input reads as one.
                Dim input As Object = value
                Dim parsed As Date
                If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then input = parsed
                Try
                    ' A search parameter reports invalid input by throwing; the message is printed
                    ' and the loop goes on with the next value.
                    DirectCast(plugIn, ICustomSearchParameters).ValidateInput(input, Nothing)
                    Console.WriteLine(value & ": valid")
                Catch ex As Exception
                    Console.WriteLine(value & ": " & ex.Message)
                End Try
            Next
        ElseIf TypeOf plugIn Is FieldValidation Then
            ' One field is reused for every value, so each printed line shows the results left
            ' after that assignment.
            Dim field As New EmployField(New AccessField("field", "Field"))
            DirectCast(plugIn, FieldValidation).Attach(field)
            For Each value In values
                field.FieldValue.Value = value
                Console.WriteLine(value & ": " & Results(field))
            Next
        ElseIf TypeOf plugIn Is NodeValidation Then
            ' The row has a field for each key that the edits name, headed by its key.
            Dim fields = values.Select(Function(edit) edit.Split("="c)(0)).Distinct().
                Select(Function(key) New EmployField(New AccessField(key, key))).ToArray()
            DirectCast(plugIn, NodeValidation).Attach(New EmployRow("Row", fields))
            For Each edit In values
                Dim parts = edit.Split({"="c}, 2)
                ' Every edit's key has a field, since the fields were built from the same keys.
                ' With edits start=x and end, start becomes x, then end becomes an empty string.
                fields.First(Function(f) f.AccessField.Key = parts(0)).FieldValue.Value = If(parts.Length > 1, parts(1), "")
                Console.WriteLine(edit & ": " & String.Join(", ", fields.Select(Function(f) f.AccessField.Key & " " & Results(f))))
            Next
        ElseIf TypeOf plugIn Is IExportAdapter Then
            Console.WriteLine("Export(DataTable)")
            DirectCast(plugIn, IExportAdapter).Export(New DataTable)
        ElseIf TypeOf plugIn Is ISearchReader Then
            Console.WriteLine("ReadSearchResult(Search)")
            DirectCast(plugIn, ISearchReader).ReadSearchResult(New Search)
        Else
            Console.WriteLine(plugIn.GetType().FullName & " implements none of the host's interfaces that this example calls.")
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Gives "valid" for no results; two results with messages a and b give [a]; [b].
    ''' </summary>
    Private Function Results(field As EmployField) As String
        If field.ValidationResults.Count = 0 Then Return "valid"
        Return String.Join("; ", field.ValidationResults.Select(Function(r) "[" & r.Message & "]"))
    End Function
End Module
