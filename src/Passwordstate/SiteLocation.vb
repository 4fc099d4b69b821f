Imports Mono.Data.Sqlite

Namespace Passwordstate

    Public Class SiteLocation

        ' The site locations with the given IDs, ordered by name. An array holding "" asks for all
        ' of them.
        Public Shared Function QuerySiteLocations(siteIDs() As String) As DataTable
            Dim dataTable As New DataTable
            dataTable.Columns.Add("SiteID", GetType(Long))
            dataTable.Columns.Add("SiteLocation", GetType(String))

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand()
                    command.Connection = connection

                    ' A single "" anywhere in the array asks for all sites, whatever other IDs it
                    ' also holds; for example {"", "3"} returns every site.
                    If Array.IndexOf(siteIDs, "") >= 0 Then
                        command.CommandText = "SELECT SiteID, SiteLocation FROM SiteLocations ORDER BY SiteLocation"
                    Else
                        Dim names(siteIDs.Length - 1) As String
                        For i As Integer = 0 To siteIDs.Length - 1
                            ' Each ID gets its own numbered parameter, so no value goes into the
                            ' SQL text; for example {"2", "5"} gives IN (@SiteID0, @SiteID1).
                            names(i) = "@SiteID" & i
                            command.Parameters.AddWithValue(names(i), siteIDs(i))
                        Next

                        ' Duplicate IDs do no harm, since IN matches each row only once.
                        command.CommandText = "SELECT SiteID, SiteLocation FROM SiteLocations WHERE SiteID IN (" & String.Join(", ", names) & ") ORDER BY SiteLocation"
                    End If

                    Using reader As SqliteDataReader = command.ExecuteReader()
                        dataTable.Load(reader)
                    End Using
                End Using
            End Using

            Return dataTable
        End Function

    End Class

End Namespace
