' Validates a search date input by running DateTimeProperties.Test and then rejecting any Date
' that lies after the current moment. GetParameters returns Nothing.
Imports M4.ApplicationModel
Imports M4.ApplicationModel.DataProperties


Namespace SearchParameters


Public Class DateInPastParameter 
	Implements ICustomSearchParameters

	Dim dateProperties As New DateTimeProperties

	Public Sub ValidateInput(value As Object, searchParameterField As M4.ApplicationModel.SearchParameterField) Implements M4.ApplicationModel.ICustomSearchParameters.ValidateInput
		dateProperties.Test(value, False)

		' Only Date values get the past check. Any other value is left to Test alone.
		If TypeOf (value) Is Date Then
			Dim input As Date = value
			' The comparison includes the time of day. Today's date at midnight passes, but a
			' later hour today throws.
			If input > Now Then
				Throw New Exception("Please select a date in the past.")
			End If
		End If
	End Sub

	Public Function GetParameters(searchParameterField As SearchParameterField) As List(Of SearchParameter) Implements M4.ApplicationModel.ICustomSearchParameters.GetParameters
		Return Nothing
	End Function
End Class


End Namespace
