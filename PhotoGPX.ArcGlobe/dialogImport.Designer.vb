<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dialogImport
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
        Me.gbCatalog = New System.Windows.Forms.GroupBox()
        Me.laScan = New System.Windows.Forms.Label()
        Me.rbGDBUser = New System.Windows.Forms.RadioButton()
        Me.rbGDBPhoto = New System.Windows.Forms.RadioButton()
        Me.edCatalog = New System.Windows.Forms.TextBox()
        Me.buCatalog = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.o_Folder = New System.Windows.Forms.FolderBrowserDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudImageSize = New System.Windows.Forms.NumericUpDown()
        Me.ckImageSize = New System.Windows.Forms.CheckBox()
        Me.rbImageBlob = New System.Windows.Forms.RadioButton()
        Me.rbImageField = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nudViewWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nudViewDistance = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ckMakeMultipatch = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.rbZSupport = New System.Windows.Forms.RadioButton()
        Me.rbZzero = New System.Windows.Forms.RadioButton()
        Me.rbImageNothing = New System.Windows.Forms.RadioButton()
        Me.gbCatalog.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.nudImageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.nudViewWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudViewDistance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbCatalog
        '
        Me.gbCatalog.Controls.Add(Me.laScan)
        Me.gbCatalog.Controls.Add(Me.rbGDBUser)
        Me.gbCatalog.Controls.Add(Me.rbGDBPhoto)
        Me.gbCatalog.Controls.Add(Me.edCatalog)
        Me.gbCatalog.Controls.Add(Me.buCatalog)
        Me.gbCatalog.Location = New System.Drawing.Point(12, 12)
        Me.gbCatalog.Name = "gbCatalog"
        Me.gbCatalog.Size = New System.Drawing.Size(436, 119)
        Me.gbCatalog.TabIndex = 1
        Me.gbCatalog.TabStop = False
        Me.gbCatalog.Text = "Каталог с фотографиями"
        '
        'laScan
        '
        Me.laScan.AutoSize = True
        Me.laScan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.laScan.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.laScan.Location = New System.Drawing.Point(8, 46)
        Me.laScan.Name = "laScan"
        Me.laScan.Size = New System.Drawing.Size(10, 13)
        Me.laScan.TabIndex = 38
        Me.laScan.Text = " "
        '
        'rbGDBUser
        '
        Me.rbGDBUser.AutoSize = True
        Me.rbGDBUser.Location = New System.Drawing.Point(10, 94)
        Me.rbGDBUser.Name = "rbGDBUser"
        Me.rbGDBUser.Size = New System.Drawing.Size(242, 17)
        Me.rbGDBUser.TabIndex = 37
        Me.rbGDBUser.Text = "Указать БГД для сохранения результатов"
        Me.rbGDBUser.UseVisualStyleBackColor = True
        '
        'rbGDBPhoto
        '
        Me.rbGDBPhoto.AutoSize = True
        Me.rbGDBPhoto.Checked = True
        Me.rbGDBPhoto.Location = New System.Drawing.Point(10, 71)
        Me.rbGDBPhoto.Name = "rbGDBPhoto"
        Me.rbGDBPhoto.Size = New System.Drawing.Size(300, 17)
        Me.rbGDBPhoto.TabIndex = 36
        Me.rbGDBPhoto.TabStop = True
        Me.rbGDBPhoto.Text = "Создать БГД ""Photo.gdb"" в каталоге с фотографиями"
        Me.rbGDBPhoto.UseVisualStyleBackColor = True
        '
        'edCatalog
        '
        Me.edCatalog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.edCatalog.Location = New System.Drawing.Point(10, 20)
        Me.edCatalog.Name = "edCatalog"
        Me.edCatalog.Size = New System.Drawing.Size(379, 20)
        Me.edCatalog.TabIndex = 25
        Me.edCatalog.Text = "E:\Temp:\Z"
        '
        'buCatalog
        '
        Me.buCatalog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.buCatalog.Location = New System.Drawing.Point(395, 20)
        Me.buCatalog.Name = "buCatalog"
        Me.buCatalog.Size = New System.Drawing.Size(28, 20)
        Me.buCatalog.TabIndex = 26
        Me.buCatalog.Text = "..."
        Me.buCatalog.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 255)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(461, 42)
        Me.Panel1.TabIndex = 99
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(308, 6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 100
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 101
        Me.OK_Button.Text = "ОК"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 102
        Me.Cancel_Button.Text = "Отмена"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 137)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(436, 108)
        Me.TabControl1.TabIndex = 37
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.rbImageNothing)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.nudImageSize)
        Me.TabPage1.Controls.Add(Me.ckImageSize)
        Me.TabPage1.Controls.Add(Me.rbImageBlob)
        Me.TabPage1.Controls.Add(Me.rbImageField)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(428, 82)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Сохранение изображений"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(404, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "%"
        '
        'nudImageSize
        '
        Me.nudImageSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.nudImageSize.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudImageSize.Location = New System.Drawing.Point(350, 33)
        Me.nudImageSize.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudImageSize.Name = "nudImageSize"
        Me.nudImageSize.Size = New System.Drawing.Size(48, 20)
        Me.nudImageSize.TabIndex = 38
        Me.nudImageSize.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'ckImageSize
        '
        Me.ckImageSize.AutoSize = True
        Me.ckImageSize.Checked = True
        Me.ckImageSize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckImageSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ckImageSize.Location = New System.Drawing.Point(155, 34)
        Me.ckImageSize.Name = "ckImageSize"
        Me.ckImageSize.Size = New System.Drawing.Size(189, 17)
        Me.ckImageSize.TabIndex = 37
        Me.ckImageSize.Text = "Изменить размер изображения"
        Me.ckImageSize.UseVisualStyleBackColor = True
        '
        'rbImageBlob
        '
        Me.rbImageBlob.AutoSize = True
        Me.rbImageBlob.Checked = True
        Me.rbImageBlob.Location = New System.Drawing.Point(10, 10)
        Me.rbImageBlob.Name = "rbImageBlob"
        Me.rbImageBlob.Size = New System.Drawing.Size(96, 17)
        Me.rbImageBlob.TabIndex = 36
        Me.rbImageBlob.TabStop = True
        Me.rbImageBlob.Text = "как вложение"
        Me.rbImageBlob.UseVisualStyleBackColor = True
        '
        'rbImageField
        '
        Me.rbImageField.AutoSize = True
        Me.rbImageField.Location = New System.Drawing.Point(10, 33)
        Me.rbImageField.Name = "rbImageField"
        Me.rbImageField.Size = New System.Drawing.Size(126, 17)
        Me.rbImageField.TabIndex = 35
        Me.rbImageField.Text = "как растровое поле"
        Me.rbImageField.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.nudViewWidth)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.nudViewDistance)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.ckMakeMultipatch)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(428, 82)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Покрытие мультипатч"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(366, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(15, 13)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "м"
        '
        'nudViewWidth
        '
        Me.nudViewWidth.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudViewWidth.Location = New System.Drawing.Point(312, 31)
        Me.nudViewWidth.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudViewWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudViewWidth.Name = "nudViewWidth"
        Me.nudViewWidth.Size = New System.Drawing.Size(48, 20)
        Me.nudViewWidth.TabIndex = 33
        Me.nudViewWidth.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(233, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Ширина вида"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(197, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "м"
        '
        'nudViewDistance
        '
        Me.nudViewDistance.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudViewDistance.Location = New System.Drawing.Point(145, 33)
        Me.nudViewDistance.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudViewDistance.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudViewDistance.Name = "nudViewDistance"
        Me.nudViewDistance.Size = New System.Drawing.Size(48, 20)
        Me.nudViewDistance.TabIndex = 30
        Me.nudViewDistance.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 13)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Отступ от места съемки"
        '
        'ckMakeMultipatch
        '
        Me.ckMakeMultipatch.AutoSize = True
        Me.ckMakeMultipatch.Checked = True
        Me.ckMakeMultipatch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckMakeMultipatch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ckMakeMultipatch.Location = New System.Drawing.Point(10, 10)
        Me.ckMakeMultipatch.Name = "ckMakeMultipatch"
        Me.ckMakeMultipatch.Size = New System.Drawing.Size(193, 17)
        Me.ckMakeMultipatch.TabIndex = 28
        Me.ckMakeMultipatch.Text = "Создавать покрытие мультипатч"
        Me.ckMakeMultipatch.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.rbZSupport)
        Me.TabPage3.Controls.Add(Me.rbZzero)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(428, 82)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Положение по высоте"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'rbZSupport
        '
        Me.rbZSupport.AutoSize = True
        Me.rbZSupport.Checked = True
        Me.rbZSupport.Location = New System.Drawing.Point(10, 10)
        Me.rbZSupport.Name = "rbZSupport"
        Me.rbZSupport.Size = New System.Drawing.Size(141, 17)
        Me.rbZSupport.TabIndex = 33
        Me.rbZSupport.TabStop = True
        Me.rbZSupport.Text = "поддержка Z значений"
        Me.rbZSupport.UseVisualStyleBackColor = True
        '
        'rbZzero
        '
        Me.rbZzero.AutoSize = True
        Me.rbZzero.Location = New System.Drawing.Point(10, 33)
        Me.rbZzero.Name = "rbZzero"
        Me.rbZzero.Size = New System.Drawing.Size(123, 17)
        Me.rbZzero.TabIndex = 32
        Me.rbZzero.Text = "высота равна нулю"
        Me.rbZzero.UseVisualStyleBackColor = True
        '
        'rbImageNothing
        '
        Me.rbImageNothing.AutoSize = True
        Me.rbImageNothing.Location = New System.Drawing.Point(10, 56)
        Me.rbImageNothing.Name = "rbImageNothing"
        Me.rbImageNothing.Size = New System.Drawing.Size(112, 17)
        Me.rbImageNothing.TabIndex = 40
        Me.rbImageNothing.Text = "ничего не делать"
        Me.rbImageNothing.UseVisualStyleBackColor = True
        '
        'dialogImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(461, 297)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.gbCatalog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dialogImport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Импорт данных"
        Me.gbCatalog.ResumeLayout(False)
        Me.gbCatalog.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.nudImageSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.nudViewWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudViewDistance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbCatalog As System.Windows.Forms.GroupBox
    Friend WithEvents edCatalog As System.Windows.Forms.TextBox
    Friend WithEvents buCatalog As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents o_Folder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents rbGDBUser As System.Windows.Forms.RadioButton
    Friend WithEvents rbGDBPhoto As System.Windows.Forms.RadioButton
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudImageSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents ckImageSize As System.Windows.Forms.CheckBox
    Friend WithEvents rbImageBlob As System.Windows.Forms.RadioButton
    Friend WithEvents rbImageField As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nudViewWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudViewDistance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ckMakeMultipatch As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents rbZSupport As System.Windows.Forms.RadioButton
    Friend WithEvents rbZzero As System.Windows.Forms.RadioButton
    Friend WithEvents laScan As System.Windows.Forms.Label
    Friend WithEvents rbImageNothing As System.Windows.Forms.RadioButton
End Class
