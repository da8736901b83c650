' Stand-in for Telerik's Telerik.Web.UI library: RadGrid as a plain HTML table on System.Web's controls,
' bound again on every request and paged through full postbacks. Only the members that the page uses.
Namespace Telerik.Web.UI

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer, IPostBackEventHandler

        Private _rowCount As Integer

        Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)
        Public Event ItemCommand(sender As Object, e As GridCommandEventArgs)

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Table)
        End Sub

        Public ReadOnly Property MasterTableView As New GridTableView()
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings()
        Public ReadOnly Property ClientSettings As New GridClientSettings()
        Public ReadOnly Property FilterMenu As New GridFilterMenu()
        Public Property DataSource As Object
        Public Property Skin As String
        ''' <summary>
        ''' AllowSorting, AutoGenerateColumns, ShowStatusBar and EnableLinqExpressions only hold
        ''' what is set: no sort links or status bar are rendered and no columns are built from the
        ''' data, unlike Telerik, where AutoGenerateColumns is true by default and makes a column
        ''' for each field.
        ''' </summary>
        Public Property AllowSorting As Boolean
        Public Property AutoGenerateColumns As Boolean
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                Return MasterTableView.Columns
            End Get
        End Property

        Public Property AllowPaging As Boolean
            Get
                Return If(ViewState("AllowPaging"), False)
            End Get
            Set(value As Boolean)
                ViewState("AllowPaging") = value
            End Set
        End Property

        Public Property PageSize As Integer
            Get
                Return If(ViewState("PageSize"), 10)
            End Get
            Set(value As Integer)
                ViewState("PageSize") = value
            End Set
        End Property

        Public Property CurrentPageIndex As Integer
            Get
                Return If(ViewState("CurrentPageIndex"), 0)
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        ' The page's Load has run by now, so the page has set up paging before the first bind.
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Rebind()
        End Sub

        ' Asks the page for the rows again and makes the items of the current page from them.
        Public Sub Rebind()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs())
            Controls.Clear()
            MasterTableView.DataKeyValues.Clear()
            Dim rows As New List(Of Object)
            Dim source As IEnumerable = If(TypeOf DataSource Is ComponentModel.IListSource, CType(DataSource, ComponentModel.IListSource).GetList(), DataSource)
            For Each row As Object In source
                rows.Add(row)
            Next
            _rowCount = rows.Count
            Dim first As Integer = If(AllowPaging, CurrentPageIndex * PageSize, 0)
            Dim count As Integer = If(AllowPaging, Math.Min(PageSize, rows.Count - first), rows.Count)
            For index As Integer = 0 To count - 1
                Dim item As New GridDataItem(MasterTableView, index, rows(first + index))
                Controls.Add(item)
                For Each column As GridColumn In Columns
                    Dim cell As New TableCell()
                    cell.Visible = column.Visible
                    cell.MergeStyle(column.ItemStyle)
                    item.Cells.Add(cell)
                    column.InitializeCell(cell, item)
                Next
                Dim keys As New Hashtable()
                For Each name As String In MasterTableView.DataKeyNames
                    keys(name) = DataBinder.Eval(item.DataItem, name)
                Next
                MasterTableView.DataKeyValues.Add(keys)
                item.DataBind()
                RaiseEvent ItemDataBound(Me, New GridItemEventArgs(item))
            Next
        End Sub

        ' A page-number link's postback carries the index of the page to show.
        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            CurrentPageIndex = CInt(eventArgument)
            Rebind()
        End Sub

        Protected Overrides Function OnBubbleEvent(source As Object, args As EventArgs) As Boolean
            If TypeOf args Is CommandEventArgs Then
                RaiseEvent ItemCommand(Me, New GridCommandEventArgs(CType(args, CommandEventArgs)))
                Return True
            End If
            Return False
        End Function

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            Dim shown As List(Of GridColumn) = Columns.FindAll(Function(column) column.Visible)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            For Each column As GridColumn In shown
                writer.RenderBeginTag(HtmlTextWriterTag.Th)
                writer.WriteEncodedText(column.HeaderText)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            RenderChildren(writer)

            Dim pageCount As Integer = If(AllowPaging, CInt(Math.Ceiling(_rowCount / PageSize)), 1)
            If pageCount > 1 Then
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                writer.AddAttribute(HtmlTextWriterAttribute.Colspan, shown.Count.ToString())
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                For pageIndex As Integer = 0 To pageCount - 1
                    If pageIndex = CurrentPageIndex Then
                        writer.RenderBeginTag(HtmlTextWriterTag.Span)
                    Else
                        writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, pageIndex.ToString()))
                        writer.RenderBeginTag(HtmlTextWriterTag.A)
                    End If
                    writer.Write(pageIndex + 1)
                    writer.RenderEndTag()
                    writer.Write(" ")
                Next
                writer.RenderEndTag()
                writer.RenderEndTag()
            End If
        End Sub
    End Class

    Public Class GridTableView
        Public ReadOnly Property Columns As New GridColumnCollection()
        ''' <summary>
        ''' PagerStyle.Mode is held, but RenderContents always draws plain numbered page links,
        ''' unlike Telerik, which draws the pager of the chosen mode.
        ''' </summary>
        Public ReadOnly Property PagerStyle As New GridPagerStyle()
        Public ReadOnly Property DataKeyValues As New List(Of Hashtable)
        Public Property DataKeyNames As String() = {}
        ''' <summary>
        ''' ClientDataKeyNames is not sent to the browser here, unlike Telerik, which makes those
        ''' keys' values available to client script; AllowFilteringByColumn renders no filter row
        ''' either.
        ''' </summary>
        Public Property ClientDataKeyNames As String()
        Public Property AllowFilteringByColumn As Boolean
    End Class

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)

        Public Function FindByUniqueName(uniqueName As String) As GridColumn
            Return Find(Function(column) column.UniqueName = uniqueName)
        End Function
    End Class

    Public MustInherit Class GridColumn
        Public Property UniqueName As String
        Public Property HeaderText As String
        Public Property DataField As String
        Public Property SortExpression As String
        Public Property DataType As Type
        Public Property Visible As Boolean = True
        Public Property AllowFiltering As Boolean = True
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction
        ''' <summary>
        ''' HeaderStyle is never applied: header cells carry only HeaderText, unlike Telerik, which
        ''' styles them with it.
        ''' </summary>
        Public ReadOnly Property HeaderStyle As New TableItemStyle()
        Public ReadOnly Property ItemStyle As New TableItemStyle()

        ' Fills this column's cell of a new item, before the item is bound.
        Friend MustOverride Sub InitializeCell(cell As TableCell, item As GridDataItem)
    End Class

    Public Class GridTemplateColumn
        Inherits GridColumn

        Public Property ItemTemplate As ITemplate

        Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
            ItemTemplate.InstantiateIn(cell)
        End Sub
    End Class

    Public Class GridBoundColumn
        Inherits GridColumn

        Public Property DataFormatString As String = "{0}"
        Public Property FilterControlWidth As Unit

        ' The field's value is written through DataFormatString as it stands when the item is bound.
        Friend Overrides Sub InitializeCell(cell As TableCell, item As GridDataItem)
            AddHandler cell.DataBinding, Sub() cell.Text = String.Format(DataFormatString, DataBinder.Eval(item.DataItem, DataField))
        End Sub
    End Class

    Public Class GridDateTimeColumn
        Inherits GridBoundColumn
    End Class

    ' A row of the grid; its ID comes from its index on the page, so a postback finds the same row again.
    Public MustInherit Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Friend Sub New(ownerTableView As GridTableView, itemIndex As Integer, dataItem As Object)
            Me.OwnerTableView = ownerTableView
            Me.ItemIndex = itemIndex
            Me.DataItem = dataItem
            ID = "i" & itemIndex
        End Sub

        Public ReadOnly Property OwnerTableView As GridTableView
        Public ReadOnly Property ItemIndex As Integer Implements IDataItemContainer.DataItemIndex, IDataItemContainer.DisplayIndex
        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
    End Class

    Public Class GridDataItem
        Inherits GridItem

        Friend Sub New(ownerTableView As GridTableView, itemIndex As Integer, dataItem As Object)
            MyBase.New(ownerTableView, itemIndex, dataItem)
        End Sub

        Default Public ReadOnly Property Item(uniqueName As String) As TableCell
            Get
                Return Cells(OwnerTableView.Columns.IndexOf(OwnerTableView.Columns.FindByUniqueName(uniqueName)))
            End Get
        End Property
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs

        Public Sub New(item As GridItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As GridItem
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(e As CommandEventArgs)
            MyBase.New(e)
        End Sub
    End Class

End Namespace
