Namespace Passwordstate

    Public Class Common

        ' The request goes on only where the session holds a signed-in user.
        Public Shared Sub QuerySessionStatus(path As String)
            ' Response.End stops the request here, so for a session with no user the caller's code
            ' after this call doesn't run and no page is sent.
            If String.IsNullOrEmpty(UserID()) Then HttpContext.Current.Response.End()
        End Sub

        Public Shared Function ReturnCSSStyling() As String
            Dim css = Setting("CSSStyling")
            ' Setting gives "" when the row is missing, so an absent or empty CSSStyling yields
            ' nothing rather than an empty style tag.
            Return If(css = "", "", "<style>" & css & "</style>")
        End Function

        ''' <summary>
        ''' Removes the excluded columns from the caller's own table, then writes one header line
        ''' and one line per row through tw, and ends the response. Clear runs first so that no page
        ''' output buffered earlier is sent with the file.
        ''' </summary>
        Public Shared Sub CreateCSVfile(byPassDisplaySensitive As Boolean, dt As DataTable, excludeColumns As String, columnMaxCount As String, columnPasswordList As String, columnPasswordText As String, columnNotesList As String, columnNotesText As String, impersonatingAccount As String, customDateColumns As String, customDateColumnsFormat As String, customHeaderText As String, customCellText As String, tw As IO.TextWriter, addDateTimeToFileName As Boolean, columnsToRename() As String)
            Dim response = HttpContext.Current.Response
            response.Clear()
            response.ContentType = "text/csv"
            ' For /admin/securitygroups/debugadsyncdata.aspx with the date added, this gives a
            ' name like debugadsyncdata_20261201_101500.csv, stamped by the server's local clock.
            response.AddHeader("Content-Disposition", "attachment; filename=" & IO.Path.GetFileNameWithoutExtension(HttpContext.Current.Request.Path) & If(addDateTimeToFileName, Now.ToString("_yyyyMMdd_HHmmss"), "") & ".csv")
            For Each name In excludeColumns.Split(","c)
                If dt.Columns.Contains(name.Trim()) Then dt.Columns.Remove(name.Trim())
            Next
            ' A column named in columnsToRename is renamed in the header row to its name spaced into words (DebugID: Debug ID).
            tw.WriteLine(String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) CSVField(If(columnsToRename.Contains(c.ColumnName), Regex.Replace(c.ColumnName, "(?<=[a-z])(?=[A-Z])", " "), c.ColumnName)))))
            For Each row As DataRow In dt.Rows
                tw.WriteLine(String.Join(",", row.ItemArray.Select(Function(value) CSVField(value.ToString()))))
            Next
            response.End()
        End Sub

        Private Shared Function CSVField(text As String) As String
            ' Only a field that holds a comma, a quote or a line break is quoted, with its quotes
            ' doubled: He said "hi" becomes "He said ""hi""". Plain text, and the empty text of
            ' DBNull, pass through unchanged.
            Return If(text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0, text, """" & text.Replace("""", """""") & """")
        End Function

    End Class

End Namespace
