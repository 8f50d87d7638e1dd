''' <summary>
''' Drives one Form1 as a user would: shown, its buttons and menu items clicked, its message boxes
''' read and closed, with the unit stand-in answering on 127.0.0.1:30719. Disposing it chooses
''' ファイル > 終了 (if the form is still open), which frees port 30721 for the next test.
''' </summary>
Public NotInheritable Class FormSession
    Implements IDisposable

    Public ReadOnly Form As New renrakun_search.Form1()
    ''' <summary>Each message box shown, as "caption: text".</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly messageTimer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly unitListener As New UdpClient(New IPEndPoint(IPAddress.Loopback, 30719))

    Public Sub New(ByVal ParamArray replies As Byte()())
        Environment.SetEnvironmentVariable("RENRAKUN_BROADCAST_ADDRESS", "127.0.0.1")
        Dim stub As New Thread(Sub() UnitStub.UnitStub.Serve(unitListener, replies)) With {.IsBackground = True}
        stub.Start()
        AddHandler messageTimer.Tick, AddressOf CloseMessageBoxes
        messageTimer.Start()
        Form.Show()
        Application.DoEvents()
    End Sub

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form).ToList()
            Dim text As Reflection.FieldInfo = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(box.Text & ": " & CStr(text?.GetValue(box)))
            box.Close()
        Next
    End Sub

    Public Function Control(Of T As Control)(ByVal name As String) As T
        Return DirectCast(Form.Controls(name), T)
    End Function

    Public ReadOnly Property List As ListView
        Get
            Return Control(Of ListView)("ListView1")
        End Get
    End Property

    ''' <summary>The menu item reached through the given texts, e.g. "ファイル", "終了".</summary>
    Public Function MenuItem(ByVal ParamArray path As String()) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = Form.MainMenuStrip.Items
        Dim item As ToolStripMenuItem = Nothing
        For Each text As String In path
            item = items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = text)
            items = item.DropDownItems
        Next
        Return item
    End Function

    ''' <summary>Clicks 呼び出し, then pumps messages so the replies queued through Invoke are listed.</summary>
    Public Sub Search()
        Control(Of Button)("Search").PerformClick()
        Pump(1000)
    End Sub

    Public Sub Pump(ByVal milliseconds As Integer)
        Dim until As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
        Do While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Public Sub [Exit]()
        MenuItem("ファイル", "終了").PerformClick()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then [Exit]()
        messageTimer.Dispose()
        unitListener.Close()
    End Sub

End Class
