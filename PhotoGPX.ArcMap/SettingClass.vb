''' <summary>
''' Holds the photo-import, 3D-view and window-position options and saves them as sections and keys
''' in a settings file in the user's application data folder. ReadSetting fills every property from
''' the file, supplying a default for each key, and WriteSetting writes the same keys back. Both get
''' the path from FileSetting, which creates the folders on first use and then caches the path.
''' Numeric values loaded by ReadSetting pass through the range-checking setters, so bad stored
''' numbers are corrected as they are read. Until ReadSetting runs, the backing fields hold zero,
''' False or Nothing, so PercentChangeSize reads 0 even though its setter never stores 0.
''' </summary>
Public Class SettingClass
    ''' <summary>
    ''' The folder whose photos are imported
    ''' </summary>
    Public Property DirectoryPhoto() As String
    ''' <summary>
    ''' True: Photo.gdb is created in the photo folder; False: the user names the geodatabase
    ''' </summary>
    Public Property IsDirectoryGDB() As Boolean
    ''' <summary>
    ''' How the photo is stored: 0 as an attachment, 1 in a raster field, 2 not at all
    ''' </summary>
    Private iKindSaveImage As Int32
    ''' <summary>
    ''' Out-of-range values are clamped to the nearest end of 0..2, so -3 becomes 0 and 7 becomes 2.
    ''' </summary>
    Public Property KindSaveImage() As Int32
        Get
            Return iKindSaveImage
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then
                iKindSaveImage = 0
            Else
                If value > 2 Then
                    iKindSaveImage = 2
                Else
                    iKindSaveImage = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hai kích thước: căn cứ vào phần trăm kích thước của ảnh (layer ảnh) so với ảnh gốc
    ''' </summary>
    Public Property IsChangeSize() As Boolean

    ''' <summary>
    ''' Tỉ lệ % kích thước ảnh so với kích thước gốc.
    ''' </summary>
    Private iPercentChangeSize As Int32
    ''' <summary>
    ''' Values outside 1..100 are not clamped but reset to 50, so 0 and 150 both become 50.
    ''' </summary>
    Public Property PercentChangeSize() As Int32
        Get
            Return iPercentChangeSize
        End Get
        Set(ByVal value As Int32)
            If value > 0 And value <= 100 Then
                iPercentChangeSize = value
            Else : iPercentChangeSize = 50
            End If
        End Set
    End Property
    Public Property IsMakeMultipatch() As Boolean
    Private iViewDistance As Int32
    ''' <summary>
    ''' Values outside 1..1000 fall back to 20 rather than to the nearest bound, so 0 and 1001 both
    ''' become 20.
    ''' </summary>
    Public Property ViewDistance() As Int32
        Get
            Return iViewDistance
        End Get
        Set(ByVal value As Int32)
            If value >= 1 And value <= 1000 Then iViewDistance = value Else iViewDistance = 20
        End Set
    End Property
    Private iViewWidth As Int32
    ''' <summary>
    ''' Follows the same rule as ViewDistance: 1..1000 is kept, and anything else becomes 20.
    ''' </summary>
    Public Property ViewWidth() As Int32
        Get
            Return iViewWidth
        End Get
        Set(ByVal value As Int32)
            If value >= 1 And value <= 1000 Then iViewWidth = value Else iViewWidth = 20
        End Set
    End Property
    Public Property IsZSupport() As Boolean

    ''' <summary>
    ''' SOpen is a structure, so each of these properties returns a copy. To change one member, copy
    ''' the value out, change it, and assign the whole value back.
    ''' </summary>
    Public Property OpenMap() As SOpen
    Public Property OpenGlobe() As SOpen
    Public Property OpenScene() As SOpen

    'Kich thuoc form
    Private iShowLeft As Int32
    ''' <summary>
    ''' Negative positions become 0, and there is no upper limit.
    ''' </summary>
    Public Property ShowLeft() As Int32
        Get
            Return iShowLeft
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then iShowLeft = 0 Else iShowLeft = value
        End Set
    End Property
    Private iShowTop As Int32
    Public Property ShowTop() As Int32
        Get
            Return iShowTop
        End Get
        Set(ByVal value As Int32)
            If value < 0 Then iShowTop = 0 Else iShowTop = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike ShowLeft and ShowTop, the width and height are stored without any check.
    ''' </summary>
    Public Property ShowWidth() As Int32

    Public Property ShowHeight() As Int32
    'Vi tri file setting

    Private fSetting As String
    ''' <summary>
    ''' Builds the settings path once: it makes sure the two nested folders under ApplicationData
    ''' exist, then appends the file name. Both ReadSetting and WriteSetting use it.
    ''' </summary>
    Private ReadOnly Property FileSetting() As String
        Get
            ' An unset String field is Nothing, and VB treats Nothing = "" as True, so the first
            ' access takes this branch and later accesses reuse the cached path.
            If fSetting = "" Then
                Dim folderAppdata As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                Dim folderIntGIS As String = folderAppdata & "\TELRATRA"
                If System.IO.File.Exists(folderIntGIS) = False Then System.IO.Directory.CreateDirectory(folderIntGIS)
                Dim folderApp As String = folderIntGIS & "\PHOTOGPX"
                If System.IO.File.Exists(folderApp) = False Then System.IO.Directory.CreateDirectory(folderApp)
                fSetting = folderApp & "\PhotoGPX.setting"
            End If
            Return fSetting
        End Get
    End Property

    ''' <summary>
    ''' Đọc file setting
    ''' </summary>
    Public Sub ReadSetting()
        ' The third argument of each read is the value used when the key is missing from the file.
        Dim iniSetting As ClassINI = New ClassINI(FileSetting)
        Me.DirectoryPhoto = iniSetting.ReadStringKeyValue("Data", "DirectoryPhoto", "")
        Me.IsDirectoryGDB = iniSetting.ReadBooleanKeyValue("Data", "IsDirectoryGDB", True)
        ' The number is converted with CInt and then clamped by the setter, so a stored 5 becomes
        ' 2.
        Me.KindSaveImage = CInt(iniSetting.ReadNumberKeyValue("Data", "KindSaveImage", 0))
        Me.IsChangeSize = iniSetting.ReadBooleanKeyValue("Data", "IsChangeSize", True)
        ' The default of 25 is inside the allowed range. A stored 0 or 200 is replaced with 50 by
        ' the setter, not with this default.
        Me.PercentChangeSize = CInt(iniSetting.ReadNumberKeyValue("Data", "PercentChangeSize", 25))
        Me.IsMakeMultipatch = iniSetting.ReadBooleanKeyValue("Data", "IsMakeMultipatch", True)
        Me.ViewDistance = CInt(iniSetting.ReadNumberKeyValue("Data", "ViewDistance", 20))
        Me.ViewWidth = CInt(iniSetting.ReadNumberKeyValue("Data", "ViewWidth", 20))
        Me.IsZSupport = iniSetting.ReadBooleanKeyValue("Data", "IsZSupport", True)

        'OpenMapClass
        Dim mapOpen As SOpen
        ' The four fields are filled on the local structure first. The assignment to OpenMap then
        ' stores a copy, so it must come after all four fields are set.
        With mapOpen
            .IsPoint = iniSetting.ReadBooleanKeyValue("Open", "OpenPointMap", True)
            .IsMulti = iniSetting.ReadBooleanKeyValue("Open", "OpenMultiMap", False)
            .StylePoint = CInt(iniSetting.ReadNumberKeyValue("Open", "StylePointMap", 0))
            .MapAction = CInt(iniSetting.ReadNumberKeyValue("Open", "MapActionMap", 0))
            Me.OpenMap = mapOpen
        End With
        'Open scene
        Dim sceneOpen As SOpen
        ' The scene defaults differ from the map defaults: multipatch opening is on and point
        ' opening is off.
        With sceneOpen
            .IsPoint = iniSetting.ReadBooleanKeyValue("Open", "OpenPointScene", False)
            .IsMulti = iniSetting.ReadBooleanKeyValue("Open", "OpenMultiScene", True)
            .StylePoint = CInt(iniSetting.ReadNumberKeyValue("Open", "StylePointScene", 0))
            .MapAction = CInt(iniSetting.ReadNumberKeyValue("Open", "MapActionScene", 0))
            Me.OpenScene = sceneOpen
        End With
        'Open globe
        Dim globeOpen As SOpen
        With globeOpen
            .IsPoint = iniSetting.ReadBooleanKeyValue("Open", "OpenPointGlobe", False)
            .IsMulti = iniSetting.ReadBooleanKeyValue("Open", "OpenMultiGlobe", True)
            ' The globe is the only view whose StylePoint defaults to 2 instead of 0.
            .StylePoint = CInt(iniSetting.ReadNumberKeyValue("Open", "StylePointGlobe", 2))
            .MapAction = CInt(iniSetting.ReadNumberKeyValue("Open", "MapActionGlobe", 0))
            Me.OpenGlobe = globeOpen
        End With
        'kich thuoc form
        Me.ShowLeft = CInt(iniSetting.ReadNumberKeyValue("Show", "ShowLeft", 10))
        Me.ShowTop = CInt(iniSetting.ReadNumberKeyValue("Show", "ShowTop", 10))
        Me.ShowWidth = CInt(iniSetting.ReadNumberKeyValue("Show", "ShowWidth", 400))
        Me.ShowHeight = CInt(iniSetting.ReadNumberKeyValue("Show", "ShowHeight", 300))

        ' Dropping the reference ends this method's use of the reader. No other state is kept.
        iniSetting = Nothing
    End Sub
    ''' <summary>
    ''' Lưu file setting
    ''' </summary>
    Public Sub WriteSetting()
        ' Writes each key that ReadSetting reads, using the same section and key names. When a
        ' setting is added, both methods must be changed together, or it will not survive a
        ' restart.
        Dim iniSetting As ClassINI = New ClassINI(FileSetting)
        iniSetting.WriteStringKeyValue("Data", "DirectoryPhoto", Me.DirectoryPhoto)
        iniSetting.WriteBooleanKeyValue("Data", "IsDirectoryGDB", Me.IsDirectoryGDB)
        iniSetting.WriteNumberKeyValue("Data", "KindSaveImage", Me.KindSaveImage)
        iniSetting.WriteBooleanKeyValue("Data", "IsChangeSize", Me.IsChangeSize)
        iniSetting.WriteNumberKeyValue("Data", "PercentChangeSize", Me.PercentChangeSize)
        iniSetting.WriteBooleanKeyValue("Data", "IsMakeMultipatch", Me.IsMakeMultipatch)
        iniSetting.WriteNumberKeyValue("Data", "ViewDistance", Me.ViewDistance)
        iniSetting.WriteNumberKeyValue("Data", "ViewWidth", Me.ViewWidth)
        iniSetting.WriteBooleanKeyValue("Data", "IsZSupport", Me.IsZSupport)
        ' If ReadSetting has not run, these structures hold False and 0, and those values are what
        ' gets written.
        iniSetting.WriteBooleanKeyValue("Open", "OpenPointMap", Me.OpenMap.IsPoint)
        iniSetting.WriteBooleanKeyValue("Open", "OpenMultiMap", Me.OpenMap.IsMulti)
        iniSetting.WriteNumberKeyValue("Open", "StylePointMap", Me.OpenMap.StylePoint)
        iniSetting.WriteNumberKeyValue("Open", "MapActionMap", Me.OpenMap.MapAction)
        iniSetting.WriteBooleanKeyValue("Open", "OpenPointScene", Me.OpenScene.IsPoint)
        iniSetting.WriteBooleanKeyValue("Open", "OpenMultiScene", Me.OpenScene.IsMulti)
        iniSetting.WriteNumberKeyValue("Open", "StylePointScene", Me.OpenScene.StylePoint)
        iniSetting.WriteNumberKeyValue("Open", "MapActionScene", Me.OpenScene.MapAction)
        iniSetting.WriteBooleanKeyValue("Open", "OpenPointGlobe", Me.OpenGlobe.IsPoint)
        iniSetting.WriteBooleanKeyValue("Open", "OpenMultiGlobe", Me.OpenGlobe.IsMulti)
        iniSetting.WriteNumberKeyValue("Open", "StylePointGlobe", Me.OpenGlobe.StylePoint)
        iniSetting.WriteNumberKeyValue("Open", "MapActionGlobe", Me.OpenGlobe.MapAction)

        ' Saves the window bounds in the Show section that ReadSetting reads them from.
        iniSetting.WriteNumberKeyValue("Show", "ShowLeft", Me.ShowLeft)
        iniSetting.WriteNumberKeyValue("Show", "ShowTop", Me.ShowTop)
        iniSetting.WriteNumberKeyValue("Show", "ShowWidth", Me.ShowWidth)
        iniSetting.WriteNumberKeyValue("Show", "ShowHeight", Me.ShowHeight)

        iniSetting = Nothing
    End Sub

End Class

''' <summary>
''' Groups two flags and two integers for one view type (map, scene or globe). The integers are
''' stored and saved as they are, with no range check.
''' </summary>
Public Structure SOpen
    Public Property IsPoint() As Boolean
    Public Property IsMulti() As Boolean
    Public Property StylePoint() As Integer
    Public Property MapAction() As Integer
End Structure
