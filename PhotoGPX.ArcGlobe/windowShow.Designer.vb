<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class windowShow
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(windowShow))
        Me.pbPhoto = New System.Windows.Forms.PictureBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cbLayer = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.cbPhoto = New System.Windows.Forms.ToolStripComboBox()
        Me.buFirst = New System.Windows.Forms.ToolStripButton()
        Me.buPrev = New System.Windows.Forms.ToolStripButton()
        Me.buNext = New System.Windows.Forms.ToolStripButton()
        Me.buLast = New System.Windows.Forms.ToolStripButton()
        Me.ssPhoto = New System.Windows.Forms.StatusStrip()
        Me.laCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.laPhoto = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ttPhoto = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.pbPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.ssPhoto.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbPhoto
        '
        Me.pbPhoto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbPhoto.Location = New System.Drawing.Point(0, 25)
        Me.pbPhoto.Name = "pbPhoto"
        Me.pbPhoto.Size = New System.Drawing.Size(626, 368)
        Me.pbPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbPhoto.TabIndex = 0
        Me.pbPhoto.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cbLayer, Me.ToolStripLabel2, Me.cbPhoto, Me.buFirst, Me.buPrev, Me.buNext, Me.buLast})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(626, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(36, 22)
        Me.ToolStripLabel1.Text = "Слой"
        '
        'cbLayer
        '
        Me.cbLayer.AutoSize = False
        Me.cbLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLayer.Name = "cbLayer"
        Me.cbLayer.Size = New System.Drawing.Size(200, 23)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.AutoSize = False
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(90, 22)
        Me.ToolStripLabel2.Text = "Фотография"
        '
        'cbPhoto
        '
        Me.cbPhoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPhoto.Name = "cbPhoto"
        Me.cbPhoto.Size = New System.Drawing.Size(121, 25)
        '
        'buFirst
        '
        Me.buFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buFirst.Image = CType(resources.GetObject("buFirst.Image"), System.Drawing.Image)
        Me.buFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buFirst.Name = "buFirst"
        Me.buFirst.Size = New System.Drawing.Size(23, 22)
        Me.buFirst.Text = "Первая"
        '
        'buPrev
        '
        Me.buPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buPrev.Image = CType(resources.GetObject("buPrev.Image"), System.Drawing.Image)
        Me.buPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buPrev.Name = "buPrev"
        Me.buPrev.Size = New System.Drawing.Size(23, 22)
        Me.buPrev.Text = "Предыдущая"
        '
        'buNext
        '
        Me.buNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buNext.Image = CType(resources.GetObject("buNext.Image"), System.Drawing.Image)
        Me.buNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buNext.Name = "buNext"
        Me.buNext.Size = New System.Drawing.Size(23, 22)
        Me.buNext.Text = "Следующая"
        '
        'buLast
        '
        Me.buLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.buLast.Image = CType(resources.GetObject("buLast.Image"), System.Drawing.Image)
        Me.buLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.buLast.Name = "buLast"
        Me.buLast.Size = New System.Drawing.Size(23, 22)
        Me.buLast.Text = "Последняя"
        '
        'ssPhoto
        '
        Me.ssPhoto.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.laCount, Me.laPhoto})
        Me.ssPhoto.Location = New System.Drawing.Point(0, 393)
        Me.ssPhoto.Name = "ssPhoto"
        Me.ssPhoto.Size = New System.Drawing.Size(626, 22)
        Me.ssPhoto.TabIndex = 2
        Me.ssPhoto.Text = "StatusStrip1"
        '
        'laCount
        '
        Me.laCount.AutoSize = False
        Me.laCount.Name = "laCount"
        Me.laCount.Size = New System.Drawing.Size(100, 17)
        Me.laCount.Text = "---"
        '
        'laPhoto
        '
        Me.laPhoto.Name = "laPhoto"
        Me.laPhoto.Size = New System.Drawing.Size(22, 17)
        Me.laPhoto.Text = "---"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(626, 415)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Невозможно загрузить изображение"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ttPhoto
        '
        Me.ttPhoto.IsBalloon = True
        Me.ttPhoto.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ttPhoto.ToolTipTitle = "Характеристики"
        '
        'windowShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(626, 415)
        Me.Controls.Add(Me.pbPhoto)
        Me.Controls.Add(Me.ssPhoto)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "windowShow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Просмотр фотографий"
        Me.TopMost = True
        CType(Me.pbPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ssPhoto.ResumeLayout(False)
        Me.ssPhoto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbPhoto As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents buFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents buPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents buNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents buLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents ssPhoto As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbLayer As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents laCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents laPhoto As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cbPhoto As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ttPhoto As System.Windows.Forms.ToolTip
End Class
