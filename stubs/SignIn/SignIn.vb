' Stand-in for the program's sign-in: names the signed-in user from a web.config setting, as the host's authentication would.
Imports System.Configuration

Public NotInheritable Class HostSignIn

    Public Shared Function UserID() As String
        Return ConfigurationManager.AppSettings("SignIn.UserID")
    End Function

    Public Shared Function ScreenResolution() As String
        Return ConfigurationManager.AppSettings("SignIn.ScreenResolution")
    End Function

End Class
