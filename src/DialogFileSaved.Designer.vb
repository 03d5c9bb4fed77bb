<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogFileSaved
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
    Me.LabelFileSaved = New System.Windows.Forms.Label()
    Me.SuspendLayout
    '
    'LabelFileSaved
    '
    Me.LabelFileSaved.Dock = System.Windows.Forms.DockStyle.Fill
    Me.LabelFileSaved.Name = "LabelFileSaved"
    Me.LabelFileSaved.TabIndex = 0
    Me.LabelFileSaved.Text = "Settings saved (settings.ini)."
    Me.LabelFileSaved.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'DialogFileSaved
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(284, 81)
    Me.Controls.Add(Me.LabelFileSaved)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "DialogFileSaved"
    Me.ShowInTaskbar = false
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "Ton2 Oscillator"
    Me.ResumeLayout(false)

  End Sub

  Friend WithEvents LabelFileSaved As System.Windows.Forms.Label
End Class
