''' <summary>
''' Catalogue des symboles : one Symbolisation per entry of Symboles, in order. Clicking a symbol
''' sets Symbole1 and closes the form with DialogResult OK; Annuler or the close box give Cancel.
''' </summary>
Public Class CatalogueSymbole

    Private Sub CatalogueSymbole_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Vignette As Symbolisation
        For I As Integer = 1 To Symboles.Count
            Vignette = New Symbolisation
            ' Symbol must be set before any resize, because the Resize handler reads its name.
            Vignette.Symbol = Symboles(I)
            ' MouseDown sets ISymboleCliqué = TabIndex + 1, which is then I.
            Vignette.TabIndex = I - 1
            ' A size other than the designer's 312 x 48 raises Resize, which fills the title.
            Vignette.Size = New System.Drawing.Size(320, 40)
            Panneau.Controls.Add(Vignette)
        Next
    End Sub

    Private Sub Panneau_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Panneau.ControlRemoved
        ' Symbolisation's MouseDown has already set Symbole1 and clears the panel. The last removal
        ' closes the form. Removals while the form is being disposed are ignored.
        If Panneau.Controls.Count > 0 Then Exit Sub
        If Me.Disposing OrElse Me.IsDisposed Then Exit Sub
        If Me.DialogResult = DialogResult.OK Then Exit Sub
        Me.DialogResult = DialogResult.OK
        ' Close is also needed when the form is shown modeless.
        Me.Close()
    End Sub

    Private Sub Annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Annuler.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
