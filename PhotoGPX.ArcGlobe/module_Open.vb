' Lets the user choose a file geodatabase, checks that it holds the point class "фото", then shows
' the open dialog and adds photo and poster layers to the current map, scene or globe. MasterOpen
' drives the flow: MasterSelectGDB returns the path, VerifySpace checks the workspace, and
' MasterAddLayer fills the dialog from the saved per-host SOpen settings. MasterAddLayer then
' stores the user's choices back, adds the layers through ShowLayers and the symbol helpers, and
' moves the view through ActionMap. State is shared through varAddIn: App must be set first,
' because GetMap and the camera helpers read it, and diaOpen is created once and then reused.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcScene
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Module module_Open
    ''' <summary>
    ''' Главная процедура модуля
    ''' </summary>
    Public Sub MasterOpen(appGIS As IApplication)

        'Сохраняем приложение  АрсГИС во внутренней переменной 
        varAddIn.App = appGIS


        ' Filled through the ByRef argument of MasterSelectGDB and left empty if the user cancels.
        Dim strDB As String = ""
        Dim fwsDB As IFeatureWorkspace
        Dim wsfGDB As IWorkspaceFactory

        'Выбираем базу данных  
        If Not MasterSelectGDB(strDB) Then Exit Sub

        'Открываем базу данных 
        wsfGDB = New FileGDBWorkspaceFactory
        ' The second argument of OpenFromFile is the parent window handle. The result is cast to
        ' IFeatureWorkspace so that classes can be opened by name.
        fwsDB = CType(wsfGDB.OpenFromFile(strDB, 0), IFeatureWorkspace)

        'Проверяем базу данных  
        If Not (VerifySpace(fwsDB)) Then
            fwsDB = Nothing
            Exit Sub
        End If

        'Добавляем  слои на карту 
        MasterAddLayer(fwsDB, 0, 0)
    End Sub

    ''' <summary>
    ''' Выбор базы геоданных для открытия
    ''' </summary>
    Private Function MasterSelectGDB(ByRef sName As String) As Boolean

        ' Stays False when the dialog is cancelled; sName is then left unchanged and MasterOpen
        ' stops.
        Dim bRes As Boolean = False
        Dim gxDialog As IGxDialog
        Dim gxObjectFilter As IGxObjectFilter
        Dim Items As IEnumGxObject

        'Выбор базы геоданных
        gxDialog = New GxDialog
        ' The filter limits the browser to file geodatabases, so the returned path can be opened
        ' with FileGDBWorkspaceFactory.
        gxObjectFilter = New GxFilterFileGeodatabases
        gxDialog.ObjectFilter = gxObjectFilter
        gxDialog.Title = "Выберите  базу геоданных"

        Items = Nothing
        If gxDialog.DoModalOpen(0, Items) Then
            ' Only the first selected item is used; its FullName is the path handed to
            ' OpenFromFile.
            sName = Items.Next.FullName
            bRes = True
        End If

        gxDialog = Nothing
        gxObjectFilter = Nothing

        Return bRes
    End Function

    ''' <summary>
    ''' Проверяем наличие необходимых классов пространственных объектов
    ''' </summary>
    Private Function VerifySpace(space As IFeatureWorkspace) As Boolean
        Dim bRes As Boolean = False

        ' A Nothing workspace gets a warning here and returns False.
        If space Is Nothing Then
            MessageBox.Show("Не удалось открыть базу геоданных", "Открытие невозможно", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        End If

        Dim wsGDB As IWorkspace2
        ' The cast to IWorkspace2 gives access to NameExists, which checks for the class without
        ' opening it.
        wsGDB = CType(space, IWorkspace2)

        'Проверяем  наличие точечного класса пространственных объектов 
        If Not (wsGDB.NameExists(esriDatasetType.esriDTFeatureClass, "фото")) Then
            MessageBox.Show("Отсутствует точечный класс пространственных объектов 'Фото'", "Открытие невозможно", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        End If

        ' Reached only when the workspace exists and contains "фото". The optional "плакат" class
        ' is checked later, in MasterAddLayer.
        bRes = True

        Return bRes
    End Function

    ''' <summary>
    ''' Добавляем слои на карту: активную врезку с точками и мультиточками
    ''' </summary>
    Public Sub MasterAddLayer(space As IFeatureWorkspace, cntAll As Integer, cntGPS As Integer)
        ' A Nothing workspace ends here without a message, unlike in VerifySpace.
        If space Is Nothing Then Exit Sub

        'Проверка
        If varAddIn.diaOpen Is Nothing Then varAddIn.diaOpen = New dialogOpen

        'Открываем точечный класс пространственных объектов
        Dim fcPoint, fcMulti As IFeatureClass
        ' Carries SOpen choices in both directions: first the saved options used to fill the
        ' dialog, then the options read back from it.
        Dim after As SOpen

        'Работаем с точечным классом пространственных объектов 
        fcPoint = space.OpenFeatureClass("фото")
        If fcPoint Is Nothing Then
            MessageBox.Show("Отсутствует точечное покрытие местоположения фотографий", "Добавление нового слоя на карту невозможно", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' An empty point class also stops the method, so later steps can rely on at least one
        ' photo point being present.
        If fcPoint.FeatureCount(Nothing) = 0 Then
            MessageBox.Show("Отсутствуют записи в точечном покрытии местоположения фотографий", "Добавление нового слоя на карту невозможно", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'Проверяем есть ли плакаты
        If DirectCast(space, IWorkspace2).NameExists(esriDatasetType.esriDTFeatureClass, "плакат") Then
            ' The poster class is optional, and fcMulti stays Nothing when it is absent.
            fcMulti = space.OpenFeatureClass("плакат")
        Else
            fcMulti = Nothing
        End If

        'Проверяем какое это приложение и настраиваем форму
        If TypeOf My.ArcGlobe.ThisApplication Is IMxApplication Then after = varAddIn.Setting.OpenMap
        ' Each host type has its own saved SOpen slot, so map, scene and globe remember separate
        ' choices. A host matching none of them leaves after at its declared initial value.
        If TypeOf My.ArcGlobe.ThisApplication Is ISxApplication Then after = varAddIn.Setting.OpenScene
        If TypeOf My.ArcGlobe.ThisApplication Is IGMxApplication Then after = varAddIn.Setting.OpenGlobe
        ' Prepare receives both classes, the two counts (MasterOpen passes zero for each) and the
        ' saved choices, so the dialog opens with the last-used options.
        varAddIn.diaOpen.Prepare(fcPoint, fcMulti, cntAll, cntGPS, after)

        'Проверка открытия
        If Not (varAddIn.diaOpen.ShowDialog = Windows.Forms.DialogResult.OK) Then
            'Отмена открытия
            Exit Sub
        End If

        'Настраиваем форму 
        after = MasterAfter()
        ' The new choices go back into the same host's slot and are persisted through WriteSetting
        ' before any layer is added, so they are kept even if GetMap fails below.
        If TypeOf My.ArcGlobe.ThisApplication Is IMxApplication Then varAddIn.Setting.OpenMap = after
        If TypeOf My.ArcGlobe.ThisApplication Is ISxApplication Then varAddIn.Setting.OpenScene = after
        If TypeOf My.ArcGlobe.ThisApplication Is IGMxApplication Then varAddIn.Setting.OpenGlobe = after
        varAddIn.Setting.WriteSetting()

        'Открываем врезку 
        Dim map As IBasicMap = varAddIn.GetMap()
        ' Without a map no layers can be added, but the settings have already been saved.
        If map Is Nothing Then Exit Sub

        'Если что то выбрали, добавляем
        ShowLayers(after, fcPoint, fcMulti, map)

        'Действываем на карту
        ActionMap(after, fcPoint, fcMulti, map)
    End Sub

    ''' <summary>
    ''' Настраиваем форму для будущих открытий
    ''' </summary>
    Private Function MasterAfter() As SOpen
        Dim rez As New SOpen

        rez.IsPoint = varAddIn.diaOpen.ckPoint.Checked
        rez.StylePoint = varAddIn.diaOpen.cbPoint.SelectedIndex
        rez.IsMulti = varAddIn.diaOpen.ckMulti.Checked

        ' The radio buttons map to MapAction: zoom gives 0, pan gives 1, and any other state gives
        ' 2, which ActionMap treats as leaving the view unchanged.
        If varAddIn.diaOpen.rbMapZoom.Checked Then
            rez.MapAction = 0
        ElseIf varAddIn.diaOpen.rbMapPan.Checked Then
            rez.MapAction = 1
        Else
            rez.MapAction = 2
        End If

        Return rez
    End Function

    ''' <summary>
    ''' Добавляем слои
    ''' </summary>
    Private Sub ShowLayers(open As SOpen, fcPoint As IFeatureClass, fcMulti As IFeatureClass, map As IBasicMap)
        ' The poster layer, when chosen, is added before the photo layer, so the photo points are
        ' always added last.
        Dim Lay As IFeatureLayer

        'Добавляем слой мультиточки
        If open.IsMulti Then
            Lay = New FeatureLayer

            Lay.FeatureClass = fcMulti
            Lay.Name = "Плакаты"

            map.AddLayer(Lay)
        End If


        'Добавляем слой точки
        If open.IsPoint Then
            Lay = New FeatureLayer

            Lay.FeatureClass = fcPoint
            Lay.Name = "Фотографии"

            ' StylePoint is the dialog combo-box index. 0 gives a 15-point arrow with offset 10, 1
            ' gives a 20-point arrow with no offset, and 2 gives a 20-point camera glyph. Any
            ' other index, including -1 when nothing is selected, gives plain 14-point circles.
            Select Case open.StylePoint
                Case 0
                    Layer_SymbolArrow(Lay, 15, 10)
                Case 1
                    Layer_SymbolArrow(Lay, 20, 0)
                Case 2
                    Layer_SymbolCamera(Lay, 20)
                Case Else
                    Layer_SymbolSimple(Lay, 14)
            End Select

            map.AddLayer(Lay)
        End If
    End Sub

    ''' <summary>            
    ''' Настраивает слое точки  по выражению
    ''' </summary>
    Public Sub Layer_Label(Lay As IGeoFeatureLayer, expression As String)

        Dim AP As IAnnotateLayerProperties
        Dim apc As IAnnotateLayerPropertiesCollection
        Dim elp As ILabelEngineLayerProperties

        apc = Lay.AnnotationProperties
        AP = Nothing
        ' Only the first annotation class of the layer receives the expression.
        apc.QueryItem(0, AP, Nothing, Nothing)

        AP.DisplayAnnotation = True

        ' The same properties object is reached through ILabelEngineLayerProperties to set the
        ' label text. IsExpressionSimple marks the expression as a simple field expression rather
        ' than a script.
        elp = AP
        elp.IsExpressionSimple = True
        elp.Expression = expression

        ' The class-level flag is set above and the layer-level flag here; labels are shown with
        ' both turned on.
        Lay.DisplayAnnotation = True
    End Sub

    ''' <summary>            
    ''' Настраивает слои: 
    ''' </summary>
    Public Sub Layer_SymbolArrow(Lay As IGeoFeatureLayer, size As Double, offset As Double)
        ' An empty layer exits early and keeps its default renderer; the other two symbol helpers
        ' follow the same rule.
        If Lay.FeatureClass.FeatureCount(Nothing) = 0 Then Exit Sub

        Dim color As IRgbColor
        Dim font As stdole.IFontDisp
        Dim symChar As ICharacterMarkerSymbol
        Dim rotationRenderer As IRotationRenderer
        Dim simpleRenderer As ISimpleRenderer

        'Цвет
        color = New RgbColor
        color.Red = 255
        color.Green = 0
        color.Blue = 0

        'Шрифт
        font = New stdole.StdFont
        font.Name = "ESRI Dimensioning"
        ' The glyph is picked by its character index in this font, and size sets both the font
        ' size and the marker size.
        font.Size = size

        'Символ на основании букв шрифта
        symChar = New CharacterMarkerSymbol
        symChar.Color = color
        symChar.Size = size
        symChar.Font = font
        symChar.CharacterIndex = 70
        ' YOffset shifts the marker away from the point itself; ShowLayers passes 10 for style 0
        ' and 0 for style 1.
        symChar.YOffset = offset

        'Стиль визуализации
        simpleRenderer = New SimpleRenderer
        simpleRenderer.Symbol = symChar
        Lay.Renderer = simpleRenderer

        'Установка вращения 
        rotationRenderer = simpleRenderer
        ' The SimpleRenderer already assigned to the layer is reused as an IRotationRenderer. Each
        ' arrow is then turned by its "Угол" value, in geographic rotation measured clockwise from
        ' north.
        rotationRenderer.RotationType = esriSymbolRotationType.esriRotateSymbolGeographic
        rotationRenderer.RotationField = "Угол"
        Lay.Renderer = rotationRenderer
    End Sub

    ''' <summary>            
    ''' Настраивает слои: 
    ''' </summary>
    Public Sub Layer_SymbolCamera2(Lay As IGeoFeatureLayer, size As Double)

    End Sub

    ''' <summary>            
    ''' Настраивает слои: 
    ''' </summary>
    Public Sub Layer_SymbolCamera(Lay As IGeoFeatureLayer, size As Double)
        If Lay.FeatureClass.FeatureCount(Nothing) = 0 Then Exit Sub

        Dim color As IRgbColor
        Dim font As stdole.IFontDisp
        Dim symChar As ICharacterMarkerSymbol
        Dim simpleRenderer As ISimpleRenderer

        'Цвет
        color = New RgbColor
        color.Red = 255
        color.Green = 0
        color.Blue = 0

        'Шрифт
        font = New stdole.StdFont
        font.Name = "ESRI US Forestry 1"
        font.Size = size

        'Символ на основании букв шрифта
        symChar = New CharacterMarkerSymbol
        symChar.Color = color
        symChar.Size = size
        symChar.Font = font
        ' No rotation renderer is set here, so every camera glyph is drawn with the same
        ' orientation whatever the "Угол" value.
        symChar.CharacterIndex = 92
        symChar.YOffset = 0

        'Стиль визуализации
        simpleRenderer = New SimpleRenderer
        simpleRenderer.Symbol = symChar

        Lay.Renderer = simpleRenderer

        Lay.Renderer = simpleRenderer
    End Sub

    ''' <summary>            
    ''' Настраивает слои: кружки
    ''' </summary>
    Public Sub Layer_SymbolSimple(Lay As IGeoFeatureLayer, size As Double)
        If Lay.FeatureClass.FeatureCount(Nothing) = 0 Then Exit Sub

        Dim color As IRgbColor
        Dim black As IRgbColor
        Dim simpleMarkerSymbol As ISimpleMarkerSymbol
        Dim simpleRenderer As ISimpleRenderer

        'Цвет заполнения
        color = New RgbColor
        color.Red = 255
        color.Green = 0
        color.Blue = 0

        'Создание символа
        simpleMarkerSymbol = New SimpleMarkerSymbol
        ' Produces red circles with a thin 0.1 black outline, and no rotation.
        simpleMarkerSymbol.Color = color
        simpleMarkerSymbol.Size = size
        simpleMarkerSymbol.Style = esriSimpleMarkerStyle.esriSMSCircle

        'Цвет границы
        black = New RgbColor
        black.Red = 0
        black.Green = 0
        black.Blue = 0

        simpleMarkerSymbol.OutlineSize = 0.1
        simpleMarkerSymbol.Outline = True
        simpleMarkerSymbol.OutlineColor = black

        'Стиль визуализации
        simpleRenderer = New SimpleRenderer
        simpleRenderer.Symbol = simpleMarkerSymbol

        Lay.Renderer = simpleRenderer

        Lay.Renderer = simpleRenderer
    End Sub

    ''' <summary>
    ''' Действия на карте
    ''' </summary>
    Private Sub ActionMap(open As SOpen, fcPoint As IFeatureClass, fcMulti As IFeatureClass, map As IActiveView)

        ' MapAction 2 means leave the view as it is. The map argument is the IBasicMap from
        ' GetMap, used here as an IActiveView.
        If open.MapAction = 2 Then Exit Sub

        Dim ext As IEnvelope
        Dim geoSet As IGeoDataset
        ' The point class is preferred for the extent. When called from MasterAddLayer it is never
        ' Nothing, because that method exits earlier if it is.
        If fcPoint IsNot Nothing Then geoSet = fcPoint Else geoSet = fcMulti
        ' The class extent is cloned and projected into the map's spatial reference when the two
        ' reference names differ.
        ext = varAddIn.GetExtent(geoSet.Extent)

        Select Case open.MapAction
            Case 0
                ' ZoomMap fits the view to the extent in whatever way the current host supports.
                varAddIn.ZoomMap(ext)
            Case 1
                ' The camera moves by the offset of its target to the extent's centre, so it keeps
                ' its distance and direction.
                Dim GlobCam As ESRI.ArcGIS.GlobeCore.IGlobeCamera = varAddIn.View3D_GetViewer(map).Camera
                Dim obsLat, obsLon, obsAlt, tarLat, tarLon, tarAlt As Double
                GlobCam.GetObserverLatLonAlt(obsLat, obsLon, obsAlt)
                GlobCam.GetTargetLatLonAlt(tarLat, tarLon, tarAlt)
                ' The target is moved to the extent centre. For example, an extent spanning
                ' longitude 30 to 32 and latitude 50 to 52 has its centre at (31, 51). A target at
                ' longitude 29, latitude 50 then gives dLon 2 and dLat 1, and observer and target
                ' are both shifted by those amounts.
                Dim dLat As Double = (ext.YMin + ext.YMax) / 2 - tarLat
                Dim dLon As Double = (ext.XMin + ext.XMax) / 2 - tarLon
                GlobCam.SetObserverLatLonAlt(obsLat + dLat, obsLon + dLon, obsAlt)
                GlobCam.SetTargetLatLonAlt(tarLat + dLat, tarLon + dLon, tarAlt)
                ' Redraws the view so the moved camera takes effect.
                map.Refresh()
        End Select
    End Sub
End Module
