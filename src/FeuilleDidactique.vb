''' <summary>
''' Didacticiel : one step of the 2D tutorial run by Planche.ProcédureDidactique. Suivant and
''' Précédent move NroDidact; Quitter or the close box set Mode to "STOP", which ends the loop.
''' </summary>
Public Class FeuilleDidactique

    ''' <summary>
    ''' Keyword looked up in Micosysteme.chm by the Aide button.
    ''' </summary>
    Public Aide As String = "Didactique"

    ''' <summary>
    ''' True when a button closes the form, so FormClosing does not treat it as the close box.
    ''' </summary>
    Private FermetureParBouton As Boolean = False

    Private Sub Précédent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Précédent.Click
        NroDidact -= 1
        FermetureParBouton = True
        Me.Close()
    End Sub

    Private Sub Suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Suivant.Click
        NroDidact += 1
        FermetureParBouton = True
        Me.Close()
    End Sub

    Private Sub BoutonAide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAide.Click
        Help.ShowHelp(Me, ChmPath & "\Micosysteme.chm", HelpNavigator.KeywordIndex, Aide)
    End Sub

    Private Sub Quitter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Quitter.Click
        Mode = "STOP"
        FermetureParBouton = True
        Me.Close()
    End Sub

    Private Sub FeuilleDidactique_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Mode is the ModuleGlobal variable tested by ProcédureDidactique after each step.
        If e.CloseReason = CloseReason.UserClosing AndAlso Not FermetureParBouton Then
            Mode = "STOP"
        End If
    End Sub

End Class
