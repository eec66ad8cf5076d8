' Holds one geotagged photo's file path, capture time, latitude, longitude, height and view angle,
' and builds ArcGIS geometry from them. DefineGeometry has to run first: it projects the
' geographic coordinates into a point kept in Shape, which CoordX, CoordY, CoordZ and DefineMulti
' all read. DefineMulti saves a one-tenth-size bitmap copy of the photo next to it and uses it as
' a texture on a vertical rectangle placed ViewDistance ahead of the point along Angle. It deletes
' the copy once the multipatch is built. The Format properties give display text: a long date,
' degrees'minutes'seconds and one of eight compass direction phrases.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports ESRI.ArcGIS.Analyst3D
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices

Public Class PhotoClass
    ''' <summary>
    ''' DefineGeometry sets this to a projected IPoint, and CoordX, CoordY, CoordZ and DefineMulti
    ''' cast it to IPoint, so they need that call to have run first.
    ''' </summary>
    Public Property Shape As IGeometry
    Public Property Index As Int32
    ' Файл фотографии
    Public Property PathFileName As String
    Public ReadOnly Property PathFileName250 As String
        Get
            Return Strings.Left(PathFileName, 250)
        End Get
    End Property
    Public ReadOnly Property FileName As String
        Get
            Return IO.Path.GetFileName(PathFileName)
        End Get
    End Property
    ' Дата съемки
    Public Property DateCreate As Date
    Public ReadOnly Property FormatDateCreate As String
        Get
            ' The pattern uses full day and month names, which come out in the current culture's
            ' language.
            Return Format(DateCreate, "dddd, dd MMMM yyyy HH:mm:ss")
        End Get
    End Property
    ' Атрибуты
    Public Property Latitude As Double
    Public ReadOnly Property FormatLatitude As String
        Get
            Return ToFormat(Latitude)
        End Get
    End Property
    Public Property Longitude As Double
    Public ReadOnly Property FormatLongitude As String
        Get
            Return ToFormat(Longitude)
        End Get
    End Property
    Public Property Height As Double
    Public Property Angle As Double
    Public ReadOnly Property FormatAngle As String
        Get
            ' Index 0 is north and each next index turns 45 degrees clockwise, matching an Angle
            ' measured clockwise from north, as DefineMulti also treats it.
            Dim s(7) As String
            s(0) = "на север"
            s(1) = "на северо-восток"
            s(2) = "на восток"
            s(3) = "на юго-восток"
            s(4) = "на юг"
            s(5) = "на юго-запад"
            s(6) = "на запад"
            s(7) = "на северо-запад"

            ' Angle is meant to be 0–360, each sector 45 degrees centred on its direction. CInt
            ' rounds halves to even, so 80 gives 80 / 45 = 1.8, which becomes 2, "на восток".
            ' Results below 0 clamp to 0, and 8 (from 337.5 up to 360) is north again; an Angle
            ' above 382.5 would index past the array.
            Dim ii As Int32 = CInt(Angle / 45)
            If ii < 0 Then ii = 0
            If ii = 8 Then ii = 0
            ' The direction phrase is followed by the angle rounded to whole degrees, so 80 gives
            ' "на восток (80)".
            Return s(ii) & " (" & Format(Angle, "N0") & ")"
        End Get
    End Property


    Public ReadOnly Property CoordX As Double
        Get
            Return CType(Shape, IPoint).X
        End Get
    End Property
    Public ReadOnly Property CoordY As Double
        Get
            Return CType(Shape, IPoint).Y
        End Get
    End Property
    Public ReadOnly Property CoordZ As Double
        Get
            ' A point that is not Z-aware reports 0, and DefineGeometry sets ZAware only when its
            ' IsZSupport flag is True.
            If DirectCast(Shape, IZAware).ZAware Then
                Return CType(Shape, IPoint).Z
            Else
                Return 0
            End If
        End Get
    End Property
    Public Sub DefineGeometry(ByVal IsZSupport As Boolean, ByVal gcs As ISpatialReference, ByVal pcs As ISpatialReference)
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
        ' Latitude goes to Y and longitude to X, the axis order a geographic coordinate system
        ' uses.
        p.Y = Latitude
        p.X = Longitude

        ' The point is tagged with gcs before Project, so Project knows which system it converts
        ' from. Shape ends up in pcs units.
        p.SpatialReference = gcs
        p.Project(pcs)
        ' Z is set after projecting, so Height is kept exactly as given and is not passed through
        ' the projection.
        If IsZSupport Then
            DirectCast(p, IZAware).ZAware = True
            p.Z = Height
        End If

        Shape = p
    End Sub

    Public Function DefineMulti(ByVal isZsupport As Boolean, ByVal ViewDistance As Double, ByVal ViewWidth As Double) As IGeometry

        ' The X and Y here are in pcs units, and ViewDistance and ViewWidth are added to them
        ' directly, so those two values are taken in the same units.
        Dim p As IPoint = CType(Shape, IPoint) 'geo

        ' открываем фото, берем от него данные
        Dim bm As Bitmap = New Bitmap(PathFileName)
        ' The texture copy is a tenth of the original on each side, so 4000×3000 becomes 400×300,
        ' with CInt rounding each side.
        Dim bm2 As Bitmap = New Bitmap(bm, CInt(bm.Width * 0.1), CInt(bm.Height * 0.1))
        ' сохраняем и закрываем
        Dim p_file As String = IO.Path.Combine(IO.Path.GetDirectoryName(PathFileName), "__" & IO.Path.GetFileNameWithoutExtension(PathFileName) & ".bmp")
        ' kp is height over width, for example 3000 / 4000 = 0.75. It is read from the full-size
        ' image before disposal and later sets the rectangle's height to ViewWidth * kp.
        Dim kp As Double = bm.Height / bm.Width
        Try
            bm2.Save(p_file, ImageFormat.Bmp)
        Finally
            bm.Dispose()
            bm2.Dispose()
        End Try
        ' делаем текстуру
        Dim mat1, mat2 As IGeometryMaterial
        mat1 = New ESRI.ArcGIS.Analyst3D.GeometryMaterial()
        mat2 = New ESRI.ArcGIS.Analyst3D.GeometryMaterial()
        ' Material 0 textures a patch with the saved copy, and material 1 is a plain mid-grey
        ' colour.
        mat1.TextureImage = p_file
        mat2.SetColor(0.5, 0.5, 0.5)

        'Добавляем в список
        Dim matlist As IGeometryMaterialList
        matlist = New ESRI.ArcGIS.Analyst3D.GeometryMaterialList()
        matlist.AddMaterial(mat1)
        matlist.AddMaterial(mat2)
        If Marshal.IsComObject(mat1) Then Marshal.ReleaseComObject(mat1)
        If Marshal.IsComObject(mat2) Then Marshal.ReleaseComObject(mat2)

        ' Создаем сам треугольник
        ' Create a new instance of a multipatch creator.
        Dim genMultiPatchCreator As IGeneralMultiPatchCreator
        genMultiPatchCreator = New ESRI.ArcGIS.Analyst3D.GeneralMultiPatchCreator()

        ' Define the initial arrays for the multipatch.
        genMultiPatchCreator.Init(8, 2, False, False, False, 8, matlist)

        ' Each patch is a four-point triangle strip, which draws a rectangle as two triangles
        ' sharing a diagonal.
        genMultiPatchCreator.SetPatchType(0, esriPatchType.esriPatchTypeTriangleStrip)
        genMultiPatchCreator.SetPatchType(1, esriPatchType.esriPatchTypeTriangleStrip)
        ' Set materials to be applied to each patch.
        genMultiPatchCreator.SetMaterialIndex(0, 0)
        genMultiPatchCreator.SetMaterialIndex(1, 1)
        ' Patch 0 starts at point 0 and patch 1 at point 4, so points 0–3 form the first patch and
        ' 4–7 the second. Texture points are split the same way.
        genMultiPatchCreator.SetPatchPointIndex(0, 0)
        genMultiPatchCreator.SetPatchPointIndex(1, 4)

        genMultiPatchCreator.SetPatchTexturePointIndex(0, 0)
        genMultiPatchCreator.SetPatchTexturePointIndex(1, 4)

        ' Сдвигаем фото на расстояние ViewDistance
        Dim rad As Double = (90 - Angle) * Math.PI / 180
        Dim x1, x2, x3, x4, xCentre, y1, y2, y3, y4, yCentre, z0 As Double
        xCentre = p.X + Math.Cos(rad) * ViewDistance
        yCentre = p.Y + Math.Sin(rad) * ViewDistance

        'вертикальный квадрат видимости
        x1 = xCentre + Math.Cos(rad + Math.PI / 2) * ViewWidth / 2
        y1 = yCentre + Math.Sin(rad + Math.PI / 2) * ViewWidth / 2
        x2 = xCentre + Math.Cos(rad - Math.PI / 2) * ViewWidth / 2
        y2 = yCentre + Math.Sin(rad - Math.PI / 2) * ViewWidth / 2

        ' The second rectangle's corners are computed 0.01 farther along the view direction, which
        ' makes a second face just behind the first.
        xCentre = p.X + Math.Cos(rad) * (ViewDistance + 0.01)
        yCentre = p.Y + Math.Sin(rad) * (ViewDistance + 0.01)

        x3 = xCentre + Math.Cos(rad + Math.PI / 2) * ViewWidth / 2
        y3 = yCentre + Math.Sin(rad + Math.PI / 2) * ViewWidth / 2
        x4 = xCentre + Math.Cos(rad - Math.PI / 2) * ViewWidth / 2
        y4 = yCentre + Math.Sin(rad - Math.PI / 2) * ViewWidth / 2

        ' With isZsupport True, p.Z is read, and DefineGeometry gives it Height only when its own
        ' flag was also True.
        If isZsupport Then
            z0 = p.Z
        Else
            z0 = 0
        End If


        Dim wksZ1, wksZ2, wksZ3, wksZ4 As WKSPointZ
        wksZ1 = New WKSPointZ()
        wksZ3 = New WKSPointZ()
        wksZ2 = New WKSPointZ()
        wksZ4 = New WKSPointZ()

        wksZ1.X = x1
        wksZ1.Y = y1
        ' The top corners sit ViewWidth * kp above z0, which keeps the photo's aspect ratio. For
        ' example, ViewWidth 10 with kp 0.75 gives a height of 7.5.
        wksZ1.Z = ViewWidth * kp + z0

        wksZ2.X = x2
        wksZ2.Y = y2
        wksZ2.Z = ViewWidth * kp + z0

        wksZ3.X = x1
        wksZ3.Y = y1
        wksZ3.Z = z0

        wksZ4.X = x2
        wksZ4.Y = y2
        wksZ4.Z = z0

        ' Set the points (1 ring of 4 points).
        genMultiPatchCreator.SetWKSPointZ(0, wksZ2)
        genMultiPatchCreator.SetWKSPointZ(1, wksZ4)
        genMultiPatchCreator.SetWKSPointZ(2, wksZ1)
        genMultiPatchCreator.SetWKSPointZ(3, wksZ3)

        ' создаем квадратик видимости
        wksZ1 = New WKSPointZ()
        wksZ3 = New WKSPointZ()
        wksZ2 = New WKSPointZ()
        wksZ4 = New WKSPointZ()

        wksZ1.X = x3
        wksZ1.Y = y3
        wksZ1.Z = ViewWidth * kp + z0

        wksZ2.X = x4
        wksZ2.Y = y4
        wksZ2.Z = ViewWidth * kp + z0

        wksZ3.X = x3
        wksZ3.Y = y3
        wksZ3.Z = z0

        wksZ4.X = x4
        wksZ4.Y = y4
        wksZ4.Z = z0

        ' The second rectangle uses the same strip order with its corners moved back by 0.01.
        genMultiPatchCreator.SetWKSPointZ(4, wksZ2)
        genMultiPatchCreator.SetWKSPointZ(5, wksZ4)
        genMultiPatchCreator.SetWKSPointZ(6, wksZ1)
        genMultiPatchCreator.SetWKSPointZ(7, wksZ3)

        Dim wksP1, wksP2, wksP3, wksP4 As WKSPoint
        wksP1 = New WKSPoint()
        wksP2 = New WKSPoint()
        wksP3 = New WKSPoint()
        wksP4 = New WKSPoint()

        ' Texture u runs from 0 at the left edge to 1 at the right, and v from 0 at the top to 1
        ' at the bottom. The pairing below maps the whole image once onto each rectangle.
        wksP1.X = 0
        wksP1.Y = 0
        wksP3.X = 1
        wksP3.Y = 0
        wksP2.X = 0
        wksP2.Y = 1
        wksP4.X = 1
        wksP4.Y = 1

        genMultiPatchCreator.SetTextureWKSPoint(0, wksP3)
        genMultiPatchCreator.SetTextureWKSPoint(1, wksP4)
        genMultiPatchCreator.SetTextureWKSPoint(2, wksP1)
        genMultiPatchCreator.SetTextureWKSPoint(3, wksP2)

        wksP1 = New WKSPoint()
        wksP2 = New WKSPoint()
        wksP3 = New WKSPoint()
        wksP4 = New WKSPoint()

        wksP1.X = 0
        wksP1.Y = 0
        wksP3.X = 1
        wksP3.Y = 0
        wksP2.X = 0
        wksP2.Y = 1
        wksP4.X = 1
        wksP4.Y = 1

        ' The second patch gets the same texture coordinates, but its material is the grey colour.
        genMultiPatchCreator.SetTextureWKSPoint(4, wksP3)
        genMultiPatchCreator.SetTextureWKSPoint(5, wksP4)
        genMultiPatchCreator.SetTextureWKSPoint(6, wksP1)
        genMultiPatchCreator.SetTextureWKSPoint(7, wksP2)

        Dim multiPatch As IMultiPatch
        multiPatch = genMultiPatchCreator.CreateMultiPatch()
        genMultiPatchCreator.ClearResources()

        DefineMulti = multiPatch
        ' The temporary bitmap is deleted only after the multipatch is created, because material 0
        ' was given its path.
        File.Delete(p_file)
    End Function

    ''' <summary>
    ''' Formats decimal degrees as degrees'minutes'seconds, so 55.7558 gives 55'45'21. Seconds are
    ''' rounded to a whole number; 60 of them carry into the minutes. A negative value keeps its
    ''' sign in front, so −37.5 gives −37'30'0.
    ''' </summary>
    Private Function ToFormat(ByVal zz As Double) As String
        Dim degrees, minutes, seconds As Integer
        Dim buf As Double
        Dim az As Double = Math.Abs(zz)
        degrees = Int(az)
        buf = az - degrees
        minutes = Int(buf * 60)
        ' The fraction of a minute is taken from the full minutes value: 0.7558 × 60 = 45.348
        ' leaves 0.348, which is 20.88 seconds.
        buf = (az - degrees) * 60
        buf = buf - Int(buf)
        seconds = buf * 60
        ' Seconds carry first and minutes second, so a value whose seconds round up to 60 can push
        ' minutes to 60 and then carry into the degrees.
        If seconds = 60 Then seconds = 0 : minutes += 1
        If minutes = 60 Then minutes = 0 : degrees += 1

        ToFormat = If(zz < 0, "-", "") & degrees.ToString & "'" & minutes.ToString & "'" & seconds.ToString
    End Function

End Class
