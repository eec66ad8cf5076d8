Imports ESRI.ArcGIS.Geometry
Imports Xunit

''' <summary>PhotoGPX.ArcMap's PhotoClass, the library's own (PhotoGPX.ArcGlobe keeps a class of its own, tested in ImportTests).</summary>
Public Class PhotoClassTests
    <Fact>
    Public Sub PointIsProjectedFromDegreesAndThePosterStandsAheadAlongTheHeading()
        Dim folder = TestPlace.PhotoFolder()
        ' Looking north.
        Dim photo As New PhotoGPX.ArcMap.PhotoClass With {.PathFileName = IO.Path.Combine(folder, "photo1.jpg"),
                                                          .Latitude = 55.89697, .Longitude = 37.60347, .Height = 100, .Angle = 0}
        Dim sr As New SpatialReferenceEnvironment
        photo.DefineGeometry(True, sr.CreateGeographicCoordinateSystem(4326), sr.CreateProjectedCoordinateSystem(102113))
        Dim expected = Mercator(37.60347, 55.89697)
        Assert.Equal(expected(0), photo.CoordX, 3)
        Assert.Equal(expected(1), photo.CoordY, 3)
        Assert.Equal(100.0, photo.CoordZ)

        ' Looking north: the photo's quad is 20 north of the point, 10 wide from east to west, 7.5 high as the
        ' 80 x 60 photo's aspect keeps it; the grey quad stands 0.01 behind it.
        Dim poster = DirectCast(photo.DefineMulti(True, 20, 10), MultiPatch)
        Dim corners = poster.Points.Select(Function(c) {Math.Round(c.X - photo.CoordX, 6), Math.Round(c.Y - photo.CoordY, 6), Math.Round(c.Z, 6)}).ToList()
        Assert.Equal({5, 20, 107.5}, corners(0))
        Assert.Equal({5, 20, 100}, corners(1))
        Assert.Equal({-5, 20, 107.5}, corners(2))
        Assert.Equal({-5, 20, 100}, corners(3))
        Assert.Equal({5, 20.01, 107.5}, corners(4))
        Assert.NotEmpty(poster.Materials(0).TextureBytes)
        Assert.Empty(IO.Directory.GetFiles(folder, "__*"))
    End Sub

    <Fact>
    Public Sub HeadingsNameTheNearestCompassPointAndDegreesKeepTheirSign()
        Assert.Equal({"на северо-восток (30)", "на восток (80)", "на север (350)", "на север (360)"},
                     {30, 80, 350, 360}.Select(Function(a) New PhotoGPX.ArcMap.PhotoClass With {.Angle = a}.FormatAngle))
        Assert.Equal({"-37'30'0", "-0'30'0", "11'0'0"}, {-37.5, -0.5, 10.99999}.Select(Function(d) New PhotoGPX.ArcMap.PhotoClass With {.Longitude = d}.FormatLongitude))
    End Sub
End Class
