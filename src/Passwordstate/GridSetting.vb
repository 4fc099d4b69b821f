Imports System.Web
Imports Mono.Data.Sqlite
Imports Telerik.Web.UI

Namespace Passwordstate

    ' A grid layout kept per user, grid name and screen resolution. The layout is the page size,
    ' where "0" means no paging.
    Public Class GridSetting

        ''' <summary>
        ''' Applies the page size saved for the session's user, this grid name and this resolution.
        ''' The same three values must be passed to SaveGridSettings for a saved size to be found
        ''' here.
        ''' </summary>
        Public Shared Sub LoadGridSettings(gridName As String, screenResolution As String, grid As RadGrid)
            Dim pageSize As Object

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("SELECT PageSize FROM GridSettings WHERE UserID = @UserID AND GridName = @GridName AND ScreenResolution = @ScreenResolution", connection)
                    command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
                    command.Parameters.AddWithValue("@GridName", gridName)
                    command.Parameters.AddWithValue("@ScreenResolution", screenResolution)

                    ' ExecuteScalar gives Nothing when no row matches. A NULL PageSize comes back
                    ' as DBNull instead, which passes the check below, and CInt then throws on it.
                    pageSize = command.ExecuteScalar()
                End Using
            End Using

            ' Nothing saved leaves the grid as designed.
            If pageSize Is Nothing Then
                Return
            End If

            ' The value is compared as text, so an integer 0 or a text "0" both switch paging off.
            If pageSize.ToString = "0" Then
                grid.AllowPaging = False
            Else
                grid.AllowPaging = True
                ' Any other value must convert to an integer; for example "50" gives 50 rows per
                ' page.
                grid.PageSize = CInt(pageSize)
            End If
        End Sub

        Public Shared Sub SaveGridSettings(gridName As String, screenResolution As String, grid As RadGrid, pageSize As String)
            Using connection As SqliteConnection = Database.OpenConnection()
                ' INSERT OR REPLACE overwrites an earlier row only when the table's unique key
                ' covers UserID, GridName and ScreenResolution. With such a key, each user keeps
                ' one size per grid and resolution.
                Using command As New SqliteCommand("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, PageSize) VALUES (@UserID, @GridName, @ScreenResolution, @PageSize)", connection)
                    command.Parameters.AddWithValue("@UserID", HttpContext.Current.Session("UserID"))
                    command.Parameters.AddWithValue("@GridName", gridName)
                    command.Parameters.AddWithValue("@ScreenResolution", screenResolution)
                    ' The size is stored as the text given, so saving "0" reads back as no paging.
                    command.Parameters.AddWithValue("@PageSize", pageSize)

                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
