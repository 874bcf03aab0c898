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
            Dim callID As String = ""

            ' The call is stored as Dialing before Outgoing is raised, so handlers already see it.
            ' Dictionary.Add throws if the ID is already tracked.
            Calls.Add(callID, CallState.Dialing)

            RaiseEvent Outgoing(callID, callingNumber, calledNumber)

            Return callID
        End Function

        ''' <summary>
        ''' Only checks preconditions: the call must be known and in the Incoming state. The stored
        ''' state is left unchanged.
        ''' </summary>
        Public Sub PickUp(ByVal callID As String)
            If Not Calls.ContainsKey(callID) Then
                Throw New Exception("PickUp: Call not found.")
            End If

            If Not Calls(callID) = CallState.Incoming Then
                Throw New Exception("Picking up while call state is not incoming.")
            End If
        End Sub

        ''' <summary>
        ''' Throws if the call is unknown or already in the Clear state. The stored state is not
        ''' changed here.
        ''' </summary>
        Public Sub Clear(ByVal callID As String)
            If Not Calls.ContainsKey(callID) Then
                Throw New Exception("Clear: Call not found.")
            End If

            If Calls(callID) = CallState.Clear Then
                Throw New Exception("Clearing while call state is cleared.")
            End If
        End Sub

#End Region
    End Class
End Namespace
