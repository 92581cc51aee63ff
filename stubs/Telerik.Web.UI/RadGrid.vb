' Stand-in for Telerik's RadGrid: a GridView that asks the page for its rows (NeedDataSource), and pages, sorts and filters them itself.
Namespace Telerik.Web.UI

    Public Class RadGrid
        Inherits GridView
        ''' <summary>
        ''' Only these ten functions filter in this stub. Between, NotBetween and the empty and null
        ''' tests stay in the menu but add no condition, whereas Telerik's RadGrid applies them.
        ''' </summary>
        Private Shared ReadOnly FilterFormats As New Dictionary(Of String, String) From {
            {"Contains", "{0} LIKE '*{1}*'"}, {"DoesNotContain", "{0} NOT LIKE '*{1}*'"}, {"StartsWith", "{0} LIKE '{1}*'"}, {"EndsWith", "{0} LIKE '*{1}'"},
            {"EqualTo", "[{3}] = '{2}'"}, {"NotEqualTo", "[{3}] <> '{2}'"}, {"GreaterThan", "[{3}] > '{2}'"}, {"LessThan", "[{3}] < '{2}'"},
            {"GreaterThanOrEqualTo", "[{3}] >= '{2}'"}, {"LessThanOrEqualTo", "[{3}] <= '{2}'"}}
        Private Bound As Boolean
        Public ReadOnly Property MasterTableView As New GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu
        Public Property AllowFilteringByColumn As Boolean
        Public Event NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs)

        Public Sub New()
            ShowHeaderWhenEmpty = True
            For Each name In Split("NoFilter Contains DoesNotContain StartsWith EndsWith EqualTo NotEqualTo GreaterThan LessThan GreaterThanOrEqualTo LessThanOrEqualTo Between NotBetween IsEmpty NotIsEmpty IsNull NotIsNull Custom")
                FilterMenu.Items.Add(New ListItem(name))
            Next
        End Sub

        Public Property CurrentPageIndex As Integer
            Get
                Return PageIndex
            End Get
            Set(value As Integer)
                PageIndex = value
            End Set
        End Property

        Public Sub Rebind()
            Bound = True
            Dim conditions As New List(Of String)
            For i = 0 To Columns.Count - 1
                Dim column As GridTemplateColumn = Columns(i)
                If HeaderRow IsNot Nothing AndAlso AllowFilteringByColumn Then
                    ViewState("Filter" & i) = CType(HeaderRow.FindControl("Filter" & i), TextBox).Text
                    ViewState("Function" & i) = CType(HeaderRow.FindControl("Function" & i), DropDownList).SelectedValue
                End If
                Dim value As String = If(ViewState("Filter" & i), "")
                Dim format As String = If(ViewState("Function" & i), column.CurrentFilterFunction)
                If value <> "" AndAlso FilterFormats.ContainsKey(format) Then
                    conditions.Add(String.Format(FilterFormats(format), "Convert([" & column.DataField & "], 'System.String')", Regex.Replace(value, "[\[\]*%]", "[$0]").Replace("'", "''"), value.Replace("'", "''"), column.DataField))
                End If
            Next
            ' NeedDataSource is raised on every Rebind, and at the latest in PreRender. The
            ' handler must set DataSource to a DataTable, whereas Telerik's RadGrid also takes
            ' lists and other enumerables.
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            Dim table As DataTable = DataSource
            table.CaseSensitive = GroupingSettings.CaseSensitive
            table.DefaultView.RowFilter = String.Join(" AND ", conditions)
            table.DefaultView.Sort = ViewState("Sort")
            DataSource = table.DefaultView
            DataBind()
        End Sub

        Protected Overrides Sub OnInit(e As EventArgs)
            For Each column In MasterTableView.Columns
                Columns.Add(column)
            Next
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            If Not Bound Then Rebind()
            MyBase.OnPreRender(e)
        End Sub

        Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
            PageIndex = e.NewPageIndex
        End Sub

        ' A second click on the same column reverses the order.
        Protected Overrides Sub OnSorting(e As GridViewSortEventArgs)
            ' Here sorting only toggles between ascending and descending. Telerik's RadGrid, with
            ' its default natural sort, clears the sort on a third click.
            ViewState("Sort") = e.SortExpression & If(ViewState("Sort") = e.SortExpression, " DESC", "")
        End Sub

        ' Each column's header gets a filter box and the choice of the filter menu's functions.
        Protected Overrides Sub OnRowCreated(e As GridViewRowEventArgs)
            If AllowFilteringByColumn AndAlso e.Row.RowType = DataControlRowType.Header Then
                For i = 0 To Columns.Count - 1
                    Dim column As GridTemplateColumn = Columns(i)
                    Dim functions As New DropDownList With {.ID = "Function" & i, .AutoPostBack = True}
                    For Each item In FilterMenu.Items
                        functions.Items.Add(item.Text)
                    Next
                    functions.SelectedValue = If(ViewState("Function" & i), column.CurrentFilterFunction)
                    e.Row.Cells(i).Controls.Add(New LiteralControl("<br />"))
                    e.Row.Cells(i).Controls.Add(New TextBox With {.ID = "Filter" & i, .Width = column.FilterControlWidth, .AutoPostBack = column.AutoPostBackOnFilter, .Text = ViewState("Filter" & i)})
                    e.Row.Cells(i).Controls.Add(functions)
                Next
            End If
            MyBase.OnRowCreated(e)
        End Sub

        ' The pager: previous, the page numbers, next.
        Protected Overrides Sub InitializePager(row As GridViewRow, columnSpan As Integer, pagedDataSource As PagedDataSource)
            Dim cell As New TableCell With {.ColumnSpan = columnSpan}
            row.Cells.Add(cell)
            cell.Controls.Add(New LinkButton With {.Text = "&lt;", .CommandName = "Page", .CommandArgument = "Prev", .Enabled = PageIndex > 0})
            For i = 1 To pagedDataSource.PageCount
                cell.Controls.Add(New LinkButton With {.Text = " " & i & " ", .CommandName = "Page", .CommandArgument = i, .Enabled = i <> PageIndex + 1})
            Next
            cell.Controls.Add(New LinkButton With {.Text = "&gt;", .CommandName = "Page", .CommandArgument = "Next", .Enabled = PageIndex < pagedDataSource.PageCount - 1})
        End Sub
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridTemplateColumn
        Inherits TemplateField
        Public Property DataField As String
        Public Property UniqueName As String
        Public Property DataType As String
        Public Property CurrentFilterFunction As String = "NoFilter"
        Public Property AutoPostBackOnFilter As Boolean
        Public Property FilterControlWidth As Unit
    End Class

    Public Class GridDateTimeColumn
        Inherits GridTemplateColumn

        Public Overrides Sub InitializeCell(cell As DataControlFieldCell, cellType As DataControlCellType, rowState As DataControlRowState, rowIndex As Integer)
            MyBase.InitializeCell(cell, cellType, rowState, rowIndex)
            If cellType = DataControlCellType.DataCell Then AddHandler cell.DataBinding, Sub() cell.Text = DataBinder.Eval(cell.NamingContainer, "DataItem." & DataField).ToString()
        End Sub
    End Class

    Public Class GridTableView
        Inherits ClientSetting
        Public ReadOnly Property Columns As New List(Of GridTemplateColumn)
        Public ReadOnly Property PagerStyle As New ClientSetting
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    Public Class GridClientSettings
        Inherits ClientSetting
        Public ReadOnly Property Selecting As New ClientSetting
        Public ReadOnly Property Resizing As New ClientSetting
    End Class

    Public Class GridFilterMenu
        Inherits ClientSetting
        Public ReadOnly Property CollapseAnimation As New ClientSetting
        Public ReadOnly Property Items As New List(Of ListItem)
    End Class

End Namespace
