<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dialogOpen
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
        Me.gbLayer = New System.Windows.Forms.GroupBox()
        Me.laCount = New System.Windows.Forms.Label()
        Me.ckMulti = New System.Windows.Forms.CheckBox()
        Me.ckPoint = New System.Windows.Forms.CheckBox()
        Me.cbPoint = New System.Windows.Forms.ComboBox()
        Me.gbMap = New System.Windows.Forms.GroupBox()
        Me.rbMapZoom = New System.Windows.Forms.RadioButton()
        Me.rbMapPan = New System.Windows.Forms.RadioButton()
        Me.rbMapNothing = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.gbLayer.SuspendLayout()
        Me.gbMap.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbLayer
        '
        Me.gbLayer.Controls.Add(Me.laCount)
        Me.gbLayer.Controls.Add(Me.ckMulti)
        Me.gbLayer.Controls.Add(Me.ckPoint)
        Me.gbLayer.Controls.Add(Me.cbPoint)
        Me.gbLayer.Location = New System.Drawing.Point(12, 12)
        Me.gbLayer.Name = "gbLayer"
        Me.gbLayer.Size = New System.Drawing.Size(436, 96)
        Me.gbLayer.TabIndex = 1
        Me.gbLayer.TabStop = False
        Me.gbLayer.Text = "Слои"
        '
        'laCount
        '
        Me.laCount.AutoSize = True
        Me.laCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.laCount.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.laCount.Location = New System.Drawing.Point(8, 72)
        Me.laCount.Name = "laCount"
        Me.laCount.Size = New System.Drawing.Size(10, 13)
        Me.laCount.TabIndex = 4
        Me.laCount.Text = " "
        '
        'ckMulti
        '
        Me.ckMulti.AutoSize = True
        Me.ckMulti.Location = New System.Drawing.Point(10, 20)
        Me.ckMulti.Name = "ckMulti"
        Me.ckMulti.Size = New System.Drawing.Size(72, 17)
        Me.ckMulti.TabIndex = 1
        Me.ckMulti.Text = "Плакаты"
        Me.ckMulti.UseVisualStyleBackColor = True
        '
        'ckPoint
        '
        Me.ckPoint.AutoSize = True
        Me.ckPoint.Location = New System.Drawing.Point(10, 45)
        Me.ckPoint.Name = "ckPoint"
        Me.ckPoint.Size = New System.Drawing.Size(92, 17)
        Me.ckPoint.TabIndex = 2
        Me.ckPoint.Text = "Фотографии"
        Me.ckPoint.UseVisualStyleBackColor = True
        '
        'cbPoint
        '
        Me.cbPoint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPoint.Items.AddRange(New Object() {"Стрелка (15) со смещением", "Стрелка (20)", "Фотоаппарат (20)"})
        Me.cbPoint.Location = New System.Drawing.Point(155, 43)
        Me.cbPoint.Name = "cbPoint"
        Me.cbPoint.Size = New System.Drawing.Size(268, 21)
        Me.cbPoint.TabIndex = 3
        '
        'gbMap
        '
        Me.gbMap.Controls.Add(Me.rbMapZoom)
        Me.gbMap.Controls.Add(Me.rbMapPan)
        Me.gbMap.Controls.Add(Me.rbMapNothing)
        Me.gbMap.Location = New System.Drawing.Point(12, 114)
        Me.gbMap.Name = "gbMap"
        Me.gbMap.Size = New System.Drawing.Size(436, 92)
        Me.gbMap.TabIndex = 2
        Me.gbMap.TabStop = False
        Me.gbMap.Text = "Вид"
        '
        'rbMapZoom
        '
        Me.rbMapZoom.AutoSize = True
        Me.rbMapZoom.Checked = True
        Me.rbMapZoom.Location = New System.Drawing.Point(10, 20)
        Me.rbMapZoom.Name = "rbMapZoom"
        Me.rbMapZoom.Size = New System.Drawing.Size(200, 17)
        Me.rbMapZoom.TabIndex = 1
        Me.rbMapZoom.TabStop = True
        Me.rbMapZoom.Text = "Приблизить к фотографиям"
        Me.rbMapZoom.UseVisualStyleBackColor = True
        '
        'rbMapPan
        '
        Me.rbMapPan.AutoSize = True
        Me.rbMapPan.Location = New System.Drawing.Point(10, 43)
        Me.rbMapPan.Name = "rbMapPan"
        Me.rbMapPan.Size = New System.Drawing.Size(200, 17)
        Me.rbMapPan.TabIndex = 2
        Me.rbMapPan.Text = "Переместить к фотографиям"
        Me.rbMapPan.UseVisualStyleBackColor = True
        '
        'rbMapNothing
        '
        Me.rbMapNothing.AutoSize = True
        Me.rbMapNothing.Location = New System.Drawing.Point(10, 66)
        Me.rbMapNothing.Name = "rbMapNothing"
        Me.rbMapNothing.Size = New System.Drawing.Size(200, 17)
        Me.rbMapNothing.TabIndex = 3
        Me.rbMapNothing.Text = "Оставить вид без изменений"
        Me.rbMapNothing.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 216)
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
        'dialogOpen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(461, 258)
        Me.Controls.Add(Me.gbMap)
        Me.Controls.Add(Me.gbLayer)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dialogOpen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Открытие фотографий"
        Me.gbLayer.ResumeLayout(False)
        Me.gbLayer.PerformLayout()
        Me.gbMap.ResumeLayout(False)
        Me.gbMap.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gbLayer As System.Windows.Forms.GroupBox
    Friend WithEvents laCount As System.Windows.Forms.Label
    Friend WithEvents ckMulti As System.Windows.Forms.CheckBox
    Friend WithEvents ckPoint As System.Windows.Forms.CheckBox
    Friend WithEvents cbPoint As System.Windows.Forms.ComboBox
    Friend WithEvents gbMap As System.Windows.Forms.GroupBox
    Friend WithEvents rbMapZoom As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapPan As System.Windows.Forms.RadioButton
    Friend WithEvents rbMapNothing As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
