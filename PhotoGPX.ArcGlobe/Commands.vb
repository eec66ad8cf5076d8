''' <summary>
''' Команда импорта фотографий
''' </summary>
Public Class PhotoGPX_Import
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()
        varAddIn.LoadSetting()
    End Sub

    Protected Overrides Sub OnClick()
        MasterImport(My.ArcGlobe.Application)
    End Sub
End Class

''' <summary>
''' Команда открытия базы геоданных с фотографиями
''' </summary>
Public Class PhotoGPX_Open
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()
        varAddIn.LoadSetting()
    End Sub

    Protected Overrides Sub OnClick()
        MasterOpen(My.ArcGlobe.Application)
    End Sub
End Class

''' <summary>
''' Команда просмотра фотографий
''' </summary>
Public Class PhotoGPX_Show
    Inherits ESRI.ArcGIS.Desktop.AddIns.Button

    Public Sub New()
        varAddIn.LoadSetting()
    End Sub

    Protected Overrides Sub OnClick()
        MasterShow(My.ArcGlobe.Application)
    End Sub
End Class
