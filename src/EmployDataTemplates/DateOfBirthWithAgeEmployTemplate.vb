' Provides a date-of-birth field template that shows an Age beside the date. GetDataTemplate
' stores the view, sets itself as the view's CustomView, and subscribes to the field's
' ValueChanged, so each edit raises PropertyChanged for Age. It then returns the
' "DateOfBirthWithAgeEmployTemplate" entry from FieldTemplates.xaml. Age reads the stored view, so
' GetDataTemplate has to run first.
Imports System.Runtime.Serialization
Imports M4ComponentsView.EmployComponents
Imports M4ComponentsView.EmployElements
Imports M4.ApplicationModel
Imports M4.EmployModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Namespace EmployDataTemplates


Public Class DateOfBirthWithAgeEmployTemplate 
	Implements IEmployFieldTemplate, INotifyPropertyChanged

	Private view As EmployFieldView

	Public Function GetDataTemplate(ByVal view As EmployFieldView) As DataTemplate Implements IEmployFieldTemplate.GetDataTemplate
		Dim dictionary As New ResourceDictionary

		Me.view = view

		view.CustomView = Me

		AddHandler view.EmployField.FieldValue.ValueChanged, AddressOf OnValueChanged

		dictionary.Source = New Uri("pack://application:,,,/M4CustomLibrary;component/EmployDataTemplates/FieldTemplates.xaml")
		Return dictionary("DateOfBirthWithAgeEmployTemplate")
	End Function

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Both arguments are ignored. The handler only tells listeners to re-read Age.
	''' </summary>
	Private Sub OnValueChanged(ByVal field As EmployField, ByVal sender As Object)
		RaisePropertyChanged("Age")
	End Sub


	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
	End Sub

	Protected Sub RaisePropertyChanged(ByVal sender As Object, ByVal propertyName As String)
		RaiseEvent PropertyChanged(sender, New PropertyChangedEventArgs(propertyName))
	End Sub

	<IgnoreDataMember>
	Public ReadOnly Property Age As Integer?
		Get
			Dim dateOfBirth As Date

			If Not view.EmployField.FieldValue.HasValue Then
				Return Nothing
			Else
				dateOfBirth = view.EmployField.FieldValue.Value
				' Takes today's local date without its time part, so the age changes at midnight.
				Dim today As Date = Date.Now.Date
				' The year difference is reduced by one when this year's birthday has not come
				' yet. Someone born on the 15th of June and checked on the 14th of June, 24
				' calendar years later, gets 23.
				Dim years As Integer = today.Year - dateOfBirth.Year
				If today.Month < dateOfBirth.Month Then
					years = years - 1
				ElseIf today.Month = dateOfBirth.Month Then
					If today.Day < dateOfBirth.Day Then
						years = years - 1
					End If
				End If
				' A birth date after today gives a negative count, and Age is then empty rather
				' than negative.
				If years < 0 Then
					Return Nothing
				Else
					Return years
				End If
			End If
		End Get
	End Property

End Class

End Namespace
