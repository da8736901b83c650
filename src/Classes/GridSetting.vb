Namespace Passwordstate

    ' A grid's page size, kept for each user, grid and screen resolution; "0" means no paging.
    Public Class GridSetting

        Public Shared Sub SaveGridSettings(GridName As String, ScreenResolution As String, Grid As Telerik.Web.UI.RadGrid, PageSize As String)
            Database.Query("INSERT OR REPLACE INTO GridSettings (UserID, GridName, ScreenResolution, PageSize) VALUES (@p0, @p1, @p2, @p3)",
                           HttpContext.Current.Session("UserID"), GridName, ScreenResolution, PageSize)
        End Sub

        ' With nothing stored the grid keeps its own paging.
        Public Shared Sub LoadGridSettings(GridName As String, ScreenResolution As String, Grid As Telerik.Web.UI.RadGrid)
            Dim settings As DataTable = Database.Query("SELECT PageSize FROM GridSettings WHERE UserID = @p0 AND GridName = @p1 AND ScreenResolution = @p2",
                                                       HttpContext.Current.Session("UserID"), GridName, ScreenResolution)
            If settings.Rows.Count = 0 Then Return
            Dim PageSize As Integer = settings.Rows(0)("PageSize")
            Grid.AllowPaging = PageSize <> 0
            If PageSize <> 0 Then Grid.PageSize = PageSize
        End Sub

    End Class

End Namespace
