' Code-behind for a blood bank page with two tabs: a repeater of bulk whole blood bags and a
' searchable grid of separated components, both loaded through BloodBankBLL and filtered by the
' session's HoCode. On the first request, InitializeContents fills both lists, and it can pick the
' active tab from the tabtoshow request item. Later postbacks come from search, close, paging, row
' commands and two toggle buttons. These handlers change the page's look mainly through jQuery
' snippets that RunScript registers, so each response's scripts decide which panel and which tab
' show. RTNgridData reads the seven search boxes and feeds both search and paging, so a page
' change keeps the current filter.
Imports System.Data
Imports System.Web
Imports Cylaza.Sysatro.CAS.Domain
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class BloodBank_BulkWholeBloodBag
    Inherits System.Web.UI.Page
    ' Set when RTNgridData fails, so a search shows that error and not the no-data warning.
    Private gridDataFailed As Boolean
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            InitializeContents()
        End If
        ' This runs on every request, postbacks included. Both branches hide btnRegistration;
        ' StatusChangingDiv is shown only while the repeater holds at least one bag.
        If rptBloodBagStock.Items.Count() > 0 Then
            RunScript(" $('#btnRegistration').css('visibility', 'hidden');", True)
            RunScript(" $('#StatusChangingDiv').css('visibility', 'visible');", True)
        Else
            RunScript(" $('#btnRegistration').css('visibility', 'hidden');", True)
            RunScript(" $('#StatusChangingDiv').css('visibility', 'hidden');", True)
        End If
        ' Registered last, so in the page it follows the tab class changes registered earlier in
        ' the request.
        RunScript("loadTabs();", True)
    End Sub
    Public Sub InitializeRPTcontainerApproved()
        Try
            Dim objBB As New BloodBankBLL
            ' False is passed as the first argument; the rows are then limited to the session's
            ' HoCode, trimmed.
            Dim dt As DataTable = objBB.RetrieveBulkWholeBlood(False, Trim(Session("HoCode")))
            If dt.Rows.Count > 0 Then
                ' A serial column is inserted at position 0 and filled from the row index, so
                ' three rows get 1, 2 and 3 in their current order.
                dt.Columns.Add("SLNO").SetOrdinal(0)
                For index As Integer = 0 To dt.Rows.Count - 1
                    dt.Rows(index)("SLNO") = index + 1
                Next
                rptBloodBagStock.DataSource = dt
                rptBloodBagStock.DataBind()
                LBLnodataApproved.Visible = False
            Else
                ' Binding Nothing clears the repeater, so no rows from an earlier bind remain; the
                ' no-data label takes their place.
                rptBloodBagStock.DataSource = Nothing
                rptBloodBagStock.DataBind()
                LBLnodataApproved.Visible = True
            End If
        Catch ex As Exception
            Dim objException As New GenFunction()
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            LBLnodataApproved.Visible = False
            RunScript("ShowError('Error','Blood bags could not be loaded ');", True)
        End Try
    End Sub
    Sub InitializeContents()
        Try
            InitializeRPTcontainerApproved()

            Dim objBB As New BloodBankBLL
            ' Seven empty filters ask for the unfiltered list for this HoCode, which is the same
            ' call RTNgridData makes when every search box is blank.
            grdCampDetails.DataSource = objBB.GetWholeBloodSeperatedComponents("", "", "", "", "", "", "", Trim(Session("HoCode")))
            grdCampDetails.DataBind()
            If grdCampDetails.Rows.Count() <= 0 Then
                LBLgridNodataError.Visible = True
            Else
                LBLgridNodataError.Visible = False
            End If

            ' Only "second" or "first" switch the tab. Any other value, or none, leaves the tab
            ' classes that the markup sets.
            If Request.Item("tabtoshow") = "second" Then
                RunScript("$('#LiOne').removeClass('active');$('#LiTwo').addClass('active');", True)
                RunScript("$('#tab_5_contents').removeClass('tab_contents_active');$('#tab_grid_contents').addClass('tab_contents_active');", True)
            ElseIf Request.Item("tabtoshow") = "first" Then
                RunScript("$('#LiTwo').removeClass('active');$('#LiOne').addClass('active');", True)
                RunScript("$('#tab_grid_contents').removeClass('tab_contents_active');$('#tab_5_contents').addClass('tab_contents_active');", True)
            End If

        Catch ex As Exception
            Dim objException As New GenFunction()
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            ' With addScriptTag the snippet waits for document ready, so it can reach elements
            ' rendered after the script block; without it the snippet runs where the block is
            ' emitted.
            Script = "$(document).ready(function() {" & _
            "   " & Script & "});"
        End If

        ' A script block is registered once per type and key. The timestamp plus Rnd value gives
        ' each call its own key, so several snippets in one request are all emitted.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)

    End Sub
    Protected Sub grdCampDetails_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdCampDetails.PageIndexChanging
        Try
            ' The grid is rebound from the search boxes' current values, so the new page shows the
            ' filtered result set and not the initial unfiltered list.
            grdCampDetails.PageIndex = e.NewPageIndex
            grdCampDetails.DataSource = RTNgridData()
            grdCampDetails.DataBind()
        Catch ex As Exception
            Dim objException As New GenFunction()
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' PreRender runs after every bind (load, search or paging), so the table sections are set
    ''' whichever handler filled the grid.
    ''' </summary>
    Protected Sub grdCampDetails_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCampDetails.PreRender
        ' DataTables needs the header row in a thead; the pager row goes to the tfoot.
        If grdCampDetails.HeaderRow IsNot Nothing Then grdCampDetails.HeaderRow.TableSection = TableRowSection.TableHeader
        If grdCampDetails.BottomPagerRow IsNot Nothing Then grdCampDetails.BottomPagerRow.TableSection = TableRowSection.TableFooter
    End Sub
    Protected Sub grdCampDetails_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grdCampDetails.RowCommand
        Try
            ' Val reads the leading number of the argument. A non-numeric or zero argument gives
            ' 0, and the command is then ignored.
            If (e.CommandName = "EditItem") AndAlso (Val(e.CommandArgument) > 0) Then
                ' The row is found through the clicked control's naming container. The third
                ' cell's text goes to LoadEditTargetPage together with the numeric argument.
                Dim gridRow As GridViewRow = CType(CType(e.CommandSource, Control).NamingContainer, GridViewRow)
                'LoadEditTargetPage
                RunScript("LoadEditTargetPage('" & Val(e.CommandArgument) & "', '" & gridRow.Cells(2).Text.Trim() & "')", True)

                ' The grid tab is reactivated because the postback would otherwise render with the
                ' default tab.
                RunScript("$('#LiOne').removeClass('active');$('#LiTwo').addClass('active');", True)
                RunScript("$('#tab_5_contents').removeClass('tab_contents_active');$('#tab_grid_contents').addClass('tab_contents_active');", True)

            End If
        Catch ex As Exception
            Dim objException As New GenFunction()
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        RunScript("$('#DIV2').removeClass('disply');", True)
        RunScript("$('#PRLeftDiv').addClass('disply');", True)
        ' Search also switches to the list view: DIV2 shows, PRLeftDiv hides, and the add and view
        ' buttons swap as in btnViewSeparated_ServerClick.
        btnAddNew.Visible = True
        btnViewSeparated.Visible = False

        grdCampDetails.DataSource = RTNgridData()
        grdCampDetails.DataBind()

        ' gridDataFailed starts False on each request's new page instance, so only a failure
        ' during this search suppresses the warning. An empty result gives the warning; an error
        ' shows only RTNgridData's error message.
        If grdCampDetails.Rows.Count() <= 0 AndAlso Not gridDataFailed Then
            ' Not wrapped in document ready, so the warning runs as soon as its block is reached.
            RunScript("ShowError('Warning','No data exists ');", False)
        End If

        RunScript("$('#LiOne').removeClass('active');$('#LiTwo').addClass('active');", True)
        RunScript("$('#tab_5_contents').removeClass('tab_contents_active');$('#tab_grid_contents').addClass('tab_contents_active');", True)
    End Sub
    Function RTNgridData() As DataTable
        Try

            Dim processcode As String = ""
            Dim bleedcode As String = ""
            Dim bloodgroup As String = ""
            Dim wholebloodbag As String = ""
            Dim component As String = ""
            Dim componentbloodbag As String = ""
            Dim processedby As String = ""


            ' A blank box leaves its filter as an empty string, which is the same value that
            ' InitializeContents passes for "no filter".
            If txtProcessCodeSearch.Value.Length > 0 Then processcode = txtProcessCodeSearch.Value
            If txtBleedCodeSearch.Value.Length > 0 Then bleedcode = txtBleedCodeSearch.Value
            If txtBloodGroupSearch.Value.Length > 0 Then bloodgroup = txtBloodGroupSearch.Value
            If txtWholeBloodBagNoSearch.Value.Length > 0 Then wholebloodbag = txtWholeBloodBagNoSearch.Value
            If txtComponentSearch.Value.Length > 0 Then component = txtComponentSearch.Value
            If txtComponentBloodBagNoSearch.Value.Length > 0 Then componentbloodbag = txtComponentBloodBagNoSearch.Value
            If txtProcessedBySearch.Value.Length > 0 Then processedby = txtProcessedBySearch.Value


            Dim objBB As New BloodBankBLL
            ' Search values go through unchanged, apart from the HoCode, which is trimmed.
            Dim dt As DataTable = objBB.GetWholeBloodSeperatedComponents(processcode, bleedcode, bloodgroup, wholebloodbag, component, componentbloodbag, processedby, Trim(Session("HoCode")))
            ' No rows gives Nothing, not an empty table, and binding Nothing leaves the grid with
            ' zero rows. Errors also return Nothing, after logging and showing the error.
            If dt.Rows.Count > 0 Then
                Return dt
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim objException As New GenFunction()
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' Set before returning, so the caller can tell a failure from an empty result, since
            ' both return Nothing.
            gridDataFailed = True
            RunScript("ShowError('Error','Separated components could not be loaded ');", False)
            Return Nothing
        End Try
    End Function

    Protected Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        RunScript("$('#DIV2').removeClass('disply');", True)
        RunScript("$('#PRLeftDiv').addClass('disply');", True)
        btnAddNew.Visible = True
        btnViewSeparated.Visible = False

        ' Only the search fields are cleared. The grid is not rebound here, so it keeps its last
        ' rows until the next search or page change.
        txtProcessCodeSearch.Value = ""
        txtBleedCodeSearch.Value = ""
        txtBloodGroupSearch.Value = ""
        txtWholeBloodBagNoSearch.Value = ""
        txtComponentSearch.Value = ""
        txtComponentBloodBagNoSearch.Value = ""
        txtProcessedBySearch.Value = ""

        RunScript("$('#LiOne').removeClass('active');$('#LiTwo').addClass('active');", True)
        RunScript("$('#tab_5_contents').removeClass('tab_contents_active');$('#tab_grid_contents').addClass('tab_contents_active');", True)

        ' Focus is placed on the search button so a fresh search can follow at once.
        btnSearch.Focus()


    End Sub

    ''' <summary>
    ''' Returns the page to the list view. btnAddNew_ServerClick does the reverse, and only one of
    ''' the two buttons is visible at a time.
    ''' </summary>
    Protected Sub btnViewSeparated_ServerClick(sender As Object, e As EventArgs) Handles btnViewSeparated.ServerClick
        Dim objException As New GenFunction()
        Try
            RunScript("$('#DIV2').removeClass('disply');", True)
            RunScript("$('#PRLeftDiv').addClass('disply');", True)
            btnAddNew.Visible = True
            btnViewSeparated.Visible = False
        Catch ex As Exception
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Protected Sub btnAddNew_ServerClick(sender As Object, e As EventArgs) Handles btnAddNew.ServerClick
        Dim objException As New GenFunction()
        Try
            ' PRLeftDiv is made server-visible so it is rendered before the script removes its
            ' hiding class; DIV2 is hidden in turn.
            PRLeftDiv.Visible = True
            RunScript("$('#DIV2').addClass('disply');", True)
            RunScript("$('#PRLeftDiv').removeClass('disply');", True)
            btnAddNew.Visible = False
            btnViewSeparated.Visible = True
        Catch ex As Exception
            objException.AddToLogFile(("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name) & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

End Class
