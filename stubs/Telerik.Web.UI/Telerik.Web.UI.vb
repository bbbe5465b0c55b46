' Stand-in for Telerik UI for ASP.NET AJAX, a commercial library that no registry serves: only what the
' bad-passwords page uses, under Telerik's names, working with full postbacks in place of AJAX.
Namespace Telerik.Web
Public Class SkinRegistrar
    Public Shared Function GetWebResourceUrl(page As Page, type As Type, name As String) As String
        Return page.ClientScript.GetWebResourceUrl(type, name)
    End Function
End Class
End Namespace

Namespace Telerik.Web.UI
' Takes the markup's attributes that only style the browser side.
Public Class ClientAttributes
    Implements IAttributeAccessor
    ''' <summary>
    ''' Markup attributes that match no property arrive here and are discarded, so settings that
    ''' Telerik's own grid, column and menu classes act on have no effect in this stub.
    ''' </summary>
    Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
        Return Nothing
    End Function
    Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
    End Sub
End Class

Public Class GridGroupingSettings
    Public Property CaseSensitive As Boolean = True
End Class

Public Class GridTableView
    Inherits ClientAttributes
    <TypeConverter(GetType(StringArrayConverter))>
    Public Property DataKeyNames As String() = {}
    Public ReadOnly Property Columns As New List(Of GridTemplateColumn)
End Class

Public Class GridTemplateColumn
    Inherits ClientAttributes
    Public Property DataField As String
    Public Property SortExpression As String
    Public Property HeaderText As String
    Public Property Visible As Boolean = True
    Public Property AllowFiltering As Boolean = True
    Public Property ItemTemplate As ITemplate
End Class

Public Class GridItem
    Inherits TableRow
    Implements INamingContainer
    Public Property DataItem As Object
End Class

Public Class GridDataItem
    Inherits GridItem
    Friend ReadOnly DataKeyValues As New Hashtable
    Public Function GetDataKeyValue(keyName As String) As Object
        Return DataKeyValues(keyName)
    End Function
End Class

Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
End Class

<ParseChildren(True)>
Public Class RadGrid
    Inherits Panel
    Implements INamingContainer, IPostBackEventHandler
    Public Event NeedDataSource As EventHandler(Of GridNeedDataSourceEventArgs)
    Public Property DataSource As Object
    Public Property AllowPaging As Boolean
    Public Property AllowSorting As Boolean
    Public Property AllowFilteringByColumn As Boolean
    Public Property PageSize As Integer = 10
    Public Property CurrentPageIndex As Integer
    Public ReadOnly Property MasterTableView As New GridTableView
    Public ReadOnly Property GroupingSettings As New GridGroupingSettings
    Public Property ClientSettings As ITemplate
    Public Property FilterMenu As ITemplate
    Private SortExpression As String
    Private SortDescending As Boolean
    Private ItemCount As Integer

    ''' <summary>
    ''' This stub only marks the child controls to be built again, so NeedDataSource fires later
    ''' when they are next created; Telerik's Rebind raises NeedDataSource and binds straight away.
    ''' </summary>
    Public Sub Rebind()
        ChildControlsCreated = False
    End Sub

    Private Function Shown() As IEnumerable(Of GridTemplateColumn)
        Return MasterTableView.Columns.Where(Function(c) c.Visible)
    End Function

    ' The name of the column's filter box, or Nothing where it has none.
    Private Function FilterName(column As GridTemplateColumn) As String
        Return If(AllowFilteringByColumn AndAlso column.Visible AndAlso column.AllowFiltering AndAlso column.DataField <> "", UniqueID & "$" & column.DataField, Nothing)
    End Function

    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
        Dim rows = DirectCast(If(TryCast(DataSource, IListSource)?.GetList(), DataSource), IEnumerable).Cast(Of Object)()
        For Each column In MasterTableView.Columns
            Dim filter = Page.Request.Form(FilterName(column))
            If filter <> "" Then rows = rows.Where(Function(r) DataBinder.Eval(r, column.DataField, "{0}").IndexOf(filter, If(GroupingSettings.CaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)) >= 0)
        Next
        If SortExpression <> "" Then rows = If(SortDescending, rows.OrderByDescending(Function(r) DataBinder.Eval(r, SortExpression)), rows.OrderBy(Function(r) DataBinder.Eval(r, SortExpression)))
        Dim list = rows.ToList()
        ItemCount = list.Count
        If AllowPaging Then
            CurrentPageIndex = Math.Min(CurrentPageIndex, (ItemCount - 1) \ PageSize)
            list = list.Skip(CurrentPageIndex * PageSize).Take(PageSize).ToList()
        End If
        For Each dataItem In list
            Dim item As New GridDataItem With {.ID = "i" & Controls.Count, .DataItem = dataItem}
            For Each key In MasterTableView.DataKeyNames
                item.DataKeyValues(key) = DataBinder.Eval(dataItem, key)
            Next
            For Each column In Shown()
                Dim cell As New TableCell
                column.ItemTemplate?.InstantiateIn(cell)
                item.Cells.Add(cell)
            Next
            Controls.Add(item)
            item.DataBind()
        Next
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        writer.Write("<table><tr>")
        For Each column In Shown()
            writer.Write(If(AllowSorting AndAlso column.SortExpression <> "", String.Format("<th><a href=""{0}"">{1}</a></th>", Page.ClientScript.GetPostBackClientHyperlink(Me, "Sort$" & column.SortExpression), column.HeaderText), "<th>" & column.HeaderText & "</th>"))
        Next
        writer.Write("</tr>")
        If AllowFilteringByColumn Then
            writer.Write("<tr>")
            For Each column In Shown()
                Dim name = FilterName(column)
                writer.Write("<th>")
                If name IsNot Nothing Then writer.Write("<input name=""{0}"" value=""{1}"" onchange=""{2}"" />", name, HttpUtility.HtmlAttributeEncode(Page.Request.Form(name)), Page.ClientScript.GetPostBackEventReference(Me, "Page$0"))
                writer.Write("</th>")
            Next
            writer.Write("</tr>")
        End If
        RenderChildren(writer)
        If AllowPaging Then
            Dim pageCount = Math.Max(1, (ItemCount + PageSize - 1) \ PageSize)
            writer.Write("<tr><td colspan=""{0}"">Page {1} of {2}:", Shown().Count, CurrentPageIndex + 1, pageCount)
            For i = 0 To pageCount - 1
                writer.Write(" <a href=""{0}"">{1}</a>", Page.ClientScript.GetPostBackClientHyperlink(Me, "Page$" & i), i + 1)
            Next
            writer.Write("</td></tr>")
        End If
        writer.Write("</table>")
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim command = eventArgument.Split("$"c)
        If command(0) = "Page" Then
            CurrentPageIndex = command(1)
        Else
            SortDescending = SortExpression = command(1) AndAlso Not SortDescending
            SortExpression = command(1)
        End If
        Rebind()
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Return New Object() {MyBase.SaveViewState(), AllowPaging, PageSize, CurrentPageIndex, SortExpression, SortDescending}
    End Function

    Protected Overrides Sub LoadViewState(savedState As Object)
        Dim state = DirectCast(savedState, Object())
        MyBase.LoadViewState(state(0))
        AllowPaging = state(1) : PageSize = state(2) : CurrentPageIndex = state(3) : SortExpression = state(4) : SortDescending = state(5)
    End Sub
