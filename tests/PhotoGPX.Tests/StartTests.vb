Imports ESRI.ArcGIS.ArcGlobe
Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub AddInStartsFromItsManifestAndACommandRunsThroughItsButton()
        TestPlace.Prepare()
        Dim app As New GMxApplication
        ' LoadAddIn reads the manifest from the output folder and returns the commands in the
        ' order checked below, so index 2 is the Show command.
        Dim commands = Global.ArcGlobe.AddInHost.LoadAddIn(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.esriaddinx"), app)

        Assert.Equal({"PhotoGPX_ArcGlobe_Import", "PhotoGPX_ArcGlobe_Open", "PhotoGPX_ArcGlobe_Show"}, commands.Select(Function(c) c.Id))
        Assert.Equal("Импорт фотографий", commands(0).Caption)
        Assert.NotNull(PhotoGPX.ArcGlobe.varAddIn.Setting)
        Using dialogs As New Dialogs(AddressOf Dialogs.Ok)
            commands(2).Button.HostClick()
            ' A fresh application has no photo layers, so clicking Show raises this message, which
            ' the Dialogs helper answers with Ok and records.
            Assert.Equal({"Нет слоев с фотографиями"}, dialogs.Seen)
        End Using
    End Sub
End Class
