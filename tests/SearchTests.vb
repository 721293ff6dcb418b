Imports Xunit

<Collection("Program")>
Public Class SearchTests
    Private ReadOnly window As GEtScreen.Form7 = Program.OpenSearchWindow()

    ''' <summary>
    ''' Joins the name column of every grid row, so that whole pages can be compared as one string.
    ''' </summary>
    Private Function Names() As String
        Return String.Join(" ", window.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(row) row.Cells(1).Value))
    End Function

    <Fact>
    Public Sub TwoKeywordsFindPlacesWithBothAndPageThroughThem()
        ' Both keywords must appear in the name or the address, and 23 matches at ten a page make
        ' three pages, shown as current/total.
        Program.Search(window, "北京 区")
        Assert.Equal("1/3", window.Label2.Text)
        Assert.Equal("合计找到地名数量：23", window.ToolStripStatusLabel1.Text)
        Assert.Equal(10, window.DataGridView1.Rows.Count)
        Assert.Equal(New Object() {"北京", "天安门", 116.3975, 39.9087, "北京市东城区东长安街"}, window.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(cell) cell.Value))
        Dim firstPage As String = Names()

        window.Button4.PerformClick()
        Assert.Equal("2/3", window.Label2.Text)
        Assert.Equal(10, window.DataGridView1.Rows.Count)
        Assert.NotEqual(firstPage, Names())
        window.Button4.PerformClick()
        ' A click on the last page leaves it at 3/3, which holds the remaining 23 − 20 = 3 places.
        window.Button4.PerformClick()
        Assert.Equal("3/3", window.Label2.Text)
        Assert.Equal("北京南站 首都国际机场 布达拉宫", Names())

        window.Button3.PerformClick()
        window.Button3.PerformClick()
        ' Going back stops at page 1, which shows the same rows as when it was first loaded.
        window.Button3.PerformClick()
        Assert.Equal("1/3", window.Label2.Text)
        Assert.Equal(firstPage, Names())
    End Sub

    <Fact>
    Public Sub TraditionalInputFindsSimplifiedPlace()
        ' The search text is turned into Simplified Chinese before the query, so 天安門 matches both
        ' 天安门 places.
        Program.Search(window, "天安門")
        Assert.Equal("天安门 天安门广场", Names())
    End Sub

    <Fact>
    Public Sub PagingBeforeSearchEmptyBoxAndNoMatchAreReported()
        ' Paging before any search, with an empty box, gives the empty-box message, and a lone
        ' space later counts as empty too.
        window.Button4.PerformClick()
        Assert.Equal("请输入要搜索的地名", window.ToolStripStatusLabel1.Text)
        Program.Search(window, "火星")
        Assert.Equal("未搜索到""火星""", window.ToolStripStatusLabel1.Text)
        Program.Search(window, " ")
        Assert.Equal("请输入要搜索的地名", window.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub UnreachableSiteIsReportedWhenSearchingAndPaging()
        Program.Search(window, "北京")
        Dim searchSite As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        ' With nothing listening on this port every request fails, and Finally restores the proxy
        ' so later tests in the shared collection still reach the site.
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & Program.FreePort())
        Try
            window.Button4.PerformClick()
            Assert.Equal("无法连接网络，请稍候再试", window.ToolStripStatusLabel1.Text)
            window.ToolStripStatusLabel1.Text = ""
            Program.Search(window, "天安门")
            Assert.Equal("无法连接网络，请稍候再试", window.ToolStripStatusLabel1.Text)
            ' The failed search keeps the ten 北京 rows already in the grid.
            Assert.Equal(10, window.DataGridView1.Rows.Count)
        Finally
            Net.WebRequest.DefaultWebProxy = searchSite
        End Try
    End Sub
End Class
