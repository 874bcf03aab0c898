Imports M4.ConversationAdapter

Namespace VoiceAdapter
    ''' <summary>
    ''' Tracks calls by ID and raises events for call activity.
    ''' </summary>
    Public Class PhoneSystemAdapter
        Public Event Outgoing(ByVal callID As String, ByVal callingNumber As String, ByVal calledNumber As String)
        Public Event Incoming(ByVal callID As String, ByVal callingNumber As String, ByVal calledNumber As String)
        Public Event Established(ByVal callID As String)
        Public Event Cleared(ByVal callID As String)

#Region "Calls"

        ''' <summary>
        ''' Created on first access.
        ''' </summary>
        Private ReadOnly Property Calls As Dictionary(Of String, CallState)
            Get
                If _calls Is Nothing Then
                    _calls = New Dictionary(Of String, CallState)
                End If

                Return _calls
            End Get
        End Property
        Private _calls As Dictionary(Of String, CallState)

#End Region

#Region "StationID"

        Public ReadOnly Property StationID As String
            Get
                Return "123456789"
            End Get
        End Property

#End Region

#Region "Commands"

        Public Function Dial(ByVal callingNumber As String, ByVal calledNumber As String) As String
            ' Calls are never removed, so the count gives each call a new ID.
            Dim callID As String = (Calls.Count + 1).ToString()

            ' The call is stored as Dialing before Outgoing is raised, so handlers already see it.
            Calls.Add(callID, CallState.Dialing)

            RaiseEvent Outgoing(callID, callingNumber, calledNumber)

            Return callID
        End Function

        ''' <summary>
        ''' The phone system reports an incoming call: it is stored as Incoming under a new ID
        ''' before Incoming is raised.
        ''' </summary>
        Public Function ReceiveCall(ByVal callingNumber As String, ByVal calledNumber As String) As String
            Dim callID As String = (Calls.Count + 1).ToString()

            Calls.Add(callID, CallState.Incoming)

            RaiseEvent Incoming(callID, callingNumber, calledNumber)

            Return callID
        End Function

        ''' <summary>
        ''' The call must be known and in the Incoming state; it is then Established.
        ''' </summary>
        Public Sub PickUp(ByVal callID As String)
            If Not Calls.ContainsKey(callID) Then
                Throw New Exception("PickUp: Call not found.")
            End If

            If Not Calls(callID) = CallState.Incoming Then
                Throw New Exception("Picking up while call state is not incoming.")
            End If

            Calls(callID) = CallState.Established
            RaiseEvent Established(callID)
        End Sub

        ''' <summary>
        ''' Throws if the call is unknown or already in the Clear state; otherwise the call is
        ''' Clear.
        ''' </summary>
        Public Sub Clear(ByVal callID As String)
            If Not Calls.ContainsKey(callID) Then
                Throw New Exception("Clear: Call not found.")
            End If

            If Calls(callID) = CallState.Clear Then
                Throw New Exception("Clearing while call state is cleared.")
            End If

            Calls(callID) = CallState.Clear
            RaiseEvent Cleared(callID)
        End Sub

#End Region
    End Class
End Namespace
