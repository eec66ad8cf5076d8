' Stand-in for ArcGIS Desktop: the add-in framework (ESRI.ArcGIS.Desktop.AddIns) and the host-side calls
' that start an entry point with its hook, shut it down and click a command.
Namespace ESRI.ArcGIS.Desktop.AddIns

    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute
    End Class

    Public MustInherit Class AddInEntryPoint
        Protected MustOverride Function Initialize(ByVal hook As Object) As Boolean
        Protected MustOverride Sub Shutdown()

        ''' <summary>Host side: starts the entry point with the application as its hook.</summary>
        Public Function HostInitialize(ByVal hook As Object) As Boolean
            Return Initialize(hook)
        End Function

        ''' <summary>Host side: shuts the entry point down.</summary>
        Public Sub HostShutdown()
            Shutdown()
        End Sub
    End Class

    Public MustInherit Class Button
        Protected Overridable Sub OnClick()
        End Sub

        ''' <summary>Host side: the user clicked the command's button.</summary>
        Public Sub HostClick()
            OnClick()
        End Sub
    End Class

End Namespace
