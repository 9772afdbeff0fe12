''' <summary>
''' Edits one text value in a modal dialog: the caller calls Initialisation with a help file, a
''' subject and a default, shows the form, and reads Réponse only after an OK result, because Cancel
''' leaves it untouched.
''' </summary>
Public Class EditeurNorme
    Public Réponse As String

    Public Sub Initialisation(ByVal Aide As String, ByVal Sujet As String, ByVal Défaut As String)

        ' Set up help for the form.
        HelpProvider1.HelpNamespace = Aide
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        ' F1 opens the keyword-index entry matching the subject.
        HelpProvider1.SetHelpKeyword(Me, Sujet)

        ' Récupère la définiton courante
        Titre.Text = Sujet
        Valeur.Text = Défaut
        Valeur.Focus()

    End Sub

    Private Sub BoutonValide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonValide.Click
        Réponse = Valeur.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BoutonAnnule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonAnnule.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BoutonAide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonAide.Click
        ' This looks up the subject still held in Titre in the Normalisation help file under
        ' ChmPath, not in the Aide file.
        Help.ShowHelp(Me, ChmPath & "\Normalisation.chm", HelpNavigator.KeywordIndex, Titre.Text)
    End Sub

End Class
