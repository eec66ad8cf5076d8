Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GlobeCore
Imports PhotoGPX.ArcGlobe
Imports PhotoGPX.ArcMap
Imports Xunit

''' <summary>
''' These tests drive the open command through its path prompt and open dialog, and check the layers
''' it adds and where it moves the globe camera.
''' </summary>
Public Class OpenTests
    ''' <summary>A geodatabase imported from the test photos (with posters), with a new globe application.</summary>
    Friend Shared Function Imported(ByRef app As ESRI.ArcGIS.ArcGlobe.GMxApplication) As String
        Dim folder = TestPlace.PhotoFolder()
        app = NewApp()
        ' Kind 2 with multipatch on, so the geodatabase has both the фото and плакат classes.
        UseSetting(folder, kind:=2, multipatch:=True)
        Dim all, gps As Integer
        Return DirectCast(module_Import.ScanData(folder, "Photo", all, gps), IWorkspace).PathName
    End Function

    ''' <summary>
    ''' The answer types the path into the edPath control, searched for by name through all nested
    ''' controls, and accepts the prompt.
    ''' </summary>
    Private Shared Function Prompt(ByVal path As String) As Func(Of Form, DialogResult)
        Return Function(form)
                   form.Controls.Find("edPath", True)(0).Text = path
                   Return DialogResult.OK
               End Function
    End Function

    Private Shared Function Camera(ByVal app As ESRI.ArcGIS.ArcGlobe.GMxApplication) As GlobeCamera
        Return DirectCast(GlobeOf(app).GlobeDisplay.ActiveViewer.Camera, GlobeCamera)
    End Function

    <Fact>
    Public Sub OpenAddsTheChosenLayersAndZoomsToThePhotos()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim gdb = Imported(app)
        ' The dialog should open showing these saved choices, and the answer records whether every
        ' one of them is shown.
        varAddIn.Setting.OpenGlobe = New SOpen With {.IsPoint = True, .IsMulti = True, .StylePoint = 0, .MapAction = 0}
        Dim shown As Boolean
        Using dialogs As New Dialogs(Prompt(gdb), Function(form)
                                                      Dim d = DirectCast(form, dialogOpen)
                                                      shown = d.ckPoint.Checked And d.ckMulti.Checked And d.cbPoint.SelectedIndex = 0 And d.rbMapZoom.Checked
                                                      Return DialogResult.OK
                                                  End Function)
            module_Open.MasterOpen(app)
        End Using

        Assert.True(shown)
        Assert.Equal({"Плакаты", "Фотографии"}, GlobeOf(app).Layers.Select(Function(l) l.Name))
        Dim target = Camera(app).Target
        ' The target is the centre of the photos' extent: latitudes 55.89697 to 55.898 and
        ' longitudes 37.60347 to 37.605.
        Assert.Equal((55.89697 + 55.898) / 2, target.Y, 4)
        Assert.Equal((37.60347 + 37.605) / 2, target.X, 4)
        Assert.True(Camera(app).Observer.Z > 0)
        Dim saved As New SettingClass
        ' The choices must also be written to the settings file, so a freshly read SettingClass
        ' must hold the same OpenGlobe.
        saved.ReadSetting()
        Assert.Equal(varAddIn.Setting.OpenGlobe, saved.OpenGlobe)
    End Sub

    <Fact>
    Public Sub OpenSaysWhatIsMissing()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim gdb = Imported(app)
        Dim folder = IO.Path.GetDirectoryName(gdb)
        Dim empty = DirectCast(New FileGDBWorkspaceFactory().Create(folder, "Empty", Nothing, 0), WorkspaceName).PathName
        ' With its GPS photos deleted, the folder keeps only the photo without GPS, so the NoGps
        ' scan makes a point class with no rows.
        For Each f In IO.Directory.GetFiles(folder, "photo*.jpg")
            IO.File.Delete(f)
        Next
        Dim all, gps As Integer
        Dim noPhotos = DirectCast(module_Import.ScanData(folder, "NoGps", all, gps), IWorkspace).PathName

        ' There are three failing opens: the plain folder, which is no geodatabase; the empty
        ' geodatabase; and the geodatabase with no rows. Each prompt is followed by a message box
        ' answered with OK.
        Using dialogs As New Dialogs(Prompt(folder), AddressOf Dialogs.Ok, Prompt(empty), AddressOf Dialogs.Ok, Prompt(noPhotos), AddressOf Dialogs.Ok)
            For i = 1 To 3
                module_Open.MasterOpen(app)
            Next
            ' Seen alternates the prompt's title and the message, so the odd positions hold the
            ' three messages.
            Assert.Equal({"Не удалось открыть базу геоданных", "Отсутствует точечный класс пространственных объектов 'Фото'",
                          "Отсутствуют записи в точечном покрытии местоположения фотографий"}, dialogs.Seen.Where(Function(s, i) i Mod 2 = 1))
        End Using
        ' No failed open may leave a layer behind.
        Assert.Empty(GlobeOf(app).Layers)
    End Sub

    <Fact>
    Public Sub EachStyleGivesItsSymbolAndCancelChangesNothing()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim ws = DirectCast(New FileGDBWorkspaceFactory().OpenFromFile(Imported(app), 0), IFeatureWorkspace)
        Dim symbols As New List(Of String)
        For style = 0 To 3
            varAddIn.Setting.OpenGlobe = New SOpen With {.IsPoint = True, .IsMulti = False, .StylePoint = style, .MapAction = 2}
            Using dialogs As New Dialogs(Function(form) DialogResult.OK)
                ' Each pass adds one points-only layer, because IsMulti is off, so four styles
                ' leave four layers.
                module_Open.MasterAddLayer(ws, 0, 0)
            End Using
            Dim renderer = DirectCast(DirectCast(GlobeOf(app).Layers.Last(), IGeoFeatureLayer).Renderer, SimpleRenderer)
            Dim marker = TryCast(renderer.Symbol, CharacterMarkerSymbol)
            symbols.Add(If(marker Is Nothing,
                           String.Format("circle {0}", DirectCast(renderer.Symbol, SimpleMarkerSymbol).Size),
                           String.Format("{0} {1} {2} {3} {4}", marker.Font.Name, marker.CharacterIndex, marker.Size, marker.YOffset, renderer.RotationField)))
        Next
        ' Styles 0 and 1 are rotated by the Угол field and differ in size and offset. Style 2 has
        ' no rotation field, and style 3 is a plain circle of size 14.
        Assert.Equal({"ESRI Dimensioning 70 15 10 Угол", "ESRI Dimensioning 70 20 0 Угол", "ESRI US Forestry 1 92 20 0 ", "circle 14"}, symbols)

        Dim before = varAddIn.Setting.OpenGlobe
        Using dialogs As New Dialogs(Function(form)
                                         DirectCast(form, dialogOpen).rbMapZoom.Checked = True
                                         Return DialogResult.Cancel
                                     End Function)
            ' Cancel must add no layer and keep the saved choices, even though the dialog was
            ' changed before it closed.
            module_Open.MasterAddLayer(ws, 0, 0)
        End Using
        Assert.Equal(4, GlobeOf(app).Layers.Count)
        Assert.Equal(before, varAddIn.Setting.OpenGlobe)
    End Sub

    <Fact>
    Public Sub PanCentresTheViewAndKeepsItsDistance()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim ws = DirectCast(New FileGDBWorkspaceFactory().OpenFromFile(Imported(app), 0), IFeatureWorkspace)
        Camera(app).SetTargetLatLonAlt(50, 30, 0)
        Camera(app).SetObserverLatLonAlt(49.9, 30, 10)
        ' MapAction 1 moves the camera to the photos without zooming.
        varAddIn.Setting.OpenGlobe = New SOpen With {.IsPoint = True, .IsMulti = True, .StylePoint = 0, .MapAction = 1}
        Using dialogs As New Dialogs(Function(form) DialogResult.OK)
            module_Open.MasterAddLayer(ws, 0, 0)
        End Using

        Dim lat = (55.89697 + 55.898) / 2, lon = (37.60347 + 37.605) / 2
        Assert.Equal(lat, Camera(app).Target.Y, 4)
        Assert.Equal(lon, Camera(app).Target.X, 4)
        ' The observer keeps its offset from the target: it was 0.1 degree south at 10 km, and it
        ' is 0.1 degree south of the new target at the same altitude.
        Assert.Equal(lat - 0.1, Camera(app).Observer.Y, 4)
        Assert.Equal(lon, Camera(app).Observer.X, 4)
        Assert.Equal(10, Camera(app).Observer.Z, 6)
    End Sub
End Class

Public Class ShowTests
    ''' <summary>
    ''' The layer is put on the globe directly, without running the open command.
    ''' </summary>
    Private Shared Sub AddLayer(ByVal app As ESRI.ArcGIS.ArcGlobe.GMxApplication, ByVal ws As IFeatureWorkspace, ByVal className As String, ByVal name As String)
        GlobeOf(app).AddLayer(New FeatureLayer With {.Name = name, .FeatureClass = ws.OpenFeatureClass(className)})
    End Sub

    <Fact>
    Public Sub ShowStepsThroughThePhotosWithTheCameraFollowing()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim ws = DirectCast(New FileGDBWorkspaceFactory().OpenFromFile(OpenTests.Imported(app), 0), IFeatureWorkspace)
        AddLayer(app, ws, "плакат", "Плакаты")
        AddLayer(app, ws, "фото", "Фотографии")
        module_Show.MasterShow(app)
        Dim w = varAddIn.winShow
        ' The window opens at the left and top kept in the settings.
        Assert.Equal({varAddIn.Setting.ShowLeft, varAddIn.Setting.ShowTop}, {w.Left, w.Top})

        ' The posters layer is not listed, so only point photo layers appear.
        Assert.Equal({"Фотографии"}, w.cbLayer.Items.Cast(Of String)())
        Dim steps As New List(Of String) From {w.laCount.Text}
        For Each button In {w.buLast, w.buNext, w.buFirst, w.buPrev, w.buNext}
            button.PerformClick()
            steps.Add(w.laCount.Text)
        Next
        ' The steps start at 1, Last goes to 3, Next stays at the end, First goes to 1, Prev stays
        ' at the start, and Next goes to 2.
        Assert.Equal({"1 (из 3)", "3 (из 3)", "3 (из 3)", "1 (из 3)", "1 (из 3)", "2 (из 3)"}, steps)

        w.cbPhoto.SelectedItem = "photo1.jpg"
        Assert.True(w.pbPhoto.Visible)
        Assert.Contains("Направление съемки: на восток (90)", w.ttPhoto.GetToolTip(w.pbPhoto))
        ' Heading east: the observer stands 50 m west of the photo point, the target 10 m east of it.
        Dim xy = Mercator(37.60347, 55.89697)
        Dim camera = DirectCast(GlobeOf(app).GlobeDisplay.ActiveViewer.Camera, GlobeCamera)
        ' This is one metre in degrees on the sphere of radius 6378137, so 50 m is about 0.000449
        ' degrees of longitude.
        Dim metre = 180 / Math.PI / 6378137
        Assert.Equal(37.60347 - 50 * metre, camera.Observer.X, 6)
        Assert.Equal(37.60347 + 10 * metre, camera.Target.X, 6)
        Assert.Equal(55.89697, camera.Observer.Y, 4)
        Assert.Equal(camera.Observer.Y, camera.Target.Y, 9)
        ' The target altitude is in kilometres, so 0.05 is 50 m.
        Assert.Equal(0.05, camera.Target.Z)

        w.Width = 500
        w.Close()
        Assert.False(w.Visible)
        Dim saved As New SettingClass
        saved.ReadSetting()
        ' Closing the window saves its new width to the settings file.
        Assert.Equal(500, saved.ShowWidth)
        module_Show.MasterShow(app)
        ' Showing again reuses the same window instead of making a new one.
        Assert.Same(w, varAddIn.winShow)
        w.Close()
    End Sub

    <Fact>
    Public Sub ShowLeavesOutLayersThatAreNoPhotoLayersAndAMissingPhotoIsNotShown()
        Dim app As ESRI.ArcGIS.ArcGlobe.GMxApplication = Nothing
        Dim gdb = OpenTests.Imported(app)
        Dim ws = DirectCast(New FileGDBWorkspaceFactory().OpenFromFile(gdb, 0), IFeatureWorkspace)
        AddLayer(app, ws, "плакат", "Плакаты")
        GlobeOf(app).AddLayer(New FeatureLayer With {.Name = "Без класса"})
        Using dialogs As New Dialogs(AddressOf Dialogs.Ok)
            module_Show.MasterShow(app)
            ' Neither the posters layer nor the layer without a feature class counts as a photo
            ' layer, so the only message is that there are no photo layers.
            Assert.Equal({"Нет слоев с фотографиями"}, dialogs.Seen)
        End Using

        AddLayer(app, ws, "фото", "Фотографии")
        IO.File.Delete(IO.Path.Combine(IO.Path.GetDirectoryName(gdb), "photo1.jpg"))
        module_Show.MasterShow(app)
        varAddIn.winShow.cbPhoto.SelectedItem = "photo1.jpg"
        ' Once the photo's file is deleted, choosing the photo leaves the picture box hidden
        ' instead of failing.
        Assert.False(varAddIn.winShow.pbPhoto.Visible)
        varAddIn.winShow.Close()
    End Sub
End Class
