' Imports a folder of JPEG photos that carry GPS EXIF tags into a new file geodatabase as point
' features, and optionally as multipatch features. MasterImport drives the whole run: it fills the
' import dialog from the shared varAddIn.Setting, writes the user's choices back after OK, picks
' the target database and calls ScanData. ScanData lists the JPG files, creates the database and
' its feature classes, and reads each file's EXIF into PhotoClass objects in DefinePhotos.
' SavePhotos then writes those objects, storing each image as an attachment, as a raster field
' value, or not at all, according to Setting.KindSaveImage. The Indicator routines drive the
' status-bar progress bar and are used in the order Start, Step, then Stop.
Imports System.IO

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GISClient
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.DataSourcesRaster


Module module_Import

    ''' <summary>
    ''' Entry point for the import command. The order matters: the dialog must exist (MasterInit)
    ''' before it is filled (MasterBefore), and settings are written back (MasterAfter) only after
    ''' OK. Cancelling the dialog or the database picker leaves without scanning, and a cancelled
    ''' dialog does not save settings either. cntAll and cntGPS are filled by ScanData and passed on
    ''' to MasterAddLayer.
    ''' </summary>
    Public Sub MasterImport(ByVal appGIS As ESRI.ArcGIS.Framework.IApplication)
        varAddIn.App = appGIS
        MasterInit()
        MasterBefore()
        If varAddIn.diaImport.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        MasterAfter()

        Dim cntAll As Integer = 0, cntGPS As Integer = 0
        Dim fwsp As IFeatureWorkspace
        ' With IsDirectoryGDB set, the database is created in the photo folder under the base name
        ' "Photo". Otherwise the user chooses the folder and name in a save dialog.
        If varAddIn.Setting.IsDirectoryGDB Then
            fwsp = ScanData(varAddIn.Setting.DirectoryPhoto, "Photo", cntAll, cntGPS)
        Else
            Dim sDir As String = "", sName As String = ""
            If Not MasterSelectGDB(sDir, sName) Then Exit Sub
            fwsp = ScanData(sDir, sName, cntAll, cntGPS)
        End If
        MasterAddLayer(fwsp, cntAll, cntGPS)
    End Sub

    Private Sub MasterInit()
        ' The dialog is created once and kept in varAddIn, so its controls keep their state
        ' between runs; MasterBefore overwrites them from the settings each time anyway.
        If varAddIn.diaImport Is Nothing Then varAddIn.diaImport = New dialogImport()
    End Sub

    Private Sub MasterBefore()
        varAddIn.diaImport.edCatalog.Text = varAddIn.Setting.DirectoryPhoto
        varAddIn.diaImport.rbGDBPhoto.Checked = varAddIn.Setting.IsDirectoryGDB
        varAddIn.diaImport.rbGDBUser.Checked = Not varAddIn.Setting.IsDirectoryGDB

        ' KindSaveImage is a three-way code used throughout the module: 0 stores the photo as an
        ' attachment, 1 stores it in the raster field "Фото", and 2 stores no image.
        varAddIn.diaImport.rbImageBlob.Checked = (varAddIn.Setting.KindSaveImage = 0)
        varAddIn.diaImport.rbImageField.Checked = (varAddIn.Setting.KindSaveImage = 1)
        varAddIn.diaImport.rbImageNothing.Checked = (varAddIn.Setting.KindSaveImage = 2)

        varAddIn.diaImport.ckImageSize.Checked = varAddIn.Setting.IsChangeSize
        ' NumericUpDown.Value throws if the assigned setting lies outside the control's Minimum
        ' and Maximum, so stored values must stay within those ranges.
        varAddIn.diaImport.nudImageSize.Value = varAddIn.Setting.PercentChangeSize
        varAddIn.diaImport.ckMakeMultipatch.Checked = varAddIn.Setting.IsMakeMultipatch
        varAddIn.diaImport.nudViewDistance.Value = varAddIn.Setting.ViewDistance
        varAddIn.diaImport.nudViewWidth.Value = varAddIn.Setting.ViewWidth
        varAddIn.diaImport.rbZSupport.Checked = varAddIn.Setting.IsZSupport
        varAddIn.diaImport.rbZzero.Checked = Not varAddIn.Setting.IsZSupport
        varAddIn.diaImport.RefreshControl()
    End Sub

    Private Sub MasterAfter()
        varAddIn.Setting.DirectoryPhoto = varAddIn.diaImport.edCatalog.Text
        varAddIn.Setting.IsDirectoryGDB = varAddIn.diaImport.rbGDBPhoto.Checked

        ' The three checks are independent. If no image radio button were checked, KindSaveImage
        ' would keep its previous value.
        If varAddIn.diaImport.rbImageBlob.Checked Then varAddIn.Setting.KindSaveImage = 0
        If varAddIn.diaImport.rbImageField.Checked Then varAddIn.Setting.KindSaveImage = 1
        If varAddIn.diaImport.rbImageNothing.Checked Then varAddIn.Setting.KindSaveImage = 2

        varAddIn.Setting.IsChangeSize = varAddIn.diaImport.ckImageSize.Checked
        varAddIn.Setting.PercentChangeSize = varAddIn.diaImport.nudImageSize.Value
        varAddIn.Setting.IsMakeMultipatch = varAddIn.diaImport.ckMakeMultipatch.Checked
        varAddIn.Setting.ViewDistance = varAddIn.diaImport.nudViewDistance.Value
        varAddIn.Setting.ViewWidth = varAddIn.diaImport.nudViewWidth.Value
        varAddIn.Setting.IsZSupport = varAddIn.diaImport.rbZSupport.Checked
        ' Settings are persisted before any scanning starts, so they are kept even if the import
        ' later fails.
        varAddIn.Setting.WriteSetting()
    End Sub

    ''' <summary>
    ''' Shows a save dialog filtered to file geodatabases. On success, sDir receives the full name
    ''' of the chosen location and sName the name typed by the user; both are ByRef outputs. Returns
    ''' False when the dialog is cancelled, which makes MasterImport stop.
    ''' </summary>
    Private Function MasterSelectGDB(ByRef sDir As String, ByRef sName As String) As Boolean
        Dim gxDialog As IGxDialog = New GxDialog
        Dim myObjectFilter As IGxObjectFilter = New GxFilterFileGeodatabases

        gxDialog.ObjectFilter = myObjectFilter
        gxDialog.Title = "Укажите файловую базу геоданных для сохранения результатов"

        Dim bFile As Boolean = False
        Dim myObject As IGxObject
        If gxDialog.DoModalSave(0) Then
            myObject = gxDialog.FinalLocation
            sDir = myObject.FullName
            sName = gxDialog.Name

            bFile = True
        End If

        gxDialog = Nothing
        myObjectFilter = Nothing

        Return bFile
    End Function

