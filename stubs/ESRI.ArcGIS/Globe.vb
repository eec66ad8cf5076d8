' Stand-in for ArcGIS Desktop: the globe application (ESRI.ArcGIS.ArcGlobe, GlobeCore), its document and its
' one globe, which is also the scene, basic map and active view, and its camera; plus the map and scene
' application interfaces (ArcMapUI, ArcScene) that the code tests for.
Imports ESRI.ArcGIS.Analyst3D
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GlobeCore

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface

    Public Interface IMxDocument
        ReadOnly Property FocusMap As IMap
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcScene
    Public Interface ISxApplication
    End Interface

    Public Interface ISxDocument
        ReadOnly Property Scene As IScene
    End Interface
End Namespace

Namespace ESRI.ArcGIS.GlobeCore

    Public Enum esriGlobeCameraOrientationMode
        esriGlobeCameraOrientationGlobal = 1
        esriGlobeCameraOrientationLocal = 2
    End Enum

    Public Interface IGlobeCamera
        Property OrientationMode As esriGlobeCameraOrientationMode
        Sub SetObserverLatLonAlt(ByVal lat As Double, ByVal lon As Double, ByVal altKm As Double)
        Sub SetTargetLatLonAlt(ByVal lat As Double, ByVal lon As Double, ByVal altKm As Double)
        Sub GetObserverLatLonAlt(ByRef lat As Double, ByRef lon As Double, ByRef altKm As Double)
        Sub GetTargetLatLonAlt(ByRef lat As Double, ByRef lon As Double, ByRef altKm As Double)
        Sub SetToZoomToExtents(ByVal extent As IEnvelope, ByVal globe As IGlobe, ByVal viewer As ISceneViewer)
    End Interface

    Public Interface IGlobeDisplay
        ReadOnly Property ActiveViewer As ISceneViewer
    End Interface

    Public Interface IGlobe
        ReadOnly Property GlobeDisplay As IGlobeDisplay
    End Interface

    ''' <summary>Observer and target as points: X longitude, Y latitude (degrees), Z altitude (km).</summary>
    Public Class GlobeCamera
        Implements ICamera, IGlobeCamera
        Public Property Observer As IPoint = New Point With {.ZAware = True} Implements ICamera.Observer
        Public Property Target As IPoint = New Point With {.ZAware = True} Implements ICamera.Target
        Public Property OrientationMode As esriGlobeCameraOrientationMode Implements IGlobeCamera.OrientationMode

        Public Sub SetObserverLatLonAlt(ByVal lat As Double, ByVal lon As Double, ByVal altKm As Double) Implements IGlobeCamera.SetObserverLatLonAlt
            Observer = New Point With {.X = lon, .Y = lat, .Z = altKm, .ZAware = True}
        End Sub

        Public Sub SetTargetLatLonAlt(ByVal lat As Double, ByVal lon As Double, ByVal altKm As Double) Implements IGlobeCamera.SetTargetLatLonAlt
            Target = New Point With {.X = lon, .Y = lat, .Z = altKm, .ZAware = True}
        End Sub

        Public Sub GetObserverLatLonAlt(ByRef lat As Double, ByRef lon As Double, ByRef altKm As Double) Implements IGlobeCamera.GetObserverLatLonAlt
            lat = Observer.Y : lon = Observer.X : altKm = Observer.Z
        End Sub

        Public Sub GetTargetLatLonAlt(ByRef lat As Double, ByRef lon As Double, ByRef altKm As Double) Implements IGlobeCamera.GetTargetLatLonAlt
            lat = Target.Y : lon = Target.X : altKm = Target.Z
        End Sub

        ''' <summary>Looks straight down on the extent's centre (in degrees) from as high as the extent is wide, 111.32 km a degree.</summary>
        Public Sub SetToZoomToExtents(ByVal extent As IEnvelope, ByVal globe As IGlobe, ByVal viewer As ISceneViewer) Implements IGlobeCamera.SetToZoomToExtents
            ' The globe and viewer arguments are ignored here, and the camera is placed only from
            ' the extent, unlike ArcGIS, which fits the extent to the given viewer. For example,
            ' an extent one degree wide gives an observer 111.32 km above its centre.
            SetDefaultsMBB(extent)
        End Sub

        Public Sub SetDefaultsMBB(ByVal extent As IEnvelope) Implements ICamera.SetDefaultsMBB
            Dim lat = (extent.YMin + extent.YMax) / 2, lon = (extent.XMin + extent.XMax) / 2
            SetTargetLatLonAlt(lat, lon, 0)
            SetObserverLatLonAlt(lat, lon, Math.Max(Math.Max(extent.Width, extent.Height) * 111.32, 0.1))
        End Sub
    End Class

    Public Class SceneViewer
        Implements ISceneViewer
        Public ReadOnly Property Camera As ICamera = New GlobeCamera Implements ISceneViewer.Camera
    End Class

    Public Class GlobeDisplay
        Implements IGlobeDisplay
        Public ReadOnly Property ActiveViewer As ISceneViewer = New SceneViewer Implements IGlobeDisplay.ActiveViewer
    End Class

    ''' <summary>The globe: its layers in a list, a geographic spatial reference, exaggeration 1. Refreshed is raised by
    ''' Refresh and when a layer is added or deleted.</summary>
    Public Class Globe
        Implements IGlobe, IScene, IBasicMap, IActiveView
        Public ReadOnly Property Layers As New List(Of ILayer)
        Public ReadOnly Property GlobeDisplay As IGlobeDisplay = New GlobeDisplay Implements IGlobe.GlobeDisplay
        Public ReadOnly Property SpatialReference As ISpatialReference = New GeographicCoordinateSystem Implements IBasicMap.SpatialReference
        Public ReadOnly Property ExaggerationFactor As Double = 1 Implements IScene.ExaggerationFactor
        ''' <summary>
        ''' This stub never sets SceneGraph, so it is always Nothing, unlike ArcGIS, where a scene
        ''' always has a scene graph.
        ''' </summary>
        Public ReadOnly Property SceneGraph As ISceneGraph Implements IScene.SceneGraph
        Public Property Extent As IEnvelope Implements IActiveView.Extent
        ''' <summary>
        ''' This stub never sets ScreenDisplay, so it is always Nothing, unlike ArcGIS, where an
        ''' active view hands out its screen display.
        ''' </summary>
        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
        Public Event Refreshed As EventHandler

        Public Sub AddLayer(ByVal layer As ILayer) Implements IBasicMap.AddLayer
            Layers.Add(layer)
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public Sub DeleteLayer(ByVal layer As ILayer) Implements IBasicMap.DeleteLayer
            Layers.Remove(layer)
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property LayersOf(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer Implements IBasicMap.Layers
            Get
                Dim id = If(uid Is Nothing, Guid.Empty, New Guid(CStr(uid.Value)))
                Return New EnumLayer(Layers.Where(Function(l) uid Is Nothing OrElse l.GetType().GetInterfaces().Any(Function(i) i.GUID = id)))
            End Get
        End Property

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.ArcGlobe

    Public Interface IGMxApplication
    End Interface

    Public Interface IGMxDocument
        ReadOnly Property Scene As IScene
    End Interface

    Public Interface IGMxDocumentEvents_Event
    End Interface

    Public Class GMxDocument
        Implements IDocument, IGMxDocument
        Public ReadOnly Property Globe As New Globe
        Public ReadOnly Property Scene As IScene Implements IGMxDocument.Scene
            Get
                Return Globe
            End Get
        End Property
    End Class

    ''' <summary>The globe application that the host hands to the add-in as its hook.</summary>
    Public Class GMxApplication
        Implements IApplication, IGMxApplication
        Public ReadOnly Property Document As IDocument = New GMxDocument Implements IApplication.Document
        Public ReadOnly Property StatusBar As IStatusBar = New StatusBar Implements IApplication.StatusBar
    End Class

End Namespace
