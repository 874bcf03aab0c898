' Stand-in for the host program (the M4 application): its voice adapter interface, the calls, and
' the view that keeps them.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports M4.ConversationAdapter

Namespace M4.ConversationAdapter
    Public Enum CallState
        Dialing
        Incoming
        Established
        Clear
        Disconnected
    End Enum

    Public Class VoiceCall
        Implements INotifyPropertyChanged

        Public Sub New(callID As String, callingNumber As String, calledNumber As String, state As CallState)
            Me.CallID = callID
            Me.CallingNumber = callingNumber
            Me.CalledNumber = calledNumber
            _CallState = state
        End Sub

        Public ReadOnly Property CallID As String
        Public ReadOnly Property CallingNumber As String
        Public ReadOnly Property CalledNumber As String

        Private _CallState As CallState
        Public Property CallState As CallState
            Get
                Return _CallState
            End Get
            Set(value As CallState)
                _CallState = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CallState"))
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    End Class

    ''' <summary>A call made from a record: the number to dial, and the ID that the call gets.</summary>
    Public Class EmployCallData
        Public Property Number As String
        Public Property CallID As String
    End Class

    Public Class CallNotFoundException
        Inherits Exception

        Public Sub New(callID As String)
            MyBase.New("Call not found. CallID: " & callID)
        End Sub
    End Class

    Public Interface IVoiceAdapter
        Event NewCall(voiceCall As VoiceCall)
        Event CallStateChanged(voiceCall As VoiceCall)
        Event CallCleared(voiceCall As VoiceCall)
        Sub MakeCall(callData As EmployCallData)
    End Interface
End Namespace

Namespace M4ComponentsView.VoiceAdapter
    ''' <summary>The calls of one station, as the host's voice adapter view shows them.</summary>
    Public Class VoiceAdapterView
        Implements INotifyPropertyChanged

        Public Sub New(phoneNumber As String)
            Me.PhoneNumber = phoneNumber
        End Sub

        Public ReadOnly Property PhoneNumber As String
        Public ReadOnly Property VoiceCalls As New ObservableCollection(Of VoiceCall)
        Public ReadOnly Property EmployCallData As New Dictionary(Of String, EmployCallData)
        Public Property SelectedVoiceCall As VoiceCall
        Public Property ShowNoNumberMessage As Boolean

        Private _NumberToCall As String
        Public Property NumberToCall As String
            Get
                Return _NumberToCall
            End Get
            Set(value As String)
                _NumberToCall = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NumberToCall"))
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Function OnOutgoing(callID As String, callingNumber As String, calledNumber As String) As VoiceCall
            Return AddCall(New VoiceCall(callID, callingNumber, calledNumber, CallState.Dialing))
        End Function

        Public Function OnIncoming(callID As String, callingNumber As String, calledNumber As String) As VoiceCall
            Return AddCall(New VoiceCall(callID, callingNumber, calledNumber, CallState.Incoming))
        End Function

        Public Function OnEstablished(callID As String) As VoiceCall
            Dim voiceCall = FindCall(callID)
            voiceCall.CallState = CallState.Established
            Return voiceCall
        End Function

        Public Function OnCleared(callID As String, disconnected As Boolean) As VoiceCall
            Dim voiceCall = FindCall(callID)
            voiceCall.CallState = If(disconnected, CallState.Disconnected, CallState.Clear)
            Return voiceCall
        End Function

        Private Function AddCall(voiceCall As VoiceCall) As VoiceCall
            VoiceCalls.Add(voiceCall)
            Return voiceCall
        End Function

        Private Function FindCall(callID As String) As VoiceCall
            Dim voiceCall = VoiceCalls.FirstOrDefault(Function(c) c.CallID = callID)
            If voiceCall Is Nothing Then Throw New CallNotFoundException(callID)
            Return voiceCall
        End Function
    End Class
End Namespace
