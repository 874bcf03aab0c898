' Provides a serializable search field template that supplies the "ColoredSearchTemplate" entry
' from the library's FieldTemplates.xaml. Before returning that entry it registers itself as the
' view's CustomView. Its one stored setting, CustomBackgroundColor, raises PropertyChanged when
' set. BackgroundBrush wraps that color in a new brush on each read and is kept out of
' serialization.
Imports System.Runtime.Serialization
Imports M4ComponentsView.EmployComponents
Imports M4ComponentsView.EmployElements
Imports M4.ApplicationModel
Imports M4.EmployModel
Imports System.ComponentModel
Imports M4LibWpf.Infrastructure
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls

Namespace EmployDataTemplates

<DataContract()>
Public Class ColoredSearchTemplate
	Implements ISearchFieldTemplate, ITemplate, INotifyPropertyChanged

	Public Function GetDataTemplate(ByVal view As SearchParameterView) As DataTemplate Implements ISearchFieldTemplate.GetDataTemplate
		Dim dictionary As New ResourceDictionary
		' The instance is assigned to the view before the template is looked up.
		view.CustomView = Me
		dictionary.Source = New Uri("pack://application:,,,/M4CustomLibrary;component/EmployDataTemplates/FieldTemplates.xaml")
		Return dictionary("ColoredSearchTemplate")
	End Function

	''' <summary>
	''' MemberwiseClone makes a shallow copy: the Color is a value and is copied, and so is the
	''' PropertyChanged delegate field, so the copy starts with the same subscribers.
	''' </summary>
	Public Function TemplateCopy() As ITemplate Implements ITemplate.TemplateCopy
		Return MemberwiseClone()
	End Function

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
	End Sub

	Protected Sub RaisePropertyChanged(ByVal sender As Object, ByVal propertyName As String)
		RaiseEvent PropertyChanged(sender, New PropertyChangedEventArgs(propertyName))
	End Sub

	Private _CustomBackgroundColor As Color
	''' <summary>
	''' EmitDefaultValue False leaves the default Color out of the serialized data.
	''' </summary>
	<Browsable(True)>
	<Category("ColoredSearchTemplate")>
	<Description("BackgroundColor ")>
	<DataMemberAttribute(EmitDefaultValue:=False)>
	Public Property CustomBackgroundColor As Color
		Get
			Return _CustomBackgroundColor
		End Get
		Set(value As Color)
			_CustomBackgroundColor = value
			RaisePropertyChanged("CustomBackgroundColor")
		End Set
	End Property

	''' <summary>
	''' Each read returns a new SolidColorBrush. Setting CustomBackgroundColor raises notification
	''' only under that property's name.
	''' </summary>
	<Browsable(False)>
	<IgnoreDataMember>
	Public ReadOnly Property BackgroundBrush As SolidColorBrush
		Get
			Return New SolidColorBrush(Me.CustomBackgroundColor)
		End Get
	End Property

End Class
End Namespace
