Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports PhotoGPX.ArcGlobe
Imports Xunit

''' <summary>
''' Each test imports a fresh copy of the test photos into a new folder, so no test depends on a
''' geodatabase left by another test.
''' </summary>
Public Class ImportTests
    ''' <summary>
    ''' Single throws unless exactly one feature carries the file name in Файл2, so a missing or
    ''' duplicated photo row fails the test here.
    ''' </summary>
    Private Shared Function Row(ByVal fc As FeatureClass, ByVal file As String) As Feature
        Return fc.Features.Single(Function(f) CStr(f.Value(fc.Fields.FindField("Файл2"))) = file)
    End Function

    <Fact>
    Public Sub ImportMakesAPhotoGeodatabaseAndPutsItOnTheGlobe()
        Dim folder = TestPlace.PhotoFolder()
        ' Settings are loaded only after PhotoFolder has run Prepare, which points XDG_CONFIG_HOME
        ' at this run's own config folder.
        varAddIn.LoadSetting()
        Dim app = NewApp()
        Dim progress As New List(Of String)
        Dim bar = DirectCast(app.StatusBar.ProgressBar, StepProgressor)
        ' Each Changed event records the bar's message only the first time it appears, so progress
        ' ends up as the distinct messages in the order they were shown.
        AddHandler bar.Changed, Sub() If Not progress.Contains(bar.Message) Then progress.Add(bar.Message)
        ' The scan label is copied inside the answer, because the dialog has closed by the time
        ' MasterImport returns.
        Dim scan As String = Nothing
        Dim answerImport = Function(form As Form)
                               Dim d = DirectCast(form, dialogImport)
                               d.edCatalog.Text = folder
                               ' RefreshControl runs after the folder is typed so that laScan
                               ' counts the photos of this folder before the text is captured.
                               d.RefreshControl()
                               scan = d.laScan.Text
                               d.rbGDBPhoto.Checked = True
                               d.rbImageBlob.Checked = True
                               d.ckMakeMultipatch.Checked = True
                               d.nudViewDistance.Value = 20
                               d.nudViewWidth.Value = 10
                               d.rbZSupport.Checked = True
                               ' The answer clicks OK itself; Dialogs sets the returned result
                               ' only if the form is still visible afterwards.
                               d.OK_Button.PerformClick()
                               Return DialogResult.OK
                           End Function
        Dim answerOpen = Function(form As Form)
                             Dim d = DirectCast(form, dialogOpen)
                             d.ckPoint.Checked = True
                             d.cbPoint.SelectedIndex = 0
                             d.ckMulti.Checked = True
                             d.rbMapZoom.Checked = True
                             Return DialogResult.OK
                         End Function

        ' Dialogs answers modal forms in the order they open, so the import dialog must come
        ' before the open dialog, as the Seen titles then check.
        Using dialogs As New Dialogs(answerImport, answerOpen)
            module_Import.MasterImport(app)
            Assert.Equal({"Импорт данных", "Открытие фотографий"}, dialogs.Seen)
        End Using

        ' The folder holds four photos, and three of them carry GPS tags.
        Assert.Equal("Всего фотографий: 4. Фотографий с координатами: 3", scan)
        Assert.Equal(folder, varAddIn.Setting.DirectoryPhoto)
        Dim ws = DirectCast(New FileGDBWorkspaceFactory().OpenFromFile(IO.Path.Combine(folder, "Photo.gdb"), 0), Workspace)
        Dim points = DirectCast(ws.OpenFeatureClass("фото"), FeatureClass)
        ' There is one point and one poster for each of the three photos with GPS; the photo
        ' without GPS gets neither.
        Assert.Equal(3, points.FeatureCount(Nothing))
        Assert.Equal(3, ws.OpenFeatureClass("плакат").FeatureCount(Nothing))

        Dim photo1 = Row(points, "photo1.jpg")
        Dim shape = DirectCast(photo1.Shape, IPoint)
        Dim expected = Mercator(37.60347, 55.89697)
        ' A precision of 0 rounds both values to whole metres before comparing them.
        Assert.Equal(expected(0), shape.X, 0)
        Assert.Equal(expected(1), shape.Y, 0)
        ' Z is the GPS altitude in metres, taken unchanged.
        Assert.Equal(150.5, shape.Z)
        Assert.Equal(55.89697, CDbl(photo1.Value(points.Fields.FindField("Широта"))), 4)
        Assert.Equal(37.60347, CDbl(photo1.Value(points.Fields.FindField("Долгота"))), 4)
        ' Широта2 is degrees'minutes'seconds with whole seconds. For example, 55.89697 gives
        ' 0.89697 × 60 = 53.818 minutes and 0.818 × 60 ≈ 49.09 seconds, which becomes 49.
        Assert.Equal("55'53'49", photo1.Value(points.Fields.FindField("Широта2")))
        Assert.Equal(90.0, photo1.Value(points.Fields.FindField("Угол")))
        Assert.Equal(#8/25/2014 10:00:00 AM#, photo1.Value(points.Fields.FindField("Дата")))
        Assert.Equal(shape.X, photo1.Value(points.Fields.FindField("X")))

        ' In the mode chosen with rbImageBlob, the photo goes into an attachment, and its bytes
        ' must equal the file's bytes.
        Dim attachment = points.Attachments.Single(Function(a) a.FeatureOID = photo1.OID)
        Assert.Equal("photo1.jpg", attachment.Name)
        Assert.Equal("image/jpeg", attachment.ContentType)
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(folder, "photo1.jpg")), DirectCast(attachment.Data, MemoryBlobStreamClass).Bytes)

        ' The posters layer comes before the photos layer on the globe.
        Assert.Equal({"Плакаты", "Фотографии"}, GlobeOf(app).Layers.Select(Function(l) l.Name))
        Assert.Contains("Обработка характеристик фотографий", progress)
        Assert.Contains("Запись данных", progress)
        ' The progress bar must be hidden once the import ends.
        Assert.False(bar.Visible)
    End Sub

    <Fact>
    Public Sub APhotoSouthAndWestOfZeroKeepsItsSigns()
        ' rio.jpg: 22.9068 S, 43.1729 W.
        Dim folder = TestPlace.PhotoFolder("southwest")
        NewApp()
        UseSetting(folder, kind:=2, multipatch:=False)
        Dim all, gps As Integer
        ' ScanData returns the new workspace and fills all and gps by reference.
        Dim fc = DirectCast(DirectCast(module_Import.ScanData(folder, "Photo", all, gps), IFeatureWorkspace).OpenFeatureClass("фото"), FeatureClass)
        Dim rio = Row(fc, "rio.jpg")
        Dim expected = Mercator(-43.1729, -22.9068)
        ' Both Mercator coordinates must come out negative, south of the equator and west of
        ' Greenwich.
        Assert.Equal(expected(0), DirectCast(rio.Shape, IPoint).X, 0)
        Assert.Equal(expected(1), DirectCast(rio.Shape, IPoint).Y, 0)
        Assert.Equal(-22.9068, CDbl(rio.Value(fc.Fields.FindField("Широта"))), 4)
        ' 22.9068 gives 54.408 minutes and 24.48 seconds, shown as -22'54'24. 43.1729 gives 10.374
        ' minutes and 22.44 seconds, shown as -43'10'22. The minus sign is kept on the degrees.
        Assert.Equal("-22'54'24", rio.Value(fc.Fields.FindField("Широта2")))
        Assert.Equal("-43'10'22", rio.Value(fc.Fields.FindField("Долгота2")))
    End Sub

    <Fact>
    Public Sub HeadingsNameTheNearestCompassPointAndSecondsCarry()
        ' Each heading names the nearest of the compass points. 30 is 15 from north-east but 30
        ' from north, 80 is 10 from east, and both 350 and 360 are nearest north.
        Assert.Equal({"на северо-восток (30)", "на восток (80)", "на север (350)", "на север (360)"},
                     {30, 80, 350, 360}.Select(Function(a) New PhotoGPX.ArcGlobe.PhotoClass With {.Angle = a}.FormatAngle))
        ' 10.99999 gives 3599.964 seconds, which rounds to 3600 and carries through the minutes
        ' into 11'0'0. -0.5 keeps its sign even though its degree part is 0.
        Assert.Equal({"11'0'0", "-0'30'0"}, {10.99999, -0.5}.Select(Function(d) New PhotoGPX.ArcGlobe.PhotoClass With {.Latitude = d}.FormatLatitude))
    End Sub

    <Fact>
    Public Sub TagFormsParseAndEmptyTagsThrow()
        ' The numbers are written with ToString in the current culture, the same form the Exif
        ' stub produces, so the parser is tested on the separator that it really meets.
        Assert.Equal(55 + 53 / 60 + 49.09 / 3600, module_Import.GetCoordinate("55°53'" & (49.09).ToString() & """"), 9)
        Assert.Equal(150.5, module_Import.GetHeight((150.5).ToString() & " m"))
        ' Empty tag text must throw rather than give 0.
        Assert.ThrowsAny(Of Exception)(Function() module_Import.GetCoordinate(""))
        Assert.ThrowsAny(Of Exception)(Function() module_Import.GetHeight(""))
    End Sub

    <Fact>
    Public Sub ScanSkipsPhotosWithoutGpsAndNeverOverwritesAGeodatabase()
        Dim folder = TestPlace.PhotoFolder()
        NewApp()
        UseSetting(folder, kind:=2, multipatch:=False)
        Dim all, gps As Integer
        Dim names As New List(Of String)
        For i = 1 To 3
            ' Each scan of the same folder makes a new geodatabase, Photo.gdb, then Photo1.gdb,
            ' then Photo2.gdb, so an existing one is never overwritten.
            Dim ws = DirectCast(module_Import.ScanData(folder, "Photo", all, gps), IWorkspace)
            names.Add(IO.Path.GetFileName(ws.PathName))
            Dim fc = DirectCast(ws, IFeatureWorkspace).OpenFeatureClass("фото")
            Assert.Equal(3, fc.FeatureCount(Nothing))
            ' With kind 2 the point class has neither a Фото field nor attachments, and with
            ' multipatch off there is no плакат class at all.
            Assert.Equal(-1, fc.Fields.FindField("Фото"))
            Assert.Empty(DirectCast(fc, FeatureClass).Attachments)
            Assert.Null(DirectCast(ws, IFeatureWorkspace).OpenFeatureClass("плакат"))
        Next
        Assert.Equal({"Photo.gdb", "Photo1.gdb", "Photo2.gdb"}, names)
        ' all and gps are the counts from the last scan: four photos, three with GPS.
        Assert.Equal(4, all)
        Assert.Equal(3, gps)
    End Sub

    <Fact>
    Public Sub RasterModeStoresTheImageResizedOrAsItIs()
        Dim folder = TestPlace.PhotoFolder()
        NewApp()
        ' Kind 1 stores the image in the Фото field as bytes.
        Dim setting = UseSetting(folder, kind:=1, multipatch:=False)
        setting.IsChangeSize = True
        Dim all, gps As Integer
        Dim fc = DirectCast(DirectCast(module_Import.ScanData(folder, "Photo", all, gps), IFeatureWorkspace).OpenFeatureClass("фото"), FeatureClass)
        Dim bytes = DirectCast(Row(fc, "photo1.jpg").Value(fc.Fields.FindField("Фото")), Byte())
        Using image As New Bitmap(New IO.MemoryStream(bytes))
            ' With IsChangeSize on and PercentChangeSize at 50, the 80 × 60 photo is stored at 40
            ' × 30.
            Assert.Equal(New Size(40, 30), image.Size)
        End Using
        ' Resizing must leave no working files starting with an underscore in the photo folder.
        Assert.Empty(IO.Directory.GetFiles(folder, "_*"))

        setting.IsChangeSize = False
        fc = DirectCast(DirectCast(module_Import.ScanData(folder, "Photo", all, gps), IFeatureWorkspace).OpenFeatureClass("фото"), FeatureClass)
        ' With resizing off, the stored bytes are the file exactly.
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(folder, "photo1.jpg")), Row(fc, "photo1.jpg").Value(fc.Fields.FindField("Фото")))
    End Sub

    <Fact>
    Public Sub PosterStandsViewDistanceAheadAlongTheHeading()
        Dim folder = TestPlace.PhotoFolder()
        Dim photo As New PhotoGPX.ArcGlobe.PhotoClass With {.PathFileName = IO.Path.Combine(folder, "photo1.jpg"),
                                                            .Latitude = 55.9, .Longitude = 37.6, .Height = 100, .Angle = 90}
        Dim sr As New SpatialReferenceEnvironment
        ' 4326 is geographic WGS 84, and 102113 is the WGS 1984 Web Mercator that the spherical
        ' Mercator helper matches, to three decimals.
        photo.DefineGeometry(True, sr.CreateGeographicCoordinateSystem(4326), sr.CreateProjectedCoordinateSystem(102113))
        Dim p = DirectCast(photo.Shape, IPoint)
        Assert.Equal(Mercator(37.6, 55.9)(0), p.X, 3)
        Assert.Equal(Mercator(37.6, 55.9)(1), p.Y, 3)

        ' DefineMulti is given a view distance of 20 and a view width of 10, the same values the
        ' settings use.
        Dim poster = DirectCast(photo.DefineMulti(True, 20, 10), MultiPatch)
        ' Looking east: the photo's quad is 20 east of the point, 10 wide from north to south, and as high
        ' as the 80 x 60 photo's aspect keeps it (7.5); the grey quad stands 0.01 behind it.
        Dim corners = poster.Points.Select(Function(c) {Math.Round(c.X - p.X, 6), Math.Round(c.Y - p.Y, 6), Math.Round(c.Z, 6)}).ToList()
        Assert.Equal({20, -5, 107.5}, corners(0))
        Assert.Equal({20, -5, 100}, corners(1))
        Assert.Equal({20, 5, 107.5}, corners(2))
        Assert.Equal({20, 5, 100}, corners(3))
        Assert.Equal({20.01, -5, 107.5}, corners(4))
        ' There are two patches: the photo quad with material 0, whose texture is the photo, and
        ' the grey backing quad with material 1.
        Assert.Equal({0, 1}, poster.PatchMaterialIndex)
        Assert.NotEmpty(poster.Materials(0).TextureBytes)
        ' Building the texture must leave no files starting with a double underscore behind.
        Assert.Empty(IO.Directory.GetFiles(folder, "__*"))
    End Sub
End Class
