Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class admin_highavailability_default_aspx
        Inherits Global.admin_highavailability_default
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/highavailability/default.aspx"
            If Not _initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/admin/highavailability/default.aspx"
                dependencies(1) = "~/admin/highavailability/default.aspx.vb"
                _fileDependencies = GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(_fileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -529142583
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

        Private Sub BuildControlTree(page As admin_highavailability_default_aspx)
            page.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        Private Shared Sub SetAttribute(target As IAttributeAccessor, name As String, value As String)
            target.SetAttribute(name, value)
        End Sub

        Private Function CreateTemplateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        ' Page head

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(CreateStyleSheetLink("~/App_Themes/stylesheet-8000.css"))
            parser.AddParsedSubObject(CreateStyleSheetLink("~/App_Themes/Menu.Metro.css"))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.12.4.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8680.min.js""></script>" & vbCrLf))
            parser.AddParsedSubObject(New HtmlTitle())

            Dim headLiteral As New Literal()
            litHead = headLiteral
            headLiteral.ID = "litHead"
            parser.AddParsedSubObject(headLiteral)

            Dim skinScriptBlock As New RadCodeBlock()
            skinScriptBlock.SetRenderMethodDelegate(AddressOf RenderSkinScriptBlock)
            parser.AddParsedSubObject(skinScriptBlock)

            parser.AddParsedSubObject(BuildScriptCodeBlock())
            Return head
        End Function

        Private Shared Function CreateStyleSheetLink(href As String) As HtmlLink
            Dim link As New HtmlLink()
            link.Href = href
            SetAttribute(link, "rel", "stylesheet")
            SetAttribute(link, "type", "text/css")
            Return link
        End Function

        Private Sub RenderSkinScriptBlock(writer As HtmlTextWriter, container As Control)
            writer.Write(vbCrLf & vbCrLf & "        <script type=""text/javascript"" src='")
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            writer.Write("'></script>" & vbCrLf & "   " & vbCrLf & "    ")
        End Sub

        Private Function BuildScriptCodeBlock() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            RadCodeBlock1 = codeBlock
            codeBlock.ID = "RadCodeBlock1"
            Dim script As String =
                vbCrLf & "<script type=""text/javascript"" language=""javascript"">" & vbCrLf &
                vbCrLf &
                "    function onGridMenuClicked(sender, eventArgs) {" & vbCrLf &
                "        var item = eventArgs.get_item();" & vbCrLf &
                vbCrLf &
                "        // ¿ is used so we can extract multiple values" & vbCrLf &
                "        // Arg(0) = ADDomainID " & vbCrLf &
                "        " & vbCrLf &
                "        if (item.get_text() == 'Delete') {" & vbCrLf &
                "            var alertMessage = ""Are you sure you want to delete the selected High Availability Node - it will be added back automatically if it Polls the primary server?"";" & vbCrLf &
                "            var proceed = confirm(alertMessage);" & vbCrLf &
                "            if (!proceed) {" & vbCrLf &
                "                eventArgs.set_cancel(true);" & vbCrLf &
                "                sender.findItemByValue(""RootMenu"").close();" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                "       " & vbCrLf &
                "    function RefreshGrid() {" & vbCrLf &
                "        $(document).ready(function () {" & vbCrLf &
                "            displayPopupMessage('Grid Has Been Refreshed');" & vbCrLf &
                "        });" & vbCrLf &
                "    }" & vbCrLf &
                "</script>" & vbCrLf
            Dim parser As IParserAccessor = codeBlock
            parser.AddParsedSubObject(New LiteralControl(script))
            Return codeBlock
        End Function

        ' Form and managers

        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
            parser.AddParsedSubObject(BuildScriptManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildAjaxManager())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    " & vbCrLf & vbCrLf & "    "))
            Return form
        End Function

        Private Function BuildScriptManager() As RadScriptManager
            Dim manager As New RadScriptManager()
            RadScriptManager1 = manager
            manager.ID = "RadScriptManager1"
            manager.AsyncPostBackTimeout = 3600
            Return manager
        End Function

        Private Function BuildAjaxManager() As RadAjaxManager
            Dim manager As New RadAjaxManager()
            RadAjaxManager1 = manager
            manager.ApplyStyleSheetSkin(Me)
            manager.ID = "RadAjaxManager1"
            SetAttribute(manager, "AsyncPostBackTimeout", "3600")
            manager.AjaxSettings.Add(CreateAjaxSetting("RadGrid1", False, "RadGrid1"))
            manager.AjaxSettings.Add(CreateAjaxSetting("RefreshGridButton", True, "RefreshGridButton", "RadGrid1"))
            manager.AjaxSettings.Add(CreateAjaxSetting("RefreshTablesButton", True, "RefreshTablesButton", "RadGrid1"))
            Return manager
        End Function

        Private Shared Function CreateAjaxSetting(ajaxControlId As String, renderInline As Boolean, ParamArray updatedControlIds As String()) As AjaxSetting
            Dim setting As New AjaxSetting()
            setting.AjaxControlID = ajaxControlId
            For Each controlId As String In updatedControlIds
                Dim updatedControl As New AjaxUpdatedControl()
                updatedControl.ControlID = controlId
                If renderInline Then
                    updatedControl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
                End If
                setting.UpdatedControls.Add(updatedControl)
            Next
            Return setting
        End Function

        ' Main panel

        Private Function BuildMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = Unit.Percentage(100)
            panel.Height = Unit.Percentage(100)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
            parser.AddParsedSubObject(BuildTitleImage())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;High Availability Nodes</div> " & vbCrLf & "    <div class=""line"" style=""width: 240px;""></div>  " & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildDescription())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "     "))
            parser.AddParsedSubObject(BuildGrid())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""margin-top: 8px;"">" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildGridActions())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    </div>" & vbCrLf & "            </div>" & vbCrLf & "    "))
            Return panel
        End Function

        Private Function BuildTitleImage() As WebControls.Image
            Dim titleImage As New WebControls.Image()
            Image2 = titleImage
            titleImage.ApplyStyleSheetSkin(Me)
            titleImage.ID = "Image2"
            titleImage.ImageUrl = "~/images/black-building-16.png"
            titleImage.ImageAlign = WebControls.ImageAlign.Baseline
            Return titleImage
        End Function

        Private Function BuildDescription() As HtmlGenericControl
            Dim description As New HtmlGenericControl("div")
            ADAuthentication = description
            description.ID = "ADAuthentication"
            Dim parser As IParserAccessor = description
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        Below are all the High Availability Node instances you have deployed, showing various build information and last poll times back to your Primary Passwordstate server.<br /><br />" & vbCrLf & "    "))
            Return description
        End Function

        ' Grid

        Private Function BuildGrid() As RadGrid
            Dim grid As New RadGrid()
            RadGrid1 = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.Skin = "Metro"
            grid.AutoGenerateColumns = False
            SetAttribute(grid, "AllowColumnResize", "True")
            grid.PageSize = 10
            grid.ShowStatusBar = True
            grid.EnableLinqExpressions = False
            grid.Width = Unit.Pixel(1000)

            BuildMasterTableView(grid.MasterTableView)

            grid.GroupingSettings.CaseSensitive = False

            grid.ClientSettings.AllowColumnsReorder = True
            grid.ClientSettings.ReorderColumnsOnClient = False
            grid.ClientSettings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
            grid.ClientSettings.EnableRowHoverStyle = True
            grid.ClientSettings.Selecting.AllowRowSelect = False
            grid.ClientSettings.Resizing.AllowResizeToFit = True
            grid.ClientSettings.Resizing.AllowColumnResize = True
            grid.ClientSettings.Resizing.AllowRowResize = False
            grid.ClientSettings.Resizing.ResizeGridOnColumnResize = False
            grid.ClientSettings.Resizing.ClipCellContentOnResize = False
            grid.ClientSettings.Resizing.EnableRealTimeResize = False

            grid.FilterMenu.Skin = "Metro"
            grid.FilterMenu.EnableTheming = True
            grid.FilterMenu.CollapseAnimation.Type = AnimationType.OutQuint
            grid.FilterMenu.CollapseAnimation.Duration = 200
            Return grid
        End Function

        Private Sub BuildMasterTableView(tableView As GridTableView)
            tableView.DataKeyNames = New String() {"HANodeID", "ServerName", "BuildNo"}
            tableView.ClientDataKeyNames = New String() {"HANodeID", "ServerName", "BuildNo"}
            tableView.AllowFilteringByColumn = False
            tableView.PagerStyle.Mode = GridPagerMode.Advanced
            tableView.Columns.Add(BuildActionsColumn())
            tableView.Columns.Add(BuildNodeIdColumn())
            tableView.Columns.Add(BuildServerNameColumn())
            tableView.Columns.Add(BuildHeartbeatColumn())
            tableView.Columns.Add(BuildPollTimeColumn())
            tableView.Columns.Add(BuildBuildNoColumn())
            tableView.Columns.Add(BuildHAModeColumn())
            tableView.Columns.Add(BuildInstallPathColumn())
        End Sub

        ' Actions column

        Private Function BuildActionsColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildActionsTemplate, Nothing)
            column.UniqueName = "ActionsColumn"
            column.HeaderText = "Actions"
            column.AllowFiltering = False
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.HeaderStyle.Width = Unit.Pixel(60)
            column.ItemStyle.Width = Unit.Pixel(60)
            Return column
        End Function

        Private Sub BuildActionsTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateTemplateLiteral(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildActionsMenu())
            parser.AddParsedSubObject(CreateTemplateLiteral(vbCrLf & "                    "))
        End Sub

        Private Function BuildActionsMenu() As RadMenu
            Dim menu As New RadMenu()
            menu.TemplateControl = Me
            menu.ApplyStyleSheetSkin(Me)
            menu.ID = "RadMenu1"
            menu.Skin = "Metro"
            SetAttribute(menu, "style", "padding-left: 15px; z-index: 10;")
            menu.OnClientItemClicking = "onGridMenuClicked"
            menu.BorderColor = System.Drawing.Color.Transparent
            menu.BackColor = System.Drawing.Color.Transparent
            menu.ForeColor = System.Drawing.Color.Transparent
            menu.ClickToOpen = True
            menu.ExpandAnimation.Duration = 1
            menu.CollapseAnimation.Duration = 1
            menu.Items.Add(BuildRootMenuItem())
            AddHandler menu.ItemClick, AddressOf RadMenu1_ItemClick
            Return menu
        End Function

        Private Function BuildRootMenuItem() As RadMenuItem
            Dim rootItem As New RadMenuItem()
            rootItem.ApplyStyleSheetSkin(Me)
            rootItem.GroupSettings.OffsetY = 2
            rootItem.GroupSettings.OffsetX = 1
            rootItem.PostBack = False
            SetAttribute(rootItem, "style", "height:18px; margin-top: -2px; cursor: pointer;")
            rootItem.ImageUrl = "~/images/action3.png"
            rootItem.HoveredImageUrl = "~/images/action3_hover.png"
            rootItem.ExpandedImageUrl = "~/images/action3_expanded.png"
            rootItem.Value = "RootMenu"
            rootItem.Items.Add(CreateActionMenuItem("Delete"))
            rootItem.Items.Add(CreateActionMenuItem("Upgrade HA Node"))
            Return rootItem
        End Function

        Private Function CreateActionMenuItem(text As String) As RadMenuItem
            Dim menuItem As New RadMenuItem()
            menuItem.ApplyStyleSheetSkin(Me)
            menuItem.FocusedCssClass = "BaseColor"
            menuItem.Text = text
            menuItem.ImageUrl = "~/images/black-delete-16.png"
            SetAttribute(menuItem, "style", "cursor: pointer;")
            Return menuItem
        End Function

        ' HANodeID column

        Private Function BuildNodeIdColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildNodeIdTemplate, Nothing)
            column.DataField = "HANodeID"
            column.UniqueName = "HANodeID"
            column.SortExpression = "HANodeID"
            column.HeaderText = "HANodeID"
            column.DataType = GetType(Integer)
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            column.HeaderStyle.Width = Unit.Pixel(100)
            column.ItemStyle.Width = Unit.Pixel(100)
            column.ItemStyle.ForeColor = System.Drawing.Color.FromArgb(255, 51, 51)
            column.Visible = False
            Return column
        End Function

        Private Sub BuildNodeIdTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbCrLf & "            ")
            AddHandler literal.DataBinding, AddressOf BindNodeId
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub BindNodeId(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Eval("HANodeID"), CultureInfo.CurrentCulture))
        End Sub

        ' ServerName column

        Private Function BuildServerNameColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildServerNameTemplate, Nothing)
            column.UniqueName = "ServerName"
            column.DataField = "ServerName"
            column.SortExpression = "ServerName"
            column.HeaderText = "Server Name"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            Return column
        End Function

        Private Sub BuildServerNameTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            AddHandler literal.DataBinding, AddressOf BindServerName
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub BindServerName(sender As Object, e As EventArgs)
            BindEncodedField(DirectCast(sender, DataBoundLiteralControl), "ServerName")
        End Sub

        Private Sub BindEncodedField(literal As DataBoundLiteralControl, fieldName As String)
            literal.SetDataBoundString(0, Convert.ToString(HttpUtility.HtmlEncode(Eval(fieldName).ToString()), CultureInfo.CurrentCulture))
        End Sub

        ' HAHeartbeatIssue column

        Private Function BuildHeartbeatColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildHeartbeatTemplate, Nothing)
            column.UniqueName = "HAHeartbeatIssue"
            column.DataField = "HAHeartbeatIssue"
            column.SortExpression = "HAHeartbeatIssue"
            column.HeaderText = "Polling Health"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Center
            column.HeaderStyle.Width = Unit.Pixel(100)
            Return column
        End Function

        Private Sub BuildHeartbeatTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateTemplateLiteral(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildHealthImage())
            parser.AddParsedSubObject(CreateTemplateLiteral(vbCrLf & "            "))
        End Sub

        Private Function BuildHealthImage() As WebControls.Image
            Dim healthImage As New WebControls.Image()
            healthImage.TemplateControl = Me
            healthImage.ApplyStyleSheetSkin(Me)
            healthImage.ID = "HAHealthImage"
            healthImage.BorderWidth = Unit.Pixel(0)
            SetAttribute(healthImage, "Style", "vertical-align: middle;")
            AddHandler healthImage.DataBinding, AddressOf BindHealthImage
            Return healthImage
        End Function

        Private Sub BindHealthImage(sender As Object, e As EventArgs)
            Dim healthImage As WebControls.Image = DirectCast(sender, WebControls.Image)
            Dim gridItem As GridItem = DirectCast(healthImage.BindingContainer, GridItem)
            healthImage.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(gridItem.DataItem, "HAHeartbeatIssue").ToString() = "True", "~/images/status-error.png", "~/images/status-okay.png"), CultureInfo.CurrentCulture)
            healthImage.ToolTip = Convert.ToString(Eval("HAHealthTooltip"), CultureInfo.CurrentCulture)
        End Sub

        ' PollHeartbeatTime column

        Private Function BuildPollTimeColumn() As GridDateTimeColumn
            Dim column As New GridDateTimeColumn()
            column.DataField = "PollHeartbeatTime"
            column.SortExpression = "PollHeartbeatTime"
            column.UniqueName = "PollHeartbeatTime"
            column.HeaderText = "Last Poll Time"
            column.DataType = GetType(DateTime)
            column.ItemStyle.Width = Unit.Pixel(175)
            column.HeaderStyle.Width = Unit.Pixel(175)
            column.FilterControlWidth = Unit.Pixel(140)
            column.AutoPostBackOnFilter = False
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ' BuildNo column

        Private Function BuildBuildNoColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildBuildNoTemplate, Nothing)
            column.UniqueName = "BuildNo"
            column.DataField = "BuildNo"
            column.SortExpression = "BuildNo"
            column.HeaderText = "Build No"
            column.HeaderStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = WebControls.HorizontalAlign.Left
            column.HeaderStyle.Width = Unit.Pixel(190)
            column.ItemStyle.Width = Unit.Pixel(190)
            Return column
        End Function

        Private Sub BuildBuildNoTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(2, 1)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbCrLf & "                ")
            literal.SetStaticString(1, " ")
            AddHandler literal.DataBinding, AddressOf BindBuildNo

            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
            parser.AddParsedSubObject(BuildUpgradeNotification())
            parser.AddParsedSubObject(CreateTemplateLiteral(vbCrLf & "            "))
        End Sub

        Private Sub BindBuildNo(sender As Object, e As EventArgs)
            Dim literal As DataBoundLiteralControl = DirectCast(sender, DataBoundLiteralControl)
            literal.SetDataBoundString(0, Convert.ToString(Eval("BuildNo"), CultureInfo.CurrentCulture))
        End Sub

        Private Function BuildUpgradeNotification() As HtmlGenericControl
            Dim notification As New HtmlGenericControl("div")
            notification.TemplateControl = Me
            notification.ID = "UpgradeNotifiction"
            notification.Visible = False
            SetAttribute(notification, "style", "float: right;")
            Dim parser As IParserAccessor = notification
            parser.AddParsedSubObject(New LiteralControl(" - Upgrade via Actions menu"))
            Return notification
        End Function

        ' HAMode column

        Private Function BuildHAModeColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildHAModeTemplate, Nothing)
            column.DataField = "HAMode"
            column.UniqueName = "HAMode"
            column.SortExpression = "HAMode"
            column.HeaderText = "HA Mode"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        Private Sub BuildHAModeTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            AddHandler literal.DataBinding, AddressOf BindHAMode
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub BindHAMode(sender As Object, e As EventArgs)
            BindEncodedField(DirectCast(sender, DataBoundLiteralControl), "HAMode")
        End Sub

        ' InstallPath column

        Private Function BuildInstallPathColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildInstallPathTemplate, Nothing)
            column.DataField = "InstallPath"
            column.UniqueName = "InstallPath"
            column.SortExpression = "InstallPath"
            column.HeaderText = "Install Path"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        Private Sub BuildInstallPathTemplate(container As Control)
            Dim literal As New DataBoundLiteralControl(1, 1)
            literal.TemplateControl = Me
            AddHandler literal.DataBinding, AddressOf BindInstallPath
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(literal)
        End Sub

        Private Sub BindInstallPath(sender As Object, e As EventArgs)
            BindEncodedField(DirectCast(sender, DataBoundLiteralControl), "InstallPath")
        End Sub

        ' Grid layout actions

        Private Function BuildGridActions() As HtmlGenericControl
            Dim actions As New HtmlGenericControl("div")
            GridActions = actions
            actions.ID = "GridActions"
            SetAttribute(actions, "style", "display:inline;")
            Dim parser As IParserAccessor = actions
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildGridActionsComboBox())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return actions
        End Function

        Private Function BuildGridActionsComboBox() As RadComboBox
            Dim comboBox As New RadComboBox()
            GridActionsComboBox = comboBox
            comboBox.ApplyStyleSheetSkin(Me)
            comboBox.ID = "GridActionsComboBox"
            comboBox.Skin = "Metro"
            comboBox.Width = Unit.Pixel(160)
            comboBox.AutoPostBack = True
            comboBox.OnClientSelectedIndexChanging = "GridActionsIndexChanging"

            Dim promptItem As New RadComboBoxItem()
            promptItem.ApplyStyleSheetSkin(Me)
            promptItem.Text = "Grid Layout Actions..."
            promptItem.Font.Italic = True
            comboBox.Items.Add(promptItem)

            comboBox.Items.Add(CreateGridActionItem("Save Grid Layout", "Save", "/images/black-save-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to 10 Records", "10", "/images/black-bars-10-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to 20 Records", "20", "/images/black-bars-20-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to 30 Records", "30", "/images/black-bars-30-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to 40 Records", "40", "/images/black-bars-40-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to 50 Records", "50", "/images/black-bars-50-16.png"))
            comboBox.Items.Add(CreateGridActionItem("Reset to All Records", "0", "/images/black-bars-all-16.png"))
            Return comboBox
        End Function

        Private Function CreateGridActionItem(text As String, value As String, imageUrl As String) As RadComboBoxItem
            Dim actionItem As New RadComboBoxItem()
            actionItem.ApplyStyleSheetSkin(Me)
            actionItem.Text = text
            actionItem.Value = value
            actionItem.ImageUrl = imageUrl
            Return actionItem
        End Function

    End Class

End Namespace
