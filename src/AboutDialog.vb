Public Class AboutDialog

  Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim oApp As New AppInfo

    Me.Text = String.Format("About {0}", AppInfo.Title)
    Me.CompanyNameTextBox.Text = AppInfo.CompanyName
    Me.CopyrightTextBox.Text = AppInfo.Copyright
    Me.ProductTextBox.Text = AppInfo.Title
    ' The version is read from the running assembly; the other fields are AppInfo constants.
    Me.VersionTextBox.Text = oApp.Version
    Me.DescriptionTextBox.Text = AppInfo.Description

  End Sub

End Class
