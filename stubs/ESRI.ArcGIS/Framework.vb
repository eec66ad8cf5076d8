' Stand-in for ArcGIS Desktop: ESRI.ArcGIS.Framework (the application, its document and status bar).
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    ''' <summary>
    ''' Memberless here; ArcObjects' IDocument has members such as Title.
    ''' </summary>
    Public Interface IDocument
    End Interface

    Public Interface IStatusBar
        ReadOnly Property ProgressBar As IStepProgressor
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property StatusBar As IStatusBar
    End Interface

    Public Interface IDockableWindowManager
    End Interface

    Public Class StatusBar
        Implements IStatusBar
        Public ReadOnly Property ProgressBar As IStepProgressor = New StepProgressor Implements IStatusBar.ProgressBar
    End Class

End Namespace
