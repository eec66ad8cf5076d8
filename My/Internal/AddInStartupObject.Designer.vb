Namespace My.Internal

    <Global.ESRI.ArcGIS.Desktop.AddIns.StartupObjectAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class AddInStartupObject
        Inherits Global.ESRI.ArcGIS.Desktop.AddIns.AddInEntryPoint

        Private m_addinHooks As List(Of Object)
        Private Shared _sAddInHostManager As AddInStartupObject

        Public Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Protected Overrides Function Initialize(ByVal hook As Object) As Boolean
            Dim createSingleton As Boolean = _sAddInHostManager Is Nothing
            If createSingleton Then
                _sAddInHostManager = Me
                m_addinHooks = New List(Of Object)
                m_addinHooks.Add(hook)
            ElseIf Not _sAddInHostManager.m_addinHooks.Contains(hook) Then
                _sAddInHostManager.m_addinHooks.Add(hook)
            End If
            Return createSingleton
        End Function

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Protected Overrides Sub Shutdown()
            _sAddInHostManager = Nothing
            m_addinHooks = Nothing
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Function GetHook(Of T As Class)() As T
            If _sAddInHostManager IsNot Nothing Then
                For Each currentHook As Object In _sAddInHostManager.m_addinHooks
                    If TypeOf currentHook Is T Then
                        Return DirectCast(currentHook, T)
                    End If
                Next
            End If
            Return Nothing
        End Function

        Public Shared Function GetThis() As AddInStartupObject
            Return _sAddInHostManager
        End Function

    End Class

End Namespace
