' Stand-in for the ArcGlobe program: a window with the add-in's toolbar, the globe's layers and camera
' (shown after each Refresh and each added or deleted layer) and the status bar's progress message.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcGlobe
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.GlobeCore

Public Module Program
    <STAThread>
    Public Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        If args.Length <> 1 Then
            MessageBox.Show("Usage: ArcGlobe.exe <path of the add-in's Config.esriaddinx>", "ArcGlobe")
            Return
        End If
        Application.Run(New GlobeWindow(args(0)))
    End Sub
End Module

Public Class GlobeWindow
    Inherits Form
    Private ReadOnly app As New GMxApplication
    Private ReadOnly view As New TextBox With {.Name = "view", .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
    Private ReadOnly status As New ToolStripStatusLabel With {.Name = "status"}
    Private ReadOnly progress As New ToolStripProgressBar
    Private ReadOnly toolbar As New ToolStrip

    Public Sub New(ByVal manifestPath As String)
        Text = "ArcGlobe (stand-in)"
        Width = 720
        Height = 420
        Dim statusStrip As New StatusStrip
        statusStrip.Items.AddRange(New ToolStripItem() {progress, status})
        Controls.AddRange(New Control() {view, toolbar, statusStrip})
        AddHandler Globe.Refreshed, Sub() ShowGlobe()
        AddHandler DirectCast(app.StatusBar.ProgressBar, StepProgressor).Changed, Sub() ShowProgress()
        For Each addInCommand In LoadAddIn(manifestPath, app)
            Dim button = addInCommand.Button
            toolbar.Items.Add(New ToolStripButton(addInCommand.Caption, Nothing, Sub() Run(button)) With {.Name = addInCommand.Id, .ToolTipText = addInCommand.Tip})
        Next
        ShowGlobe()
    End Sub

    ''' <summary>Runs a command; an error it raises is shown, as the host would, and the host goes on.</summary>
    Private Sub Run(ByVal button As ESRI.ArcGIS.Desktop.AddIns.Button)
        Try
            button.HostClick()
        Catch ex As Exception
            MessageBox.Show(ex.ToString(), "ArcGlobe: the command failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private ReadOnly Property Globe As Globe
        Get
            Return DirectCast(app.Document, GMxDocument).Globe
        End Get
    End Property

    Private Sub ShowGlobe()
        Dim lines As New List(Of String) From {"Layers:"}
        For Each layer In Globe.Layers
            Dim featureLayer = TryCast(layer, IFeatureLayer)
            Dim count = If(featureLayer?.FeatureClass Is Nothing, 0, featureLayer.FeatureClass.FeatureCount(Nothing))
            lines.Add(String.Format("  {0} ({1} features)", layer.Name, count))
        Next
        Dim camera = DirectCast(Globe.GlobeDisplay.ActiveViewer.Camera, GlobeCamera)
        lines.Add(String.Format("Camera observer: lat {0:F6}, lon {1:F6}, alt {2:F3} km", camera.Observer.Y, camera.Observer.X, camera.Observer.Z))
        lines.Add(String.Format("Camera target:   lat {0:F6}, lon {1:F6}, alt {2:F3} km", camera.Target.Y, camera.Target.X, camera.Target.Z))
        view.Text = String.Join(Environment.NewLine, lines)
    End Sub

    Private Sub ShowProgress()
        Dim bar = DirectCast(app.StatusBar.ProgressBar, StepProgressor)
        progress.Visible = bar.Visible
        progress.Maximum = Math.Max(bar.MaxRange, 1)
        progress.Value = Math.Max(0, Math.Min(bar.Position, progress.Maximum))
        status.Text = If(bar.Visible, String.Format("{0} ({1} / {2})", bar.Message, bar.Position, bar.MaxRange), "")
    End Sub
End Class
