' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Geoprocessor and the DataManagementTools tool that PhotoGPX runs.
Namespace ESRI.ArcGIS.Geoprocessor

    Public Interface IGPProcess
        ''' <summary>Carries the tool out (the stand-in's own way of running a tool).</summary>
        Sub Run()
    End Interface

    Public Class Geoprocessor
        Public Sub Execute(ByVal process As IGPProcess, ByVal trackCancel As Object)
            process.Run()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataManagementTools

    ''' <summary>Enables attachments on the feature class that in_dataset names as "geodatabase path\class name".</summary>
    Public Class EnableAttachments
        Implements Geoprocessor.IGPProcess
        Public Property in_dataset As Object

        Public Sub Run() Implements Geoprocessor.IGPProcess.Run
            Dim path = CStr(in_dataset).Replace("\"c, "/"c)
            Dim ws = New DataSourcesGDB.FileGDBWorkspaceFactory().OpenFromFile(IO.Path.GetDirectoryName(path), 0)
            Dim fc = If(ws Is Nothing, Nothing, CType(DirectCast(ws, Geodatabase.IFeatureWorkspace).OpenFeatureClass(IO.Path.GetFileName(path)), Geodatabase.FeatureClass))
            If fc Is Nothing Then Throw New ArgumentException("EnableAttachments: no dataset " & CStr(in_dataset))
            fc.HasAttachments = True
            DirectCast(ws, Geodatabase.Workspace).Save()
        End Sub
    End Class

End Namespace
