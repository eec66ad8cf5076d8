Public Class dialogOpen

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the controls from the last choices for this viewer. Posters can be chosen only when the
    ''' geodatabase has them; the counts are shown when the import gives them.
    ''' </summary>
    Public Sub Prepare(ByVal fcPoint As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal fcMulti As ESRI.ArcGIS.Geodatabase.IFeatureClass, ByVal cntAll As Integer, ByVal cntGPS As Integer, ByVal after As SOpen)
        ckPoint.Checked = after.IsPoint
        ' A style out of the list leaves nothing selected, which ShowLayers draws as circles.
        If after.StylePoint >= 0 And after.StylePoint < cbPoint.Items.Count Then cbPoint.SelectedIndex = after.StylePoint Else cbPoint.SelectedIndex = -1
        ckMulti.Enabled = fcMulti IsNot Nothing
        ckMulti.Checked = after.IsMulti And fcMulti IsNot Nothing

        rbMapZoom.Checked = (after.MapAction = 0)
        rbMapPan.Checked = (after.MapAction = 1)
        rbMapNothing.Checked = (after.MapAction <> 0 And after.MapAction <> 1)

        If cntAll > 0 Then
            laCount.Text = String.Format("Всего фотографий: {0}. Фотографий с координатами: {1}", cntAll.ToString, cntGPS.ToString)
        Else
            laCount.Text = String.Format("Фотографий: {0}", fcPoint.FeatureCount(Nothing).ToString)
        End If
        ckPoint_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub ckPoint_CheckedChanged(sender As Object, e As System.EventArgs) Handles ckPoint.CheckedChanged
        cbPoint.Enabled = ckPoint.Checked
    End Sub
End Class
