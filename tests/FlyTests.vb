Imports Xunit

<Collection("Program")>
Public Class FlyTests
    ''' <summary>
    ''' xUnit makes a new instance per test, so each test opens its own search window with its own
    ''' paging state.
    ''' </summary>
    Private ReadOnly window As GEtScreen.Form7 = Program.OpenSearchWindow()

    Private Function FlyTo(ByVal place As String) As EARTHLib.CameraInfoGE
        ' A fresh application per flight means the camera and the single temporary place checked
        ' later come only from this flight.
        Program.Form1.khapp = New EARTHLib.ApplicationGE
        Program.Search(window, place)
        window.Button2.PerformClick()
        Return Program.Form1.khapp.GetCamera(1)
    End Function

    <Fact>
    Public Sub FlyNearCalibrationPointsTakesTheNearerOffsetsAndClearHidesThePlace()
        Dim camera As EARTHLib.CameraInfoGE = FlyTo("天安门")
        '北京 (-0.006242, -0.001403) is nearer than 天津, which also lies within a degree
        Assert.Equal(116.391258, camera.FocusPointLongitude, 6)
        ' 天安门 comes back from the search site at 116.3975, 39.9087, and adding the 北京 offsets
        ' gives 116.391258 and 39.907297.
        Assert.Equal(39.907297, camera.FocusPointLatitude, 6)
        Assert.Equal(3000, camera.Range)
        ' The flight also writes GESearchPlace.kml into Form1.startpath, with the place name and
        ' longitude,latitude,0 as coordinates.
        Dim kml As String = IO.File.ReadAllText(IO.Path.Combine(Program.Form1.startpath, "GESearchPlace.kml"))
        Assert.Contains("<name>天安门</name>", kml)
        Assert.Contains("<coordinates>116.391258,39.907297,0</coordinates>", kml)

        ' Button5 hides the place loaded from the KML under the name GEtSearchPlace, and Single
        ' fails if more than one place was loaded.
        window.Button5.PerformClick()
        Dim place As EARTHLib.FeatureGE = Program.Form1.khapp.GetTemporaryPlaces.GetChildren.Single()
        Assert.Equal("GEtSearchPlace", place.Name)
        Assert.Equal(0, place.Visibility)
    End Sub

    <Fact>
    Public Sub FlyFarFromEveryCalibrationPointUsesTheFallback()
        Dim camera As EARTHLib.CameraInfoGE = FlyTo("红山公园")
        ' For example, cos(−29.3865°) ≈ 0.8713, so the longitude is 87.6135 − 0.0871 + 0.094 ≈
        ' 87.6204 and the latitude is 43.8027 − 0.0004 × 7.8027 ≈ 43.7996.
        Assert.Equal(87.6135 - Math.Cos((87.6135 - 117) * Math.PI / 180) / 10 + 0.094, camera.FocusPointLongitude, 6)
        Assert.Equal(43.8027 - 0.0004 * (43.8027 - 36), camera.FocusPointLatitude, 6)
    End Sub

    <Fact>
    Public Sub FlyBeforeSearchAsksForOne()
        window.Button2.PerformClick()
        Assert.Equal("请先进行地名搜索", window.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub LoaderSkipsLinesWithoutCommaAndDefaultsCityAndNumbers()
        ' The file has one line without a comma, which is dropped, and one with an empty city and
        ' a non-numeric latitude, which is kept with defaults.
        Dim folder As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        IO.File.WriteAllLines(IO.Path.Combine(folder, "adjustcoord.txt"), {"no comma", "x,,116.4,north,-0.006,-0.001"})
        Dim table As DataTable = Program.OpenSearchWindow(folder).TabLonLa
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal(New Object() {0, "未知地点", 116.4D, 0D, -0.006D, -0.001D, 0}, table.Rows(0).ItemArray)
    End Sub
End Class
