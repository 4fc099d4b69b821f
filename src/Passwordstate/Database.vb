Imports System.Configuration
Imports System.IO
Imports System.Web.Hosting
Imports Mono.Data.Sqlite

Namespace Passwordstate

    Friend NotInheritable Class Database

        ' Opens the SQLite database named by the "DatabasePath" setting. A missing file is created
        ' and filled from the schema script.
        Friend Shared Function OpenConnection() As SqliteConnection
            ' If the DatabasePath setting is missing, path is Nothing and the StartsWith call
            ' throws.
            Dim path As String = ConfigurationManager.AppSettings("DatabasePath")
            If path.StartsWith("~/") Then
                path = HostingEnvironment.MapPath(path)
            End If

            ' Existence is checked before Open because opening creates an empty file, after which
            ' the schema script would never run.
            Dim isNew As Boolean = Not File.Exists(path)

            Dim connection As New SqliteConnection("Data Source=" & path & ";Version=3;")
            connection.Open()

            If isNew Then
                Dim script As String = File.ReadAllText(HostingEnvironment.MapPath("~/App_Data/schema.sql"))
                Using command As New SqliteCommand(script, connection)
                    command.ExecuteNonQuery()
                End Using
            End If

            ' The caller owns the open connection and must dispose it, as each caller in these
            ' classes does with Using.
            Return connection
        End Function

    End Class

End Namespace
