Imports Mono.Data.Sqlite

Namespace Passwordstate

    ''' <summary>
    ''' Read access to password lists for the admin pages, one connection per call.
    ''' </summary>
    Public Class PasswordList

        ' The password lists of the given kind ("Shared" or "Private"), folders included.
        Public Shared Function QueryPasswordLists_Admin(kind As String) As DataTable
            ' The declared types make Load give PasswordListID as Long, matching SQLite's 64-bit
            ' integers, and Folder as Boolean.
            Dim dataTable As New DataTable
            dataTable.Columns.Add("PasswordListID", GetType(Long))
            dataTable.Columns.Add("PasswordList", GetType(String))
            dataTable.Columns.Add("TreePath", GetType(String))
            dataTable.Columns.Add("Description", GetType(String))
            dataTable.Columns.Add("ImageFileName", GetType(String))
            dataTable.Columns.Add("Folder", GetType(Boolean))

            Using connection As SqliteConnection = Database.OpenConnection()
                ' There is no ORDER BY, so rows come in whatever order SQLite returns them.
                Using command As New SqliteCommand("SELECT PasswordListID, PasswordList, TreePath, Description, ImageFileName, Folder FROM PasswordLists WHERE ListType = @ListType", connection)
                    ' A kind matching no ListType returns an empty table, but the columns declared
                    ' above are still present.
                    command.Parameters.AddWithValue("@ListType", kind)

                    Using reader As SqliteDataReader = command.ExecuteReader()
                        dataTable.Load(reader)
                    End Using
                End Using
            End Using

            Return dataTable
        End Function

    End Class

End Namespace
