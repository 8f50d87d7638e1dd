' Stand-in for the networked units (a device), so the program can be run and tested on this
' machine: not a unit's firmware. It listens on UDP 127.0.0.1:30719 and answers each search packet
' (the bytes Form1.Search_Click sends) at the sender's endpoint with one reply per unit given on the
' command line, laid out as Form1.ReceiveCallback reads it.
' Usage: mono UnitStub.exe IP MAC NAME [IP MAC NAME ...]
Public Module UnitStub

    ''' <summary>The 14 bytes that Search_Click sends.</summary>
    Public ReadOnly SearchPacket As Byte() = {&H0, &H3E, &H1, &HFF, &HFF, &HFF, &H1, &H4E, &H4B, &H45, &HFF, &HFF, &HFF, &HFF}

    ''' <summary>
    ''' A 40-byte reply: IP in bytes 6 to 9, MAC (e.g. 00-1A-2B-3C-4D-5E) in bytes 11 to 16, the
    ''' name's UTF-8 bytes from byte 23 (17 bytes, zero-padded).
    ''' </summary>
    Public Function Reply(ByVal ip As String, ByVal mac As String, ByVal unitName As String) As Byte()
        Dim bytes(39) As Byte
        IPAddress.Parse(ip).GetAddressBytes().CopyTo(bytes, 6)
        Dim macParts As String() = mac.Split("-"c, ":"c)
        For i As Integer = 0 To 5
            bytes(11 + i) = Convert.ToByte(macParts(i), 16)
        Next
        Dim name As Byte() = Encoding.UTF8.GetBytes(unitName)
        Array.Copy(name, 0, bytes, 23, Math.Min(name.Length, 17))
        Return bytes
    End Function

    ''' <summary>Answers each search packet with the replies, until the listener is closed.</summary>
    Public Sub Serve(ByVal listener As UdpClient, ByVal replies As IEnumerable(Of Byte()))
        Dim sender As IPEndPoint = Nothing
        Try
            Do
                Dim packet As Byte() = listener.Receive(sender)
                If packet.SequenceEqual(SearchPacket) Then
                    For Each bytes As Byte() In replies
                        listener.Send(bytes, bytes.Length, sender)
                    Next
                End If
            Loop
        Catch ex As ObjectDisposedException
        Catch ex As SocketException
        End Try
    End Sub

    Sub Main(ByVal args As String())
        Dim replies As New List(Of Byte())
        For i As Integer = 0 To args.Length - 3 Step 3
            replies.Add(Reply(args(i), args(i + 1), args(i + 2)))
        Next
        Using listener As New UdpClient(New IPEndPoint(IPAddress.Loopback, 30719))
            Console.WriteLine("Answering searches on 127.0.0.1:30719 for {0} unit(s)", replies.Count)
            Serve(listener, replies)
        End Using
    End Sub

End Module
