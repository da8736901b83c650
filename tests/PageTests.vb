' One test a job of the HA nodes page, then the rules that those jobs rest on, each through the started site.
Public Class MainSite
    Inherits Site

    Public Sub New()
        MyBase.New(8181, "UserCultureInfo=de-DE")
    End Sub
End Class

''' <summary>
''' xUnit builds one MainSite for the whole class and passes it to the constructor of each test's
''' new PageTests instance, so the site runs once and Reset clears its tables before every test.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of MainSite)

    Private ReadOnly _site As MainSite

    Public Sub New(site As MainSite)
        _site = site
        Reset(site)
    End Sub

    ' No nodes or grid settings; user 1, whom the sign-in stand-in signs in, holds the page's role.
    Private Shared Sub Reset(site As Site)
        site.Sql("DELETE FROM HANodes; DELETE FROM GridSettings; DELETE FROM SecurityAdminRoles;" &
                 "INSERT INTO SecurityAdminRoles VALUES (1, 'PS High Availability Nodes');")
    End Sub

    ''' <summary>
    ''' PollHeartbeatTime lies minutesSincePoll minutes before SQLite's local now, local to match
    ''' the DateTime.Now that QueryHANodes compares against; with HeartbeatMinutes at 10, a value of
    ''' 1 gives a healthy node and 60 one with a heartbeat issue.
    ''' </summary>
    Private Shared Sub AddNode(site As Site, serverName As String, buildNo As String, minutesSincePoll As Integer)
        site.Sql("INSERT INTO HANodes (ServerName, BuildNo, HAMode, InstallPath, PollHeartbeatTime) VALUES ('" & serverName & "', '" & buildNo &
                 "', 'Active', 'C:\HA\" & serverName & "', datetime('now', 'localtime', '-" & minutesSincePoll & " minutes'))")
    End Sub

    ''' <summary>
    ''' Zero-padded names, NODE-01 to NODE-25, sort by ServerName in number order, so with the
    ''' grid's default page size of 10, 25 nodes make three pages and the second starts at NODE-11.
    ''' </summary>
    Private Sub AddNodes(count As Integer)
        For number As Integer = 1 To count
            AddNode(_site, "NODE-" & number.ToString("00"), "8680", 1)
        Next
    End Sub

    <Fact>
    Public Sub ListsNodesWithUpgradeNoticesAndPollingHealth()
        AddNode(_site, "CURRENT", "8680", 1)
        AddNode(_site, "OLDER", "8600", 1)
        ' SILENT polled 60 minutes ago, past HeartbeatMinutes, so its error icon is expected;
        ' OLDER, on the lower build, is the only row expected to offer the upgrade.
        AddNode(_site, "SILENT", "8680", 60)

        Dim page As Answer = _site.NewVisitor().Open()

        Assert.Equal(3, page.Rows().Count)
        Assert.Contains("<td>Active</td><td>C:\HA\CURRENT</td>", page.Row("CURRENT"))
        Assert.Contains("- Upgrade via Actions menu", page.Row("OLDER"))
        Assert.Matches("<a [^>]*>Upgrade HA Node</a>", page.Row("OLDER"))
        Assert.DoesNotContain("- Upgrade via Actions menu", page.Row("CURRENT"))
        ' A disabled menu item renders as a span with its ToolTip as title, so this checks that
        ' CURRENT's upgrade item is disabled.
        Assert.Matches("<span title=""No upgrade is required at this time""[^>]*>Upgrade HA Node</span>", page.Row("CURRENT"))
        Assert.Contains("status-okay.png", page.Row("CURRENT"))
        Assert.Contains("status-error.png", page.Row("SILENT"))
    End Sub

    <Fact>
    Public Sub SendsAUserWithoutTheRoleToTheErrorPage()
        ' QueryIfSecurityAdminRole then finds no row for user 1.
        _site.Sql("DELETE FROM SecurityAdminRoles")

        Dim page As Answer = _site.NewVisitor().Open()

        Assert.Equal(302, page.Status)
        Assert.Equal("/error/nonsecurityadmin.aspx", page.Location)
    End Sub

    <Fact>
    Public Sub DeleteFromARowsMenuRemovesThatNode()
        AddNode(_site, "KEEP", "8680", 1)
        AddNode(_site, "GONE", "8680", 1)
        Dim visitor As Visitor = _site.NewVisitor()

        Dim page As Answer = visitor.ClickMenuItem(visitor.Open(), "GONE", "Delete")

        Assert.Equal("KEEP", _site.Sql("SELECT ServerName FROM HANodes"))
        Assert.Contains(">KEEP</td>", Assert.Single(page.Rows()))
        Assert.Contains("displayPopupMessage('HA Node Successfully Deleted');", page.Html)
    End Sub

    <Fact>
    Public Sub UpgradeFromARowsMenuGoesToTheUpgradePage()
        AddNode(_site, "CURRENT", "8680", 1)
        AddNode(_site, "OLDER", "8600", 1)
        Dim visitor As Visitor = _site.NewVisitor()

        Dim page As Answer = visitor.ClickMenuItem(visitor.Open(), "OLDER", "Upgrade HA Node")

        Assert.Equal(302, page.Status)
        ' HANodeID is read back from the table because the database assigns it on insert.
        Assert.Equal("/admin/highavailability/upgradehanode.aspx?HANodeID=" & _site.Sql("SELECT HANodeID FROM HANodes WHERE ServerName = 'OLDER'"), page.Location)
    End Sub

    <Fact>
    Public Sub GridLayoutActionsSetAndStoreThePageSize()
        AddNodes(25)
        Dim visitor As Visitor = _site.NewVisitor()
        Const Saved As String = "displayPopupMessage('Grid Settings Successfully Saved.');"
        Const StoredPageSize As String = "SELECT PageSize FROM GridSettings WHERE UserID = 1 AND GridName = 'HANodes' AND ScreenResolution = '1920x1080'"

        Dim page As Answer = visitor.ChooseGridAction(visitor.Open(), "Save")
        Assert.Equal("10", _site.Sql(StoredPageSize))
        Assert.Contains(Saved, page.Html)

        ' After 20, the first 20 of 25 nodes show, and a fresh visitor also gets 20, because
        ' LoadGridSettings finds the row stored for the same user, grid and resolution.
        page = visitor.ChooseGridAction(page, "20")
        Assert.Equal(20, page.Rows().Count)
        Assert.Equal("20", _site.Sql(StoredPageSize))
        Assert.Contains(Saved, page.Html)
        Assert.Equal(20, _site.NewVisitor().Open().Rows().Count)

        ' 0 turns paging off, so all 25 rows show.
        page = visitor.ChooseGridAction(page, "0")
        Assert.Equal(25, page.Rows().Count)
        Assert.Equal("0", _site.Sql(StoredPageSize))
        Assert.Contains(Saved, page.Html)

        ' Saving with paging off still stores 0, so Save records no paging rather than a page
        ' size.
        visitor.ChooseGridAction(page, "Save")
        Assert.Equal("0", _site.Sql(StoredPageSize))
    End Sub

    <Fact>
    Public Sub PageLinksMoveToTheNextPage()
        AddNodes(25)
        Dim visitor As Visitor = _site.NewVisitor()
        Dim page As Answer = visitor.Open()
        Assert.Equal(10, page.Rows().Count)
        ' The page link's href is HTML-encoded in the markup, hence the decode; its text 2 is page
        ' index 1 plus one.
        Assert.Contains("javascript:__doPostBack('RadGrid1','1')"">2</a>", WebUtility.HtmlDecode(page.Html))

        page = visitor.PostBack(page, "RadGrid1", "1")

        Assert.Equal(10, page.Rows().Count)
        ' Argument 1 makes CurrentPageIndex 1, so Rebind starts at row 1 * 10 = 10, the eleventh
        ' node, and shows Math.Min(10, 25 - 10) = 10 rows.
        Assert.Contains(">NODE-11</td>", page.Rows()(0))
    End Sub

    <Fact>
    Public Sub LastPollTimeIsShownInTheUsersCultureOverTheSessions()
        ' The stored time should come back in the de-DE day.month.year order that MainSite's
        ' UserCultureInfo sets, rather than the stored year-first order.
        _site.Sql("INSERT INTO HANodes (ServerName, BuildNo, HAMode, InstallPath, PollHeartbeatTime) VALUES ('NODE', '8680', 'Active', 'C:\HA', '2026-03-04 17:05:06')")

        Assert.Contains(">04.03.2026 17:05:06</td>", _site.NewVisitor().Open().Row("NODE"))
    End Sub

    <Fact>
    Public Sub APassiveNodeDisablesTheComboBoxAndBothRowActions()
        ' A second site on its own port, disposed at the end, so the shared MainSite keeps its
        ' settings; Reset gives it the role and empty tables.
        Using passive As New Site(8183, "PassiveNode=True")
            Reset(passive)
            AddNode(passive, "OLDER", "8600", 1)

            Dim page As Answer = passive.NewVisitor().Open()

            Assert.True(page.ComboBoxDisabled())
            ' Disabled menu items render as spans instead of links.
            Assert.Matches("<span[^>]*>Delete</span>", page.Row("OLDER"))
            Assert.Matches("<span[^>]*>Upgrade HA Node</span>", page.Row("OLDER"))
        End Using
    End Sub

End Class
