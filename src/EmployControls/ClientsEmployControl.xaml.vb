' Provides a WPF control for one employ row, exposed to its XAML as Client, that announces each
' new row through the inherited RaisePropertyChanged.
Imports M4ComponentsView.EmployElements
Imports Microsoft.Win32
Imports System.Windows
Imports System.Windows.Controls


Namespace EmployControls
''' <summary>
''' Interaction logic for ClientsEmployControl.xaml
''' </summary>
Public Class ClientsEmployControl
	Inherits M4LibWpf.Components.ComponentControl
	Implements M4ComponentsView.EmployComponents.IEmployRowComponent


	Public Sub New()
		InitializeComponent()
		' Bindings resolve against the control's own properties, such as Client.
		Me.DataContext = Me
	End Sub


	Private _Client As EmployRowView
	''' <summary>
	''' The interface's View member is exposed under the name Client, so XAML bindings must use
	''' Client.
	''' </summary>
	Public Property Client As EmployRowView Implements M4ComponentsView.EmployComponents.IEmployRowComponent.View
		Get
			Return Me._Client
		End Get
		Set(value As EmployRowView)
			Me._Client = value
			Me.RaisePropertyChanged("Client")
		End Set
	End Property
End Class
End Namespace
