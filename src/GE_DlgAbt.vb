Public Class GE_DlgAbt

    Private Sub GE_DlgAbt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With My.Application.Info
            Me.Text = String.Format("Acerca de {0}", .Title)
            lblTit.Text = .Title
            lblVer.Text = String.Format("Versión {0}", .Version.ToString)
            lblCpr.Text = .Copyright
            lblDsc.Text = .Description
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

End Class
