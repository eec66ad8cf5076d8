' Holds the add-in's fixed identity strings and command IDs, plus a legacy ArcGlobe module that
' looks up the host application through the add-in startup hook. Application is the root:
' Document, ThisApplication, DockableWindowManager, Events and Globe are all derived from it by
' casting. Once a non-null application is obtained it is cached in s_app and reused. When the host
' is missing or a cast fails, each derived property returns Nothing instead of throwing.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.Framework
Namespace My
    Module ThisAddIn

        Friend ReadOnly Property Name() As String
            Get
                Return "ArcGlobe"
            End Get
        End Property
        Friend ReadOnly Property AddInID() As String
            Get
                Return "{0338b413-3dee-4761-8336-de550d0c8b36}"
            End Get
        End Property
        Friend ReadOnly Property Company() As String
            Get
                Return "TELRATRA"
            End Get
        End Property
        Friend ReadOnly Property Version() As String
            Get
                Return "2.0"
            End Get
        End Property
        Friend ReadOnly Property Description() As String
            Get
                Return "Надстройка предназначена для создания слоев из набора фотографий, имеющих пространственную привязку"
            End Get
        End Property
        Friend ReadOnly Property Author() As String
            Get
                Return "TELRATRA"
            End Get
        End Property
        Friend ReadOnly Property [Date]() As String
            Get
                Return "25.08.2014"
            End Get
        End Property
        ''' <summary>
        ''' Returns a new UID object on each call, with Value set to the given string, such as one
        ''' of the IDs below.
        ''' </summary>
        Friend Function ToUID(ByVal id As String) As UID
            Dim uidValue As New UID
            uidValue.Value = id
            Return uidValue
        End Function

        ''' <summary>
        ''' Identifiers for the import, open and show entries; they are fixed strings on shared
        ''' properties, so no instance is needed to read them.
        ''' </summary>
        Friend Class IDs
            Friend Shared ReadOnly Property PhotoGPX_Import() As String
                Get
                    Return "PhotoGPX_ArcGlobe_Import"
                End Get
            End Property
            Friend Shared ReadOnly Property PhotoGPX_Open() As String
                Get
                    Return "PhotoGPX_ArcGlobe_Open"
                End Get
            End Property
            Friend Shared ReadOnly Property PhotoGPX_Show() As String
                Get
                    Return "PhotoGPX_ArcGlobe_Show"
                End Get
            End Property
        End Class
    End Module

#Region "Legacy Support"
    Module ArcGlobe
        ''' <summary>
        ''' Filled only on a successful lookup in Application and never reset in this module.
        ''' </summary>
        Private s_app As IApplication
        ''' <summary>
        ''' Overwritten on every read of Events, so it holds only the most recent result.
        ''' </summary>
        Private s_docEvent As IGMxDocumentEvents_Event

        Public ReadOnly Property Application() As IApplication
            Get
                If s_app Is Nothing Then
                    ' The hook is requested as IGMxApplication and then cast to IApplication; if
                    ' that yields Nothing, s_app stays empty and the next read tries again.
                    s_app = TryCast(Internal.AddInStartupObject.GetHook(Of IGMxApplication)(), IApplication)
                End If
                Return s_app
            End Get
        End Property
        Public ReadOnly Property Document() As IGMxDocument
            Get
                ' Nothing both when there is no application and when its document is not a globe
                ' document.
                Return If(Application Is Nothing, Nothing, TryCast(Application.Document, IGMxDocument))
            End Get
        End Property
        Public ReadOnly Property ThisApplication() As IGMxApplication
            Get
                Return TryCast(Application, IGMxApplication)
            End Get
        End Property
        Public ReadOnly Property DockableWindowManager() As ESRI.ArcGIS.Framework.IDockableWindowManager
            Get
                ' The application object itself is cast to the dockable-window manager, so this is
                ' Nothing whenever Application is.
                Return TryCast(Application, ESRI.ArcGIS.Framework.IDockableWindowManager)
            End Get
        End Property
        Public ReadOnly Property Events() As IGMxDocumentEvents_Event
            Get
                ' Document is read again on every call rather than reusing s_docEvent, so the
                ' events always belong to the current document.
                s_docEvent = TryCast(Document, IGMxDocumentEvents_Event)

                Return s_docEvent
            End Get
        End Property
        Public ReadOnly Property Globe() As ESRI.ArcGIS.GlobeCore.IGlobe
            Get
                ' Nothing when there is no globe document or when its Scene does not implement
                ' IGlobe.
                Return If(Document Is Nothing, Nothing, TryCast(Document.Scene, ESRI.ArcGIS.GlobeCore.IGlobe))
            End Get
        End Property

    End Module
#End Region
End Namespace
