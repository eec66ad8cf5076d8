' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.DataSourcesGDB (file geodatabases, opened once per path) and
' ESRI.ArcGIS.DataSourcesRaster (a folder of image files).
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    Public Class FileGDBWorkspaceFactory
        Implements IWorkspaceFactory
        Private Shared ReadOnly open As New Dictionary(Of String, Workspace)(StringComparer.OrdinalIgnoreCase)

        Private Shared Function FullPath(ByVal path As String) As String
            Return IO.Path.GetFullPath(path).TrimEnd(IO.Path.DirectorySeparatorChar)
        End Function

        Public Function IsWorkspace(ByVal path As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return path.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(IO.Path.Combine(path, Workspace.StoreName))
        End Function

        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            If Not name.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then name &= ".gdb"
            Dim path = FullPath(IO.Path.Combine(parentDirectory, name))
            If IO.Directory.Exists(path) Then Throw New IO.IOException("Already exists: " & path)
            open(path) = Workspace.Create(path)
            Return New WorkspaceName(path)
        End Function

        ''' <summary>The workspace of a file geodatabase, the same object for each opening of one path; Nothing for any other path.</summary>
        Public Function OpenFromFile(ByVal path As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            ' This stub returns Nothing for a path that is no file geodatabase, unlike ArcObjects,
            ' whose OpenFromFile raises a COM error there.
            If Not IsWorkspace(path) Then Return Nothing
            path = FullPath(path)
            If Not open.ContainsKey(path) Then open(path) = Workspace.Load(path)
            Return open(path)
        End Function
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName
        Public ReadOnly Property PathName As String

        Public Sub New(ByVal path As String)
            PathName = path
        End Sub

        Public Function Open() As Object Implements IName.Open
            Return New FileGDBWorkspaceFactory().OpenFromFile(PathName, 0)
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface

    Public Class RasterWorkspace
        Implements IRasterWorkspace, IWorkspace
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName

        Public Sub New(ByVal path As String)
            PathName = path
        End Sub

        ''' <summary>
        ''' This stub does not check that the named image exists in the folder, unlike ArcObjects,
        ''' which raises an error for a dataset it cannot open.
        ''' </summary>
        Public Function OpenRasterDataset(ByVal name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Return New RasterDataset(Me, name)
        End Function
    End Class

    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory

        Public Function IsWorkspace(ByVal path As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return IO.Directory.Exists(path)
        End Function

        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Throw New NotSupportedException("Raster workspaces are folders that already exist")
        End Function

        Public Function OpenFromFile(ByVal path As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Return If(IsWorkspace(path), New RasterWorkspace(path), Nothing)
        End Function
    End Class

End Namespace
