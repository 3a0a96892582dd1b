Imports System.Net.Http
Imports System.Text.RegularExpressions

' One test a job of the page, each on rows it inserts itself, through HTTP as the page is used.
Public Class PageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site
    Private ReadOnly Browser As HttpClient

    ''' <summary>
    ''' xUnit builds a new instance for every test but shares one Site across the class, so emptying
    ''' both tables here gives each test a blank database.
    ''' </summary>
    Public Sub New(ByVal site As Site)
        Me.Site = site
        ' Each test gets its own cookie jar, so no session state carries over from an earlier
        ' test.
        Browser = site.NewBrowser()
        site.Sql("DELETE FROM WholeBloodBagStock; DELETE FROM SeparatedComponent;")
    End Sub

    ''' <summary>
    ''' The fixed dates are the ones the first test expects back: bled 2026-12-01 09:30 shows as
    ''' 01/12/2026 09:30:00 AM, and expiry 2027-01-05 21:30 shows as 05/01/2027 09:30:00 PM.
    ''' </summary>
    Private Sub AddBag(ByVal bagNo As String, ByVal bloodGroup As String, ByVal separated As Boolean, ByVal hoCode As String)
        Site.Sql("INSERT INTO WholeBloodBagStock (ComponentName, ComponentCode, BagNo, SegmentNo, LotNo, Rack, Volume, BloodGroup, BleededDate, ExpiryDate, IsSeparated, HoCode)" & _
            " VALUES ('Whole Blood', 'WB', @bagNo, 'S1', 'L1', 'R1', 450, @bloodGroup, '2026-12-01 09:30:00', '2027-01-05 21:30:00', @separated, @hoCode)", _
            "@bagNo", bagNo, "@bloodGroup", bloodGroup, "@separated", separated, "@hoCode", hoCode)
    End Sub

    ''' <summary>
    ''' Rows default to hospital HO1, whose rows the tests expect to see; rows from HO2 are expected
    ''' to stay hidden.
    ''' </summary>
    Private Sub AddComponent(ByVal processCode As String, ByVal serialCode As String, ByVal wholeBloodBagNo As String, ByVal component As String, _
            ByVal componentBagNo As String, ByVal processedBy As String, Optional ByVal hoCode As String = "HO1")
        Site.Sql("INSERT INTO SeparatedComponent (ProcessCode, SerialCode, WholeBloodBagNo, Component, ComponentBagNo, BloodVolume, ExpiryDate, ProcessedDate, Remarks, ProcessedBy, Rack, HoCode)" & _
            " VALUES (@processCode, @serialCode, @wholeBloodBagNo, @component, @componentBagNo, 200, '2027-01-05 00:00:00', '2026-12-02 10:00:00', '', @processedBy, 'F1', @hoCode)", _
            "@processCode", processCode, "@serialCode", serialCode, "@wholeBloodBagNo", wholeBloodBagNo, "@component", component, _
            "@componentBagNo", componentBagNo, "@processedBy", processedBy, "@hoCode", hoCode)
    End Sub

    ''' <summary>
    ''' Finds every tag where the field name is followed by a value attribute before the tag closes,
    ''' keeping page order; for example, name="rpt$ctl00$hidBagNo" value="B-1" yields B-1.
    ''' </summary>
    Private Shared Function Values(ByVal page As String, ByVal field As String) As String()
        Return Regex.Matches(page, field & "[^>]*value=""([^""]*)""").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub OpenListsThisHospitalsBagsWaitingForSeparationAndTheComponents()
        ' Only B-1, B-2 and B-3 should be listed: B-SEP is already separated and B-OTHER belongs
        ' to HO2.
        AddBag("B-1", "A+", False, "HO1")
        AddBag("B-SEP", "A+", True, "HO1")
        AddBag("B-2", "O-", False, "HO1")
        AddBag("B-OTHER", "A+", False, "HO2")
        AddBag("B-3", "B+", False, "HO1")
        AddComponent("P-1", "SC-1", "B-SEP", "Plasma", "C-1", "anna")
        AddComponent("P-OTHER", "SC-2", "B-OTHER", "Plasma", "C-2", "anna", "HO2")

        Dim page As String = Site.Get(Browser)
        Assert.Contains("Blood Bank :: Selection for Bulk Whole Blood Seperation", page)
        ' Counts the seven search boxes, one for each filter the grid search takes.
        Assert.Equal(7, Regex.Matches(page, "name=""txt\w+Search""").Count)
        ' The serial numbers run 1 to 3, one for each listed bag, in the order of their stock
        ' rows.
        Assert.Equal({"1", "2", "3"}, Values(page, "hidSLno"))
        Assert.Equal({"B-1", "B-2", "B-3"}, Values(page, "hidBagNo"))
        Assert.Contains("01/12/2026 09:30:00 AM", page)
        Assert.Contains("05/01/2027 09:30:00 PM", page)
        Assert.DoesNotContain("No Blood Bags Available for Component Seperation", page)
        Assert.Contains("<td>P-1</td>", page)
        Assert.DoesNotContain("P-OTHER", page)
        ' The grid's header row must be rendered inside a thead.
        Assert.Matches("<thead>\s*<tr class=""grdHeader"">", page)

        ' With only the separated bag left, a fresh session's first visit must show the
        ' empty-stock message.
        Site.Sql("DELETE FROM WholeBloodBagStock WHERE IsSeparated = 0")
        Assert.Contains("No Blood Bags Available for Component Seperation", Site.Get(Site.NewBrowser()))
    End Sub

    <Fact>
    Public Sub SearchNarrowsTheGridByEachBoxAndWarnsWhenNothingMatches()
        AddBag("WB-11", "A+", True, "HO1")
        AddBag("WB-22", "O-", True, "HO1")
        AddComponent("P-11", "SC-11", "WB-11", "Plasma", "C-11", "anna")
        AddComponent("P-22", "SC-22", "WB-22", "Platelets", "C-22", "bert")
        Dim page As String = Site.Get(Browser)
        ' Every value is a case-insensitive part of P-22's row only: for example, p-2 matches
        ' P-22, O matches the bag's O- but not A+, and Platelet matches Platelets.
        Dim boxesAndValues As String() = {"txtProcessCodeSearch", "p-2", "txtBleedCodeSearch", "SC-2", "txtBloodGroupSearch", "O", _
            "txtWholeBloodBagNoSearch", "WB-2", "txtComponentSearch", "Platelet", "txtComponentBloodBagNoSearch", "C-2", "txtProcessedBySearch", "bert"}
        For index As Integer = 0 To boxesAndValues.Length - 1 Step 2
            ' Each post starts from the untouched first page, so only one box is filled at a time.
            Dim found As String = Site.PostBack(Browser, page, boxesAndValues(index), boxesAndValues(index + 1), "btnSearch", "Search")
            Assert.Contains("<td>P-22</td>", found)
            Assert.DoesNotContain("<td>P-11</td>", found)
            Assert.DoesNotContain("ShowError(", found)
        Next
        ' No component contains Cryo, so the search must warn instead of showing an empty grid.
        Dim none As String = Site.PostBack(Browser, page, "txtComponentSearch", "Cryo", "btnSearch", "Search")
        Assert.Contains("ShowError('Warning','No data exists ');", none)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheBoxes()
        Dim page As String = Site.PostBack(Browser, Site.Get(Browser), "txtProcessCodeSearch", "P", "txtBloodGroupSearch", "A", _
            "txtComponentSearch", "Plasma", "txtProcessedBySearch", "anna", "btnClose", "Clear")
        ' After Clear, all seven boxes, including the four that were filled, come back with an
        ' empty value.
        Assert.Equal(7, Regex.Matches(page, "name=""txt\w+Search""[^>]*value=""""").Count)
    End Sub

    <Fact>
    Public Sub PageTwoOfAFilteredSearchShowsTheRestOfThatFiltersRows()
        ' Fourteen Plasma rows plus one Platelets row; with twelve rows to a page, page two of the
        ' Plasma search holds only P-13 and P-14.
        For index As Integer = 1 To 14
            AddComponent("P-" & index, "SC", "WB", "Plasma", "C", "anna")
        Next
        AddComponent("X-1", "SC", "WB", "Platelets", "C", "anna")
        Dim found As String = Site.PostBack(Browser, Site.Get(Browser), "txtComponentSearch", "Plasma", "btnSearch", "Search")
        ' Paging posts from the filtered page, so its Plasma box is sent again and X-1 must stay
        ' out.
        Dim secondPage As String = Site.PostBack(Browser, found, "__EVENTTARGET", "grdCampDetails", "__EVENTARGUMENT", "Page$2")
        Assert.Equal({"P-13", "P-14"}, Regex.Matches(secondPage, "<td>([PX]-\d+)</td>").Select(Function(m) m.Groups(1).Value).ToArray())
    End Sub

    <Fact>
    Public Sub EditButtonOpensTheRowsRecord()
        AddComponent("P-1", "SC-1", "WB-7", "Plasma", "C-1", "anna")
        Dim page As String = Site.Get(Browser)
        ' An image button posts its click point as .x and .y fields; ctl02 is the grid's first
        ' data row.
        Dim edited As String = Site.PostBack(Browser, page, "grdCampDetails$ctl02$imgEdit.x", "5", "grdCampDetails$ctl02$imgEdit.y", "5")
        ' The edit script must carry the row's whole blood bag number WB-7.
        Assert.Contains("LoadEditTargetPage('1', 'WB-7')", edited)
    End Sub

    <Fact>
    Public Sub ViewComponentsAndAddBagSwapTheirButtonsAndTabToShowSendsTheTabScript()
        Dim page As String = Site.Get(Browser)
        Assert.Contains("id=""btnViewSeparated""", page)
        Assert.DoesNotContain("id=""btnAddNew""", page)
        ' Posting a control's name as __EVENTTARGET raises its postback as if its link were
        ' clicked.
        page = Site.PostBack(Browser, page, "__EVENTTARGET", "btnViewSeparated")
        Assert.DoesNotContain("id=""btnViewSeparated""", page)
        Assert.Contains("id=""btnAddNew""", page)
        page = Site.PostBack(Browser, page, "__EVENTTARGET", "btnAddNew")
        Assert.Contains("id=""btnViewSeparated""", page)
        Assert.DoesNotContain("id=""btnAddNew""", page)
        ' The tabtoshow=second query must make the page select the second tab.
        Assert.Contains("$('#LiTwo').addClass('active');", Site.Get(Browser, "?tabtoshow=second"))
    End Sub

    <Fact>
    Public Sub ABrokenDatabaseIsLoggedWithTheMethodThatFailedAndShownAsAnError()
        Dim page As String = Site.Get(Browser)
        Dim opened, searched As String
        ' Renaming both tables makes every query fail while the site itself keeps running.
        Site.Sql("ALTER TABLE WholeBloodBagStock RENAME TO WholeBloodBagStockMissing; ALTER TABLE SeparatedComponent RENAME TO SeparatedComponentMissing")
        Try
            ' A fresh session is needed so the failure happens on the page's first load.
            opened = Site.Get(Site.NewBrowser())
            ' Searching from the page fetched before the rename sends a postback that must fail
            ' too.
            searched = Site.PostBack(Browser, page, "btnSearch", "Search")
        Finally
            ' The tables are restored even if a request fails, because later tests share this
            ' database.
            Site.Sql("ALTER TABLE WholeBloodBagStockMissing RENAME TO WholeBloodBagStock; ALTER TABLE SeparatedComponentMissing RENAME TO SeparatedComponent")
        End Try
        Assert.Contains("Method : InitializeRPTcontainerApproved", IO.File.ReadAllText(IO.Path.Combine(Site.DataFolder, "ErrorLog.txt")))
        Assert.Contains("ShowError('Error'", opened)
        ' On failure, the page must show an error instead of claiming that the stock is empty.
        Assert.DoesNotContain("No Blood Bags Available for Component Seperation", opened)
        Assert.Contains("ShowError('Error'", searched)
        Assert.DoesNotContain("No data exists", searched)
    End Sub
End Class
