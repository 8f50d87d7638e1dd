' Finds devices on the local network and opens one in a web browser. It broadcasts a fixed 14-byte
' UDP request to port 30719 and lists each reply received on port 30721 as an IP address, MAC
' address and unit name. Search_Click first calls rcv_Start, which binds the shared udpClient once
' and starts an asynchronous receive loop, and only then sends the request through that same
' client. ReceiveCallback runs on a worker thread, parses each reply and passes three strings to
' rcvList on the UI thread, where rows with a MAC already listed are dropped. The browser handlers
' read the address from column 0 of the selected row.
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class Form1

    'デリゲート関数
    Public Delegate Sub delegate_rcvList(ByRef str As String())

    ''' <summary>
    ''' Shared by sending and receiving: once rcv_Start binds it to port 30721, the broadcast in
    ''' Search_Click goes out from that same bound socket. The callbacks take their client from
    ''' AsyncState, not from this field.
    ''' </summary>
    Dim udpClient As UdpClient = Nothing
    ''' <summary>
    ''' Set only after a successful bind and BeginReceive, and never cleared in this class, so later
    ''' searches reuse the running receive loop.
    ''' </summary>
    Dim receiveStarted As Boolean = False

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'リストビュー内の項目が０なら0件ですの表示。
        If Me.ListView1.Items.Count = 0 Then
            'ラベルの表示
            Me.Label1.Text = "呼び出しを行ってください。"
        End If
        ' アセンブリ情報を取得
        Dim ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        ' バージョン情報を取得して Version クラスを初期化
        Dim ver As Version = ass.GetName().Version
        ' バージョン情報を表示
        Label2.Text = ("ver" + ver.ToString())
    End Sub
#Region "*******受信処理*******"
    ''' <summary>
    ''' 受信処理
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Sub ReceiveCallback(ByVal ar As IAsyncResult)
        Dim ip As String 'IPアドレス
        Dim mac As String 'mac
        Dim unitName As String 'ネーム
        Dim recv As Byte() 'recv
        Dim remoteEP As IPEndPoint

        '受信したデータと送信者の情報をやり取りするオブジェクト
        Dim udpClient As UdpClient = DirectCast(ar.AsyncState, UdpClient)

        ' EndReceive fills this with the sender's endpoint, but the address shown in the list
        ' comes from the payload bytes, not from here.
        remoteEP = Nothing

        Try
            '非同期受信を終了する
            recv = udpClient.EndReceive(ar, remoteEP)
        Catch ex As SocketException
            ' rcv_Start will not rebind while receiveStarted is True, so the receive is started again
            ' here.
            Console.WriteLine("受信エラー({0}/{1})", ex.Message, ex.ErrorCode)
            udpClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), udpClient)
            Return
        Catch ex As ObjectDisposedException
            '既に閉じられていた場合は、これ以上は処理しない
            Console.WriteLine("Scoketは閉じられています。")
            Return
        End Try

        '長さが足りないデータは無視して再度受信
        If recv Is Nothing OrElse recv.Length < 40 Then
            ' The 40-byte minimum guarantees that index 39, the last unit-name byte read below,
            ' exists. Shorter packets re-arm the receive without touching the list.
            udpClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), udpClient)
            Return
        End If

        'IPへ変換
        ip = recv(6) & "." & recv(7) & "." & recv(8) & "." & recv(9)
        'macへ変換
        Dim recvMac(5) As Byte
        For i As Integer = 0 To 5
            recvMac(i) = recv(11 + i)
        Next
        mac = BitConverter.ToString(recvMac)

        ' Unit名を取得
        Dim recvUnitName(16) As Byte
        ' Seventeen bytes, 23 through 39, are decoded as UTF-8 as they stand, so every byte in
        ' that range, zero bytes included, becomes part of the name.
        For i As Integer = 0 To 16
            recvUnitName(i) = recv(23 + i)
        Next

        'Unit名をStringに変換
        unitName = System.Text.Encoding.UTF8.GetString(recvUnitName)

        ' The order sets the list columns: column 0 is the address the browser handlers open, and
        ' column 1 is what rcvList checks for duplicates. Invoke runs rcvList on the UI thread
        ' that owns the ListView and blocks until it returns, so the next BeginReceive is issued
        ' only after the row is handled.
        Dim str As String() = {ip, mac, unitName}

        'デリゲートメソッド呼び出し
        Me.ListView1.Invoke(New delegate_rcvList(AddressOf rcvList), New Object() {str})

        '再度受信
        udpClient.BeginReceive(New AsyncCallback(AddressOf ReceiveCallback), udpClient)
    End Sub
#End Region
#Region "*******デリゲート********"
    ''' <summary>
    ''' デリゲート受け取り先
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub rcvList(ByRef str As String())
        Dim count As Integer

        ' A reply is dropped when any existing row's MAC column contains the new MAC, so a device
        ' that answers several times appears once.
        For count = 0 To ListView1.Items.Count - 1
            If ListView1.Items(count).SubItems(1).Text.Contains(str(1)) Then
                Exit Sub
            End If
        Next
        ListView1.Items.Add(New ListViewItem(str))

    End Sub
#End Region

#Region "*******送信系処理*******"
    ''' <summary>
    ''' 送信処理
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Sub SendCallback(ByVal ar As IAsyncResult)
        '非同期送信を終了する
        Dim udpClient As UdpClient = DirectCast(ar.AsyncState, UdpClient)
        ' Only completes the send: errors go to the console and the user sees no message.
        Try
            udpClient.EndSend(ar)
        Catch ex As SocketException
            Console.WriteLine("送信エラー({0}/{1})", _
                ex.Message, ex.ErrorCode)
        Catch ex As ObjectDisposedException
            '既に閉じられていた場合は、これ以上は処理しない
            Console.WriteLine("Socketは閉じられています。")
        End Try
    End Sub
#End Region

#Region "*******呼び出しボタン********"
    ''' <summary>
    ''' 呼び出しボタンが押されるまでは受信は行わないスイッチ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Search_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Search.Click
        '呼び出しボタンが押されるまで受信は開始されない
        Call rcv_Start()

        'リスト削除
        Me.ListView1.Items.Clear()
        '呼び出しボタン無効化
        Me.Search.Enabled = False
        Me.ProgressBar1.Visible = True

#Region "********送信********"
        '送信文字列
        Dim sendBytes() As Byte = New Byte(13) {}
        ' Each entry is parsed as base 16 into the byte at the same index. sendBytes has 14 slots
        ' to match the 14 entries.
        Dim strSendbytes As String() = {"00", "3e", "01", "ff", "ff", "ff", "01", "4e", "4b", "45", "ff", "ff", "ff", "ff"}

        For x As Integer = 0 To strSendbytes.Length - 1 Step 1
            sendBytes(x) = CByte(Convert.ToInt32(strSendbytes(x), 16))
        Next

        ' Not Nothing after a successful rcv_Start. If the bind failed, an unbound client is
        ' created here so the request is still sent, and the next rcv_Start closes it.
        If udpClient Is Nothing Then
            udpClient = New UdpClient()
        End If

        'ポート番号（30719）
        Dim port As Integer = 30719
        ' Required for sending to a broadcast address. The target is the
        ' RENRAKUN_BROADCAST_ADDRESS environment variable when it is set, otherwise
        ' 255.255.255.255.
        udpClient.EnableBroadcast = True

        '送信先のアドレス
        Dim sendAddress As String = If(Environment.GetEnvironmentVariable("RENRAKUN_BROADCAST_ADDRESS"), IPAddress.Broadcast.ToString())

        '非同期的なデータ送信を開始
        udpClient.BeginSend(sendBytes, sendBytes.Length, sendAddress, port, New AsyncCallback( _
            AddressOf SendCallback), udpClient)
#End Region

        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = 8
        Me.ProgressBar1.Value = 0

        ' The wait runs on the UI thread: eight 500 ms sleeps give 4 seconds for replies. Because
        ' Invoke needs the UI thread, rows for those replies are added only after this handler
        ' returns.
        For i As Integer = 1 To 8
            Thread.Sleep(500)
            Me.ProgressBar1.Value = i
        Next

        ' The next search clears the list and broadcasts again, but keeps the existing receive
        ' loop.
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Visible = False
        '呼び出しボタン有効化
        Me.Search.Enabled = True
        'ラベルの表示
        Me.Label1.Text = "接続する端末を選択し接続ボタンで接続"

    End Sub
#End Region

#Region "********ブラウザ呼び出し********"

    ''' <summary>
    ''' 選択されているアドレスにデフォルトのブラウザでアクセスする
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AccessBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AccessBrowser.Click, ListView1.DoubleClick
        ' Also runs on a double-click in the list. Only the first selected row is used, and its IP
        ' text is opened as an http URL through the shell, which picks the default browser.
        Dim Address As String
        Dim lvItem As ListViewItem

        'なにも選択されていない場合警告を出す
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("接続する項目を選択してください", "接続先が選択されていません")
            Return
        End If
        '選択されている項目を取得
        lvItem = ListView1.SelectedItems.Item(0)
        'http://を付与して既定のブラウザで開く
        Address = "http://" & lvItem.Text
        Process.Start(Address)

    End Sub
#End Region

#Region "*******受信スタート*******"
    ''' <summary>
    ''' 受信スタート（１回のみ）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rcv_Start()
        '二重起動における通信の多重起動を防ぐ
        If udpClient IsNot Nothing And receiveStarted = True Then
            ' Both conditions must hold. A client by itself can be the unbound one from
            ' Search_Click, which is closed and replaced below.
            Exit Sub
        End If

        ' A client left from a failed bind is unbound; it is released before the new one binds.
        If udpClient IsNot Nothing Then udpClient.Close()
        udpClient = Nothing

        '受信するためのIPEndPointクラスのインスタンスを作成
        Dim localPort As Integer = 30721
        ' IPAddress.Any binds port 30721 on every local interface, so replies are accepted
        ' whichever network they arrive on.
        Dim localEP As New IPEndPoint(System.Net.IPAddress.Any, localPort)

        'UdpClientを作成し、バインドするローカルポートを指定する
        Try
            ' Any exception lands in the catch. It leaves udpClient Nothing and receiveStarted
            ' False, so the next search tries the bind again.
            udpClient = New UdpClient(localEP)
        Catch ex As Exception
            MessageBox.Show("呼び出しを行っているソフトを終了してください", "複数のソフトで呼び出しが行われています")
            Return
        End Try

        '非同期的なデータ受信を開始
        udpClient.BeginReceive(New AsyncCallback( _
    AddressOf ReceiveCallback), udpClient)
        ' Set only after the receive is running, so a failed bind never marks the loop as started.
        receiveStarted = True
    End Sub
#End Region

#Region "*******それぞれのブラウザを起動させる*******"

    ''' <summary>
    ''' The four browser handlers differ only in the executable name. Each starts that program with
    ''' the selected row's http address as its argument and shows a message if it cannot be started.
    ''' Dispose releases only the Process object; the launched browser keeps running.
    ''' </summary>
    Private Sub InternetExplorerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InternetExplorerToolStripMenuItem.Click
        Dim address As String
        Dim cmdProcess As Process
        Dim lvItem As ListViewItem

        'なにも選択されていない場合警告を出す
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("接続する項目を選択してください", "接続先が選択されていません")
            Return
        End If
        '選択されている項目を取得
        lvItem = ListView1.SelectedItems.Item(0)
        'http://を付与してiexplore.exeに渡すと既存のIEが開く
        address = "http://" & lvItem.Text


        cmdProcess = New Process()

        cmdProcess.StartInfo.Arguments = address
        cmdProcess.StartInfo.Verb = "open"
        cmdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        cmdProcess.StartInfo.FileName = "iexplore.exe"

        Try
            cmdProcess.Start()
        Catch ex As Exception
            MessageBox.Show("インストールされているブラウザを選択してください", "選択されたブラウザが見つかりません")
        End Try
        cmdProcess.Dispose()


    End Sub
    ''' <summary>
    ''' Same steps as the Internet Explorer handler, using firefox.exe.
    ''' </summary>
    Private Sub FirefoxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirefoxToolStripMenuItem.Click
        Dim address As String
        Dim cmdProcess As Process
        Dim lvItem As ListViewItem

        'なにも選択されていない場合警告を出す
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("接続する項目を選択してください", "接続先が選択されていません")
            Return
        End If
        '選択されている項目を取得
        lvItem = ListView1.SelectedItems.Item(0)
        'http://を付与する
        address = "http://" & lvItem.Text


        cmdProcess = New Process()

        cmdProcess.StartInfo.Arguments = address
        cmdProcess.StartInfo.Verb = "open"
        cmdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        cmdProcess.StartInfo.FileName = "firefox.exe"

        Try
            cmdProcess.Start()
        Catch ex As Exception
            MessageBox.Show("インストールされているブラウザを選択してください", "選択されたブラウザが見つかりません")
        End Try
        cmdProcess.Dispose()
    End Sub
    ''' <summary>
    ''' Same steps as the Internet Explorer handler, using chrome.exe.
    ''' </summary>
    Private Sub GoogleChromeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoogleChromeToolStripMenuItem.Click
        Dim address As String
        Dim cmdProcess As Process
        Dim lvItem As ListViewItem

        'なにも選択されていない場合警告を出す
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("接続する項目を選択してください", "接続先が選択されていません")
            Return
        End If
        '選択されている項目を取得
        lvItem = ListView1.SelectedItems.Item(0)
        'http://を付与する
        address = "http://" & lvItem.Text


        cmdProcess = New Process()

        cmdProcess.StartInfo.Arguments = address
        cmdProcess.StartInfo.Verb = "open"
        cmdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        cmdProcess.StartInfo.FileName = "chrome.exe"

        Try
            cmdProcess.Start()
        Catch ex As Exception
            MessageBox.Show("インストールされているブラウザを選択してください", "選択されたブラウザが見つかりません")
        End Try
        cmdProcess.Dispose()
    End Sub
    ''' <summary>
    ''' Same steps as the Internet Explorer handler, using opera.exe.
    ''' </summary>
    Private Sub OperaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperaToolStripMenuItem.Click
        Dim address As String
        Dim cmdProcess As Process
        Dim lvItem As ListViewItem
        'なにも選択されていない場合警告を出す
        If ListView1.SelectedItems.Count = 0 Then
            MessageBox.Show("接続する項目を選択してください", "接続先が選択されていません")
            Return
        End If
        '選択されている項目を取得
        lvItem = ListView1.SelectedItems.Item(0)
        'http://を付与する
        address = "http://" & lvItem.Text


        cmdProcess = New Process()

        cmdProcess.StartInfo.Arguments = address
        cmdProcess.StartInfo.Verb = "open"
        cmdProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal

        cmdProcess.StartInfo.FileName = "opera.exe"

        Try
            cmdProcess.Start()
        Catch ex As Exception
            MessageBox.Show("インストールされているブラウザを選択してください", "選択されたブラウザが見つかりません")
        End Try
        cmdProcess.Dispose()
    End Sub
#End Region

#Region "*******終了ボタン押下*******"
    ''' <summary>
    ''' 終了ボタン押下処理。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click
        ' Closing the socket makes a pending EndReceive throw ObjectDisposedException, which ends
        ' the receive loop in ReceiveCallback.
        If udpClient IsNot Nothing Then
            udpClient.Close()
        End If
        Me.Close()
    End Sub
#End Region


End Class
