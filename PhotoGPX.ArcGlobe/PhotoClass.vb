Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Analyst3D
Imports ESRI.ArcGIS.Geometry
Imports System.Drawing.Imaging

''' <summary>
''' A geotagged photo: coordinates in degrees, a heading in degrees clockwise from north, and the
''' geometries built from them for the globe.
''' </summary>
Public Class PhotoClass

    ''' <summary>
    ''' Координаты точки съёмки
    ''' </summary>
    Public Property Shape As IGeometry
    ''' <summary>
    ''' Уникальный номер
    ''' </summary>
    Public Property Index As Integer
    ''' <summary>
    ''' Дата съемки
    ''' </summary>
    Public Property DateCreate As Date
    ''' <summary>
    ''' Путь к файлу с отм. ростра
    ''' </summary>
    Public Property PathFileName As String
    Public Property Latitude As Double
    Public Property Longitude As Double
    Public Property Height As Double
    Public Property Angle As Double

    Public ReadOnly Property PathFileName250 As String
        Get
            ' Left returns the whole string when it is shorter than 250 characters, and an empty
            ' string when PathFileName is Nothing.
            Return Left(PathFileName, 250)
        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            Return Path.GetFileName(PathFileName)
        End Get
    End Property

    Public ReadOnly Property FormatDateCreate As String
        Get
            Return Format(DateCreate, "dddd, dd MMMM yyyy HH:mm:ss")
        End Get
    End Property

    Public ReadOnly Property FormatLatitude As String
        Get
            Return ToFormat(Latitude)
        End Get
    End Property

    Public ReadOnly Property FormatLongitude As String
        Get
            Return ToFormat(Longitude)
        End Get
    End Property

    Public ReadOnly Property FormatAngle As String
        Get
            Dim compass() As String = {"на север", "на северо-восток", "на восток", "на юго-восток", "на юг", "на юго-запад", "на запад", "на северо-запад"}
            ' Each compass sector spans 45 degrees centred on its direction, and CInt rounds halves
            ' to even. Angle 80 gives 80 / 45 = 1.8, rounded to 2, "на восток". Angle 350 gives 7.8,
            ' rounded to 8, which is north again.
            Dim i = CInt(Me.Angle / 45)
            If i < 0 Then i = 0
            If i = 8 Then i = 0
            Return compass(i) & " (" & Format(Me.Angle, "N0") & ")"
        End Get
    End Property

    ''' <summary>
    ''' Координата точки X
    ''' </summary>
    Public ReadOnly Property CoordX As Double
        Get
            Return CType(Shape, IPoint).X
        End Get
    End Property

    ''' <summary>
    ''' Координата точки Y
    ''' </summary>
    Public ReadOnly Property CoordY As Double
        Get
            Return CType(Shape, IPoint).Y
        End Get
    End Property

    ''' <summary>
    ''' Координата точки Z
    ''' </summary>
    Public ReadOnly Property CoordZ As Double
        Get
            ' Nothing becomes 0 for a Double, so a point without Z reports a height of 0. CoordX,
            ' CoordY and CoordZ require Shape to hold a point.
            If CType(Shape, IZAware).ZAware Then Return CType(Shape, IPoint).Z Else Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Задать геометрию точки
    ''' </summary>
    Public Sub DefineGeometry(ByVal IsZSupport As Boolean, ByVal gcs As ISpatialReference, ByVal pcs As ISpatialReference)
        Dim pPoint As IPoint
        pPoint = New Point
        pPoint.Y = Latitude
        pPoint.X = Longitude
        pPoint.SpatialReference = gcs
        ' Project converts the coordinates in place from gcs into pcs. Z is set only after
        ' projection.
        pPoint.Project(pcs)
        If IsZSupport Then
            CType(pPoint, IZAware).ZAware = True
            pPoint.Z = Height
        End If
        Shape = pPoint
    End Sub

    ''' <summary>
    ''' Образмерить точку
    ''' </summary>
    Public Function DefineMulti(ByVal isZsupport As Boolean, ByVal ViewDistance As Double, ByVal ViewWidth As Double) As IGeometry
        Dim pMultiPatch As IMultiPatch
        Dim pPoint As IPoint = Shape

        ' The photo is shrunk to 10% per side and saved as a temporary BMP beside it, named "__"
        ' plus the file name, for use as the texture. A 4000x3000 photo becomes 400x300.
        Dim bitm As New Bitmap(PathFileName)
        Dim bitm1 As New Bitmap(bitm, CType(bitm.Width * 0.1, Integer), CType(bitm.Height * 0.1, Integer))
        Dim bmpPath As String = Path.Combine(Path.GetDirectoryName(PathFileName), "__" & Path.GetFileNameWithoutExtension(PathFileName) & ".bmp")
        ' The aspect ratio must be read before the bitmap is disposed; it sets the panel height.
        Dim pct As Double = bitm.Height / bitm.Width
        Try
            bitm1.Save(bmpPath, ImageFormat.Bmp)
        Finally
            bitm.Dispose()
            bitm1.Dispose()
        End Try

        Dim pImgMat As IGeometryMaterial = New GeometryMaterial
        Dim pClrMat As IGeometryMaterial = New GeometryMaterial
        pImgMat.TextureImage = bmpPath
        pClrMat.SetColor(0.5, 0.5, 0.5)
        Dim pGeoMatList As IGeometryMaterialList = New GeometryMaterialList
        pGeoMatList.AddMaterial(pImgMat)
        pGeoMatList.AddMaterial(pClrMat)
        If Marshal.IsComObject(pImgMat) Then Marshal.ReleaseComObject(pImgMat)
        If Marshal.IsComObject(pClrMat) Then Marshal.ReleaseComObject(pClrMat)

        Dim pGenMPCreator As IGeneralMultiPatchCreator = New GeneralMultiPatchCreator
        '   Tell the creator how many patches, points, parts, texture points, and materials
        '   are in the patch.        
        pGenMPCreator.Init(8, 2, False, False, False, 8, pGeoMatList)
        '   Set what sort of multipatch primitive each patch is.        
        pGenMPCreator.SetPatchType(0, esriPatchType.esriPatchTypeTriangleStrip)
        pGenMPCreator.SetPatchType(1, esriPatchType.esriPatchTypeTriangleStrip)
        '   Set the appropriate material index based on the contents of the materials in the 
        '   material list.       
        pGenMPCreator.SetMaterialIndex(0, 0)
        pGenMPCreator.SetMaterialIndex(1, 1)
        '   Tell the creator where in the points array the first point for each patch starts.    
        pGenMPCreator.SetPatchPointIndex(0, 0)
        pGenMPCreator.SetPatchPointIndex(1, 4)
        pGenMPCreator.SetPatchTexturePointIndex(0, 0)
        pGenMPCreator.SetPatchTexturePointIndex(1, 4)

        ' Turns the compass heading into an angle counted counterclockwise from +X. Angle 0 gives
        ' 90 degrees, so the panel centre lies ViewDistance along +Y. Angle 90 gives 0, so it lies
        ' along +X.
        Dim ang = (90 - Angle) * Math.PI / 180

        Dim vX = pPoint.X + Math.Cos(ang) * ViewDistance
        Dim vY = pPoint.Y + Math.Sin(ang) * ViewDistance


        ' Corners sit ViewWidth / 2 to either side of the centre, perpendicular to the view
        ' direction.
        Dim X1 = vX + Math.Cos(ang + Math.PI / 2) * ViewWidth / 2
        Dim Y1 = vY + Math.Sin(ang + Math.PI / 2) * ViewWidth / 2

        Dim X4 = vX + Math.Cos(ang - Math.PI / 2) * ViewWidth / 2
        Dim Y4 = vY + Math.Sin(ang - Math.PI / 2) * ViewWidth / 2


        ' A second, parallel quad 0.01 units farther out carries the grey material, so the two
        ' patches never share a plane.
        vX = pPoint.X + Math.Cos(ang) * (ViewDistance + 0.01)
        vY = pPoint.Y + Math.Sin(ang) * (ViewDistance + 0.01)

        Dim X2 = vX + Math.Cos(ang + Math.PI / 2) * ViewWidth / 2
        Dim Y2 = vY + Math.Sin(ang + Math.PI / 2) * ViewWidth / 2

        Dim X3 = vX + Math.Cos(ang - Math.PI / 2) * ViewWidth / 2
        Dim Y3 = vY + Math.Sin(ang - Math.PI / 2) * ViewWidth / 2

        Dim z As Double
        If isZsupport Then z = pPoint.Z Else z = 0

        Dim pt1 As New WKSPointZ
        Dim pt2 As New WKSPointZ
        Dim pt3 As New WKSPointZ
        Dim pt4 As New WKSPointZ

        pt1.X = X1
        pt1.Y = Y1
        ' Height = ViewWidth * pct keeps the photo's proportions. With 3000 / 4000 = 0.75 and
        ' ViewWidth 10, the panel is 7.5 high above the base z.
        pt1.Z = ViewWidth * pct + z
        pt2.X = X4
        pt2.Y = Y4
        pt2.Z = ViewWidth * pct + z

        pt3.X = X1
        pt3.Y = Y1
        pt3.Z = z
        pt4.X = X4
        pt4.Y = Y4
        pt4.Z = z

        ' The strip alternates top and bottom corners, first on one side and then on the other, so
        ' its four points form two triangles. Point i pairs with texture point i.
        pGenMPCreator.SetWKSPointZ(0, pt2)
        pGenMPCreator.SetWKSPointZ(1, pt4)
        pGenMPCreator.SetWKSPointZ(2, pt1)
        pGenMPCreator.SetWKSPointZ(3, pt3)

        pt1 = New WKSPointZ
        pt2 = New WKSPointZ
        pt3 = New WKSPointZ
        pt4 = New WKSPointZ

        pt1.X = X2
        pt1.Y = Y2
        pt1.Z = ViewWidth * pct + z
        pt2.X = X3
        pt2.Y = Y3
        pt2.Z = ViewWidth * pct + z

        pt3.X = X2
        pt3.Y = Y2
        pt3.Z = z
        pt4.X = X3
        pt4.Y = Y3
        pt4.Z = z

        pGenMPCreator.SetWKSPointZ(4, pt2)
        pGenMPCreator.SetWKSPointZ(5, pt4)
        pGenMPCreator.SetWKSPointZ(6, pt1)
        pGenMPCreator.SetWKSPointZ(7, pt3)


        ' this texture mapping works in this case but not generically - it works because the
        ' texture images are rectangles and the texture point coordinates are set to use the
        ' full image.  If however you are texture mapping a quadrilateral, you
        ' will need to modify the UV texture coordinates and turn off wrapping around edges.

        Dim ptLB As New WKSPoint
        Dim ptLT As New WKSPoint
        Dim ptPB As New WKSPoint
        Dim ptPT As New WKSPoint

        ptLB.X = 0
        ptLB.Y = 0
        ptPB.X = 1
        ptPB.Y = 0
        ptLT.X = 0
        ptLT.Y = 1
        ptPT.X = 1
        ptPT.Y = 1

        ' Texture points 0-3 pair with points 0-3 and map the whole image onto the first quad.
        pGenMPCreator.SetTextureWKSPoint(0, ptPB)
        pGenMPCreator.SetTextureWKSPoint(1, ptPT)
        pGenMPCreator.SetTextureWKSPoint(2, ptLB)
        pGenMPCreator.SetTextureWKSPoint(3, ptLT)


        ptLB = New WKSPoint
        ptLT = New WKSPoint
        ptPB = New WKSPoint
        ptPT = New WKSPoint

        ptLB.X = 0
        ptLB.Y = 0
        ptPB.X = 1
        ptPB.Y = 0
        ptLT.X = 0
        ptLT.Y = 1
        ptPT.X = 1
        ptPT.Y = 1

        pGenMPCreator.SetTextureWKSPoint(4, ptPB)
        pGenMPCreator.SetTextureWKSPoint(5, ptPT)
        pGenMPCreator.SetTextureWKSPoint(6, ptLB)
        pGenMPCreator.SetTextureWKSPoint(7, ptLT)


        ' The creator's resources are cleared, and the temporary BMP deleted, only after the
        ' multipatch has been created.
        pMultiPatch = pGenMPCreator.CreateMultiPatch
        pGenMPCreator.ClearResources()

        File.Delete(bmpPath)
        Return pMultiPatch
    End Function

    ''' <summary>
    ''' Formats decimal degrees as degrees'minutes'seconds, with seconds rounded. 55.7558 gives 55,
    ''' then Int(0.7558 * 60) = 45, then CInt(0.348 * 60) = 21, so "55'45'21". A negative value
    ''' keeps its sign in front: -37.5 gives "-37'30'0".
    ''' </summary>
    Private Function ToFormat(ByVal zz As Double) As String
        Dim g, m As Integer
        Dim v As Double
        Dim az As Double = Math.Abs(zz)

        g = CInt(Int(az))
        v = az - g
        m = CInt(Int(v * 60))
        v = (az - g) * 60
        Dim s = v - Int(v)
        Dim ss = CInt(s * 60)
        ' Seconds that round up to 60 carry into the minutes, and 60 minutes into the degrees.
        If ss = 60 Then ss = 0 : m += 1
        If m = 60 Then m = 0 : g += 1
        Return If(zz < 0, "-", "") & g.ToString & "'" & m.ToString & "'" & ss.ToString
    End Function

End Class
