' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Carto (map, layers, renderers) and ESRI.ArcGIS.Display (colours,
' symbols), and stdole's font.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Enum esriSymbolRotationType
        esriRotateSymbolGeographic = 0
        esriRotateSymbolArithmetic = 1
    End Enum

    Public Interface ILayer
        Property Name As String
    End Interface

    <Guid("40A9E885-5533-11d0-98BE-00805F7CED21")>
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
    End Interface

    Public Interface IFeatureRenderer
    End Interface

    Public Interface ISimpleRenderer
        Inherits IFeatureRenderer
        Property Symbol As ISymbol
    End Interface

    Public Interface IRotationRenderer
        Property RotationType As esriSymbolRotationType
        Property RotationField As String
    End Interface

    Public Class SimpleRenderer
        Implements ISimpleRenderer, IRotationRenderer
        Public Property Symbol As ISymbol Implements ISimpleRenderer.Symbol
        Public Property RotationType As esriSymbolRotationType Implements IRotationRenderer.RotationType
        Public Property RotationField As String Implements IRotationRenderer.RotationField
    End Class

    Public Interface IAnnotateLayerProperties
        Property DisplayAnnotation As Boolean
    End Interface

    Public Interface ILabelEngineLayerProperties
        Property IsExpressionSimple As Boolean
        Property Expression As String
    End Interface

    Public Interface IAnnotateLayerPropertiesCollection
        Sub QueryItem(ByVal index As Integer, ByRef properties As IAnnotateLayerProperties, ByRef placedElements As Object, ByRef unplacedElements As Object)
    End Interface

    Public Interface IGeoFeatureLayer
        Inherits IFeatureLayer
        Property Renderer As IFeatureRenderer
        Property DisplayAnnotation As Boolean
        ReadOnly Property AnnotationProperties As IAnnotateLayerPropertiesCollection
    End Interface

    Public Class FeatureLayer
        Implements IGeoFeatureLayer
        Public Property Name As String Implements ILayer.Name
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
        Public Property Renderer As IFeatureRenderer Implements IGeoFeatureLayer.Renderer
        Public Property DisplayAnnotation As Boolean Implements IGeoFeatureLayer.DisplayAnnotation
        Public Property AnnotationProperties As IAnnotateLayerPropertiesCollection Implements IGeoFeatureLayer.AnnotationProperties
    End Class

    Public Interface IEnumLayer
        Function [Next]() As ILayer
    End Interface

    ''' <summary>
    ''' This stub gives only Next, with no Reset to start the layers over, unlike ArcObjects'
    ''' IEnumLayer.
    ''' </summary>
    Public Class EnumLayer
        Implements IEnumLayer
        Private ReadOnly items As Queue(Of ILayer)

        Public Sub New(ByVal layers As IEnumerable(Of ILayer))
            items = New Queue(Of ILayer)(layers)
        End Sub

        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            Return If(items.Count = 0, Nothing, items.Dequeue())
        End Function
    End Class

    ''' <summary>A map document's map. A scene and a globe are no IMap; a map is also an IBasicMap.</summary>
    Public Interface IMap
    End Interface

    ''' <summary>What a map, a scene and a globe have in common.</summary>
    Public Interface IBasicMap
        ReadOnly Property SpatialReference As ISpatialReference
        Sub AddLayer(ByVal layer As ILayer)
        Sub DeleteLayer(ByVal layer As ILayer)
        ''' <summary>The layers that implement the interface whose id the UID holds (all layers for Nothing).</summary>
        ReadOnly Property Layers(ByVal uid As UID, ByVal recursive As Boolean) As IEnumLayer
    End Interface

    Public Interface IActiveView
        Property Extent As IEnvelope
        ReadOnly Property ScreenDisplay As IScreenDisplay
        Sub Refresh()
    End Interface

End Namespace

Namespace ESRI.ArcGIS.Display

    ''' <summary>
    ''' This stub has only the circle and square styles, while ArcObjects also defines the cross, X
    ''' and diamond styles.
    ''' </summary>
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
    End Enum

    Public Interface IColor
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface IMarkerSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Size As Double
        Property YOffset As Double
    End Interface

    Public Interface ICharacterMarkerSymbol
        Inherits IMarkerSymbol
        Property Font As stdole.IFontDisp
        Property CharacterIndex As Integer
    End Interface

    Public Class CharacterMarkerSymbol
        Implements ICharacterMarkerSymbol
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Size As Double Implements IMarkerSymbol.Size
        Public Property YOffset As Double Implements IMarkerSymbol.YOffset
        Public Property Font As stdole.IFontDisp Implements ICharacterMarkerSymbol.Font
        Public Property CharacterIndex As Integer Implements ICharacterMarkerSymbol.CharacterIndex
    End Class

    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
        Property Style As esriSimpleMarkerStyle
        Property Outline As Boolean
        Property OutlineSize As Double
        Property OutlineColor As IColor
    End Interface

    Public Class SimpleMarkerSymbol
        Implements ISimpleMarkerSymbol
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Size As Double Implements IMarkerSymbol.Size
        Public Property YOffset As Double Implements IMarkerSymbol.YOffset
        Public Property Style As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Outline As Boolean Implements ISimpleMarkerSymbol.Outline
        Public Property OutlineSize As Double Implements ISimpleMarkerSymbol.OutlineSize
        Public Property OutlineColor As IColor Implements ISimpleMarkerSymbol.OutlineColor
    End Class

    Public Interface IDisplayTransformation
        Property Rotation As Double
    End Interface

    Public Interface IScreenDisplay
        ReadOnly Property DisplayTransformation As IDisplayTransformation
    End Interface

End Namespace

Namespace stdole

    Public Interface IFontDisp
        Property Name As String
        Property Size As Decimal
    End Interface

    Public Class StdFont
        Implements IFontDisp
        Public Property Name As String Implements IFontDisp.Name
        Public Property Size As Decimal Implements IFontDisp.Size
    End Class

End Namespace
