<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogAbout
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

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.LabelProductName = New System.Windows.Forms.Label()
    Me.LabelVersion = New System.Windows.Forms.Label()
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.SuspendLayout
    '
    'LabelProductName
    '
    Me.LabelProductName.AutoSize = true
    Me.LabelProductName.Location = New System.Drawing.Point(16, 16)
    Me.LabelProductName.Name = "LabelProductName"
    Me.LabelProductName.TabIndex = 0
    '
    'LabelVersion
    '
    Me.LabelVersion.AutoSize = true
    Me.LabelVersion.Location = New System.Drawing.Point(16, 44)
    Me.LabelVersion.Name = "LabelVersion"
    Me.LabelVersion.TabIndex = 1
    '
    'OK_Button
    '
    Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.OK_Button.Location = New System.Drawing.Point(197, 80)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(75, 23)
    Me.OK_Button.TabIndex = 2
    Me.OK_Button.Text = "OK"
    Me.OK_Button.UseVisualStyleBackColor = true
    '
    'DialogAbout
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.OK_Button
    Me.ClientSize = New System.Drawing.Size(284, 115)
    Me.Controls.Add(Me.OK_Button)
    Me.Controls.Add(Me.LabelVersion)
    Me.Controls.Add(Me.LabelProductName)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "DialogAbout"
    Me.ShowInTaskbar = false
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "About Ton2 Oscillator"
    Me.ResumeLayout(false)
    Me.PerformLayout

  End Sub

  Friend WithEvents LabelProductName As System.Windows.Forms.Label
  Friend WithEvents LabelVersion As System.Windows.Forms.Label
  Friend WithEvents OK_Button As System.Windows.Forms.Button
End Class
