' Example for the two libraries: starts My's add-in entry point as a host would, then uses
' PhotoGPX.ArcMap's PhotoClass on a photo (the first argument) and its SettingClass.
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.Geometry
Imports PhotoGPX.ArcMap

Module Example
    Sub Main(ByVal args As String())
        ' My: the first entry point started becomes the manager that holds the hook.
        Dim entry As New Global.My.Internal.AddInStartupObject
        Console.WriteLine("Entry point is the manager: " & entry.HostInitialize(New GMxApplication) & ", " & (Global.My.Internal.AddInStartupObject.GetThis() Is entry))

        ' PhotoGPX.ArcMap: a photo taken at 55.89697 N, 37.60347 E, looking east.
        Dim photo As New PhotoClass With {.PathFileName = If(args.Length > 0, args(0), "photo.jpg"), .DateCreate = #8/25/2014 10:00:00 AM#,
                                          .Latitude = 55.89697, .Longitude = 37.60347, .Height = 150.5, .Angle = 90}
        Dim sr As New SpatialReferenceEnvironment
        photo.DefineGeometry(True, sr.CreateGeographicCoordinateSystem(4326), sr.CreateProjectedCoordinateSystem(102113))
        Console.WriteLine("Web Mercator: X {0:F1}, Y {1:F1}, Z {2}", photo.CoordX, photo.CoordY, photo.CoordZ)
        Console.WriteLine("{0} | {1} | {2} | {3}", photo.FormatDateCreate, photo.FormatLatitude, photo.FormatLongitude, photo.FormatAngle)
        If IO.File.Exists(photo.PathFileName) Then
            Dim poster = DirectCast(photo.DefineMulti(True, 20, 10), MultiPatch)
            Console.WriteLine("Poster: {0} points, first corner X {1:F1}, Y {2:F1}, Z {3:F1}", poster.Points.Length, poster.Points(0).X, poster.Points(0).Y, poster.Points(0).Z)
        End If

        Dim setting As New SettingClass
        setting.ReadSetting()
        Console.WriteLine("Settings: photo folder '{0}', view distance {1}, globe opens points {2}", setting.DirectoryPhoto, setting.ViewDistance, setting.OpenGlobe.IsPoint)
    End Sub
End Module
