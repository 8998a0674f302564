''' <summary>
''' Restores a remembered login from the per-user registry on load, decrypting the PIN with DPAPI
''' when it is stored as bytes. On login it checks that both fields are filled, saves the remember
''' choice, and sets the shared URL from the selected server button. It then sends an "auth"
''' request. A reply containing "True" stores the credentials in shared variables, opens MDIParent1
''' with the parsed balance and hides this form.
''' </summary>
Public Class frmHttpLogin
    Dim regchkremember As String
    Private Sub frmHttpLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Connect()
            ' On first run GetValue returns Nothing, and CBool(Nothing) is False, so nothing is
            ' restored.
            ChkRemember.Checked = CBool(Application.UserAppDataRegistry.GetValue("regRemember"))
            If ChkRemember.Checked = True Then
                txtMobileno.Text = CStr(Application.UserAppDataRegistry.GetValue("regMobileNo"))
                Dim savedPin = Application.UserAppDataRegistry.GetValue("regPIN")
                ' A byte array was written by btnLogin_Click with ProtectedData and only decrypts
                ' for the same Windows user. A plain string value is used as is.
                txtPin.Text = If(TypeOf savedPin Is Byte(), Encoding.UTF8.GetString(ProtectedData.Unprotect(CType(savedPin, Byte()), Nothing, DataProtectionScope.CurrentUser)), CStr(savedPin))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbLf & ex.StackTrace, "Login Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        If txtMobileno.Text = "" Then
            MsgBox("Enter Mobile Number...")
            Exit Sub
        End If
        If txtPin.Text = "" Then
            MsgBox("Enter PIN Number...")
            Exit Sub
        End If

        ' The number is saved whether or not remember is ticked, but it is only reloaded when
        ' regRemember is True.
        Application.UserAppDataRegistry.SetValue("regMobileNo", txtMobileno.Text)
        If ChkRemember.Checked Then
            Application.UserAppDataRegistry.SetValue("regPIN", ProtectedData.Protect(Encoding.UTF8.GetBytes(txtPin.Text), Nothing, DataProtectionScope.CurrentUser))
        Else
            ' Passing False means no exception is thrown when no PIN was saved.
            Application.UserAppDataRegistry.DeleteValue("regPIN", False)
        End If

        Application.UserAppDataRegistry.SetValue("regRemember", ChkRemember.Checked)
        ' Called here so URL matches the selected button even if no CheckedChanged event fired. If
        ' no button is checked, URL keeps its earlier value.
        CheckRadio()

        Try
            Dim newResp As String = MakeWebLoginRequest(txtMobileno.Text, "auth " & txtPin.Text)
            ' The third comma field carries the message. For "True,x,Your balance is 250", BalAmt
            ' becomes "250".
            If newResp.Contains("True") Then
                Dim LoginResp() = newResp.Split(",")
                Dim BalAmt As String
                If LoginResp(2).ToLower.Contains("your balance is") Then
                    BalAmt = Replace(LoginResp(2).ToLower, "your balance is", "")
                    BalAmt = Trim(BalAmt)
                End If
                UserMobileNo = txtMobileno.Text
                PinNo = txtPin.Text
                MessageBox.Show("Successfully Loggedin..." & vbCrLf & vbCrLf & LoginResp(2), "Login", MessageBoxButtons.OK, MessageBoxIcon.Information)

                ObjMDI = New MDIParent1
                ObjMDI.Show()
                ' If the balance phrase was absent, BalAmt is Nothing and Trim returns "", so the
                ' label reads "Balance : ".
                ObjMDI.lblbalance.Text = "Balance : " & Trim(BalAmt)
                Me.Hide()
            Else
                MessageBox.Show(newResp, "Login", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbLf & ex.StackTrace, "Login Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The buttons are tested in order, and the first checked one wins.
    ''' </summary>
    Private Sub CheckRadio()
        If rbserver1.Checked Then
            URL = S1
        ElseIf rbserver2.Checked Then
            URL = S2
        ElseIf rbrgrid.Checked Then
            URL = SGrid
        End If
    End Sub
    Private Sub rbserver1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbserver1.CheckedChanged
        CheckRadio()
    End Sub

    Private Sub rbserver2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbserver2.CheckedChanged
        CheckRadio()
    End Sub

    Private Sub rbrgrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbrgrid.CheckedChanged
        CheckRadio()
    End Sub
End Class
