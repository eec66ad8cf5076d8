' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Analyst3D (materials, the multipatch creator, scene and camera).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Analyst3D

    Public Interface IGeometryMaterial
        Property TextureImage As String
        Sub SetColor(ByVal red As Double, ByVal green As Double, ByVal blue As Double)
    End Interface

    ''' <summary>A colour or a texture; the texture's image is read in when the multipatch is created.</summary>
    <Serializable>
    Public Class GeometryMaterial
        Implements IGeometryMaterial
        Public Property TextureImage As String Implements IGeometryMaterial.TextureImage
        Public Property TextureBytes As Byte()
        Public Property Color As Double()

        Public Sub SetColor(ByVal red As Double, ByVal green As Double, ByVal blue As Double) Implements IGeometryMaterial.SetColor
            Color = {red, green, blue}
        End Sub
    End Class

    Public Interface IGeometryMaterialList
        Sub AddMaterial(ByVal material As IGeometryMaterial)
    End Interface

    Public Class GeometryMaterialList
        Implements IGeometryMaterialList
        Public ReadOnly Property Materials As New List(Of GeometryMaterial)

        Public Sub AddMaterial(ByVal material As IGeometryMaterial) Implements IGeometryMaterialList.AddMaterial
            Materials.Add(DirectCast(material, GeometryMaterial))
        End Sub
    End Class

    Public Interface IGeneralMultiPatchCreator
        Sub Init(ByVal numPoints As Integer, ByVal numPatches As Integer, ByVal hasMs As Boolean, ByVal hasIDs As Boolean,
                 ByVal hasNormals As Boolean, ByVal numTexturePoints As Integer, ByVal materials As IGeometryMaterialList)
        Sub SetPatchType(ByVal patch As Integer, ByVal patchType As esriPatchType)
        Sub SetMaterialIndex(ByVal patch As Integer, ByVal material As Integer)
        Sub SetPatchPointIndex(ByVal patch As Integer, ByVal point As Integer)
        Sub SetPatchTexturePointIndex(ByVal patch As Integer, ByVal point As Integer)
        Sub SetWKSPointZ(ByVal index As Integer, ByRef point As WKSPointZ)
        Sub SetTextureWKSPoint(ByVal index As Integer, ByRef point As WKSPoint)
        Function CreateMultiPatch() As IMultiPatch
        Sub ClearResources()
    End Interface

    Public Class GeneralMultiPatchCreator
        Implements IGeneralMultiPatchCreator
        Private patch As MultiPatch

        ''' <summary>
        ''' hasMs, hasIDs and hasNormals are ignored in this stub, unlike ArcObjects, where they
        ''' decide whether the created multipatch carries M values, point IDs and normals.
        ''' </summary>
        Public Sub Init(ByVal numPoints As Integer, ByVal numPatches As Integer, ByVal hasMs As Boolean, ByVal hasIDs As Boolean,
                        ByVal hasNormals As Boolean, ByVal numTexturePoints As Integer, ByVal materials As IGeometryMaterialList) Implements IGeneralMultiPatchCreator.Init
            patch = New MultiPatch With {
                .Points = New WKSPointZ(numPoints - 1) {}, .TexturePoints = New WKSPoint(numTexturePoints - 1) {},
                .PatchTypes = New esriPatchType(numPatches - 1) {}, .PatchPointIndex = New Integer(numPatches - 1) {},
                .PatchTexturePointIndex = New Integer(numPatches - 1) {}, .PatchMaterialIndex = New Integer(numPatches - 1) {},
                .Materials = DirectCast(materials, GeometryMaterialList).Materials}
        End Sub

        Public Sub SetPatchType(ByVal patch As Integer, ByVal patchType As esriPatchType) Implements IGeneralMultiPatchCreator.SetPatchType
            Me.patch.PatchTypes(patch) = patchType
        End Sub

        Public Sub SetMaterialIndex(ByVal patch As Integer, ByVal material As Integer) Implements IGeneralMultiPatchCreator.SetMaterialIndex
            Me.patch.PatchMaterialIndex(patch) = material
        End Sub

        Public Sub SetPatchPointIndex(ByVal patch As Integer, ByVal point As Integer) Implements IGeneralMultiPatchCreator.SetPatchPointIndex
            Me.patch.PatchPointIndex(patch) = point
        End Sub

        Public Sub SetPatchTexturePointIndex(ByVal patch As Integer, ByVal point As Integer) Implements IGeneralMultiPatchCreator.SetPatchTexturePointIndex
            Me.patch.PatchTexturePointIndex(patch) = point
        End Sub

        Public Sub SetWKSPointZ(ByVal index As Integer, ByRef point As WKSPointZ) Implements IGeneralMultiPatchCreator.SetWKSPointZ
            patch.Points(index) = point
        End Sub

        Public Sub SetTextureWKSPoint(ByVal index As Integer, ByRef point As WKSPoint) Implements IGeneralMultiPatchCreator.SetTextureWKSPoint
            patch.TexturePoints(index) = point
        End Sub

        Public Function CreateMultiPatch() As IMultiPatch Implements IGeneralMultiPatchCreator.CreateMultiPatch
            For Each material In patch.Materials
                If material.TextureImage IsNot Nothing Then material.TextureBytes = IO.File.ReadAllBytes(material.TextureImage)
            Next
            Return patch
        End Function

        Public Sub ClearResources() Implements IGeneralMultiPatchCreator.ClearResources
            patch = Nothing
        End Sub
    End Class

    Public Interface ICamera
        Property Observer As IPoint
        Property Target As IPoint
        Sub SetDefaultsMBB(ByVal extent As IEnvelope)
    End Interface

    Public Interface ISceneViewer
        ReadOnly Property Camera As ICamera
    End Interface

    Public Interface ISceneGraph
        ReadOnly Property ActiveViewer As ISceneViewer
    End Interface

    Public Interface IScene
        ReadOnly Property SceneGraph As ISceneGraph
        ReadOnly Property ExaggerationFactor As Double
    End Interface

End Namespace
