''' <summary>
''' Holds state shared across the program: three server addresses read from app settings by Connect,
''' the address in use, the logged-in number and PIN, and the main window. Main blocks in the
''' message loop of a new login window. MakeWebLoginRequest appends the escaped mobile number and
''' message as a query string to URL, sends a GET, and returns the reply body, so URL must hold an
''' address before it is called.
''' </summary>
Module modGeneral
    Public URL As String
    Public S1 As String
    Public S2 As String
    Public SGrid As String
    Public UserMobileNo As String
    Public PinNo As String
    Public ObjMDI As MDIParent1

    Public Sub Main()
        Application.Run(New frmHttpLogin)
    End Sub

    Public Sub Connect()
        S1 = ConfigurationManager.AppSettings("S1")
        S2 = ConfigurationManager.AppSettings("S2")
        SGrid = ConfigurationManager.AppSettings("SGrid")
    End Sub

    Public Function MakeWebLoginRequest(ByVal mobileNo As String, ByVal message As String) As String
        Using client As New WebClient
            Return client.DownloadString(URL & "?mobileno=" & Uri.EscapeDataString(mobileNo) & "&message=" & Uri.EscapeDataString(message))
        End Using
    End Function
End Module
