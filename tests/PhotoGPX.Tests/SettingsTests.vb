Imports PhotoGPX.ArcMap
Imports Xunit

''' <summary>
''' Both SettingClass tests call TestPlace.Prepare first, so ReadSetting starts from the test folder
''' rather than from values left by another test.
''' </summary>
Public Class SettingsTests
    Private Shared ReadOnly Property SettingFile As String
        Get
            ' WriteSetting puts the file at this path under TestPlace.Root; the second test writes
            ' it by hand and the first reads its raw text.
            Return IO.Path.Combine(TestPlace.Root, "config", "TELRATRA", "PHOTOGPX", "PhotoGPX.setting")
        End Get
    End Property

    <Fact>
    Public Sub SettingsSurviveARestartWithCyrillicValues()
        TestPlace.Prepare()
        Dim saved As New SettingClass
        saved.ReadSetting()
        ' Cyrillic text with spaces checks that the file's encoding carries non-ASCII values
        ' through a write and a read unchanged.
        saved.DirectoryPhoto = "/tmp/Фото с координатами"
        saved.IsDirectoryGDB = False
        saved.IsChangeSize = True
        saved.KindSaveImage = 1
        saved.ViewWidth = 35
        saved.OpenGlobe = New SOpen With {.IsPoint = True, .IsMulti = False, .StylePoint = 1, .MapAction = 2}
        saved.ShowWidth = 640
        saved.WriteSetting()

        Dim read As New SettingClass
        read.ReadSetting()
        Assert.Equal("/tmp/Фото с координатами", read.DirectoryPhoto)
        Assert.False(read.IsDirectoryGDB)
        Assert.True(read.IsChangeSize)
        Assert.Equal(1, read.KindSaveImage)
        Assert.Equal(35, read.ViewWidth)
        ' Assert.Equal compares the whole SOpen, so all four of its fields must come back as
        ' saved.
        Assert.Equal(saved.OpenGlobe, read.OpenGlobe)
        Assert.Equal(640, read.ShowWidth)
        ' A False boolean is stored in the file as the Russian word "нет", not as "False".
        Assert.Contains("IsDirectoryGDB=нет", IO.File.ReadAllText(SettingFile))
    End Sub

    <Fact>
    Public Sub OutOfRangeNumbersInTheFileAreCorrectedOnRead()
        TestPlace.Prepare()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(SettingFile))
        ' Only these entries are written, so every other setting keeps whatever ReadSetting gives
        ' when a key is absent.
        IO.File.WriteAllText(SettingFile, String.Join(vbLf, "[Data]", "KindSaveImage=7", "PercentChangeSize=150", "ViewDistance=1001",
                                                      "ViewWidth=0", "IsZSupport=нет", "[Show]", "ShowLeft=-5", "ShowTop=-1"))
        Dim read As New SettingClass
        read.ReadSetting()
        ' Each out-of-range value is replaced on read: KindSaveImage 7 becomes 2,
        ' PercentChangeSize 150 becomes 50, ViewDistance 1001 and ViewWidth 0 both become 20.
        Assert.Equal(2, read.KindSaveImage)
        Assert.Equal(50, read.PercentChangeSize)
        Assert.Equal(20, read.ViewDistance)
        Assert.Equal(20, read.ViewWidth)
        Assert.False(read.IsZSupport)
        ' Negative window positions of -5 and -1 are raised to 0.
        Assert.Equal(0, read.ShowLeft)
        Assert.Equal(0, read.ShowTop)
        IO.File.Delete(SettingFile)
    End Sub
End Class

''' <summary>
''' AddInStartupObject keeps shared state: the first HostInitialize returns True and becomes the
''' instance that GetThis returns, and later calls return False but still register their hooks,
''' which GetHook(Of T) finds by type.
''' </summary>
Public Class EntryPointTests
    <Fact>
    Public Sub FirstEntryPointManagesLaterOnesAddTheirHooksShutdownClears()
        Dim first As New Global.My.Internal.AddInStartupObject
        Dim second As New Global.My.Internal.AddInStartupObject
        Dim app As New ESRI.ArcGIS.ArcGlobe.GMxApplication

        Assert.True(first.HostInitialize(app))
        Assert.False(second.HostInitialize("second hook"))
        Assert.Same(first, Global.My.Internal.AddInStartupObject.GetThis())
        Assert.Same(app, Global.My.Internal.AddInStartupObject.GetHook(Of ESRI.ArcGIS.ArcGlobe.GMxApplication)())
        Assert.Equal("second hook", Global.My.Internal.AddInStartupObject.GetHook(Of String)())

        ' Shutting down the first instance clears both the instance and the hooks added through
        ' the second.
        first.HostShutdown()
        Assert.Null(Global.My.Internal.AddInStartupObject.GetThis())
        Assert.Null(Global.My.Internal.AddInStartupObject.GetHook(Of String)())
    End Sub
End Class
