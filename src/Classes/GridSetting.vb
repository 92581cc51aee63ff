Namespace Passwordstate

    ' A grid's saved binding, per user, grid and screen resolution: "0" is all records (no paging), any other number the page size.
    Public Class GridSetting

        Public Shared Sub LoadGridSettings(gridName As String, screenResolution As String, grid As RadGrid)
            Dim table = Query("SELECT Binding FROM GridSettings WHERE UserID = @p0 AND GridName = @p1 AND ScreenResolution = @p2", UserID(), gridName, screenResolution)
            If table.Rows.Count = 0 Then Return
            Dim binding As String = table.Rows(0)(0)
            grid.AllowPaging = binding <> "0"
            If grid.AllowPaging Then grid.PageSize = binding
        End Sub

        Public Shared Sub SaveGridSettings(gridName As String, screenResolution As String, grid As RadGrid, binding As String)
            Query("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, Binding) VALUES (@p0, @p1, @p2, @p3)", UserID(), gridName, screenResolution, binding)
        End Sub

    End Class

End Namespace
