' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Geometry. Points, envelopes and multipatches, with projection
' between GCS WGS 1984 (4326) and Web Mercator (102113) by the spherical formulas.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geometry

    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultiPatch = 9
    End Enum

    Public Enum esriPatchType
        esriPatchTypeTriangleStrip = 0
    End Enum

    Public Interface ISpatialReference
        ReadOnly Property Name As String
    End Interface

    Public Interface IGeographicCoordinateSystem
        Inherits ISpatialReference
    End Interface

    Public Interface IProjectedCoordinateSystem
        Inherits ISpatialReference
    End Interface

    <Serializable>
    Public Class GeographicCoordinateSystem
        Implements IGeographicCoordinateSystem
        Public ReadOnly Property Name As String = "GCS_WGS_1984" Implements ISpatialReference.Name
    End Class

    <Serializable>
    Public Class ProjectedCoordinateSystem
        Implements IProjectedCoordinateSystem
        Public ReadOnly Property Name As String = "WGS_1984_Web_Mercator" Implements ISpatialReference.Name
    End Class

    <Serializable>
    Public Class UnknownCoordinateSystem
        Implements ISpatialReference
        Public ReadOnly Property Name As String = "Unknown" Implements ISpatialReference.Name
    End Class

    Public Class SpatialReferenceEnvironment
        Public Function CreateGeographicCoordinateSystem(ByVal code As Integer) As IGeographicCoordinateSystem
            ' Only WKID 4326 is known here, and any other code throws ArgumentException. ArcGIS
            ' creates any geographic coordinate system it defines.
            If code <> 4326 Then Throw New ArgumentException("Unsupported geographic coordinate system " & code)
            Return New GeographicCoordinateSystem
        End Function

        Public Function CreateProjectedCoordinateSystem(ByVal code As Integer) As IProjectedCoordinateSystem
            ' Only 102113 is accepted here, while ArcGIS also creates the many other projected
            ' systems it defines.
            If code <> 102113 Then Throw New ArgumentException("Unsupported projected coordinate system " & code)
            Return New ProjectedCoordinateSystem
        End Function
    End Class

    Friend Module Projection
        Private Const R As Double = 6378137

        ''' <summary>Converts x (longitude) and y (latitude) between degrees and Web Mercator metres.</summary>
        Friend Sub ProjectXY(ByRef x As Double, ByRef y As Double, ByVal source As ISpatialReference, ByVal target As ISpatialReference)
            If source Is Nothing OrElse target Is Nothing OrElse source.Name = target.Name Then Return
            If TypeOf source Is IGeographicCoordinateSystem AndAlso TypeOf target Is IProjectedCoordinateSystem Then
                x = R * x * Math.PI / 180
                y = R * Math.Log(Math.Tan(Math.PI / 4 + y * Math.PI / 360))
            ElseIf TypeOf source Is IProjectedCoordinateSystem AndAlso TypeOf target Is IGeographicCoordinateSystem Then
                x = x / R * 180 / Math.PI
                y = (2 * Math.Atan(Math.Exp(y / R)) - Math.PI / 2) * 180 / Math.PI
            End If
        End Sub
    End Module

    Public Interface IGeometry
        Property SpatialReference As ISpatialReference
        Sub Project(ByVal target As ISpatialReference)
        Sub QueryEnvelope(ByVal envelope As IEnvelope)
    End Interface

    Public Interface IZAware
        Property ZAware As Boolean
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Property Z As Double
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property XMax As Double
        Property YMin As Double
        Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
    End Interface

    Public Interface IMultiPatch
        Inherits IGeometry
    End Interface

    <Serializable>
    Public Class Point
        Implements IPoint, IZAware
        Public Property X As Double Implements IPoint.X
        Public Property Y As Double Implements IPoint.Y
        Public Property Z As Double Implements IPoint.Z
        Public Property ZAware As Boolean Implements IZAware.ZAware
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public Sub Project(ByVal target As ISpatialReference) Implements IGeometry.Project
            ProjectXY(X, Y, SpatialReference, target)
            SpatialReference = target
        End Sub

        Public Sub QueryEnvelope(ByVal envelope As IEnvelope) Implements IGeometry.QueryEnvelope
            envelope.XMin = X : envelope.XMax = X : envelope.YMin = Y : envelope.YMax = Y
            envelope.SpatialReference = SpatialReference
        End Sub
    End Class

    <Serializable>
    Public Class Envelope
        Implements IEnvelope, IClone
        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property YMax As Double Implements IEnvelope.YMax
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property

        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property

        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = Width * (dx - 1) / 2
                dy = Height * (dy - 1) / 2
            End If
            XMin -= dx : XMax += dx : YMin -= dy : YMax += dy
        End Sub

        Public Sub Project(ByVal target As ISpatialReference) Implements IGeometry.Project
            ProjectXY(_XMin, _YMin, SpatialReference, target)
            ProjectXY(_XMax, _YMax, SpatialReference, target)
            SpatialReference = target
        End Sub

        Public Sub QueryEnvelope(ByVal envelope As IEnvelope) Implements IGeometry.QueryEnvelope
            envelope.XMin = XMin : envelope.XMax = XMax : envelope.YMin = YMin : envelope.YMax = YMax
            envelope.SpatialReference = SpatialReference
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Return DirectCast(MemberwiseClone(), IClone)
        End Function

        ''' <summary>Grows the envelope to take in another one.</summary>
        Friend Sub Union(ByVal other As IEnvelope, ByVal first As Boolean)
            XMin = If(first, other.XMin, Math.Min(XMin, other.XMin))
            XMax = If(first, other.XMax, Math.Max(XMax, other.XMax))
            YMin = If(first, other.YMin, Math.Min(YMin, other.YMin))
            YMax = If(first, other.YMax, Math.Max(YMax, other.YMax))
        End Sub
    End Class

    ''' <summary>Patches of points with their types, materials and texture points, as the creator built them.</summary>
    <Serializable>
    Public Class MultiPatch
        Implements IMultiPatch
        Public Property Points As WKSPointZ()
        Public Property TexturePoints As WKSPoint()
        Public Property PatchTypes As esriPatchType()
        Public Property PatchPointIndex As Integer()
        Public Property PatchTexturePointIndex As Integer()
        Public Property PatchMaterialIndex As Integer()
        Public Property Materials As List(Of Analyst3D.GeometryMaterial)
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference

        Public Sub Project(ByVal target As ISpatialReference) Implements IGeometry.Project
            For i = 0 To Points.Length - 1
                ProjectXY(Points(i).X, Points(i).Y, SpatialReference, target)
            Next
            SpatialReference = target
        End Sub

        Public Sub QueryEnvelope(ByVal envelope As IEnvelope) Implements IGeometry.QueryEnvelope
            ' An empty Points array makes Min throw InvalidOperationException, where ArcGIS gives
            ' an empty envelope for an empty multipatch.
            envelope.XMin = Points.Min(Function(p) p.X) : envelope.XMax = Points.Max(Function(p) p.X)
            envelope.YMin = Points.Min(Function(p) p.Y) : envelope.YMax = Points.Max(Function(p) p.Y)
            envelope.SpatialReference = SpatialReference
        End Sub
    End Class

End Namespace
