Imports System.Globalization
Imports System.Web
Imports Mono.Data.Sqlite

Namespace Passwordstate

    ''' <summary>
    ''' Shared routines over the Auditing table: a filtered read for the admin page, an age-based
    ''' purge, and the insert that records one web action. Each opens its own connection through
    ''' Database.OpenConnection and disposes it before returning.
    ''' </summary>
    Public Class Audit

        ' The audit records, newest first. Each filter narrows the result only when it is set.
        ' Dates come as yyyyMMdd text or Nothing, and each day is counted whole.
        Public Shared Function QueryAuditing_Admin(passwordListID As String, activity As String, beginDate As Object, endDate As Object, platform As String, instance As String, maximumRecords As String, siteID As String) As DataTable
            ' The columns are declared with their types before Load, which matches the reader's
            ' fields to them by name. So AuditDate arrives as a DateTime and HAInstance as a
            ' Boolean, not as whatever SQLite hands back.
            Dim dataTable As New DataTable
            dataTable.Columns.Add("AuditDate", GetType(DateTime))
            dataTable.Columns.Add("Platform", GetType(String))
            dataTable.Columns.Add("UserID", GetType(String))
            dataTable.Columns.Add("FirstName", GetType(String))
            dataTable.Columns.Add("Surname", GetType(String))
            dataTable.Columns.Add("IPAddress", GetType(String))
            dataTable.Columns.Add("HAInstance", GetType(Boolean))
            dataTable.Columns.Add("Activity", GetType(String))
            dataTable.Columns.Add("TreePath", GetType(String))
            dataTable.Columns.Add("Description", GetType(String))
            dataTable.Columns.Add("PasswordID", GetType(String))
            dataTable.Columns.Add("PasswordListID", GetType(String))

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand()
                    command.Connection = connection

                    ' The tree path is built as the page builds it: "\" plus the name at the root,
                    ' else the path, "\" and the name.
                    Dim sql As String = "SELECT a.AuditDate, " &
                        "CASE a.Platform WHEN 0 THEN 'Web' WHEN 1 THEN 'Mobile' WHEN 2 THEN 'API' WHEN 3 THEN 'Windows Service' WHEN 4 THEN 'Browser Extension' END AS Platform, " &
                        "a.UserID, u.FirstName, u.Surname, a.IPAddress, a.HAInstance, a.Activity, " &
                        "CASE WHEN p.PasswordListID IS NULL THEN '' WHEN p.TreePath = '\' THEN p.TreePath || p.PasswordList ELSE p.TreePath || '\' || p.PasswordList END AS TreePath, " &
                        "a.Description, a.PasswordID, a.PasswordListID " &
                        "FROM Auditing a " &
                        "LEFT JOIN Users u ON u.UserID = a.UserID " &
                        "LEFT JOIN PasswordLists p ON p.PasswordListID = a.PasswordListID " &
                        "WHERE 1 = 1"

                    ' In VB a Nothing string compares equal to "", so Nothing also leaves this
                    ' filter off.
                    If passwordListID <> "" Then
                        sql &= " AND a.PasswordListID = @PasswordListID"
                        command.Parameters.AddWithValue("@PasswordListID", passwordListID)
                    End If

                    ' Only the exact text "All Activities" turns this filter off. Any other value,
                    ' "" included, must equal a stored activity exactly.
                    If activity <> "All Activities" Then
                        sql &= " AND a.Activity = @Activity"
                        command.Parameters.AddWithValue("@Activity", activity)
                    End If

                    If beginDate IsNot Nothing Then
                        sql &= " AND a.AuditDate >= @BeginDate"
                        ' beginDate is converted to text for ParseExact, and anything not exactly
                        ' eight digits in yyyyMMdd form throws FormatException before the query
                        ' runs. A valid value gives midnight at the start of that day, so the
                        ' whole begin day is included.
                        command.Parameters.AddWithValue("@BeginDate", DateTime.ParseExact(beginDate, "yyyyMMdd", CultureInfo.InvariantCulture))
                    End If

                    ' Records before the start of the next day, so the end day is counted whole.
                    If endDate IsNot Nothing Then
                        sql &= " AND a.AuditDate < @EndDate"
                        ' Example: an end day parsed as midnight plus one day gives the next
                        ' midnight. Records at 23:59:59 on the end day still pass the strict
                        ' less-than.
                        command.Parameters.AddWithValue("@EndDate", DateTime.ParseExact(endDate, "yyyyMMdd", CultureInfo.InvariantCulture).AddDays(1))
                    End If

                    ' Only "All Platforms" turns this off. Otherwise the value is compared with
                    ' a.Platform as stored, not with the name the CASE in the SELECT produces.
                    If platform <> "All Platforms" Then
                        sql &= " AND a.Platform = @Platform"
                        command.Parameters.AddWithValue("@Platform", platform)
                    End If

                    ' "1" is the primary only, "2" the passive node only, "0" both.
                    If instance <> "0" Then
                        sql &= " AND a.HAInstance = @HAInstance"
                        ' The comparison yields a Boolean: "2" gives True (passive node) and "1"
                        ' gives False. Any other value that is not "0", such as "3", also gives
                        ' False and so selects the primary.
                        command.Parameters.AddWithValue("@HAInstance", instance = "2")
                    End If

                    ' "0" is Internal, which records store as site 0.
                    If siteID <> "" Then
                        sql &= " AND a.SiteID = @SiteID"
                        command.Parameters.AddWithValue("@SiteID", siteID)
                    End If

                    ' AuditID breaks ties between records sharing an AuditDate. This keeps the
                    ' order stable, and with it which records a LIMIT keeps.
                    sql &= " ORDER BY a.AuditDate DESC, a.AuditID DESC"

                    ' "0" returns every record.
                    If maximumRecords <> "0" Then
                        sql &= " LIMIT @MaximumRecords"
                        ' CInt throws on text that is not a number. A negative value reaches
                        ' SQLite, which treats a negative LIMIT as no limit at all.
                        command.Parameters.AddWithValue("@MaximumRecords", CInt(maximumRecords))
                    End If

                    ' The text is set only after every filter and the LIMIT are appended. Each
                    ' placeholder was added together with its parameter, so the two always match.
                    command.CommandText = sql

                    Using reader As SqliteDataReader = command.ExecuteReader()
                        dataTable.Load(reader)
                    End Using
                End Using
            End Using

            Return dataTable
        End Function

        ' Deletes the records older than the period: "1" 3 months, "2" 6 months, "3" 1 year,
        ' "4" 2 years, "5" 3 years. "0" deletes every record, and any other value nothing.
        Public Shared Sub PurgeAuditRecords(period As String)
            ' GetCurrentDateTime is the same local clock AddAuditing stamps records with, so the
            ' cutoff compares like with like.
            Dim currentDateTime As DateTime = Common.GetCurrentDateTime
            Dim cutoff As DateTime

            Select Case period
                ' The empty Case "0" keeps "0" away from Case Else. cutoff stays unset for it
                ' because no WHERE clause is added below.
                Case "0"
                Case "1"
                    ' AddMonths clamps to the target month's last day. From a 31st, three months
                    ' back lands on the 30th or earlier when that month is shorter.
                    cutoff = currentDateTime.AddMonths(-3)
                Case "2"
                    cutoff = currentDateTime.AddMonths(-6)
                Case "3"
                    cutoff = currentDateTime.AddYears(-1)
                Case "4"
                    cutoff = currentDateTime.AddYears(-2)
                Case "5"
                    cutoff = currentDateTime.AddYears(-3)
                Case Else
                    ' An unknown period returns before any connection is opened, so nothing is
                    ' touched.
                    Return
            End Select

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("DELETE FROM Auditing", connection)
                    If period <> "0" Then
                        ' The comparison is strict, so a record stamped exactly at the cutoff is
                        ' kept.
                        command.CommandText &= " WHERE AuditDate < @Cutoff"
                        command.Parameters.AddWithValue("@Cutoff", cutoff)
                    End If

                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ' Adds a record for the signed-in user, dated now, from this request's address, on the Web
        ' platform. A password list or password ID of 0 means none and is stored as NULL.
        Public Shared Sub AddAuditing(activity As String, description As String, passwordListID As Integer, passwordID As Integer)
            ' This needs a live request with session state: HttpContext.Current is Nothing outside
            ' one. The session must already hold UserID and PassiveNode, which
            ' Common.QuerySessionStatus sets, so that call has to come first in the request.
            Dim context As HttpContext = HttpContext.Current

            Using connection As SqliteConnection = Database.OpenConnection()
                Using command As New SqliteCommand("INSERT INTO Auditing (AuditDate, Platform, UserID, IPAddress, HAInstance, Activity, Description, PasswordListID, PasswordID, SiteID) " &
                        "VALUES (@AuditDate, 0, @UserID, @IPAddress, @HAInstance, @Activity, @Description, @PasswordListID, @PasswordID, (SELECT SiteID FROM Users WHERE UserID = @UserID))", connection)
                    command.Parameters.AddWithValue("@AuditDate", Common.GetCurrentDateTime)
                    command.Parameters.AddWithValue("@UserID", context.Session("UserID"))
                    command.Parameters.AddWithValue("@IPAddress", context.Request.UserHostAddress)
                    ' This stores whether this web server is the passive node, the flag that
                    ' QueryAuditing_Admin's instance filter reads back.
                    command.Parameters.AddWithValue("@HAInstance", context.Session("PassiveNode"))
                    command.Parameters.AddWithValue("@Activity", activity)
                    command.Parameters.AddWithValue("@Description", description)
                    ' CObj makes both branches Object, so the If can yield either DBNull.Value or
                    ' the integer ID.
                    command.Parameters.AddWithValue("@PasswordListID", If(passwordListID = 0, CObj(DBNull.Value), passwordListID))
                    command.Parameters.AddWithValue("@PasswordID", If(passwordID = 0, CObj(DBNull.Value), passwordID))

                    command.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
