Imports System.Configuration
Imports System.Web
Imports Mono.Data.Sqlite

Namespace Passwordstate

    ''' <summary>
    ''' Request-level helpers: the session sign-in that other classes' reads of Session("UserID")
    ''' depend on, the page's colour style, and the clock used for audit times and purge cutoffs.
    ''' </summary>
    Public Class Common

        ' Signs in the user named by the host when the session has no user yet, and fills the
        ' session values the page reads. A user the database doesn't know gets 403.
        Public Shared Sub QuerySessionStatus(path As String)
            Dim context As HttpContext = HttpContext.Current

            ' A session already holding UserID counts as signed in. The database lookups below
            ' therefore run once per session, not once per request.
            If context.Session("UserID") IsNot Nothing Then
                Return
            End If

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("SELECT UserID, FirstName, Surname, CultureInfo FROM Users WHERE UserID = @UserID", connection)
                    command.Parameters.AddWithValue("@UserID", HostSignIn.UserID())
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        If Not reader.Read() Then
                            context.Response.StatusCode = 403
                            ' No session value has been set at this point, so a refused user is
                            ' looked up again on the next request.
                            context.Response.End()
                            Return
                        End If

                        context.Session("UserID") = reader("UserID").ToString
                        context.Session("FirstName") = reader("FirstName").ToString
                        context.Session("Surname") = reader("Surname").ToString
                        context.Session("UserCultureInfo") = reader("CultureInfo").ToString
                    End Using
                End Using

                Using command As New SqliteCommand("SELECT CultureInfo, AllowAuditPurging FROM Settings", connection)
                    Using reader As SqliteDataReader = command.ExecuteReader()
                        ' The result of Read is ignored and Settings is read as a single row. If
                        ' the table is empty, the field reads below throw.
                        reader.Read()
                        context.Session("CultureInfo") = reader("CultureInfo").ToString
                        context.Session("AllowAuditPurging") = CBool(reader("AllowAuditPurging"))
                    End Using
                End Using
            End Using

            ' PassiveNode and the screen resolution are fixed for the session once set here.
            ' AddAuditing stamps each record with this PassiveNode value.
            context.Session("PassiveNode") = CBool(ConfigurationManager.AppSettings("PassiveNode"))
            context.Session("ScreenResolution") = HostSignIn.ScreenResolution()
        End Sub

        ' The style element for the page head, from the colour in the stored settings.
        Public Shared Function ReturnCSSStyling() As String
            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("SELECT BaseColor FROM Settings", connection)
                    ' ExecuteScalar returns Nothing when Settings has no rows, and ToString on it
                    ' throws. A NULL colour comes back as DBNull, whose text is empty, leaving
                    ' background-color blank.
                    Dim baseColor As String = command.ExecuteScalar().ToString

                    Return "<style type=""text/css"">" & Environment.NewLine &
                        ".BaseColor { background-color: " & baseColor & "; }" & Environment.NewLine &
                        "</style>"
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Both the audit stamp in AddAuditing and the purge cutoff in PurgeAuditRecords come from
        ''' here, in server local time.
        ''' </summary>
        Public Shared Function GetCurrentDateTime() As DateTime
            Return DateTime.Now
        End Function

    End Class

End Namespace
