Public Class OptionsHachures

    'Ce code permet d'initialiser le Système d'Aide et d'aider plus facilement les utilisateurs 

    Private Sub EditeurPoint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        Me.HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
    End Sub
    Public Sub Aide(ByVal Cléf As String)
        ' F1 then opens the help file's keyword index at Cléf, using the navigator set on load.
        Me.HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub

End Class
