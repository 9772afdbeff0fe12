''' <summary>
''' About form that, on load, shows the current year and fixed labels.
''' </summary>
Public Class FeuilleAbout
    Inherits System.Windows.Forms.Form

    Private Sub FeuilleAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Label3.Text = Year(Now)

        TextAPropos.Text = "INTÉGRAL && ILLIMITÉ"
        Label4.Text = "Gratuit"
    End Sub

End Class
