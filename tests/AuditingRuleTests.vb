Imports System.Globalization
Imports Xunit

' The rules the screen's tasks rest on: what the settings switch off, the cultures, and the query's filters.
<Collection("Site")>
Public Class AuditingRuleTests
    Private ReadOnly _site As Site

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this Reset runs before every test and each one
    ''' starts from a fresh state of the site the collection shares.
    ''' </summary>
    Public Sub New(site As Site)
        _site = site
        _site.Reset()
    End Sub

    <Fact>
    Public Sub PassiveNodeDisablesPurgeAndGridActions()
        Dim primary As New Browser(_site)
        primary.Open()
        Assert.DoesNotContain("disabled", primary.Tag("PurgeAuditing"))
        Assert.DoesNotContain("disabled", primary.Tag("GridActionsComboBox"))

        ' A second site is set up as a passive node and disposed at the end of the block, while
        ' the primary check above runs on the shared site.
        Using passiveSite As New Site(passiveNode:=True)
            Dim passive As New Browser(passiveSite)
            passive.Open()

            Assert.Contains("disabled=""disabled""", passive.Tag("PurgeAuditing"))
            ' Beside the disabled attribute, the purge control must also cancel its client click.
            Assert.Contains("OnClick=""return false;""", passive.Tag("PurgeAuditing"))
            Assert.Contains("disabled=""disabled""", passive.Tag("GridActionsComboBox"))
        End Using
    End Sub

    <Fact>
    Public Sub PurgeListShowsOnlyWhenAuditPurgingIsAllowed()
        _site.Execute("UPDATE Settings SET AllowAuditPurging = 0")
        Dim browser As New Browser(_site)

        browser.Open()

        ' With purging off, the purge list is expected to give an empty tag, while the grid
        ' actions list still renders.
        Assert.Equal("", browser.Tag("PurgeAuditing"))
        Assert.NotEqual("", browser.Tag("GridActionsComboBox"))
    End Sub

    <Fact>
    Public Sub UsersCultureComesBeforeTheSystemsForDatePickersAndDates()
        ' Two days back at 15:04 lies inside a begin date three days back, and the record five
        ' days back falls outside it; the time of day lets the test check the long time pattern in
        ' the grid.
        Dim recorded As DateTime = Today.AddDays(-2).AddHours(15).AddMinutes(4)
        _site.AddAudit(recorded, description:="recorded")
        _site.AddAudit(Today.AddDays(-5), description:="earlier")
        ' The system culture is en-GB and the user's is de-DE, so both the date picker and the
        ' grid's dates must follow de-DE until the user's culture is cleared.
        _site.Execute("UPDATE Settings SET CultureInfo = 'en-GB'")
        _site.Execute("UPDATE Users SET CultureInfo = 'de-DE'")
        Dim german As CultureInfo = New CultureInfo("de-DE")
        Dim user As New Browser(_site)

        user.Open()

        Assert.Contains("value=""" & Today.ToString("d", german) & """", user.Tag("EndDatePicker"))
        Assert.Equal(recorded.ToString(german.DateTimeFormat.ShortDatePattern & " " & german.DateTimeFormat.LongTimePattern, german), user.GridColumn(0).First())
        ' The begin date is posted in the German short date pattern, so the search finds the
        ' record only if the picker reads dates in the user's culture.
        user.PostBack("SearchButton", "BeginDatePicker", Today.AddDays(-3).ToString("d", german))
        Assert.Equal({"recorded"}, user.GridColumn(9))

        _site.Execute("UPDATE Users SET CultureInfo = ''")
        Dim british As CultureInfo = New CultureInfo("en-GB")
        Dim system As New Browser(_site)

        system.Open()

        Assert.Contains("value=""" & Today.ToString("d", british) & """", system.Tag("EndDatePicker"))
        Assert.Equal(recorded.ToString(british.DateTimeFormat.ShortDatePattern & " " & british.DateTimeFormat.LongTimePattern, british), system.GridColumn(0).First())
    End Sub

    <Fact>
    Public Sub MaximumOfZeroReturnsEveryRecord()
        For i As Integer = 1 To 3
            _site.AddAudit(Now.AddHours(-i))
        Next
        Dim browser As New Browser(_site)
        browser.Open()

        ' A maximum of 0 posted with the search is expected to lift the limit and return all three
        ' records.
        browser.PostBack("SearchButton", "MaximumRecords", "0")

        Assert.Equal(3, browser.GridRows().Count)
    End Sub

    <Fact>
    Public Sub InstanceAndSiteFiltersNarrowTheRecords()
        _site.Execute("INSERT INTO SiteLocations VALUES (4, 'Berlin')")
        _site.AddAudit(Now.AddHours(-1), haInstance:=True, siteID:=4, description:="passive in Berlin")
        _site.AddAudit(Now.AddHours(-2), haInstance:=False, siteID:=0, description:="primary internal")
        Dim browser As New Browser(_site)
        browser.Open()

        browser.PostBack("SearchButton", "Instance", "2")
        Assert.Equal({"passive in Berlin"}, browser.GridColumn(9))
        ' Instance 2 kept only the passive node's record; here Instance 0 with site 0 keeps only
        ' the primary one, and an empty Sites value further down lets both through.
        browser.PostBack("SearchButton", "Instance", "0", "Sites", "0")
        Assert.Equal({"primary internal"}, browser.GridColumn(9))
        browser.PostBack("SearchButton", "Sites", "4")
        Assert.Equal({"passive in Berlin"}, browser.GridColumn(9))
        browser.PostBack("SearchButton", "Sites", "")
        Assert.Equal({"passive in Berlin", "primary internal"}, browser.GridColumn(9))
    End Sub

    <Fact>
    Public Sub RefusesAUserTheDatabaseDoesNotKnow()
        _site.Execute("DELETE FROM Users")
        Dim browser As New Browser(_site)

        browser.Open()

        ' With no rows left in Users, the page is expected to answer 403.
        Assert.Equal(403, CInt(browser.Response.StatusCode))
    End Sub

    <Fact>
    Public Sub GridLayoutOfAllRecordsTurnsPagingOff()
        ' Twenty records are more than the stub grid's default page size of 10, so all of them
        ' show only once paging is off.
        For i As Integer = 1 To 20
            _site.AddAudit(Now.AddMinutes(-i))
        Next
        Dim browser As New Browser(_site)
        browser.Open()

        browser.PostBack("GridActionsComboBox", "GridActionsComboBox", "0")

        Assert.Equal(20, browser.GridRows().Count)
        ' A second browser still gets all 20 rows, so the layout choice outlasts the first
        ' browser's view state.
        Dim nextVisit As New Browser(_site)
        nextVisit.Open()
        Assert.Equal(20, nextVisit.GridRows().Count)
    End Sub
End Class
