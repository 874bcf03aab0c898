Imports System.Windows.Controls

Namespace Components


Public Class EmptyControl 
	Public Sub New(ByVal componentTemplate As ComponentTemplate)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.ComponentTemplate = componentTemplate
		Me.DataContext = Me
	End Sub
	Public Property ComponentTemplate As ComponentTemplate
End Class


End Namespace
