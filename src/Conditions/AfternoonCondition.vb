' Treats the custom condition as met only after midday by the local clock, whatever field and row
' are passed.
Imports M4.ApplicationModel
Imports M4.EmployModel

Namespace Conditions


Public Class AfternoonCondition
	Implements ICustomCondition

	Public Function MeetsCondition(ByVal conditionParameterField As ConditionParameterField, ByVal employRow As EmployRow, ByVal employField As EmployField) As Boolean Implements ICustomCondition.MeetsCondition
		' The check is strict: at exactly 12:00:00 TotalHours is 12 and the result is False, while
		' at 12:30 it is 12.5 and the result is True.
		If Now.TimeOfDay.TotalHours > 12 Then
			Return True
		End If

		Return False

	End Function
End Class

End Namespace
