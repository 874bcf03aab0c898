' Stand-in for the host program (the M4 application): the views, view components and message box
' that the library's controls and templates are built on.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports M4.ApplicationModel
Imports M4.ConversationAdapter
Imports M4.EmployModel
Imports M4View.Client.Infrastructure

Namespace M4View.Client.Infrastructure
    Public Class MenuData
    End Class
End Namespace

Namespace M4View.Client
    Public Class ComponentView
    End Class

    Public Interface IViewComponent
        Property AppModel As AppModel
        Property ComponentDefinition As ComponentDefinition
        Property ComponentView As ComponentView
        ReadOnly Property Control As Object
        ReadOnly Property MenuItems As ObservableCollection(Of MenuData)
        Sub OnLoading(view As ComponentView)
        Sub OnClosing(ByRef cancel As Boolean)
    End Interface
End Namespace

Namespace M4View.Messaging
    Public Enum MessageSeverity
        Information
        Warning
    End Enum

    Public Class MessageView
        Public Shared Sub Show(message As String, Optional severity As MessageSeverity = MessageSeverity.Information)
            MessageBox.Show(message, "M4", MessageBoxButton.OK, If(severity = MessageSeverity.Warning, MessageBoxImage.Warning, MessageBoxImage.Information))
        End Sub

        Public Shared Sub Show(message As String, exception As Exception)
            MessageBox.Show(message, exception.GetType().Name, MessageBoxButton.OK, MessageBoxImage.Error)
        End Sub
    End Class
End Namespace

Namespace M4ComponentsView.EmployElements
    Public Class EmployRowView
    End Class

    ''' <summary>CustomView is the field template that the data template binds to.</summary>
    Public Class SearchParameterView
        Public Property Value As Object
        Public Property CustomView As Object
    End Class

    Public Class EmployFieldView
        Public Property EmployField As EmployField
        Public Property CustomView As Object
    End Class
End Namespace

Namespace M4ComponentsView.EmployComponents
    Public Interface IEmployRowComponent
        Property View As M4ComponentsView.EmployElements.EmployRowView
    End Interface

    Public Interface ITemplate
        Function TemplateCopy() As ITemplate
    End Interface

    Public Interface ISearchFieldTemplate
        Function GetDataTemplate(view As M4ComponentsView.EmployElements.SearchParameterView) As DataTemplate
    End Interface

    Public Interface IEmployFieldTemplate
        Function GetDataTemplate(view As M4ComponentsView.EmployElements.EmployFieldView) As DataTemplate
    End Interface
End Namespace

Namespace M4LibWpf.Components
    Public Class ComponentControl
        Inherits UserControl
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace

Namespace M4ComponentsWpf.VoiceAdapter
    ''' <summary>A window showing one call's data.</summary>
    Public Class VoiceCallDialog
        Inherits Window

        Public Sub New(voiceCall As VoiceCall)
            Title = "Call " & voiceCall.CallID
            SizeToContent = SizeToContent.WidthAndHeight
            Content = New TextBlock With {
                .Margin = New Thickness(10),
                .Text = "Call ID: " & voiceCall.CallID & vbNewLine & "State: " & voiceCall.CallState.ToString() & vbNewLine &
                        "Calling number: " & voiceCall.CallingNumber & vbNewLine & "Called number: " & voiceCall.CalledNumber}
        End Sub
    End Class
End Namespace
