Imports Xunit

Public Class HttpRpcTests

    Private Class Client
        Inherits HttpRPC.HttpRpcClient
        Public Sub New(ByVal port As UShort)
            MyBase.New(".", port, "Tests")
        End Sub
        Public Function CallGet(ByVal name As String, ByVal ParamArray parameters As Object()) As Object
            Return MyBase.Get(name, parameters)
        End Function
        Public Function CallSet(ByVal name As String, ByVal value As Object) As Boolean
            Return MyBase.Set(name, value, CreateParametersObject(New Object()() {New Object() {"slot", 1}}))
        End Function
    End Class

    Private Shared Function StartServer(ByVal values As Dictionary(Of String, Object)) As HttpRPC.HttpRpc
        Dim server As New HttpRPC.HttpRpc("Tests", True, True, 0)
        AddHandler server.ConnectionRequest,
            Sub(offset As Single, caller As Net.IPAddress, authID As String, ByRef accept As Boolean, ByRef exception As Exception)
                accept = (authID = "tester")
            End Sub
        AddHandler server.GetDataRequest,
            Sub(offset As Single, name As String, parameters As Dictionary(Of String, Object), ByRef success As Boolean, ByRef exception As Exception, ByRef returnData As Object)
                success = values.ContainsKey(name)
                If success Then
                    returnData = New Object() {values(name), parameters("value0")}
                Else
                    exception = New KeyNotFoundException("No value named " & name)
                End If
            End Sub
        AddHandler server.SetDataRequest,
            Sub(offset As Single, name As String, parameters As Dictionary(Of String, Object), value As Object, ByRef success As Boolean, ByRef exception As Exception)
                values(name & parameters("slot")) = value
                success = True
            End Sub
        server.Start()
        Return server
    End Function

    <Fact>
    Public Sub ClientSetsAndGetsValuesOnTheServer()
        Dim values As New Dictionary(Of String, Object)
        Using server = StartServer(values)
            Dim c As New Client(server.Port)
            Assert.False(c.Connect("stranger"))
            Assert.True(c.Connect("tester", True))
            Assert.True(c.TestConnection())
            Assert.True(c.CallSet("Greeting", New String() {"hello", "world"}))
            Assert.Equal(New String() {"hello", "world"}, values("Greeting1"))
            Dim reply = DirectCast(c.CallGet("Greeting1", 42), Object())
            Assert.Equal(New String() {"hello", "world"}, reply(0))
            Assert.Equal(42, reply(1))
            Assert.True(c.GetTime().HasValue)
            Assert.True(c.Disconnect())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutTimeOffsetIsAnsweredAndTheServerGoesOn()
        Using server = StartServer(New Dictionary(Of String, Object))
            Dim req As Net.HttpWebRequest = DirectCast(Net.WebRequest.Create("http://localhost:" & server.Port & "/Tests/connect"), Net.HttpWebRequest)
            req.Headers.Add("X-AuthID", "tester")
            req.Timeout = 10000
            Dim ex = Assert.Throws(Of Net.WebException)(Sub() req.GetResponse().Close())
            Assert.Equal(Net.WebExceptionStatus.ProtocolError, ex.Status)
            Assert.Equal(Net.HttpStatusCode.BadRequest, DirectCast(ex.Response, Net.HttpWebResponse).StatusCode)
            Assert.True(New Client(server.Port).Connect("tester", True))
        End Using
    End Sub

    <Fact>
    Public Sub ServerExceptionIsThrownAtTheClient()
        Using server = StartServer(New Dictionary(Of String, Object))
            Dim c As New Client(server.Port)
            Assert.True(c.Connect("tester", True))
            Dim ex = Assert.Throws(Of KeyNotFoundException)(Sub() c.CallGet("Missing", 1))
            Assert.Equal("No value named Missing", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectingAgainKeepsOneConnectionWatcher()
        Using server = StartServer(New Dictionary(Of String, Object))
            Dim c As New Client(server.Port)
            Dim fails As Integer
            AddHandler c.ConnectionFail, Sub() Threading.Interlocked.Increment(fails)
            ' Connecting again, and again after a refused connect, leaves one watcher: a lost
            ' connection is reported once.
            Assert.True(c.Connect("tester", True))
            Assert.True(c.Connect("tester", True))
            Assert.False(c.Connect("stranger"))
            Assert.True(c.Connect("tester", True))
            Threading.Thread.Sleep(500)
            fails = 0
            c.ConnectionLostWaitHandle.Set()
            Threading.Thread.Sleep(1000)
            Assert.Equal(1, fails)
        End Using
    End Sub

End Class
