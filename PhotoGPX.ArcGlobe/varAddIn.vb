Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Analyst3D
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GlobeCore
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.ArcScene
Imports ESRI.ArcGIS.esriSystem
''' <summary>
''' Shared add-in state. Forms are created once and reused, and App must be set before GetMap or
''' ZoomMap are called.
''' </summary>
Public Module varAddIn
    'Настройки надстройки 
    Public Setting As SettingClass

    'Форма импорта 
    Public diaImport As dialogImport

    'Форма открытия фотографий 
    Public diaOpen As dialogOpen

    'Форма просмотра фотографий 
    Public winShow As windowShow

    'Текущее АрсГИС приложение 
    Public App As IApplication

    ''' <summary>
    ''' Создает настройки один раз и читает их из файла
    ''' </summary>
    Public Sub LoadSetting()
        If Setting IsNot Nothing Then Exit Sub
        Setting = New SettingClass
        Setting.ReadSetting()
    End Sub

    ''' <summary>
    ''' Выбираем Карту 
    ''' </summary>
    Public Function GetMap() As IBasicMap
        ' Stays Nothing when App is Nothing or is none of the three viewer types.
        Dim map As IBasicMap = Nothing

        'Проверка 2D
        If TypeOf (App) Is IMxApplication Then
            Dim mapDOC As IMxDocument
            mapDOC = CType(App.Document, IMxDocument)
            map = mapDOC.FocusMap
        End If


        'Проверка 3D
        If TypeOf (App) Is ISxApplication Then
            Dim mapDOC As ISxDocument
            mapDOC = CType(App.Document, ISxDocument)
            ' A scene or a globe is no IMap: what it shares with a map is IBasicMap, and callers
            ' also treat it as an IActiveView.
            map = CType(mapDOC.Scene, IBasicMap)
        End If

        If TypeOf (App) Is IGMxApplication Then
            Dim mapDOC As IGMxDocument
            mapDOC = CType(App.Document, IGMxDocument)
            map = CType(mapDOC.Scene, IBasicMap)
        End If

        Return map
    End Function

    ''' <summary>            
    ''' Приводит  Расширение к системе координат Врезки 
    ''' </summary>
    Public Function GetExtent(ext As ESRI.ArcGIS.Geometry.IEnvelope) As ESRI.ArcGIS.Geometry.IEnvelope
        Dim map As IBasicMap = GetMap()
        ' Without a map, the envelope is returned as is, without a copy.
        If map Is Nothing Then Return ext

        Dim spMap As ISpatialReference
        Dim spExt As ISpatialReference

        Dim rez As IEnvelope

        spMap = map.SpatialReference
        spExt = ext.SpatialReference


        ' Cloned so that Project does not change the source extent.
        rez = DirectCast(ext, IClone).Clone
        If Not (spMap Is Nothing) And Not (spExt Is Nothing) Then
            ' Reference systems are compared by name only. When either is missing, the copy is
            ' returned unprojected.
            If spMap.Name <> spExt.Name Then rez.Project(spMap)
        End If

        Return rez
    End Function

    ''' <summary>            
    ''' Зум на карте
    ''' </summary>
    Public Sub ZoomMap(ext As IEnvelope)
        If ext Is Nothing Then Exit Sub

        Dim view As IActiveView = GetMap()

        '2D
        If TypeOf App Is IMxApplication Then
            ' Grows the extent by ratio around its centre: a box 1000 m wide becomes 1100 m
            ' wide.
            ext.Expand(1.1, 1.1, True)
            view.Extent = ext
            view.Refresh()
        End If

        '3D
        If TypeOf App Is ISxApplication Then
            Dim cme As ICamera
            cme = View3D_GetViewer(view).Camera
            cme.SetDefaultsMBB(ext)
            view.Refresh()
        End If

        'Глобус
        If TypeOf App Is IGMxApplication Then
            Dim GlobCam As IGlobeCamera
            GlobCam = View3D_GetViewer(view).Camera
            GlobCam.SetToZoomToExtents(ext, view, View3D_GetViewer(view))
            view.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Determines which Application the Add-In is running in and returns an object representing the ISceneViewer interface.
    ''' </summary>
    Public Function View3D_GetViewer(view As IActiveView) As ISceneViewer
        Dim viewer As ISceneViewer = Nothing

        ' Any viewer that is not a scene is treated as a globe, so this applies only to scene
        ' and globe viewers.
        If TypeOf App Is ISxApplication Then
            Dim scene As IScene = CType(view, IScene)
            Dim graph As ISceneGraph = scene.SceneGraph
            viewer = graph.ActiveViewer
        Else
            Dim display As IGlobeDisplay = DirectCast(view, IGlobe).GlobeDisplay
            viewer = display.ActiveViewer
        End If

        Return viewer
    End Function

End Module