End Class

Public Class ControlItem
    Inherits ClientAttributes
    Public Property Text As String
    Public Property Value As String
End Class

<ParseChildren(True)>
Public Class RadMenuItem
    Inherits ControlItem
    Public ReadOnly Property Items As New List(Of RadMenuItem)
End Class

Public Class RadComboBoxItem
    Inherits ControlItem
End Class

Public Class RadMenuEventArgs
    Inherits EventArgs
    Public Property Item As RadMenuItem
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
    Public Property Value As String
End Class

' Shows every item that has a text as a link that raises ItemClick.
<ParseChildren(True)>
Public Class RadMenu
    Inherits WebControl
    Implements IPostBackEventHandler
    Public Event ItemClick As EventHandler(Of RadMenuEventArgs)
    Public ReadOnly Property Items As New List(Of RadMenuItem)
    Public ReadOnly Property ExpandAnimation As New ClientAttributes
    Public ReadOnly Property CollapseAnimation As New ClientAttributes

    Private Shared Function AllItems(items As List(Of RadMenuItem)) As List(Of RadMenuItem)
        Dim all As New List(Of RadMenuItem)
        For Each item In items
            all.Add(item)
            all.AddRange(AllItems(item.Items))
        Next
        Return all
    End Function

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        Dim all = AllItems(Items)
        For i = 0 To all.Count - 1
            If all(i).Text <> "" Then writer.Write("<a href=""{0}"">{1}</a>", Page.ClientScript.GetPostBackClientHyperlink(Me, i), HttpUtility.HtmlEncode(all(i).Text))
        Next
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent ItemClick(Me, New RadMenuEventArgs With {.Item = AllItems(Items)(eventArgument)})
    End Sub
End Class

' A drop-down list whose change posts back the index of the item chosen.
<ParseChildren(True)>
Public Class RadComboBox
    Inherits WebControl
    Implements IPostBackEventHandler
    Public Event SelectedIndexChanged As EventHandler(Of RadComboBoxSelectedIndexChangedEventArgs)
    Public Property AutoPostBack As Boolean
    Public ReadOnly Property Items As New List(Of RadComboBoxItem)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Select)
    End Sub

    Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
        MyBase.AddAttributesToRender(writer)
        If AutoPostBack Then writer.AddAttribute("onchange", Page.ClientScript.GetPostBackEventReference(Me, "").Replace("''", "this.selectedIndex"))
    End Sub

    Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
        For Each item In Items
            writer.Write("<option>{0}</option>", HttpUtility.HtmlEncode(item.Text))
        Next
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs With {.Value = Items(eventArgument).Value})
    End Sub
End Class

' Renders nothing: full postbacks need no AJAX settings.
<ParseChildren(False)>
Public Class RadAjaxManager
    Inherits WebControl
    Protected Overrides Sub Render(writer As HtmlTextWriter)
    End Sub
End Class

' Renders nothing as well: full postbacks need no script.
Public Class RadScriptManager
    Inherits RadAjaxManager
End Class

Public Class RadAjaxPanel
    Inherits Panel
End Class

Public Class RadCodeBlock
    Inherits Control
End Class
End Namespace
