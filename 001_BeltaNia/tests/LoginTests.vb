' The login window's tests against stubs/recharge, which the README's test command starts
' on the port that App.config names. Message boxes are closed by a timer, and their texts read.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The assembly attribute above matters here: the tests share the module's fields (URL, S1, SGrid,
''' ObjMDI) and the user's registry values, so running them in parallel would mix their state.
''' </summary>
Public Class LoginTests
    ''' <summary>
    ''' This pair is the one the stub accepts; a PIN of 0000 gets a "Wrong PIN" reply instead, as
    ''' TheChosenServerIsAsked shows.
    ''' </summary>
    Private Const Mobile As String = "9876543210"
    Private Const Pin As String = "1234"

    ' Runs action while a timer closes each message box it shows; gives "caption|text" of each.
    Private Shared Function Boxes(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A WinForms timer ticks on the UI thread; MessageBox.Show runs its own modal loop, which
        ' keeps pumping these ticks, so within about 100 ms a box shown inside action is read and
        ' closed and action goes on.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    ' ToList copies the open forms first, because closing a box
                                    ' changes Application.OpenForms while it is being walked.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        ' The box's form type is not public, so it is matched by
                                        ' type name and its private text field is read by
                                        ' reflection; the caption comes from the form's Text.
                                        If box.GetType().Name = "MessageBoxForm" Then
                                            texts.Add(box.Text & "|" & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                            box.Close()
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Try
            action()
        Finally
            ' Disposing stops the timer even when action throws, so no later tick closes a box
            ' that belongs to another test.
            closer.Dispose()
        End Try
        Return texts
    End Function

    ' Starts the program through its Sub Main and hands its login window to driver; returns when
    ' the program ends, or gives False when it has not ended after 15 seconds.
    Private Shared Function RunProgram(ByVal driver As Action(Of frmHttpLogin)) As Boolean
        ' Stays True unless the watchdog fires first.
        Dim ended As Boolean = True
        ' Main blocks in Application.Run, so the driver is started from a timer tick on the UI
        ' thread, polled every 200 ms until the login window exists and is shown.
        Dim start As New Timer With {.Interval = 200}
        Dim watchdog As New Timer With {.Interval = 15000}
        AddHandler start.Tick, Sub()
                                   Dim login = Application.OpenForms.OfType(Of frmHttpLogin)().FirstOrDefault()
                                   If login Is Nothing OrElse Not login.Visible Then Return
                                   ' Stopped before driver runs so that ticks pumped by driver's
                                   ' own message boxes cannot start it a second time.
                                   start.Stop()
                                   driver(login)
                               End Sub
        AddHandler watchdog.Tick, Sub()
                                      ended = False
                                      ' Exiting makes Main return, so a hung test fails with False
                                      ' instead of blocking forever.
                                      Application.Exit()
                                  End Sub
        start.Start()
        watchdog.Start()
        Main()
        start.Dispose()
        watchdog.Dispose()
        Return ended
    End Function

    ''' <summary>
    ''' Shows the window without Main's loop; Show raises the form's Load, so whatever it fills in
    ''' at start is set when this returns.
    ''' </summary>
    Private Shared Function NewLogin() As frmHttpLogin
        Dim login As New frmHttpLogin
        login.Show()
        Return login
    End Function

    ''' <summary>
    ''' Returns one "caption|text" entry for each message box the click raised, in order.
    ''' </summary>
    Private Shared Function ClickLogin(ByVal login As frmHttpLogin, ByVal mobileNo As String, ByVal pinNo As String) As List(Of String)
        login.txtMobileno.Text = mobileNo
        login.txtPin.Text = pinNo
        Return Boxes(Sub() login.btnLogin.PerformClick())
    End Function

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with no remembered values;
    ''' passing False keeps DeleteValue from throwing when a value is absent.
    ''' </summary>
    Public Sub New()
        Application.UserAppDataRegistry.DeleteValue("regRemember", False)
        Application.UserAppDataRegistry.DeleteValue("regMobileNo", False)
        Application.UserAppDataRegistry.DeleteValue("regPIN", False)
    End Sub

    <Fact>
    Public Sub StartOpensTheLoginWindowWithServer1Chosen()
        Dim title As String = Nothing, picture As Image = Nothing, icon As Icon = Nothing, server1 As Boolean
        Assert.True(RunProgram(Sub(login)
                                   title = login.Text
                                   picture = login.PictureBox1.Image
                                   icon = login.Icon
                                   server1 = login.rbserver1.Checked
                                   ' Closing the window given to Application.Run ends its loop, so
                                   ' RunProgram returns True.
                                   login.Close()
                               End Sub))
        Assert.Equal("Local Recharge Point : Login", title)
        Assert.NotNull(picture)
        Assert.NotNull(icon)
        Assert.True(server1)
    End Sub

    <Fact>
    Public Sub LoginOpensTheMainWindowWithTheBalance()
        Dim shown As List(Of String) = Nothing, balance As String = Nothing, mainVisible, loginVisible As Boolean
        Assert.True(RunProgram(Sub(login)
                                   shown = ClickLogin(login, Mobile, Pin)
                                   balance = ObjMDI.lblbalance.Text
                                   mainVisible = ObjMDI.Visible
                                   loginVisible = login.Visible
                                   ' The login window is hidden by then and no longer ends the
                                   ' loop; closing the main window ends the program through its
                                   ' FormClosed handler.
                                   ObjMDI.Close()
                               End Sub))
        ' The reply's balance text follows the success line after a blank line.
        Assert.Equal({"Login|Successfully Loggedin..." & vbCrLf & vbCrLf & "Your balance is 150.75"}, shown)
        Assert.Equal("Balance : 150.75", balance)
        Assert.True(mainVisible)
        Assert.False(loginVisible)
        Assert.Equal(Mobile, UserMobileNo)
        Assert.Equal(Pin, PinNo)
    End Sub

    <Fact>
    Public Sub RememberKeepsThePinAndTheNextStartFillsItIn()
        ' A PIN kept in plain text by an earlier version is still filled in.
        Application.UserAppDataRegistry.SetValue("regRemember", True)
        Application.UserAppDataRegistry.SetValue("regPIN", "4321")
        Dim first = NewLogin()
        Assert.Equal("4321", first.txtPin.Text)
        first.ChkRemember.Checked = True
        ' The kept values come from this click, so the next window must show 0000 rather than
        ' 4321.
        ClickLogin(first, Mobile, "0000")
        first.Close()
        ' The kept PIN is protected for this user, not plain text.
        Dim kept = CType(Application.UserAppDataRegistry.GetValue("regPIN"), Byte())
        ' The kept value is a byte array; decoding it as UTF-8 must not reveal the PIN.
        Assert.DoesNotContain("0000", Text.Encoding.UTF8.GetString(kept))

        Dim second = NewLogin()
        Assert.True(second.ChkRemember.Checked)
        Assert.Equal(Mobile, second.txtMobileno.Text)
        Assert.Equal("0000", second.txtPin.Text)
        ' Unchecking still saves the number but removes the PIN, as the checks after this click
        ' show.
        second.ChkRemember.Checked = False
        ClickLogin(second, "9123456780", "0000")
        second.Close()

        Assert.Equal("9123456780", CStr(Application.UserAppDataRegistry.GetValue("regMobileNo")))
        Assert.Null(Application.UserAppDataRegistry.GetValue("regPIN"))
        Dim third = NewLogin()
        Assert.False(third.ChkRemember.Checked)
        Assert.Equal("", third.txtPin.Text)
        third.Close()
    End Sub

    <Fact>
    Public Sub TheChosenServerIsAsked()
        Dim login = NewLogin()
        login.rbserver2.Checked = True
        ' A refused login shows the server's reply unchanged under the Login caption.
        Assert.Equal({"Login|False,Wrong PIN for " & Mobile}, ClickLogin(login, Mobile, "0000"))
        Assert.Equal("http://127.0.0.1:8085/server2", URL)

        ' A server that does not answer: the login fails with "Login Error".
        SGrid = "http://127.0.0.1:1/grid"
        login.rbrgrid.Checked = True
        Dim shown = ClickLogin(login, Mobile, Pin)
        Assert.Equal(SGrid, URL)
        ' Exactly one box appears, and only its caption is fixed.
        Assert.StartsWith("Login Error|", Assert.Single(shown))
        login.Close()
    End Sub

    <Fact>
    Public Sub CloseEndsTheProgram()
        Assert.True(RunProgram(Sub(login) login.btnClose.PerformClick()))
    End Sub

    <Fact>
    Public Sub EmptyMobileOrPinIsAskedFor()
        Dim login = NewLogin()
        ' Only the text part is compared; the caption is split away.
        Assert.Equal({"Enter Mobile Number..."}, ClickLogin(login, "", Pin).Select(Function(s) s.Split("|"c)(1)))
        Assert.Equal({"Enter PIN Number..."}, ClickLogin(login, Mobile, "").Select(Function(s) s.Split("|"c)(1)))
        ' Nothing is remembered when the input is refused.
        Assert.Null(Application.UserAppDataRegistry.GetValue("regMobileNo"))
        login.Close()
    End Sub

    <Fact>
    Public Sub UnknownNumberShowsTheReplyAsItCame()
        Dim login = NewLogin()
        Assert.Equal({"Login|False,Unknown mobile number 5550000"}, ClickLogin(login, "5550000", Pin))
        ' A refused login leaves the login window open.
        Assert.True(login.Visible)
        login.Close()
    End Sub

    <Fact>
    Public Sub AReplyWithoutBalanceTextStillLogsIn()
        ' A server of the test's own that says True without "your balance is".
        Dim server As New HttpListener
        ' A port apart from the stub's 8085, answering a single request with a fixed body.
        server.Prefixes.Add("http://127.0.0.1:8086/")
        server.Start()
        server.BeginGetContext(Sub(result)
                                   Dim context = server.EndGetContext(result)
                                   Dim body = Text.Encoding.UTF8.GetBytes("True,ok,Welcome back")
                                   context.Response.OutputStream.Write(body, 0, body.Length)
                                   context.Response.Close()
                               End Sub, Nothing)
        Dim shown As List(Of String) = Nothing, balance As String = Nothing
        Assert.True(RunProgram(Sub(login)
                                   ' Set inside driver, once the login window is up, so the
                                   ' override holds for the click; server 1 is chosen by default,
                                   ' as the first test shows.
                                   S1 = "http://127.0.0.1:8086/server1"
                                   shown = ClickLogin(login, Mobile, Pin)
                                   balance = ObjMDI.lblbalance.Text
                                   ObjMDI.Close()
                               End Sub))
        ' Closed only after the program has ended and the one request was served.
        server.Close()
        Assert.Equal({"Login|Successfully Loggedin..." & vbCrLf & vbCrLf & "Welcome back"}, shown)
        ' With no balance text in the reply, the label keeps just its prefix.
        Assert.Equal("Balance : ", balance)
    End Sub
End Class
