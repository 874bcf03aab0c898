Imports M4CustomLibrary.VoiceAdapter

''' <summary>
''' xUnit builds a new instance for each test, so every test starts with a fresh adapter and an
''' empty list of events, recorded in the order they are raised.
''' </summary>
Public Class PhoneSystemAdapterTests
    Private ReadOnly adapter As New PhoneSystemAdapter
    Private ReadOnly events As New List(Of String)

    Public Sub New()
        AddHandler adapter.Outgoing, Sub(id, calling, called) events.Add("Outgoing " & id & " " & calling & " " & called)
        AddHandler adapter.Incoming, Sub(id, calling, called) events.Add("Incoming " & id & " " & calling & " " & called)
        AddHandler adapter.Established, Sub(id) events.Add("Established " & id)
        AddHandler adapter.Cleared, Sub(id) events.Add("Cleared " & id)
    End Sub

    <Fact>
    Public Sub EachDialGetsItsOwnCall()
        Dim first = adapter.Dial(adapter.StationID, "0301")
        Dim second = adapter.Dial(adapter.StationID, "0302")
        Assert.NotEqual(first, second)
        Assert.Equal({"Outgoing " & first & " 123456789 0301", "Outgoing " & second & " 123456789 0302"}, events)
    End Sub

    <Fact>
    Public Sub IncomingCallIsPickedUpAndCleared()
        Dim id = adapter.ReceiveCall("0301", adapter.StationID)
        adapter.PickUp(id)
        adapter.Clear(id)
        Assert.Equal({"Incoming " & id & " 0301 123456789", "Established " & id, "Cleared " & id}, events)
    End Sub

    <Fact>
    Public Sub OnlyIncomingCallsArePickedUpAndOnlyKnownOpenCallsCleared()
        Dim id = adapter.Dial(adapter.StationID, "0301")
        ' xUnit's Assert.Throws(Of Exception) accepts only that exact type. So picking up a dialed
        ' call, clearing an unknown ID and clearing a call twice must each throw a plain
        ' Exception.
        Assert.Throws(Of Exception)(Sub() adapter.PickUp(id))
        Assert.Throws(Of Exception)(Sub() adapter.Clear("unknown"))
        adapter.Clear(id)
        Assert.Throws(Of Exception)(Sub() adapter.Clear(id))
    End Sub
End Class
