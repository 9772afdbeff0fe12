Public Class EditeurCouleur
    Public CouleurSélectionnée As Color
    Public Couleur As New Couleur(Color.Black)

    Private Sub EditeurCouleur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer = 0
        ' Pour chaque couleur standard
        For i = 1 To 307
            ' Créer un Picture Box pour la couleur et le resituer
            Dim Color_Box As New PictureBox
            Color_Box.Left = 12
            Color_Box.Top = i * 20
            Color_Box.Width = 68
            Color_Box.Height = 14
            ' Lui attribuer la couleur de la palette
            Color_Box.BackColor = Couleur.Palette(i - 1)
            Me.Controls.Add(Color_Box)
            ' Créer la légende
            Dim Legende As New Label
            Legende.Left = 95
            Legende.Top = i * 20
            Legende.AutoSize = True
            Legende.Text = (Couleur.Noms(i - 1))
            Me.Controls.Add(Legende)
        Next i
    End Sub

End Class
