' Serves an admin page that lists high-availability nodes in a Telerik grid, with a combo box that
' changes and saves the grid's paging and a per-row context menu to upgrade or delete a node. The
' first load checks session status, the security-admin role and the HA license, and redirects away
' when a check fails. NeedDataSource supplies rows and formats heartbeat dates by culture.
' ItemDataBound flags nodes whose build differs from Session("BuildNo") and writes each row's
' HANodeID into the menu item values, which RadMenu1_ItemClick reads back. Session("PassiveNode")
' disables the actions.
Imports System.Web
Imports System.Web.UI
Imports Telerik.Web.UI
Imports Passwordstate

Partial Public Class admin_highavailability_default
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first request, so postbacks from the grid, combo box or menu skip these
        ' checks and the grid settings load.
        If Not Page.IsPostBack Then

            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()

            GridSetting.LoadGridSettings("HANodes", Session("ScreenResolution"), RadGrid1)


            ' Passing True ends the response, so the lines below never run for users without the
            ' role.
            If SecurityAdmin.QueryIfSecurityAdminRole("PS High Availability Nodes") = False Then
                Response.Redirect("/error/nonsecurityadmin.aspx", True)
            End If

            If HttpContext.Current.Session("HALicense") = "False" Then
                Response.Redirect("introduction.aspx")
            End If

            If Session("PassiveNode") = True Then
                GridActionsComboBox.Enabled = False
            End If


        End If
    End Sub


    Protected Sub RadGrid1_ItemCommand(ByVal source As Object, ByVal e As Telerik.Web.UI.GridCommandEventArgs) Handles RadGrid1.ItemCommand

        If e.CommandName = "EditSite" Then
            Response.Redirect("edit.aspx?SiteID=" & e.CommandArgument)
        End If
    End Sub

    Protected Sub GridActionsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadComboBoxSelectedIndexChangedEventArgs) Handles GridActionsComboBox.SelectedIndexChanged
        ' The value is "0" (paging off), "Save", or a page size; for "50", paging is enabled with
        ' 50 rows and "50" is saved. Any other non-numeric value makes CInt throw.
        Dim PageSize As String = GridActionsComboBox.SelectedValue

        If PageSize = "0" Then
            RadGrid1.AllowPaging = False
        ElseIf PageSize = "Save" Then
            ' "Save" stores the grid's current paging as it is: its page size, or "0" when paging is off.
            PageSize = If(RadGrid1.AllowPaging, RadGrid1.PageSize, 0)
        Else
            RadGrid1.AllowPaging = True
            RadGrid1.PageSize = CInt(PageSize)
        End If

        ' now save the grid settings with the new setting
        Passwordstate.GridSetting.SaveGridSettings("HANodes", Session("ScreenResolution"), RadGrid1, PageSize)

        ' rebind the grid, going back to the first page
        RadGrid1.CurrentPageIndex = 0
        ' Rebind raises NeedDataSource, which reloads the rows and reapplies the date format.
        RadGrid1.Rebind()

        ' finally, reset combobox to first value
        GridActionsComboBox.SelectedValue = "Grid Layout Actions..."

        ' lets display a message to the user just for a visual indication that the save has worked
        Dim script As String = "displayPopupMessage('Grid Settings Successfully Saved.');"

        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", script, True)
    End Sub

    Protected Sub RadMenu1_ItemClick(ByVal sender As Object, ByVal e As Telerik.Web.UI.RadMenuEventArgs)
        ' Only the first element is used, and ItemDataBound stores the bare HANodeID, so
        ' Argument(0) is the whole ID.
        Dim Argument As String() = e.Item.Value.Split("¿"c)

        ' Dispatches on the visible item text, so these strings must match the menu items' text
        ' exactly.
        Select Case e.Item.Text

            Case "Upgrade HA Node"
                Response.Redirect("upgradehanode.aspx?HANodeID=" & Argument(0))

            Case "Delete"
                HighAvailability.DeleteHANode(Argument(0))
                ' Rebinding after the delete makes NeedDataSource query again, so the removed node
                ' drops out of the grid.
                RadGrid1.Rebind()

                Dim script As String = "displayPopupMessage('HA Node Successfully Deleted');"
                ScriptManager.RegisterStartupScript(Me, Me.GetType(), "runJavaScript", script, True)

        End Select

    End Sub

    Protected Sub RadGrid1_ItemDataBound(ByVal sender As Object, ByVal e As Telerik.Web.UI.GridItemEventArgs) Handles RadGrid1.ItemDataBound

        If TypeOf e.Item Is GridDataItem Then
            Dim item As GridDataItem = CType(e.Item, GridDataItem)

            Dim ContextMenu As Telerik.Web.UI.RadMenu = CType(e.Item.FindControl("RadMenu1"), Telerik.Web.UI.RadMenu)

            ' Both lookups need HANodeID and BuildNo to be listed among the grid's data key names.
            Dim KeyValue As String = item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)("HANodeID").ToString
            Dim NodeBuildNo As String = item.OwnerTableView.DataKeyValues(e.Item.ItemIndex)("BuildNo").ToString

            ' This is a plain inequality, so a node with an older or a newer build than the
            ' session's is flagged and can be upgraded.
            If NodeBuildNo <> Session("BuildNo") Then
                e.Item.FindControl("UpgradeNotifiction").Visible = True
                item("BuildNo").BackColor = Drawing.Color.FromArgb(255, 199, 206)
                item("BuildNo").ForeColor = Drawing.Color.FromArgb(173, 0, 6)
                ContextMenu.FindItemByText("Upgrade HA Node").Enabled = True
            Else
                ContextMenu.FindItemByText("Upgrade HA Node").Enabled = False
                ContextMenu.FindItemByText("Upgrade HA Node").ToolTip = "No upgrade is required at this time"
            End If

            ' assign the current row's HANodeID to the context menu items, so the click event knows which node to act on
            ContextMenu.FindItemByText("Delete").Value = KeyValue
            ContextMenu.FindItemByText("Upgrade HA Node").Value = KeyValue

            ' This comes after the build check, so on a passive node both items end up disabled,
            ' even when an upgrade is needed.
            If Session("PassiveNode") = True Then
                ContextMenu.FindItemByText("Delete").Enabled = False
                ContextMenu.FindItemByText("Upgrade HA Node").Enabled = False
            End If

        End If
    End Sub


    Protected Sub RadGrid1_NeedDataSource(ByVal source As Object, ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource
        RadGrid1.DataSource = HighAvailability.QueryHANodes("")


        Dim HANodeGridPollHBCol As GridBoundColumn = CType(RadGrid1.Columns.FindByUniqueName("PollHeartbeatTime"), GridBoundColumn)

        ' The user's own culture wins over Session("CultureInfo"). With "en-US", the format
        ' becomes "{0:M/d/yyyy h:mm:ss tt}".
        If Not Session("UserCultureInfo").ToString = "" Then
            Dim dtfi As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("UserCultureInfo").ToString, False).DateTimeFormat
            HANodeGridPollHBCol.DataFormatString = "{0:" + dtfi.ShortDatePattern + " " + dtfi.LongTimePattern + "}"
        Else
            Dim dtfi As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(Session("CultureInfo").ToString, False).DateTimeFormat
            HANodeGridPollHBCol.DataFormatString = "{0:" + dtfi.ShortDatePattern + " " + dtfi.LongTimePattern + "}"
        End If

    End Sub

End Class
