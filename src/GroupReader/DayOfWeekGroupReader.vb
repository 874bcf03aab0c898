' Gives every user one role, named after the current local weekday with "Group" appended, for
' example "MondayGroup". The user name is ignored.
Imports M4.ApplicationModel
Imports M4LibWpf


Namespace GroupReader


Public Class DayOfWeekGroupReader 
	Implements IGroupReader

	Public Function GetRoles(userFullName As String) As List(Of String) Implements IGroupReader.GetRoles
		Dim groups As New List(Of String)

		groups.Add(Now.DayOfWeek.ToString & "Group")

		Return groups

	End Function

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class

End Namespace
