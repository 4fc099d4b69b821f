Imports System.Text.RegularExpressions
Imports Xunit

' One test for each task of the Auditing screen, through the page as the site serves it.
<Collection("Site")>
Public Class AuditingScreenTests
    ''' <summary>
    ''' The one Site that xUnit shares across the "Site" collection. Every test in the class talks
    ''' to the same running server and the same database file.
    ''' </summary>
    Private ReadOnly _site As Site

    ''' <summary>
    ''' xUnit builds a new instance for each test. The Reset here rebuilds the database from the
    ''' schema before every test, so rows added by one test never reach the next.
    ''' </summary>
    Public Sub New(site As Site)
        _site = site
        _site.Reset()
    End Sub

    <Fact>
    Public Sub OpensWithSharedListsSitesAndNewestRecordsFirst()
        ' The test expects only shared lists whose sixth value is 0 to appear, each as its path
        ' followed by its name, in alphabetical order. The 'IT' folder row and the 'Private' list
        ' are left out, and "All Password Lists" comes first.
        _site.Execute("INSERT INTO PasswordLists VALUES (1, 'Servers', '\IT', 'Server accounts', '', 0, 'Shared'), (2, 'IT', '\', 'Folder', '', 1, 'Shared'), (3, 'Alpha', '\', 'First', '', 0, 'Shared'), (4, 'Mine', '\', 'Own', '', 0, 'Private')")
        _site.Execute("INSERT INTO SiteLocations VALUES (1, 'Sydney'), (2, 'Berlin')")
        ' The records are added out of date order, so the grid order of newest, middle, older
        ' proves the page sorts by date descending rather than by insertion.
        _site.AddAudit(Now.AddDays(-3), description:="older")
        _site.AddAudit(Now.AddDays(-1), description:="newest")
        _site.AddAudit(Now.AddDays(-2), description:="middle")
        Dim browser As New Browser(_site)

        browser.Open()

        Assert.Equal({"All Password Lists", "\Alpha", "\IT\Servers"}, browser.Options("PasswordListComboBox"))
        ' "Internal" is expected ahead of the inserted sites. Berlin comes before Sydney even
        ' though its ID is higher, so the sites are sorted by name.
        Assert.Equal({"-- All Site Locations --", "Internal", "Berlin", "Sydney"}, browser.Options("Sites"))
        Assert.Equal({"newest", "middle", "older"}, browser.GridColumn(9))
        ' The end date box defaults to today, written in M/d/yyyy form.
        Assert.Contains("value=""" & Today.ToString("M/d/yyyy") & """", browser.Tag("EndDatePicker"))
    End Sub

    <Fact>
    Public Sub SendsAUserWithoutTheAuditingRoleAway()
        ' With this table emptied, the signed-in auditor from the seed rows no longer holds the
        ' role the screen requires.
        _site.Execute("DELETE FROM SecurityAdministrators")
        Dim browser As New Browser(_site)

        browser.Open()

        ' The 302 is visible only because Browser turns off automatic redirects.
        Assert.Equal(302, CInt(browser.Response.StatusCode))
        Assert.Equal("/error/nonsecurityadmin.aspx", browser.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub SearchShowsJustTheRecordsMatchingEveryFilter()
        _site.Execute("INSERT INTO PasswordLists VALUES (1, 'Servers', '\', '', '', 0, 'Shared'), (2, 'Desktops', '\', '', '', 0, 'Shared')")
        _site.Execute("INSERT INTO SiteLocations VALUES (5, 'Sydney')")
        ' Each record differs from "match" in one field only: list, activity, platform, HA flag,
        ' site, or a date outside the single chosen day. "beyond the maximum" fits every filter
        ' but is older than "match", so MaximumRecords 1 cuts it out.
        Dim day As DateTime = Today.AddDays(-10)
        _site.AddAudit(day.AddHours(12), "Password Viewed", 2, False, 5, 1, 7, "match")
        _site.AddAudit(day.AddHours(13), "Password Viewed", 2, False, 5, 2, 7, "other list")
        _site.AddAudit(day.AddHours(14), "Password Updated", 2, False, 5, 1, 7, "other activity")
        _site.AddAudit(day.AddHours(15), "Password Viewed", 0, False, 5, 1, 7, "other platform")
        _site.AddAudit(day.AddHours(16), "Password Viewed", 2, True, 5, 1, 7, "passive node")
        _site.AddAudit(day.AddHours(17), "Password Viewed", 2, False, 0, 1, 7, "other site")
        _site.AddAudit(day.AddDays(-1), "Password Viewed", 2, False, 5, 1, 7, "before")
        _site.AddAudit(day.AddDays(1), "Password Viewed", 2, False, 5, 1, 7, "after")
        _site.AddAudit(day.AddHours(1), "Password Viewed", 2, False, 5, 1, 7, "beyond the maximum")
        Dim browser As New Browser(_site)
        browser.Open()

        browser.PostBack("SearchButton", "PasswordListComboBox", "1", "ActivityTypeComboBox", "Password Viewed", "Platform", "2", "Instance", "1",
                         "Sites", "5", "BeginDatePicker", day.ToString("M/d/yyyy"), "EndDatePicker", day.ToString("M/d/yyyy"), "MaximumRecords", "1")

        ' GridRows strips the tags, so the texts of the two link buttons join the description in
        ' the same cell.
        Assert.Equal({"match View Password | View History"}, browser.GridColumn(9))

        ' This form is read from the results page, so every other filter keeps its value. Only
        ' MaximumRecords becomes a non-integer.
        browser.PostBack("SearchButton", "MaximumRecords", "many")

        Assert.Contains("alert(""Please enter an Integer for the Maximum Number of records to return"")", browser.Html)
    End Sub

    <Fact>
    Public Sub GridPagesSortsAndFiltersAColumn()
        For i As Integer = 1 To 20
            ' The zero padding makes the text order of user IDs match their numbers. The second
            ' value becomes the first name that column 3 shows.
            _site.Execute("INSERT INTO Users VALUES (@p0, @p1, 'Tester', '', 0)", "user" & i.ToString("00"), If(i Mod 2 = 0, "Even", "Odd"))
            ' User i's record is i minutes old, so user01 is the newest.
            _site.AddAudit(Now.AddMinutes(-i), userID:="user" & i.ToString("00"))
        Next
        Dim browser As New Browser(_site)
        browser.Open()
        ' Only the first 15 of the 20 rows are shown on the opening page.
        Assert.Equal(15, browser.GridRows().Count)

        ' The first click on the header sorts ascending and the second sorts descending.
        browser.PostBack("RadGrid1$Header$SortUserID")
        Assert.Equal("user01", browser.GridColumn(2).First())
        browser.PostBack("RadGrid1$Header$SortUserID")
        Assert.Equal("user20", browser.GridColumn(2).First())

        ' Page1 is the second page. With the descending sort kept, it holds the last 5 of the 20
        ' rows: user05 down to user01.
        browser.PostBack("RadGrid1$Pager$Page1")
        Assert.Equal({"user05", "user04", "user03", "user02", "user01"}, browser.GridColumn(2))

        ' The field is both the postback target and the changed value. The lowercase "even" still
        ' matches "Even", and all 10 matches fit on one page.
        browser.PostBack("RadGrid1$Filter$FilterTextFirstName", "RadGrid1$Filter$FilterTextFirstName", "even")
        Assert.Equal(10, browser.GridRows().Count)
        Assert.All(browser.GridColumn(3), Sub(name) Assert.Equal("Even", name))
    End Sub

    <Fact>
    Public Sub ViewLinksOpenThePasswordAndItsHistory()
        ' No PasswordLists row is added. The only record, Item0, just carries the list and
        ' password IDs.
        _site.AddAudit(Now, passwordListID:=3, passwordID:=7)
        Dim browser As New Browser(_site)
        browser.Open()

        browser.PostBack("RadGrid1$Item0$ViewPasswordButtonFromAuditing")
        Assert.Contains("top.openPasswordWindow('/passwords/shared/editpassword.aspx', 730, 590);", browser.Html)

        browser.PostBack("RadGrid1$Item0$ViewHistoryButtonFromAuditing")
        Assert.Contains("top.openPasswordWindow('/passwords/shared/viewhistory.aspx?NavFrom=PasswordsPage', 730, 590);", browser.Html)
    End Sub

    <Fact>
    Public Sub GridLayoutResetIsKeptForTheNextVisit()
        For i As Integer = 1 To 25
            _site.AddAudit(Now.AddMinutes(-i))
        Next
        Dim browser As New Browser(_site)
        browser.Open()

        ' Posting 10 from the grid actions list is expected to shrink the page to 10 rows and save
        ' that choice as the grid setting.
        browser.PostBack("GridActionsComboBox", "GridActionsComboBox", "10")

        Assert.Equal(10, browser.GridRows().Count)
        Assert.Contains("displayPopupMessage('Grid Settings Successfully Saved.');", browser.Html)
        ' A new Browser has its own cookie container and so a new session. Seeing 10 rows there
        ' shows the setting was stored by the site, not kept in the session.
        Dim nextVisit As New Browser(_site)
        nextVisit.Open()
        Assert.Equal(10, nextVisit.GridRows().Count)
    End Sub

    <Fact>
    Public Sub ExportSendsEveryQueriedRow()
        For i As Integer = 1 To 20
            _site.AddAudit(Now.AddMinutes(-i))
        Next
        Dim browser As New Browser(_site)
        browser.Open()

        browser.PostBack("ExportButton")

        Assert.Equal("AuditingReport.xls", browser.Response.Content.Headers.ContentDisposition.FileName)
        ' 21 rows are expected: the 20 records plus one header row. This shows the export holds
        ' every queried record, not just the 15 on the page. The pattern accepts both plain and
        ' ss:-prefixed Row tags.
        Assert.Equal(21, Regex.Matches(browser.Html, "<(ss:)?Row>").Count)
    End Sub

    <Fact>
    Public Sub PurgeRemovesOlderRecordsAndRecordsItself()
        _site.AddAudit(Now.AddMonths(-4), description:="four months old")
        _site.AddAudit(Now.AddMonths(-2), description:="two months old")
        Dim browser As New Browser(_site)
        browser.Open()

        ' A purge value of 1 is expected to remove records older than three months. The record
        ' four months old should go and the one two months old should stay.
        browser.PostBack("PurgeAuditing", "PurgeAuditing", "1")

        ' The purge writes its own audit record, which is the newest and so becomes the first row.
        Assert.Equal({"Site Auditor (auditor) purged all audit records greater than 3 months old from Passwordstate.", "two months old"}, browser.GridColumn(9))
        Assert.Equal("Audit Records Purged", browser.GridColumn(7).First())
    End Sub
End Class
