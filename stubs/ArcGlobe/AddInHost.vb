' Stand-in for the ArcGlobe program's add-in loading: reads an add-in's manifest (Config.esriaddinx), loads
' its library, starts its entry point with the globe application as its hook and makes one command per
' toolbar button.
Imports System.Reflection
Imports System.Xml.Linq
Imports ESRI.ArcGIS.Desktop.AddIns

Public Class HostCommand
    Public Property Id As String
    Public Property Caption As String
    Public Property Tip As String
    Public Property Button As Button
End Class

Public Module AddInHost
    Private ReadOnly ns As XNamespace = "http://schemas.esri.com/Desktop/AddIns"

    ''' <summary>Starts the add-in that the manifest declares and returns its toolbar's commands in order.</summary>
    Public Function LoadAddIn(ByVal manifestPath As String, ByVal application As Object) As List(Of HostCommand)
        Dim manifest = XDocument.Load(manifestPath)
        Dim addIn = manifest.Root.Element(ns + "AddIn")
        Dim folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(manifestPath))
        ' The add-in's own dependencies are found in its folder, whatever version is asked for.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file = IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
                Return If(IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
            End Function
        Dim library = Assembly.LoadFrom(IO.Path.Combine(folder, addIn.@library))
        Dim entryType = library.GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        DirectCast(Activator.CreateInstance(entryType), AddInEntryPoint).HostInitialize(application)

        Dim host = addIn.Element(ns + "ArcGlobe")
        Dim commands = host.Element(ns + "Commands").Elements(ns + "Button").ToDictionary(Function(b) b.@id)
        Dim result As New List(Of HostCommand)
        For Each item In host.Descendants(ns + "Toolbar").Descendants(ns + "Button")
            Dim declared = commands(item.@refID)
            Dim buttonType = library.GetType(addIn.@namespace & "." & declared.@class, True)
            result.Add(New HostCommand With {.Id = declared.@id, .Caption = declared.@caption, .Tip = declared.@tip,
                                              .Button = DirectCast(Activator.CreateInstance(buttonType), Button)})
        Next
        Return result
    End Function
End Module
