''' <summary>
''' The About box: the product, its version and the copyright.
''' </summary>
Public Class RMAbout

    Private Sub RMAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblProduct.Text = My.Application.Info.ProductName
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString
        lblCopyright.Text = "Copyright 1999-" & Year(Now) & ", The Cynedex Group (www.vendor.example)"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
