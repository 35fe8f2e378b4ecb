<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColorPaletteWindow
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColorPaletteWindow))
        Me.redUpDown = New System.Windows.Forms.NumericUpDown()
        Me.blueUpDown = New System.Windows.Forms.NumericUpDown()
        Me.greenUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.subUpDown = New System.Windows.Forms.NumericUpDown()
        Me.UserColorPanel = New ColorControllerLite.customPanel()
        Me.historyPanel = New ColorControllerLite.customPanel()
        Me.colorBox = New ColorControllerLite.customPanel()
        Me.pallette = New ColorControllerLite.customPanel()
        Me.subBar = New ColorControllerLite.customPanel()
        CType(Me.redUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.blueUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.greenUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.subUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'redUpDown
        '
        Me.redUpDown.Location = New System.Drawing.Point(90, 65)
        Me.redUpDown.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.redUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.redUpDown.Name = "redUpDown"
        Me.redUpDown.Size = New System.Drawing.Size(82, 22)
        Me.redUpDown.TabIndex = 0
        '
        'blueUpDown
        '
        Me.blueUpDown.Location = New System.Drawing.Point(90, 128)
        Me.blueUpDown.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.blueUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.blueUpDown.Name = "blueUpDown"
        Me.blueUpDown.Size = New System.Drawing.Size(82, 22)
        Me.blueUpDown.TabIndex = 2
        '
        'greenUpDown
        '
        Me.greenUpDown.Location = New System.Drawing.Point(90, 98)
        Me.greenUpDown.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.greenUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.greenUpDown.Name = "greenUpDown"
        Me.greenUpDown.Size = New System.Drawing.Size(82, 22)
        Me.greenUpDown.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(50, 68)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 15)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Red"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(36, 98)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 15)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Green"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 130)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 15)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "Blue"
        '
        'okButton
        '
        Me.okButton.Location = New System.Drawing.Point(265, 380)
        Me.okButton.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(100, 28)
        Me.okButton.TabIndex = 22
        Me.okButton.Text = "実行"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.Location = New System.Drawing.Point(373, 380)
        Me.cancel_Button.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(100, 28)
        Me.cancel_Button.TabIndex = 23
        Me.cancel_Button.Text = "キャンセル"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'subUpDown
        '
        Me.subUpDown.Location = New System.Drawing.Point(422, 98)
        Me.subUpDown.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.subUpDown.Name = "subUpDown"
        Me.subUpDown.Size = New System.Drawing.Size(82, 22)
        Me.subUpDown.TabIndex = 24
        '
        'UserColorPanel
        '
        Me.UserColorPanel.Location = New System.Drawing.Point(16, 338)
        Me.UserColorPanel.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.UserColorPanel.Name = "UserColorPanel"
        Me.UserColorPanel.Size = New System.Drawing.Size(198, 32)
        Me.UserColorPanel.TabIndex = 19
        '
        'historyPanel
        '
        Me.historyPanel.Location = New System.Drawing.Point(16, 298)
        Me.historyPanel.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.historyPanel.Name = "historyPanel"
        Me.historyPanel.Size = New System.Drawing.Size(198, 32)
        Me.historyPanel.TabIndex = 18
        '
        'colorBox
        '
        Me.colorBox.Location = New System.Drawing.Point(68, 182)
        Me.colorBox.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.colorBox.Name = "colorBox"
        Me.colorBox.Size = New System.Drawing.Size(80, 75)
        Me.colorBox.TabIndex = 17
        '
        'pallette
        '
        Me.pallette.Location = New System.Drawing.Point(222, 128)
        Me.pallette.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.pallette.Name = "pallette"
        Me.pallette.Size = New System.Drawing.Size(202, 202)
        Me.pallette.TabIndex = 16
        '
        'subBar
        '
        Me.subBar.AllowDrop = True
        Me.subBar.Location = New System.Drawing.Point(446, 128)
        Me.subBar.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.subBar.Name = "subBar"
        Me.subBar.Size = New System.Drawing.Size(26, 202)
        Me.subBar.TabIndex = 15
        '
        'ColorPaletteWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(532, 465)
        Me.ControlBox = False
        Me.Controls.Add(Me.UserColorPanel)
        Me.Controls.Add(Me.subUpDown)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.historyPanel)
        Me.Controls.Add(Me.colorBox)
        Me.Controls.Add(Me.pallette)
        Me.Controls.Add(Me.subBar)
        Me.Controls.Add(Me.greenUpDown)
        Me.Controls.Add(Me.blueUpDown)
        Me.Controls.Add(Me.redUpDown)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ColorPaletteWindow"
        Me.Text = "カラーパレット"
        CType(Me.redUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.blueUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.greenUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.subUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents redUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents blueUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents greenUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents subBar As ColorControllerLite.customPanel
    Friend WithEvents pallette As ColorControllerLite.customPanel
    Friend WithEvents colorBox As ColorControllerLite.customPanel
    Friend WithEvents historyPanel As ColorControllerLite.customPanel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents subUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents UserColorPanel As ColorControllerLite.customPanel

End Class
