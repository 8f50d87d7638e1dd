' Form1 binds fixed UDP ports, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SearchTests

    Private Shared Function Rows(ByVal list As ListView) As String()
        ' The unit name keeps the zero padding of its 17 bytes; the list shows it up to the first NUL.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(item) String.Join(" ", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text.TrimEnd(ChrW(0))))).ToArray()
    End Function

    <Fact>
    Public Sub Start_AsksForASearchAndShowsTheVersion()
        Using session As New FormSession()
            Assert.Equal("呼び出しを行ってください。", session.Control(Of Label)("Label1").Text)
            Assert.Equal("ver1.0.2.0", session.Control(Of Label)("Label2").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Search_ListsEachUnitWithIpMacAndName()
        Using session As New FormSession(UnitStub.UnitStub.Reply("127.0.0.2", "00-1A-2B-3C-4D-5E", "受付"),
                                         UnitStub.UnitStub.Reply("127.0.0.3", "00-1A-2B-3C-4D-5F", "Unit-2"))
            session.Search()
            Assert.Equal({"127.0.0.2 00-1A-2B-3C-4D-5E 受付", "127.0.0.3 00-1A-2B-3C-4D-5F Unit-2"}, Rows(session.List))
            Assert.Equal("接続する端末を選択し接続ボタンで接続", session.Control(Of Label)("Label1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub Search_SkipsShortRepliesAndListsEachMacOnceOnEverySearch()
        Dim unitA As Byte() = UnitStub.UnitStub.Reply("127.0.0.2", "00-1A-2B-3C-4D-5E", "A")
        Using session As New FormSession(unitA.Take(39).ToArray(), unitA,
                                         UnitStub.UnitStub.Reply("127.0.0.9", "00-1A-2B-3C-4D-5E", "A again"),
                                         UnitStub.UnitStub.Reply("127.0.0.3", "00-1A-2B-3C-4D-5F", "B"))
            session.Search()
            Assert.Equal({"127.0.0.2 00-1A-2B-3C-4D-5E A", "127.0.0.3 00-1A-2B-3C-4D-5F B"}, Rows(session.List))
            ' A second search clears the list and keeps receiving on the client the first one bound.
            session.Search()
            Assert.Equal({"127.0.0.2 00-1A-2B-3C-4D-5E A", "127.0.0.3 00-1A-2B-3C-4D-5F B"}, Rows(session.List))
        End Using
    End Sub

    <Fact>
    Public Sub Search_AfterAReceiveError_StillListsTheUnits()
        Using session As New FormSession(UnitStub.UnitStub.Reply("127.0.0.2", "00-1A-2B-3C-4D-5E", "A"))
            session.Search()
            ' A network reset fails the pending receive: a datagram to a closed port draws a
            ' port-unreachable answer, which Linux reports on a connected socket. The socket is then
            ' pointed back at the units' address.
            Dim client As Socket = DirectCast(GetType(renrakun_search.Form1).GetField("udpClient", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(session.Form), UdpClient).Client
            Using probe As New UdpClient(New IPEndPoint(IPAddress.Loopback, 0))
                client.Connect(probe.Client.LocalEndPoint)
            End Using
            client.Send({0})
            session.Pump(500)
            client.Connect(IPAddress.Loopback, 30719)
            session.Search()
            Assert.Equal({"127.0.0.2 00-1A-2B-3C-4D-5E A"}, Rows(session.List))
        End Using
    End Sub

    <Fact>
    Public Sub Search_WithPortHeldByAnotherProgram_AsksToCloseIt()
        Using other As New UdpClient(), session As New FormSession()
            ' Mono sets SO_REUSEADDR on every socket, which would let both bind: hold the port as a
            ' program without it does.
            other.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, False)
            other.Client.Bind(New IPEndPoint(IPAddress.Any, 30721))
            session.Search()
            Assert.Equal({"複数のソフトで呼び出しが行われています: 呼び出しを行っているソフトを終了してください"}, session.Messages)
            Assert.True(session.Control(Of Button)("Search").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Exit_AfterSearch_ClosesTheWindowAndFreesThePort()
        Using session As New FormSession(UnitStub.UnitStub.Reply("127.0.0.2", "00-1A-2B-3C-4D-5E", "A"))
            session.Search()
            session.Exit()
            Assert.True(session.Form.IsDisposed)
            Using again As New UdpClient(30721)
            End Using
        End Using
    End Sub

End Class
