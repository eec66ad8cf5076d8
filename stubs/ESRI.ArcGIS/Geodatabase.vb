' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Geodatabase. A file geodatabase keeps its feature classes (fields,
' shape type, spatial reference, features, attachments, raster values as the image's bytes) in one file
' inside its .gdb folder, written on each change, so that it opens again in a later run.
Imports System.Runtime.Serialization.Formatters.Binary
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum esriFieldType
        esriFieldTypeInteger = 1
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
        esriFieldTypeRaster = 9
    End Enum

    Public Enum esriDatasetType
        esriDTFeatureClass = 5
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
    End Enum

    Public Interface IGeometryDef
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property HasZ As Boolean
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit
        WriteOnly Property AvgNumPoints_2 As Integer
        WriteOnly Property GeometryType_2 As esriGeometryType
        WriteOnly Property GridCount_2 As Integer
        WriteOnly Property GridSize_2(ByVal index As Integer) As Double
        WriteOnly Property HasM_2 As Boolean
        WriteOnly Property HasZ_2 As Boolean
        WriteOnly Property SpatialReference_2 As ISpatialReference
    End Interface

    <Serializable>
    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Private ReadOnly gridSizes As New Dictionary(Of Integer, Double)
        Public Property AvgNumPoints As Integer Implements IGeometryDefEdit.AvgNumPoints_2
        Public Property GeometryType As esriGeometryType Implements IGeometryDef.GeometryType, IGeometryDefEdit.GeometryType_2
        Public Property GridCount As Integer Implements IGeometryDefEdit.GridCount_2
        Public Property HasM As Boolean Implements IGeometryDefEdit.HasM_2
        Public Property HasZ As Boolean Implements IGeometryDef.HasZ, IGeometryDefEdit.HasZ_2
        Public Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference, IGeometryDefEdit.SpatialReference_2

        Public WriteOnly Property GridSize(ByVal index As Integer) As Double Implements IGeometryDefEdit.GridSize_2
            Set(value As Double)
                gridSizes(index) = value
            End Set
        End Property
    End Class

    Public Interface IRasterDef
        Property Description As String
        Property IsManaged As Boolean
        Property SpatialReference As ISpatialReference
    End Interface

    <Serializable>
    Public Class RasterDef
        Implements IRasterDef
        Public Property Description As String Implements IRasterDef.Description
        Public Property IsManaged As Boolean Implements IRasterDef.IsManaged
        Public Property SpatialReference As ISpatialReference Implements IRasterDef.SpatialReference
    End Class

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property GeometryDef As IGeometryDef
    End Interface

    Public Interface IField2
        Inherits IField
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        WriteOnly Property Name_2 As String
        WriteOnly Property AliasName_2 As String
        WriteOnly Property Type_2 As esriFieldType
        WriteOnly Property Length_2 As Integer
        WriteOnly Property IsNullable_2 As Boolean
        WriteOnly Property Required_2 As Boolean
        WriteOnly Property GeometryDef_2 As IGeometryDef
    End Interface

    Public Interface IFieldEdit2
        Inherits IFieldEdit, IField2
        WriteOnly Property RasterDef As IRasterDef
    End Interface

    <Serializable>
    Public Class Field
        Implements IFieldEdit2
        Public Property Name As String Implements IField.Name, IFieldEdit.Name_2
        Public Property AliasName As String Implements IFieldEdit.AliasName_2
        Public Property Type As esriFieldType Implements IField.Type, IFieldEdit.Type_2
        Public Property Length As Integer Implements IFieldEdit.Length_2
        Public Property IsNullable As Boolean = True Implements IFieldEdit.IsNullable_2
        Public Property Required As Boolean Implements IFieldEdit.Required_2
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef, IFieldEdit.GeometryDef_2
        Public Property RasterDef As IRasterDef Implements IFieldEdit2.RasterDef
    End Class

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Sub AddField(ByVal field As IField)
    End Interface

    <Serializable>
    Public Class Fields
        Implements IFieldsEdit
        Private ReadOnly list As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return list.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return list(index)
            End Get
        End Property

        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return list.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddField(ByVal field As IField) Implements IFieldsEdit.AddField
            If FindField(field.Name) >= 0 Then Throw New ArgumentException("Field already exists: " & field.Name)
            list.Add(field)
        End Sub
    End Class

    Public Interface IQueryFilter
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspace2
        Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean
    End Interface

    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal clsid As UID, ByVal extClsid As UID,
                                    ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
    End Interface

    Public Interface IWorkspaceName
        Inherits IName
    End Interface

    Public Interface IWorkspaceFactory
        Function IsWorkspace(ByVal path As String) As Boolean
        Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName
        Function OpenFromFile(ByVal path As String, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IDataset
        ReadOnly Property Workspace As IWorkspace
        ReadOnly Property BrowseName As String
        Sub Delete()
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property Extent As IEnvelope
    End Interface

    Public Interface IFeature
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property Fields As IFields
        ReadOnly Property OID As Integer
        Property Shape As IGeometry
        Sub Store()
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property Fields As IFields
        Function FeatureCount(ByVal filter As IQueryFilter) As Integer
        Function CreateFeature() As IFeature
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IAttachment
        Property ContentType As String
        Property Data As IMemoryBlobStream
        Property Name As String
    End Interface

    <Serializable>
    Public Class Attachment
        Implements IAttachment
        Public Property ContentType As String Implements IAttachment.ContentType
        Public Property Data As IMemoryBlobStream Implements IAttachment.Data
        Public Property Name As String Implements IAttachment.Name
        Public Property FeatureOID As Integer
    End Class

    Public Interface IAttachmentManager
        Sub AddAttachment(ByVal oid As Integer, ByVal attachment As IAttachment)
    End Interface

    Public Interface ITableAttachments
        ReadOnly Property AttachmentManager As IAttachmentManager
    End Interface

    Public Interface IRasterDataset
    End Interface

    ''' <summary>An image file of a raster workspace (a folder).</summary>
    Public Class RasterDataset
        Implements IRasterDataset, IDataset
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
        Public ReadOnly Property FullPath As String

        Public Sub New(ByVal workspace As IWorkspace, ByVal name As String)
            Me.Workspace = workspace
            FullPath = IO.Path.Combine(workspace.PathName, name)
            If Not IO.File.Exists(FullPath) Then Throw New IO.FileNotFoundException("No raster dataset " & name, FullPath)
        End Sub

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return IO.Path.GetFileName(FullPath)
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            IO.File.Delete(FullPath)
        End Sub
    End Class

    Public Interface IRasterValue
        Property RasterDataset As IRasterDataset
    End Interface

    Public Class RasterValue
        Implements IRasterValue
        Public Property RasterDataset As IRasterDataset Implements IRasterValue.RasterDataset
    End Class

    <Serializable>
    Public Class Feature
        Implements IFeature
        Private ReadOnly owner As FeatureClass
        Private ReadOnly values As New Dictionary(Of Integer, Object)
        Public ReadOnly Property OID As Integer Implements IFeature.OID

        Friend Sub New(ByVal owner As FeatureClass, ByVal oid As Integer)
            Me.owner = owner
            Me.OID = oid
        End Sub

        Public ReadOnly Property Fields As IFields Implements IFeature.Fields
            Get
                Return owner.Fields
            End Get
        End Property

        ''' <summary>A raster value is kept as the bytes of its image file.</summary>
        Public Property Value(ByVal index As Integer) As Object Implements IFeature.Value
            Get
                ' Only the shape field is answered specially. The OID field gives DBNull here,
                ' where ArcGIS returns the feature's ObjectID, and an index out of range gives
                ' DBNull instead of an error.
                If index = owner.Fields.FindField(owner.ShapeFieldName) Then Return Shape
                Return If(values.ContainsKey(index), values(index), DBNull.Value)
            End Get
            Set(value As Object)
                If index < 0 OrElse index >= owner.Fields.FieldCount Then Throw New ArgumentOutOfRangeException(NameOf(index))
                If TypeOf value Is IRasterValue Then value = IO.File.ReadAllBytes(DirectCast(DirectCast(value, IRasterValue).RasterDataset, RasterDataset).FullPath)
                values(index) = value
            End Set
        End Property

        Public Property Shape As IGeometry Implements IFeature.Shape

        Public Sub Store() Implements IFeature.Store
            owner.Owner.Save()
        End Sub
    End Class

    <Serializable>
    Public Class FeatureClass
        Implements IFeatureClass, IDataset, IGeoDataset, ITableAttachments, IAttachmentManager
        Friend ReadOnly Owner As Workspace
        Private nextOID As Integer = 1
        Public ReadOnly Property Name As String
        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields
        Public ReadOnly Property ShapeFieldName As String
        Public ReadOnly Property Features As New List(Of Feature)
        Public ReadOnly Property Attachments As New List(Of Attachment)
        Public Property HasAttachments As Boolean

        Friend Sub New(ByVal owner As Workspace, ByVal name As String, ByVal fields As IFields, ByVal shapeFieldName As String)
            Me.Owner = owner
            Me.Name = name
            Me.Fields = fields
            Me.ShapeFieldName = shapeFieldName
        End Sub

        Private ReadOnly Property ShapeDef As IGeometryDef
            Get
                Return Fields.Field(Fields.FindField(ShapeFieldName)).GeometryDef
            End Get
        End Property

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return ShapeDef.GeometryType
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Owner
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public Sub Delete() Implements IDataset.Delete
            Owner.Classes.Remove(Me)
            Owner.Save()
        End Sub

        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                ' With no features the loop never runs and an envelope of zeros comes back. ArcGIS
                ' gives an empty envelope for an empty feature class.
                Dim ext As New Envelope With {.SpatialReference = ShapeDef.SpatialReference}
                For Each f In Features
                    Dim one As New Envelope
                    f.Shape.QueryEnvelope(one)
                    ext.Union(one, f Is Features(0))
                Next
                Return ext
            End Get
        End Property

        Public Function FeatureCount(ByVal filter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            ' The filter is ignored and every feature is counted. ArcGIS counts only the rows that
            ' match the filter, or all of them when it is Nothing.
            Return Features.Count
        End Function

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim f As New Feature(Me, nextOID)
            nextOID += 1
            Features.Add(f)
            Return f
        End Function

        Public Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            ' The filter and the recycling flag are both ignored. The cursor walks a snapshot of
            ' all features and hands out the stored objects themselves, while a recycling ArcGIS
            ' cursor reuses one feature object for each row.
            Return New FeatureCursor(Features.ToList())
        End Function

        Public ReadOnly Property AttachmentManager As IAttachmentManager Implements ITableAttachments.AttachmentManager
            Get
                If Not HasAttachments Then Throw New InvalidOperationException("Attachments are not enabled on " & Name)
                Return Me
            End Get
        End Property

        Public Sub AddAttachment(ByVal oid As Integer, ByVal attachment As IAttachment) Implements IAttachmentManager.AddAttachment
            If Not Features.Any(Function(f) f.OID = oid) Then Throw New ArgumentException("No feature " & oid)
            Dim a = DirectCast(attachment, Attachment)
            a.FeatureOID = oid
            Attachments.Add(a)
            Owner.Save()
        End Sub
    End Class

    Public Class FeatureCursor
        Implements IFeatureCursor
        Private ReadOnly rows As Queue(Of Feature)

        Friend Sub New(ByVal rows As IEnumerable(Of Feature))
            Me.rows = New Queue(Of Feature)(rows)
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return If(rows.Count = 0, Nothing, rows.Dequeue())
        End Function
    End Class

    ''' <summary>A file geodatabase: the feature classes of one .gdb folder, saved in its file gdb.bin.</summary>
    <Serializable>
    Public Class Workspace
        Implements IWorkspace, IWorkspace2, IFeatureWorkspace, IWorkspaceEdit
        Public Const StoreName As String = "gdb.bin"
        <NonSerialized> Private path As String
        Public ReadOnly Property Classes As New List(Of FeatureClass)
        Public ReadOnly Property IsBeingEdited As Boolean

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return path
            End Get
        End Property

        Friend Shared Function Load(ByVal path As String) As Workspace
            ' Only a folder holding this stub's gdb.bin can be opened. A file geodatabase made by
            ' ArcGIS itself has no such file, so File.OpenRead throws FileNotFoundException here.
            Using stream = IO.File.OpenRead(IO.Path.Combine(path, StoreName))
                Dim ws = DirectCast(New BinaryFormatter().Deserialize(stream), Workspace)
                ws.path = path
                Return ws
            End Using
        End Function

        Friend Shared Function Create(ByVal path As String) As Workspace
            IO.Directory.CreateDirectory(path)
            Dim ws As New Workspace With {.path = path}
            ws.Save()
            Return ws
        End Function

        ''' <summary>Writes the file; inside an edit session, only when the session stops with its edits saved.</summary>
        Friend Sub Save()
            ' The whole workspace, with every feature class, feature and attachment, is written by
            ' BinaryFormatter into the one gdb.bin file on each call. A real file geodatabase
            ' keeps each table in its own files and writes only the rows that changed.
            If IsBeingEdited Then Return
            Using stream = IO.File.Create(IO.Path.Combine(path, StoreName))
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(stream, Me)
            End Using
        End Sub

        Public Function NameExists(ByVal type As esriDatasetType, ByVal name As String) As Boolean Implements IWorkspace2.NameExists
            ' The dataset type is ignored and only feature classes are searched, whereas ArcGIS
            ' checks the name against the given type of dataset.
            Return OpenFeatureClass(name) IsNot Nothing
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            ' A missing name gives Nothing here. ArcGIS throws a COMException instead, so a caller
            ' that tests for Nothing behaves differently against a real workspace.
            Return Classes.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal clsid As UID, ByVal extClsid As UID,
                                           ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            ' clsid, extClsid, featureType and configKeyword are ignored, unlike ArcGIS, which
            ' uses them to build the class.
            If NameExists(esriDatasetType.esriDTFeatureClass, name) Then Throw New ArgumentException("Feature class already exists: " & name)
            If fields.FindField(shapeFieldName) < 0 Then Throw New ArgumentException("No shape field " & shapeFieldName)
            Dim fc As New FeatureClass(Me, name, fields, shapeFieldName)
            Classes.Add(fc)
            Save()
            Return fc
        End Function

        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            ' withUndoRedo is ignored. While the flag is set, Save returns at once, so Store,
            ' AddAttachment and CreateFeatureClass change only memory until StopEditing.
            _IsBeingEdited = True
        End Sub

        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            ' Unlike ArcGIS, StopEditing(False) keeps the session's edits: they stay in the
            ' in-memory lists and are written by the next Save that runs outside a session.
            _IsBeingEdited = False
            If saveEdits Then Save()
        End Sub
    End Class

End Namespace
