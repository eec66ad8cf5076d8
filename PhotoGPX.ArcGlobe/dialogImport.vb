''' <summary>
''' Lets the user choose a photo folder, scans it with EstimateCatalog and shows how many photos it
''' holds and how many have coordinates. A scan runs after Browse, or after the path text is edited
''' and then focus leaves the box or Enter is pressed. OK is enabled only when the last scan found a
''' photo with coordinates. RefreshControl rescans and syncs the dependent option controls with the
''' current radio-button and checkbox states.
''' </summary>
Public Class dialogImport
    Private cntGPS As Integer
    ''' <summary>
    ''' Set on every text edit and cleared by ResultScan, so Leave and Enter rescan only when the
    ''' path changed since the last scan.
    ''' </summary>
    Private needScan As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub RefreshControl()
        ResultScan()
        ' Passing Nothing is fine because these handlers ignore sender and e and only read the
        ' current control states.
        rbImageBlob_CheckedChanged(Nothing, Nothing)
        ckMakeMultipatch_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub edCatalog_TextChanged(sender As Object, e As System.EventArgs) Handles edCatalog.TextChanged
        needScan = True
    End Sub

    Private Sub edCatalog_Leave(sender As Object, e As System.EventArgs) Handles edCatalog.Leave
        If needScan Then ResultScan()
    End Sub

    Private Sub edCatalog_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles edCatalog.KeyDown
        If needScan Then
            If (e.KeyCode = Keys.Enter) Then ResultScan()
        End If
    End Sub

    Private Sub buBrowse_Click(sender As System.Object, e As System.EventArgs) Handles buCatalog.Click
        If o_Folder.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        edCatalog.Text = o_Folder.SelectedPath
        ResultScan()
    End Sub

    Private Sub ResultScan()
        Dim cnt As Integer = 0
        ' Reset before the existence check so that a missing folder leaves OK disabled.
        cntGPS = 0

        If IO.Directory.Exists(edCatalog.Text) Then
            laScan.Text = "Идет сканирование каталога ..."
            ' Lets the label repaint before the scan blocks the UI thread.
            Application.DoEvents()
            EstimateCatalog(edCatalog.Text, cnt, cntGPS)
            laScan.Text = String.Format("Всего фотографий: {0}. Фотографий с координатами: {1}", cnt.ToString, cntGPS.ToString)
        Else
            laScan.Text = "Каталог не существует !"
        End If
        OK_Button.Enabled = cntGPS > 0
        needScan = False
    End Sub

    Private Sub rbImageBlob_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbImageBlob.CheckedChanged, rbImageField.CheckedChanged
        ' The size options only apply to the field option, and this handler serves both radio
        ' buttons.
        ckImageSize.Enabled = rbImageField.Checked
        nudImageSize.Enabled = rbImageField.Checked
    End Sub

    Private Sub ckMakeMultipatch_CheckedChanged(sender As Object, e As System.EventArgs) Handles ckMakeMultipatch.CheckedChanged
        nudViewDistance.Enabled = ckMakeMultipatch.Checked
        nudViewWidth.Enabled = ckMakeMultipatch.Checked
    End Sub
End Class
