Imports Xunit

<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub MainWindowButtonOpensSearchWindow()
        ' Button1 on the main window shows the search window, titled for place-name search in
        ' mainland China.
        Dim window As GEtScreen.Form7 = Program.OpenSearchWindow()
        Assert.True(window.Visible)
        Assert.Equal("地名搜索-中国大陆", window.Text)
    End Sub
End Class
