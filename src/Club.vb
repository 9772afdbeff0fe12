''' <summary>
''' Boîte d'information sur la licence et la période d'essai : affiche TexteAbout et
''' CompteArebours sans les modifier.
''' </summary>
Public Class Club

    Private Sub Club_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Read on each showing: the default instance is reused, and Load runs only once.
        If Not Me.Visible Then Exit Sub
        Label1.Text = TexteAbout
        Label2.Text = CompteArebours
    End Sub

End Class
