' Implements a view component whose AppModel, ComponentDefinition and ComponentView setters store
' the value and then raise PropertyChanged with that property's name. Its Control is an
' EmptyControl that is built on first read and handed this component as its ComponentTemplate.
' MenuItems starts empty, OnLoading does nothing, and OnClosing leaves cancel as passed in.
Imports System.Collections.ObjectModel
Imports M4.ApplicationModel
Imports M4.EmployModel
Imports M4View.Client
Imports M4View.Client.Infrastructure

Namespace Components


Public Class ComponentTemplate
	Implements IViewComponent, System.ComponentModel.INotifyPropertyChanged

	Private _AppModel As AppModel
	Public Property AppModel As AppModel Implements IViewComponent.AppModel
		Get
			Return _AppModel
		End Get
		Set(value As AppModel)
			_AppModel = value
			RaisePropertyChanged("AppModel")
		End Set
	End Property

	Private _ComponentDefinition As ComponentDefinition
	Public Property ComponentDefinition As ComponentDefinition Implements IViewComponent.ComponentDefinition
		Get
			Return _ComponentDefinition
		End Get
		Set(value As ComponentDefinition)
			_ComponentDefinition = value
			RaisePropertyChanged("ComponentDefinition")
		End Set
	End Property

	Private _ComponentView As ComponentView
	Public Property ComponentView As ComponentView Implements IViewComponent.ComponentView
		Get
			Return _ComponentView
		End Get
		Set(value As ComponentView)
			_ComponentView = value
			RaisePropertyChanged("ComponentView")
		End Set
	End Property

	Public ReadOnly Property Control As Object Implements IViewComponent.Control
		Get
			' A Static local in an instance member is kept per instance, so every read on one
			' ComponentTemplate returns the same EmptyControl, created with Me on the first read.
			Static c As New EmptyControl(Me)
			Return c
		End Get
	End Property

	Public ReadOnly Property MenuItems As ObservableCollection(Of MenuData) Implements IViewComponent.MenuItems
		Get
			' Uses the same per-instance Static pattern, so callers always get one collection that
			' they can fill with menu entries.
			Static m As New ObservableCollection(Of MenuData)
			Return m
		End Get
	End Property


	Public Sub OnLoading(ByVal view As ComponentView) Implements IViewComponent.OnLoading

	End Sub

	Public Sub OnClosing(ByRef cancel As Boolean) Implements IViewComponent.OnClosing

	End Sub

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	Protected Sub RaisePropertyChanged(ByVal propertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
	End Sub

End Class


End Namespace
