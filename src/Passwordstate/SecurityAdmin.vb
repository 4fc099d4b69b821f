Imports System.Web
Imports Mono.Data.Sqlite

Namespace Passwordstate

    Public Class SecurityAdmin

        ' True when the signed-in user holds the given security administrator role.
        Public Shared Function QueryIfSecurityAdminRole(role As String) As Boolean
            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("SELECT COUNT(*) FROM SecurityAdministrators WHERE UserID = @UserID AND Role = @Role", connection)
                    command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
                    command.Parameters.AddWithValue("@Role", role)

                    ' COUNT(*) comes back as a 64-bit integer and CInt narrows it. Any matching
                    ' row gives True, duplicates included, and no row gives False.
                    Return CInt(command.ExecuteScalar()) > 0
                End Using
            End Using
        End Function

    End Class

End Namespace
