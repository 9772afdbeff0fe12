''' <summary>
''' Small dialog around the Compteur control. Enter closes it with OK and Escape with Cancel. Each
''' activation puts the focus back on Compteur so those keys reach its handler.
''' </summary>
Public Class EditeurNombre

    Private Sub Compteur_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Compteur.KeyDown

        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    Private Sub EditeurNombre_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Compteur.Focus()

    End Sub

End Class
