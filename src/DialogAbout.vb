'/////////////////////////////////////////
'// バージョン情報ダイアログ
'/////////////////////////////////////////
Public Class DialogAbout

  ''' <summary>
  ''' OK_Button has DialogResult OK, so a click on it closes the dialog without code here.
  ''' </summary>
  Private Sub DialogAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    LabelProductName.Text = My.Application.Info.ProductName
    LabelVersion.Text = "Version " & My.Application.Info.Version.ToString

  End Sub

End Class
