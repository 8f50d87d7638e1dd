''' <summary>
''' Tests that each way of connecting starts the expected browser with the selected unit's address,
''' or shows a warning and starts nothing. Started swaps PATH for a folder of shell scripts named
''' like the browsers' programs; each script appends its own name and arguments to a log, so the log
''' shows what the form launched. Each test lists two units through FormSession and the unit stub,
''' runs its clicks inside Started, then checks the log and the message boxes that FormSession
''' collected.
''' </summary>
Public Class ConnectTests

    Private Shared ReadOnly Browsers As String() = {"iexplore.exe", "firefox.exe", "chrome.exe", "opera.exe"}

    ''' <summary>
    ''' Runs the action with PATH set to a new folder holding recording scripts for the named
    ''' browsers; returns what each started browser recorded ("name address"), once the expected
    ''' number of lines is there or 5 s have passed.
    ''' </summary>
    Private Shared Function Started(ByVal installed As String(), ByVal expected As Integer, ByVal action As Action) As String()
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim log As String = Path.Combine(folder, "started.log")
        Directory.CreateDirectory(folder)
        For Each name As String In installed
            File.WriteAllText(Path.Combine(folder, name), "#!/bin/sh" & vbLf & "echo ""${0##*/} $*"" >> '" & log & "'" & vbLf)
            Process.Start("chmod", "+x '" & Path.Combine(folder, name) & "'").WaitForExit()
        Next
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' PATH holds only this folder, so a browser not passed in installed cannot be found, which
        ' is how NamedBrowser_NotInstalled_SaysSo makes Opera missing.
        Environment.SetEnvironmentVariable("PATH", folder)
        Try
            action()
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
        ' With expected = 0 the loop condition stays true until the deadline, so it always waits
        ' the full half second to give a wrongly started script time to write.
        Dim until As DateTime = DateTime.Now.AddSeconds(If(expected = 0, 0.5, 5))
        Do While DateTime.Now < until AndAlso (expected = 0 OrElse Not File.Exists(log) OrElse File.ReadAllLines(log).Length < expected)
            Thread.Sleep(50)
        Loop
        Return If(File.Exists(log), File.ReadAllLines(log), New String() {})
    End Function

    Private Shared Function UnitsListed() As FormSession
        Dim session As New FormSession(UnitStub.UnitStub.Reply("127.0.0.2", "00-1A-2B-3C-4D-5E", "A"),
                                       UnitStub.UnitStub.Reply("127.0.0.3", "00-1A-2B-3C-4D-5F", "B"))
        session.Search()
        Return session
    End Function

    <Fact>
    Public Sub NamedBrowsers_OpenTheSelectedUnit()
        Using session As FormSession = UnitsListed()
            session.List.Items(1).Selected = True
            Dim log As String() = Started(Browsers, 4, Sub()
                                                        For Each item As ToolStripItem In session.MenuItem("ファイル", "指定のブラウザで接続").DropDownItems
                                                            item.PerformClick()
                                                        Next
                                                    End Sub)
            ' The scripts may finish in any order, so lines are sorted by their browser's position
            ' in Browsers before comparing.
            Assert.Equal(Browsers.Select(Function(name) name & " http://127.0.0.3"), log.OrderBy(Function(line) Array.IndexOf(Browsers, line.Split(" "c)(0))))
            Assert.Empty(session.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub NamedBrowser_NotInstalled_SaysSo()
        Using session As FormSession = UnitsListed()
            session.List.Items(0).Selected = True
            Dim log As String() = Started({"firefox.exe"}, 0, Sub() session.MenuItem("ファイル", "指定のブラウザで接続", "Opera").PerformClick())
            Assert.Empty(log)
            Assert.Equal({"選択されたブラウザが見つかりません: インストールされているブラウザを選択してください"}, session.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Connect_WithNoRowSelected_WarnsAndStartsNothing()
        Using session As FormSession = UnitsListed()
            Dim log As String() = Started(Browsers, 0, Sub()
                                                        session.Control(Of Button)("AccessBrowser").PerformClick()
                                                        ' OnDoubleClick is protected, so it is invoked by
                                                        ' reflection to raise the list's DoubleClick as a
                                                        ' user's double-click would.
                                                        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(session.List, {EventArgs.Empty})
                                                        session.MenuItem("ファイル", "指定のブラウザで接続", "Firefox").PerformClick()
                                                    End Sub)
            Assert.Empty(log)
            ' Button, double-click and menu each warn once, giving three identical messages.
            Assert.Equal(Enumerable.Repeat("接続先が選択されていません: 接続する項目を選択してください", 3), session.Messages)
        End Using
    End Sub

End Class