#Region "Create result"

    ''' <summary>
    ''' Creates a new file geodatabase and opens it for features. An existing database is never
    ''' reused: the loop appends an increasing number until the name is free. For example, if
    ''' Photo.gdb and Photo1.gdb already exist, the result is Photo2.gdb.
    ''' </summary>
    Private Function CreateDatabase(ByVal sDirectory As String, ByVal sDatabase As String) As IFeatureWorkspace
        Dim fWorkspace As IFeatureWorkspace = Nothing

        Dim wf As IWorkspaceFactory
        Dim ipn As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim iname As ESRI.ArcGIS.esriSystem.IName
        wf = New FileGDBWorkspaceFactory

        Dim iNumber As Integer = 1
        Dim sBase As String = sDatabase
        Do While wf.IsWorkspace(sDirectory & "\" & sBase & ".gdb")
            ' The number is appended to the original base name each time, not to the previous
            ' attempt, so names go Photo1, Photo2 and so on rather than Photo12.
            sBase = sDatabase & iNumber.ToString
            iNumber = iNumber + 1
        Loop

        ipn = New ESRI.ArcGIS.esriSystem.PropertySet
        ' The empty PropertySet and the 0 window handle request a default creation; the returned
        ' name object must be opened to obtain the workspace.
        iname = wf.Create(sDirectory, sBase, ipn, 0)
        fWorkspace = iname.Open()

        Return fWorkspace
    End Function

#Region "Add Fields"

    ''' <summary>
    ''' Builds the non-nullable object ID field that every feature class in this module places
    ''' first.
    ''' </summary>
    Public Function AddFieldOID() As IField
        Dim fOID As IFieldEdit = New Field
        With fOID
            .Name_2 = "OID"
            .Type_2 = esriFieldType.esriFieldTypeOID
            .AliasName_2 = "Object ID"
            .IsNullable_2 = False
        End With

        Return fOID
    End Function

    Public Function AddFieldAttachmentID() As IField
        Dim fOID As IFieldEdit = New Field
        With fOID
            .Name_2 = "ATTACHMENTID"
            .Type_2 = esriFieldType.esriFieldTypeOID
            .AliasName_2 = "ATTACHMENTID"
            .IsNullable_2 = False
        End With

        Return fOID
    End Function

    Private Function AddNewFieldDouble(ByVal nameF As String, ByVal aliasF As String) As IField
        Dim fld As IField = New Field

        Dim fldEdit As IFieldEdit = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeDouble

        Return fld
    End Function

    Private Function AddNewFieldInteger(ByVal nameF As String, ByVal aliasF As String) As IField
        Dim fld As IField = New Field

        Dim fldEdit As IFieldEdit = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeInteger

        Return fld
    End Function

    ''' <summary>
    ''' len sets the maximum character count of the text field; longer values cannot be stored in
    ''' it.
    ''' </summary>
    Private Function AddNewFieldString(ByVal nameF As String, ByVal aliasF As String, ByVal len As Short) As IField
        Dim fld As IField = New Field

        Dim fldEdit As IFieldEdit = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeString
        fldEdit.Length_2 = len

        Return fld
    End Function

    Private Function AddNewFieldDate(ByVal nameF As String, ByVal aliasF As String) As IField
        Dim fld As IField = New Field

        Dim fldEdit As IFieldEdit = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeDate

        Return fld
    End Function

    ''' <summary>
    ''' Builds a raster field whose RasterDef is marked managed and given an
    ''' UnknownCoordinateSystem, so the stored photo pixels carry no map coordinates of their own.
    ''' This field is added only when KindSaveImage is 1.
    ''' </summary>
    Private Function AddNewFieldRaster(ByVal nameF As String, ByVal aliasF As String) As IField
        Dim fld As IField2 = New Field

        Dim fldEdit As IFieldEdit2 = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeRaster

        Dim rDefine As IRasterDef = New RasterDef

        rDefine.Description = "Оригинальные фотографии"
        rDefine.IsManaged = True

        With rDefine
            .SpatialReference = New UnknownCoordinateSystem
        End With

        fldEdit.RasterDef = rDefine

        Return fld
    End Function

    Private Function AddNewFieldBlob(ByVal nameF As String, ByVal aliasF As String) As IField
        Dim fld As IField2 = New Field

        Dim fldEdit As IFieldEdit2 = fld
        fldEdit.Name_2 = nameF
        fldEdit.AliasName_2 = aliasF
        fldEdit.Type_2 = esriFieldType.esriFieldTypeBlob

        Return fld
    End Function

    ''' <summary>
    ''' Builds the geometry field named "SHAPE", which the CreateFeatureClass calls name as their
    ''' shape field. The spatial index uses a single grid level of size 100 and M values are always
    ''' off. Z values follow mode3D, so the point class has Z only when IsZSupport is set.
    ''' </summary>
    Private Function AddFieldShape(ByVal typeShape As esriGeometryType, ByVal spRef As ISpatialReference, mode3D As Boolean) As IField
        Dim tDef As IGeometryDefEdit = New GeometryDef

        With tDef
            .AvgNumPoints_2 = 10
            .GeometryType_2 = typeShape
            .GridCount_2 = 1
            .GridSize_2(0) = 100
            .HasM_2 = False
            .HasZ_2 = mode3D
            .SpatialReference_2 = spRef
        End With

        Dim fldShp As IFieldEdit = New Field

        With fldShp
            .Name_2 = "SHAPE"
            .Type_2 = esriFieldType.esriFieldTypeGeometry
            .GeometryDef_2 = tDef
            .IsNullable_2 = True
            .Required_2 = True
            .AliasName_2 = "Shape"
        End With

        Return fldShp
    End Function

    ''' <summary>
    ''' Adds the attribute fields shared by the point and multipatch classes. SavePhotoFeature looks
    ''' these fields up by the exact names given here, so renaming one requires changing both
    ''' places.
    ''' </summary>
    Private Sub AddCommonFields(ByVal flds As IFieldsEdit)

        flds.AddField(AddNewFieldInteger("Индекс", "Индекс объекта"))
        flds.AddField(AddNewFieldString("Файл", "Исходный файл", 250))
        flds.AddField(AddNewFieldString("Файл2", "Краткое название файла", 250))
        flds.AddField(AddNewFieldDate("Дата", "Дата/время съемки"))
        flds.AddField(AddNewFieldString("Дата2", "Дата/время съемки", 40))

        flds.AddField(AddNewFieldDouble("Широта", "Широта"))
        flds.AddField(AddNewFieldDouble("Долгота", "Долгота"))
        flds.AddField(AddNewFieldString("Широта2", "Широта", 20))
        flds.AddField(AddNewFieldString("Долгота2", "Долгота", 20))

        flds.AddField(AddNewFieldDouble("Высота", "Высота, м"))
        flds.AddField(AddNewFieldDouble("X", "Координата X"))
        flds.AddField(AddNewFieldDouble("Y", "Координата Y"))
        flds.AddField(AddNewFieldDouble("Z", "Координата Z"))

        flds.AddField(AddNewFieldDouble("Угол", "Направление съемки, гр."))
    End Sub

    ''' <summary>
    ''' Returns Nothing when no workspace is given, which VerifyEntity then reports. The field order
    ''' is OID, SHAPE, the common fields, and the raster field only when KindSaveImage is 1.
    ''' CreatePointPhoto later finds that raster field by the name "Фото".
    ''' </summary>
    Private Function CreatePointClassResult(ByVal space As IFeatureWorkspace) As IFeatureClass
        Dim fcls As IFeatureClass = Nothing

        If space Is Nothing Then Return fcls

        Dim flds As IFieldsEdit
        Dim UID As ESRI.ArcGIS.esriSystem.IUID

        flds = New Fields

        Dim spRef As SpatialReferenceEnvironment = New SpatialReferenceEnvironment
        ' The same projected system is created in DefinePhotos, where each photo's geometry is
        ' projected into it, so the stored shapes match this class.
        Dim pcs As ISpatialReference = spRef.CreateProjectedCoordinateSystem(102113)

        flds.AddField(AddFieldOID())
        flds.AddField(AddFieldShape(esriGeometryType.esriGeometryPoint, pcs, varAddIn.Setting.IsZSupport))
        AddCommonFields(flds)

        If varAddIn.Setting.KindSaveImage = 1 Then
            flds.AddField(AddNewFieldRaster("Фото", "Фотография"))
        End If

        UID = New ESRI.ArcGIS.esriSystem.UIDClass()
        UID.Value = "esriGeoDatabase.Feature"
        ' The class is created as a simple feature class named "фото" with no extension class and
        ' default configuration keyword.
        fcls = space.CreateFeatureClass("фото", flds, UID, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")

        Return fcls
    End Function

    ''' <summary>
    ''' Builds the class "плакат", whose multipatch features are produced by PhotoClass.DefineMulti
    ''' in SavePhotos. Z is always enabled here regardless of IsZSupport, and no image field is
    ''' added.
    ''' </summary>
    Private Function CreateMultipatchClassResult(ByVal space As IFeatureWorkspace) As IFeatureClass
        Dim fcls As IFeatureClass = Nothing
        Dim flds As IFieldsEdit
        Dim UID As ESRI.ArcGIS.esriSystem.IUID

        flds = New Fields

        Dim spRef As SpatialReferenceEnvironment = New SpatialReferenceEnvironment
        Dim pcs As ISpatialReference = spRef.CreateProjectedCoordinateSystem(102113)

        flds.AddField(AddFieldOID())
        flds.AddField(AddFieldShape(esriGeometryType.esriGeometryMultiPatch, pcs, True))
        AddCommonFields(flds)

        UID = New ESRI.ArcGIS.esriSystem.UIDClass()
        UID.Value = "esriGeoDatabase.Feature"
        fcls = space.CreateFeatureClass("плакат", flds, UID, Nothing, esriFeatureType.esriFTSimple, "SHAPE", "")

        Return fcls
    End Function

    '============================================================================

    Private Sub CreateAttachment(ByVal ds As IDataset)
        ' Runs the EnableAttachments geoprocessing tool on the dataset's full path, built from the
        ' workspace path and browse name. This must happen before SavePhotos, because
        ' CreateAttachmentPhoto uses the point class's attachment manager.
        Dim myGP As New Geoprocessor()
        Dim EA As New EnableAttachments
        EA.in_dataset = ds.Workspace.PathName & "\" & ds.BrowseName
        myGP.Execute(EA, Nothing)

        Dim pMap As IBasicMap = varAddIn.GetMap()

        Dim pEnuml As IEnumLayer
        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "{40A9E885-5533-11d0-98BE-00805F7CED21}"
        ' Collects the map's layers that match the UID filter; the False argument means group
        ' layers are not searched recursively. The loop then handles each result as an
        ' IFeatureLayer.
        pEnuml = pMap.Layers(pUID, False)

        Dim pFeatureLayer As IFeatureLayer = pEnuml.Next()
        Dim ds2 As IDataset
        Do Until pFeatureLayer Is Nothing
            If pFeatureLayer.FeatureClass IsNot Nothing Then
                ds2 = pFeatureLayer.FeatureClass
                ' A layer counts as the same dataset when both the workspace path and the browse
                ' name are equal. Only the first matching layer is removed, and the routine
                ' returns right after removing it.
                If ds2.Workspace.PathName = ds.Workspace.PathName And ds2.BrowseName = ds.BrowseName Then
                    pMap.DeleteLayer(pFeatureLayer)
                    Exit Sub
                End If
            End If
            pFeatureLayer = pEnuml.Next()
        Loop
    End Sub

    '============================================================================
    ' Работа с координатами и изображениями
    Public Function GetCoordinate(ByVal s As String) As Double
        ' s = 55°53'49.09"
        Dim f As String
        ' Converts a degrees-minutes-seconds string to decimal degrees. Example: "55°53'49.09\""
        ' splits on the degree sign into "55" and "53'49.09\"", then on the apostrophe into "53"
        ' and "49.09\""; the final quote character is dropped, giving 55 + 53/60 + 49.09/3600 ≈
        ' 55.89697. An input without the degree sign, such as the empty string from a missing tag,
        ' throws an index exception.
        Dim degrees, minutes, seconds As Double

        Dim arrString() As String = s.Split("°")
        degrees = Convert.ToDouble(arrString(0))
        Dim arrString1() As String = arrString(1).Split("'")
        minutes = Convert.ToDouble(Trim(arrString1(0)))
        f = arrString1(1)
        f = Left(f, Len(f) - 1)
        seconds = Convert.ToDouble(Trim(f))

        ' The result is never negative; DefinePhotos applies the hemisphere sign afterwards.
        Return degrees + minutes / 60 + seconds / 3600
    End Function

    Public Function GetHeight(ByVal s As String) As Double
        Dim arr() As String = s.Split(" ")
        Return Convert.ToDouble(arr(0))
    End Function

    ''' <summary>
    ''' Returns the value of the first tag whose FieldName matches exactly, or an empty string when
    ''' no tag matches.
    ''' </summary>
    Private Function GetTagString(ByVal FieldName As String, ByVal ETC As LevDan.Exif.ExifTagCollection) As String
        Dim res As String = ""
        For Each tag As LevDan.Exif.ExifTag In ETC
            If tag.FieldName = FieldName Then
                res = tag.Value
                Exit For
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Reports whether a file has parseable GPS latitude and longitude. Any failure, whether from
    ''' reading the EXIF or from parsing a coordinate, is swallowed and gives False.
    ''' </summary>
    Private Function PreScanFile(ByVal filename As String) As Boolean
        Dim res As Boolean = False
        Try
            Dim etc As New LevDan.Exif.ExifTagCollection(filename)

            Dim Lo As Double = -100000
            Dim La As Double = -100000

            La = GetCoordinate(GetTagString("GPSLatitude", etc))
            Lo = GetCoordinate(GetTagString("GPSLongitude", etc))

            If Lo <> -100000 And La <> -100000 Then res = True
        Catch ex As Exception

        End Try
        Return res
    End Function

    ''' <summary>
    ''' Stores the photo, optionally resized, in the feature's raster field "Фото". With
    ''' IsChangeSize set, a JPEG copy prefixed with "_" is written next to the original. For
    ''' example, IMG1.jpg at 4000×3000 and 50 percent becomes _IMG1.jpg at 2000×1500. The copy's
    ''' raster dataset is deleted again after the feature is stored.
    ''' </summary>
    Public Sub CreatePointPhoto(ByVal rasterWorkspace As IRasterWorkspace, ByVal featureClass As IFeatureClass,
                                ByVal f As String, ByVal fea As IFeature)
        Dim filename As String
        If varAddIn.Setting.IsChangeSize Then
            Dim bit As New Bitmap(f)
            Dim bmNewSmall As New Bitmap(bit, bit.Width * varAddIn.Setting.PercentChangeSize / 100,
                                         bit.Height * varAddIn.Setting.PercentChangeSize / 100)
            filename = IO.Path.Combine(IO.Path.GetDirectoryName(f), "_" & IO.Path.GetFileNameWithoutExtension(f) & ".jpg")
            bmNewSmall.Save(filename, Imaging.ImageFormat.Jpeg)
            bit.Dispose()
            bmNewSmall.Dispose()
        Else
            filename = f
        End If

        ' The raster dataset is opened by file name only. SavePhotos opens rasterWorkspace on the
        ' first photo's folder, and all photos and the resized copies lie in that same folder, so
        ' the name resolves.
        Dim rasterDataset As IRasterDataset = rasterWorkspace.OpenRasterDataset(IO.Path.GetFileName(filename))

        Dim rasterV As IRasterValue = New RasterValue

        rasterV.RasterDataset = rasterDataset

        fea.Value(fea.Fields.FindField("Фото")) = rasterV
        fea.Store()

        If varAddIn.Setting.IsChangeSize Then
            Try
                ' Errors while deleting the temporary dataset are ignored, so a leftover "_" file
                ' does not stop the import.
                CType(rasterDataset, IDataset).Delete()
            Catch ex As Exception
            End Try
        End If

        rasterV = Nothing
        rasterDataset = Nothing

    End Sub

    ''' <summary>
    ''' Reads the whole file into memory and adds it as a JPEG attachment to the feature with the
    ''' given OID. The feature must already have been stored or created so that its OID exists.
    ''' SavePhotos calls this inside the edit session it opens for KindSaveImage 0.
    ''' </summary>
    Private Sub CreateAttachmentPhoto(ByVal filename As String, ByVal fea As IFeature,
                             ByVal tableAttachments As ITableAttachments)
        Dim attachmentManager As IAttachmentManager = tableAttachments.AttachmentManager

        Dim memoryBlobStream As ESRI.ArcGIS.esriSystem.IMemoryBlobStream = New ESRI.ArcGIS.esriSystem.MemoryBlobStreamClass()
        memoryBlobStream.LoadFromFile(filename)

        Dim attachment As IAttachment = New Attachment

        attachment.ContentType = "image/jpeg"
        attachment.Data = memoryBlobStream
        attachment.Name = IO.Path.GetFileName(filename)

        attachmentManager.AddAttachment(fea.OID, attachment)
        ' Обновляем строку
        fea.Store()
    End Sub

    '============================================================================

    Public Sub EstimateCatalog(ByVal catalog As String, ByRef cntAll As Integer, ByRef cntGPS As Integer)
        ' Counts all JPG files in the folder into cntAll, and those with parseable GPS coordinates
        ' into cntGPS. DoEvents keeps the application responsive during the scan.
        Dim aFiles() As String

        aFiles = Directory.GetFiles(catalog, "*.jpg")
        cntAll = aFiles.Length

        Dim cnt As Integer = 0
        For Each f As String In aFiles
            Try
                If PreScanFile(f) Then cnt += 1
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception

            End Try
        Next

        cntGPS = cnt
    End Sub

    ''' <summary>
    ''' Fills Fs with the JPG paths from Setting.DirectoryPhoto and returns True only when that
    ''' folder exists and holds at least one such file. In either failure case it shows a warning
    ''' and leaves Fs unchanged.
    ''' </summary>
    Private Function VerifyDirectoryFiles(ByVal Fs As List(Of String)) As Boolean
        Dim res As Boolean = False

        If Not Directory.Exists(varAddIn.Setting.DirectoryPhoto) Then
            MessageBox.Show("Отсутствует каталог '" & varAddIn.Setting.DirectoryPhoto & "'",
                            "Сканирование невозможно", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return res
        End If

        Dim aFiles() As String = Directory.GetFiles(varAddIn.Setting.DirectoryPhoto, "*.jpg")
        If aFiles.Length = 0 Then
            MessageBox.Show("Не найдено ни одного файла с расширением JPG",
                            "Сканирование невозможно", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return res
        End If

        For Each s As String In aFiles
            Fs.Add(s)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Checks in order: the workspace, the point class, and the multipatch class, the last only
    ''' when IsMakeMultipatch is set. The first missing item triggers a warning and a False result,
    ''' and ScanData then stops without reading any photos.
    ''' </summary>
    Private Function VerifyEntity(ByVal space As IWorkspace, ByVal fcPoint As IFeatureClass, ByVal fcMulti As IFeatureClass) As Boolean
        If space Is Nothing Then
            MessageBox.Show("Невозможно создать базу геоданных",
                            "Сканирование невозможно", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If fcPoint Is Nothing Then
            MessageBox.Show("Невозможно создать точечное покрытие",
                            "Сканирование невозможно", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If varAddIn.Setting.IsMakeMultipatch Then
            If fcMulti Is Nothing Then
                MessageBox.Show("Невозможно создать покрытие мультипатч. Будет использоваться только точечное покрытие",
                                "Сканирование с ограничением", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Turns each file into a PhotoClass and appends it to Photos. A file whose date or GPS
    ''' coordinates cannot be read is skipped entirely. Because Index is taken as Photos.Count + 1,
    ''' the kept photos are numbered 1, 2, 3 without gaps even when files in between were skipped.
    ''' Skipped files do not advance the progress bar.
    ''' </summary>
    Private Sub DefinePhotos(ByVal Files As List(Of String), ByVal Photos As List(Of PhotoClass))
        Dim etc As LevDan.Exif.ExifTagCollection
        Dim eW As ExifWorks
        Dim ph As PhotoClass

        Dim spRef As SpatialReferenceEnvironment = New SpatialReferenceEnvironment
        ' Photo positions are read in the geographic system and passed with the projected system
        ' to DefineGeometry, so the geometry can be built in the system used by the feature
        ' classes.
        Dim gcs As ISpatialReference = spRef.CreateGeographicCoordinateSystem(4326)
        Dim pcs As ISpatialReference = spRef.CreateProjectedCoordinateSystem(102113)

        IndicatorStart(Files.Count, "Обработка характеристик фотографий")

        For Each f As String In Files
            ph = New PhotoClass()
            eW = New ExifWorks(f)
            etc = New LevDan.Exif.ExifTagCollection(f)

            ' Основные свойства изображения
            Try
                ph.Index = Photos.Count + 1
                ph.PathFileName = f
                ph.DateCreate = eW.DateTimeOriginal

                ph.Latitude = GetCoordinate(GetTagString("GPSLatitude", etc))
                ph.Longitude = GetCoordinate(GetTagString("GPSLongitude", etc))
                ' The tags hold the degrees without sign; south and west are negative.
                If GetTagString("GPSLatitudeRef", etc) = "S" Then ph.Latitude = -ph.Latitude
                If GetTagString("GPSLongitudeRef", etc) = "W" Then ph.Longitude = -ph.Longitude
            Catch ex As Exception
                ' Disposing here is needed because Continue For bypasses the Dispose call at the
                ' end of the loop body.
                eW.Dispose()
                Continue For
            End Try

            ' Дополнительные свойства изображения
            Try
                ' Altitude is optional: a missing or unparseable tag gives a height of 0 instead
                ' of skipping the photo.
                ph.Height = GetHeight(GetTagString("GPSAltitude", etc))
            Catch ex As Exception
                ph.Height = 0
            End Try

            Try
                ' The image direction is optional too; without it the angle is 0.
                ph.Angle = Convert.ToDouble(GetTagString("GPSImgDirection", etc))
            Catch ex As Exception
                ph.Angle = 0
            End Try

            ' Создаем и привязываем объект контура фотографии
            ph.DefineGeometry(varAddIn.Setting.IsZSupport, gcs, pcs)

            Photos.Add(ph)
            IndicatorStep()

            eW.Dispose()
            etc = Nothing
        Next

        IndicatorStop()

        spRef = Nothing
        gcs = Nothing
        pcs = Nothing

        eW = Nothing
        etc = Nothing
    End Sub

    ''' <summary>
    ''' Copies the PhotoClass attributes into the common fields by name. The names must match
    ''' AddCommonFields exactly, because FindField returns -1 for an unknown name. The same routine
    ''' fills both point and multipatch features.
    ''' </summary>
    Private Sub SavePhotoFeature(ByVal ph As PhotoClass, ByVal fea As IFeature)
        fea.Value(fea.Fields.FindField("Индекс")) = ph.Index
        fea.Value(fea.Fields.FindField("Файл")) = ph.PathFileName250
        fea.Value(fea.Fields.FindField("Файл2")) = ph.FileName
        fea.Value(fea.Fields.FindField("Дата")) = ph.DateCreate
        fea.Value(fea.Fields.FindField("Дата2")) = ph.FormatDateCreate

        fea.Value(fea.Fields.FindField("Широта")) = ph.Latitude
        fea.Value(fea.Fields.FindField("Долгота")) = ph.Longitude
        fea.Value(fea.Fields.FindField("Широта2")) = ph.FormatLatitude
        fea.Value(fea.Fields.FindField("Долгота2")) = ph.FormatLongitude

        fea.Value(fea.Fields.FindField("Высота")) = ph.Height
        fea.Value(fea.Fields.FindField("X")) = ph.CoordX
        fea.Value(fea.Fields.FindField("Y")) = ph.CoordY
        fea.Value(fea.Fields.FindField("Z")) = ph.CoordZ
        fea.Value(fea.Fields.FindField("Угол")) = ph.Angle
    End Sub

    ''' <summary>
    ''' Creates one point feature per photo and, when fcMulti exists, one multipatch feature for it
    ''' as well. Photos must not be empty, because Photos(0) selects the folder for the raster
    ''' workspace; ScanData only calls this with at least one photo.
    ''' </summary>
    Private Sub SavePhotos(ByVal Photos As List(Of PhotoClass), ByVal space As IFeatureWorkspace,
                           ByVal fcPoint As IFeatureClass, ByVal fcMulti As IFeatureClass)
        IndicatorStart(Photos.Count, "Запись данных")

        Dim fea As IFeature
        Dim rasterWorkspace As IRasterWorkspace = Nothing
        Dim wfr As IWorkspaceFactory

        If varAddIn.Setting.KindSaveImage = 1 Then
            wfr = New RasterWorkspaceFactory
            rasterWorkspace = wfr.OpenFromFile(IO.Path.GetDirectoryName(Photos(0).PathFileName), 0)
        End If

        Dim edit As IWorkspaceEdit
        edit = space
        ' An edit session is opened only in attachment mode, the mode where the attachment manager
        ' writes into the geodatabase during the loop. The other modes store features without an
        ' edit session.
        If varAddIn.Setting.KindSaveImage = 0 Then edit.StartEditing(False)

        Try
            For Each ph As PhotoClass In Photos
                ' Создаем объект фотографии в месте съемки
                fea = fcPoint.CreateFeature()
                fea.Shape = ph.Shape
                SavePhotoFeature(ph, fea)

                If varAddIn.Setting.KindSaveImage = 0 Then CreateAttachmentPhoto(ph.PathFileName, fea, fcPoint)
                If varAddIn.Setting.KindSaveImage = 1 Then CreatePointPhoto(rasterWorkspace, fcPoint, ph.PathFileName, fea)

                ' Обновляем строку
                fea.Store()

                ' Создаем контур фотографии на фасаде здания
                If Not fcMulti Is Nothing Then
                    fea = fcMulti.CreateFeature
                    ' The multipatch shape is built from the same photo with the view distance and
                    ' width from the settings; its attributes repeat those of the point feature.
                    fea.Shape = ph.DefineMulti(varAddIn.Setting.IsZSupport, varAddIn.Setting.ViewDistance, varAddIn.Setting.ViewWidth)
                    SavePhotoFeature(ph, fea)
                    fea.Store()
                End If

                IndicatorStep()
            Next
        Finally
            ' StopEditing(True) runs in the Finally block, so edits made before a failure are
            ' saved, and the progress bar is hidden even when an exception escapes.
            If varAddIn.Setting.KindSaveImage = 0 Then edit.StopEditing(True)
            IndicatorStop()
        End Try

        rasterWorkspace = Nothing
        wfr = Nothing
    End Sub

    '============================================================================

    Public Function ScanData(ByVal sDirectory As String, ByVal sDatabase As String,
                             ByRef cntAll As Integer, ByRef cntGPS As Integer) As IFeatureWorkspace
        ' Runs the whole import and returns the new workspace. It returns Nothing when the folder
        ' check or the entity check fails; in the entity case the database has already been
        ' created on disk. cntAll is the number of JPG files found, and cntGPS the number of
        ' photos that DefinePhotos kept.
        Dim fWorkspace As IFeatureWorkspace = Nothing
        Dim FCpoint As IFeatureClass
        Dim FCmulti As IFeatureClass
        Dim Files As List(Of String)
        Dim Photos As List(Of PhotoClass)

        cntAll = 0
        cntGPS = 0

        ' Идентификация входных данных
        Files = New List(Of String)
        If Not VerifyDirectoryFiles(Files) Then Exit Function
        cntAll = Files.Count

        ' Подготовительные этапы
        fWorkspace = CreateDatabase(sDirectory, sDatabase)
        FCpoint = CreatePointClassResult(fWorkspace)

        ' Attachments must be enabled on the point class before SavePhotos adds any.
        If varAddIn.Setting.KindSaveImage = 0 Then CreateAttachment(FCpoint)

        If varAddIn.Setting.IsMakeMultipatch Then FCmulti = CreateMultipatchClassResult(fWorkspace) Else FCmulti = Nothing
        If Not VerifyEntity(fWorkspace, FCpoint, FCmulti) Then Exit Function

        ' Основная таблица
        Photos = New List(Of PhotoClass)
        DefinePhotos(Files, Photos)
        ' cntGPS counts the photos whose GPS data parsed, not the features actually written.
        cntGPS = Photos.Count
        If Photos.Count > 0 Then SavePhotos(Photos, fWorkspace, FCpoint, FCmulti)

        FCpoint = Nothing
        FCmulti = Nothing
        Return fWorkspace
    End Function

#End Region

#End Region

#Region "Indicator"

    ''' <summary>
    ''' Resets the progress bar to 0 and sets max as its full range. Callers pass the number of
    ''' items they will step through, so that each IndicatorStep call moves it by one.
    ''' </summary>
    Public Sub IndicatorStart(ByVal max As Integer, ByVal Mes As String)
        Dim stBar As ESRI.ArcGIS.Framework.IStatusBar = varAddIn.App.StatusBar
        stBar.ProgressBar.Position = 0
        stBar.ProgressBar.MaxRange = max
        stBar.ProgressBar.Message = Mes
        stBar.ProgressBar.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub IndicatorStep()
        Try
            ' Progress-bar errors are ignored so that a display problem cannot interrupt an import
            ' loop.
            varAddIn.App.StatusBar.ProgressBar.OffsetPosition(1)
        Catch ex As Exception

        End Try

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resets and hides the bar. DoEvents lets the status bar repaint before control returns to the
    ''' caller.
    ''' </summary>
    Public Sub IndicatorStop()
        Dim stBar As ESRI.ArcGIS.Framework.IStatusBar = varAddIn.App.StatusBar
        stBar.ProgressBar.Position = 0
        stBar.ProgressBar.Hide()
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region

End Module
