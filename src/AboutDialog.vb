Public Class AboutDialog

  Private Sub AboutDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim oApp As New AppInfo

    Me.Text = String.Format("About {0}", "CFI Fielder")
    Me.CompanyNameTextBox.Text = "QUARARA"
    Me.CopyrightTextBox.Text = "Developed by QUARARA  2010"
    Me.ProductTextBox.Text = "CFI Fielder"
    ' Only the version comes from AppInfo; every other field is fixed text set here.
    Me.VersionTextBox.Text = oApp.Version
    Me.DescriptionTextBox.Text = "CFI Field Data Recording System"

  End Sub

End Class
