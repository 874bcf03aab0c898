' Connects a phone system adapter to a call view model and to the rest of the application through
' the IVoiceAdapter interface. Events from the phone adapter (incoming, outgoing, established,
' cleared) are passed to matching View methods, each returning the affected VoiceCall, which is
' then re-raised as NewCall, CallStateChanged or CallCleared. Button and menu handlers act on
' View.SelectedVoiceCall or View.NumberToCall and send commands back to the phone adapter.
' Outgoing numbers pass through ExtractNumber before dialing, and calls placed through the public
' MakeCall keep their call data under the ID that Dial returns.
Imports System.Windows
Imports System.Windows.Controls
Imports M4
Imports M4.ConversationAdapter
Imports M4View
Imports M4View.Messaging
Imports M4ComponentsView
Imports M4ComponentsView.VoiceAdapter
Imports M4ComponentsWpf
Imports M4ComponentsWpf.VoiceAdapter

Namespace VoiceAdapter
    Public Class VoiceAdapterTemplate
        Inherits M4LibWpf.Components.ComponentControl
        Implements IVoiceAdapter

        ''' <summary>
        ''' Created as a field initializer, so it already exists when the constructor body reads its
        ''' StationID, and the Handles clauses below are wired to this instance.
        ''' </summary>
        Private WithEvents phoneSystemAdapter As New PhoneSystemAdapter

        Public Sub New()
            InitializeComponent()
            _View = New VoiceAdapterView(phoneSystemAdapter.StationID)
            ' XAML bindings resolve against this control, so they reach call state through the
            ' View property.
            Me.DataContext = Me
        End Sub

        Private _View As VoiceAdapterView
        ''' <summary>
        ''' Assigned once in the constructor, so every handler works on the same view model.
        ''' </summary>
        Public ReadOnly Property View() As VoiceAdapterView
            Get
                Return _View
            End Get
        End Property

        Private Sub OnDial(sender As Object, e As RoutedEventArgs)
            Try
                ' NumberToCall is a String, so this calls the private overload, which dials
                ' without recording any call data.
                MakeCall(View.NumberToCall)
            Catch ex As Exception
                MessageView.Show("Dial failed:" & vbNewLine & ex.Message, ex)
            End Try
        End Sub

        Private Sub OnPickUp(sender As Object, e As RoutedEventArgs)
            Try
                ' Pick-up is only sent for a selected call that is still in the Incoming state;
                ' anything else shows a message instead.
                If Not View.SelectedVoiceCall Is Nothing _
                AndAlso View.SelectedVoiceCall.CallState = CallState.Incoming Then
                    phoneSystemAdapter.PickUp(View.SelectedVoiceCall.CallID)
                Else
                    MessageView.Show("No incoming call selected.")
                End If
            Catch ex As Exception
                MessageView.Show("Pick up failed:" & vbNewLine & ex.Message, ex)
            End Try
        End Sub

        Private Sub OnHangUp(sender As Object, e As RoutedEventArgs)
            Try
                ' Any selected call not yet Disconnected can be cleared, whether it is incoming,
                ' outgoing or established.
                If Not View.SelectedVoiceCall Is Nothing _
                AndAlso View.SelectedVoiceCall.CallState <> CallState.Disconnected Then
                    phoneSystemAdapter.Clear(View.SelectedVoiceCall.CallID)
                Else
                    MessageView.Show("No active call selected.")
                End If
            Catch ex As Exception
                MessageView.Show("Hang up failed:" & vbNewLine & ex.Message, ex)
            End Try
        End Sub

        Public Event NewCall(ByVal voiceCall As VoiceCall) Implements IVoiceAdapter.NewCall
        Public Event CallStateChanged(ByVal voiceCall As VoiceCall) Implements IVoiceAdapter.CallStateChanged
        Public Event CallCleared(ByVal voiceCall As VoiceCall) Implements IVoiceAdapter.CallCleared

        Private Sub OnShowCallData(sender As Object, e As RoutedEventArgs)
            Try
                Dim mi As MenuItem
                ' The handler expects a MenuItem whose Tag holds the VoiceCall; any other sender
                ' or tag returns silently with no message.
                If TypeOf sender Is MenuItem Then
                    mi = DirectCast(sender, MenuItem)
                Else
                    Return
                End If
                Dim voiceCall As VoiceCall
                If TypeOf mi.Tag Is VoiceCall Then
                    voiceCall = DirectCast(mi.Tag, VoiceCall)
                Else
                    Return
                End If
                Dim dlg As New VoiceCallDialog(voiceCall)
                ' Show opens the dialog without blocking, so several call dialogs can be open at
                ' once.
                dlg.Show()
            Catch ex As Exception
                MessageView.Show("Show call data failed:" & vbNewLine & ex.Message, ex)
            End Try
        End Sub

        Private Sub OnIncoming(ByVal callID As String, ByVal callingNumber As String, ByVal calledNumber As String) Handles phoneSystemAdapter.Incoming
            Try
                ' The View builds and returns the VoiceCall; NewCall is raised only if that
                ' succeeds, otherwise the error is shown and listeners get no event.
                Dim voiceCall = View.OnIncoming(callID, callingNumber, calledNumber)
                RaiseEvent NewCall(voiceCall)
            Catch ex As Exception
                MessageView.Show("Exception in VoiceTestAdapter.OnIncoming:" & vbNewLine & ex.Message, ex)
            End Try
        End Sub
        Private Sub OnOutgoing(ByVal callID As String, ByVal callingNumber As String, ByVal calledNumber As String) Handles phoneSystemAdapter.Outgoing
            Try
                Dim voiceCall = View.OnOutgoing(callID, callingNumber, calledNumber)
                RaiseEvent NewCall(voiceCall)
            Catch ex As Exception
                MessageView.Show("Exception in VoiceTestAdapter.OnOutgoing. CallID: " & callID & ":" & vbNewLine & ex.Message, ex)
            End Try
        End Sub
        Private Sub OnEstablished(callID As String) Handles phoneSystemAdapter.Established
            Try
                Dim voiceCall = View.OnEstablished(callID)
                RaiseEvent CallStateChanged(voiceCall)
            Catch ex As CallNotFoundException
                MessageView.Show("Establishing: No call found. CallID: " & callID, MessageSeverity.Warning)
            Catch ex As Exception
                MessageView.Show("Exception in VoiceTestAdapter.OnEstablished. CallID: " & callID & ":" & vbNewLine & ex.Message, ex)
            End Try
        End Sub
        Private Sub OnCleared(ByVal callID As String) Handles phoneSystemAdapter.Cleared
            Try
                Dim voiceCall = View.OnCleared(callID, True)
                RaiseEvent CallCleared(voiceCall)
            Catch ex As CallNotFoundException
                MessageView.Show("Clearing: No call found. CallID: " & callID, MessageSeverity.Warning)
            Catch ex As Exception
                MessageView.Show("Exception in VoiceTestAdapter.OnPhoneCleared. CallID: " & callID & ":" & vbNewLine & ex.Message, ex)
            End Try
        End Sub

        Public Sub MakeCall(callData As EmployCallData) Implements IVoiceAdapter.MakeCall
            If callData Is Nothing Then
                Throw New ArgumentNullException(NameOf(callData))
            Else
                ' An empty result, for example from "abc", dials nothing, stores no call data and
                ' leaves CallID unchanged.
                View.NumberToCall = ExtractNumber(callData.Number)
                If View.NumberToCall <> "" Then
                    ' The ID that Dial returns becomes the CallID and the key under which
                    ' this call data is stored.
                    callData.CallID = phoneSystemAdapter.Dial(View.PhoneNumber, View.NumberToCall)
                    View.EmployCallData.Add(callData.CallID, callData)
                Else
                    View.ShowNoNumberMessage = True
                End If
            End If
        End Sub

        Private Sub MakeCall(calledNumber As String)
            ' The ID returned by Dial is not kept here, so no EmployCallData entry exists for
            ' calls dialed this way.
            View.NumberToCall = ExtractNumber(calledNumber)
            If View.NumberToCall <> "" Then
                phoneSystemAdapter.Dial(View.PhoneNumber, View.NumberToCall)
            Else
                View.ShowNoNumberMessage = True
            End If
        End Sub

        ' Keep only the digits of a number, writing a plus sign as 00
        Private Function ExtractNumber(number As String) As String

            Dim digits As New List(Of Char)
            If number Is Nothing OrElse number = "" Then Return ""
            ' The plus sign is replaced before filtering, so "+49 (30) 123" becomes "0049 (30)
            ' 123" and then "004930123".
            number = number.Replace("+", "00")
            For Each c As Char In number
                ' Char.IsNumber accepts any Unicode numeric character, not just 0 to 9.
                If Char.IsNumber(c) Then
                    digits.Add(c)
                End If
            Next
            Return New String(digits.ToArray)

        End Function

    End Class
End Namespace
