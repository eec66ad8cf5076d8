Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal dialogs and messages that the code opens, in order: each answer fills the form and
''' gives the result it closes with. A dialog beyond the answers is cancelled. Seen keeps each dialog's
''' message text (for a message box) or title.
''' </summary>
Public Class Dialogs
    Implements IDisposable
    Private ReadOnly answers As Queue(Of Func(Of Form, DialogResult))
    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly timer As New Timer With {.Interval = 50}
    Public ReadOnly Property Seen As New List(Of String)

    Public Sub New(ByVal ParamArray answers As Func(Of Form, DialogResult)())
        Me.answers = New Queue(Of Func(Of Form, DialogResult))(answers)
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
    End Sub

    ''' <summary>Closes a message box with OK.</summary>
    Public Shared Function Ok(ByVal form As Form) As DialogResult
        Return DialogResult.OK
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Visible OrElse Not form.Modal OrElse handled.Contains(form) Then Continue For
            handled.Add(form)
            Dim text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Seen.Add(If(text Is Nothing, form.Text, CStr(text.GetValue(form))))
            Dim result = If(answers.Count = 0, DialogResult.Cancel, answers.Dequeue()(form))
            If form.Visible Then form.DialogResult = result
            Return
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

''' <summary>Settings of each test run in a folder of their own, and a fresh copy of the test photos.</summary>
Public Module TestPlace
    Public ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "photogpx-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub Prepare()
        IO.Directory.CreateDirectory(Root)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", IO.Path.Combine(Root, "config"))
    End Sub

    ''' <summary>A new folder holding the test photos (three with GPS tags, one without), or those of another data folder.</summary>
    Public Function PhotoFolder(Optional ByVal source As String = "photos") As String
        Prepare()
        Dim folder = IO.Path.Combine(Root, Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        For Each f In IO.Directory.GetFiles(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, source))
            IO.File.Copy(f, IO.Path.Combine(folder, IO.Path.GetFileName(f)))
        Next
        Return folder
    End Function
End Module

''' <summary>Starts the add-in and sets its shared state as the commands leave it: the application and the settings.</summary>
Public Module AddInState
    Public Function UseSetting(ByVal folder As String, ByVal kind As Integer, ByVal multipatch As Boolean) As PhotoGPX.ArcMap.SettingClass
        Dim setting As New PhotoGPX.ArcMap.SettingClass With {.DirectoryPhoto = folder, .IsDirectoryGDB = True, .KindSaveImage = kind,
            .IsChangeSize = False, .PercentChangeSize = 50, .IsMakeMultipatch = multipatch, .ViewDistance = 20, .ViewWidth = 10, .IsZSupport = True,
            .ShowLeft = 10, .ShowTop = 20, .ShowWidth = 400, .ShowHeight = 300}
        PhotoGPX.ArcGlobe.varAddIn.Setting = setting
        Return setting
    End Function

    Private hook As ESRI.ArcGIS.ArcGlobe.GMxApplication

    ''' <summary>
    ''' A new globe application for a command to run in, once the add-in has been started as the host starts
    ''' it: from its manifest, its entry point getting a globe application as its hook.
    ''' </summary>
    Public Function NewApp() As ESRI.ArcGIS.ArcGlobe.GMxApplication
        If hook Is Nothing Then
            TestPlace.Prepare()
            hook = New ESRI.ArcGIS.ArcGlobe.GMxApplication
            Global.ArcGlobe.AddInHost.LoadAddIn(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.esriaddinx"), hook)
        End If
        Dim app As New ESRI.ArcGIS.ArcGlobe.GMxApplication
        PhotoGPX.ArcGlobe.varAddIn.App = app
        Return app
    End Function

    Public Function GlobeOf(ByVal app As ESRI.ArcGIS.ArcGlobe.GMxApplication) As ESRI.ArcGIS.GlobeCore.Globe
        Return DirectCast(app.Document, ESRI.ArcGIS.ArcGlobe.GMxDocument).Globe
    End Function

    ''' <summary>Web Mercator of a longitude and latitude, by the spherical formulas.</summary>
    Public Function Mercator(ByVal lon As Double, ByVal lat As Double) As Double()
        Const R As Double = 6378137
        Return {R * lon * Math.PI / 180, R * Math.Log(Math.Tan(Math.PI / 4 + lat * Math.PI / 360))}
    End Function
End Module
