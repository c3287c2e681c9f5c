''' <summary>
''' Shows the program's title, version and copyright.
''' </summary>
Public NotInheritable Class AboutBox

    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        Icon = My.Resources.App
        Text = String.Format("About {0}", My.Application.Info.Title)
        LabelProductName.Text = My.Application.Info.Title
        LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        LabelCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Close()
    End Sub

End Class
