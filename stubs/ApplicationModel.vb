' Stand-in for the host program (the M4 application): its application model and the plug-in
' interfaces that it calls, with only the members that the library uses.
Imports System.ComponentModel
Imports System.Globalization
Imports M4.EmployModel

Namespace M4.ApplicationModel
    Public Class AppModel
    End Class

    Public Class ConfigurationElement
        Public Property Name As String
    End Class

    Public Class ComponentDefinition
        Public Property Name As String
        Public Property ImplementationType As String
        Public Property Configuration As ConfigurationElement
    End Class

    Public Class ConditionParameterField
    End Class

    Public Class SearchParameterField
    End Class

    Public Class SearchParameter
    End Class

    Public Interface ICustomCondition
        Function MeetsCondition(conditionParameterField As ConditionParameterField, employRow As EmployRow, employField As EmployField) As Boolean
    End Interface

    Public Interface IGroupReader
        Inherits INotifyPropertyChanged
        Function GetRoles(userFullName As String) As List(Of String)
    End Interface

    Public Interface ICustomSearchParameters
        Sub ValidateInput(value As Object, searchParameterField As SearchParameterField)
        Function GetParameters(searchParameterField As SearchParameterField) As List(Of SearchParameter)
    End Interface
End Namespace

Namespace M4.ApplicationModel.DataProperties
    Public Class DateTimeProperties
        ''' <summary>
        ''' Passes a Date, a text that reads as a date, and an empty input unless one is required;
        ''' throws for anything else.
        ''' </summary>
        Public Sub Test(value As Object, isRequired As Boolean)
            If TypeOf value Is Date Then Return
            Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            Dim parsed As Date
            If text = "" AndAlso Not isRequired Then Return
            If Not Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
                Throw New FormatException("'" & text & "' is not a date.")
            End If
        End Sub
    End Class
End Namespace

Namespace M4.DataAdapter
    Public Interface ISearchReader
        Inherits INotifyPropertyChanged
        Sub ReadSearchResult(search As Search)
    End Interface
End Namespace

Namespace M4.ExportAdapter
    Public Interface IExportAdapter
        Sub Export(dataTable As DataTable)
        Sub Export(dataSet As DataSet)
        Sub Export(search As Search)
    End Interface
End Namespace
