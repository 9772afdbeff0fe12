''' <summary>
''' Paper-format dialog for a drawing. initialisation must run first: it labels the printer's
''' format, ticks an orientation from the drawing's paper size, and picks the matching ChoixFormat
''' entry. Toggling the orientation rewrites the six entries in place, so the selected index keeps
''' the same paper series. Validating maps the chosen entry's text to the public Largeur and hauteur
''' fields and closes; cancelling closes without touching them. The help file is bound at load, and
''' Aide sets the keyword the help index opens on.
''' </summary>
Public Class EditeurFormat

    Public Largeur As Integer
    Public hauteur As Integer

    Sub initialisation(ByVal Dessin As Dessin)
        'FORMAT DU DESSIN....................................................

        Dim NomFormat As String = ""

        ' Each A-series size is tested in both orientations. A size not listed leaves the prefix
        ' empty, so 300 by 200 shows as "300 x 200", while 420 by 297 shows as "A3 420 x 297".
        If LargeurImprimante = 297 And HauteurImprimante = 210 Then NomFormat = "A4 "
        If LargeurImprimante = 210 And HauteurImprimante = 297 Then NomFormat = "A4 "
        If LargeurImprimante = 420 And HauteurImprimante = 297 Then NomFormat = "A3 "
        If LargeurImprimante = 297 And HauteurImprimante = 420 Then NomFormat = "A3 "
        If LargeurImprimante = 594 And HauteurImprimante = 420 Then NomFormat = "A2 "
        If LargeurImprimante = 420 And HauteurImprimante = 594 Then NomFormat = "A2 "
        If LargeurImprimante = 840 And HauteurImprimante = 594 Then NomFormat = "A1 "
        If LargeurImprimante = 594 And HauteurImprimante = 840 Then NomFormat = "A1 "
        If LargeurImprimante = 1188 And HauteurImprimante = 840 Then NomFormat = "A0 "
        If LargeurImprimante = 840 And HauteurImprimante = 1188 Then NomFormat = "A0 "
        If LargeurImprimante = 1680 And HauteurImprimante = 1188 Then NomFormat = "HF "
        If LargeurImprimante = 1188 And HauteurImprimante = 1680 Then NomFormat = "HF "

        Imprimante.Text = NomFormat + CStr(LargeurImprimante) + " x " + CStr(HauteurImprimante)

        ' A square sheet is not wider than it is tall, so it falls to portrait.
        If Dessin.LargeurPapier > Dessin.HauteurPapier Then
            Paysage.Checked = True
        Else
            Portrait.Checked = True
        End If

        ' Index 0 stays selected when the paper size matches no pair below. Both orientations of a
        ' size share one index, because the list holds one entry per size.
        ChoixFormat.SelectedIndex = 0 'A4

        If Dessin.LargeurPapier = 297 And Dessin.HauteurPapier = 210 Then ChoixFormat.SelectedIndex = 0
        If Dessin.LargeurPapier = 210 And Dessin.HauteurPapier = 297 Then ChoixFormat.SelectedIndex = 0
        If Dessin.LargeurPapier = 420 And Dessin.HauteurPapier = 297 Then ChoixFormat.SelectedIndex = 1
        If Dessin.LargeurPapier = 297 And Dessin.HauteurPapier = 420 Then ChoixFormat.SelectedIndex = 1
        If Dessin.LargeurPapier = 594 And Dessin.HauteurPapier = 420 Then ChoixFormat.SelectedIndex = 2
        If Dessin.LargeurPapier = 420 And Dessin.HauteurPapier = 594 Then ChoixFormat.SelectedIndex = 2
        If Dessin.LargeurPapier = 840 And Dessin.HauteurPapier = 594 Then ChoixFormat.SelectedIndex = 3
        If Dessin.LargeurPapier = 594 And Dessin.HauteurPapier = 840 Then ChoixFormat.SelectedIndex = 3
        If Dessin.LargeurPapier = 1188 And Dessin.HauteurPapier = 840 Then ChoixFormat.SelectedIndex = 4
        If Dessin.LargeurPapier = 840 And Dessin.HauteurPapier = 1188 Then ChoixFormat.SelectedIndex = 4
        If Dessin.LargeurPapier = 1680 And Dessin.HauteurPapier = 1188 Then ChoixFormat.SelectedIndex = 5
        If Dessin.LargeurPapier = 1188 And Dessin.HauteurPapier = 1680 Then ChoixFormat.SelectedIndex = 5

        ' The list is rebuilt here directly, so the labels match the orientation even when
        ' Paysage_CheckedChanged does not fire. Entries are replaced by index, so the index chosen
        ' above still points at the same size.
        If Paysage.Checked = True Then
            'format des papiers
            ChoixFormat.Items.Item(0) = "A4 297 x 210"
            ChoixFormat.Items.Item(1) = "A3 420 x 297"
            ChoixFormat.Items.Item(2) = "A2 594 x 420"
            ChoixFormat.Items.Item(3) = "A1 840 x 594"
            ChoixFormat.Items.Item(4) = "A0 1188 x 840"
            ChoixFormat.Items.Item(5) = "HF 1680 x 1188"
        Else
            'format des papiers
            ChoixFormat.Items.Item(0) = "A4 210 x 297"
            ChoixFormat.Items.Item(1) = "A3 297 x 420"
            ChoixFormat.Items.Item(2) = "A2 420 x 594"
            ChoixFormat.Items.Item(3) = "A1 594 x 840"
            ChoixFormat.Items.Item(4) = "A0 840 x 1188"
            ChoixFormat.Items.Item(5) = "HF 1188 x 1680"
        End If
    End Sub

    Private Sub Paysage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Paysage.CheckedChanged
        ' This handler also runs when Paysage is unchecked, so the Else branch gives the portrait
        ' labels. Its strings must stay identical to those in initialisation and
        ' BoutonValider_Click.
        If Paysage.Checked = True Then
            'format des papiers
            ChoixFormat.Items.Item(0) = "A4 297 x 210"
            ChoixFormat.Items.Item(1) = "A3 420 x 297"
            ChoixFormat.Items.Item(2) = "A2 594 x 420"
            ChoixFormat.Items.Item(3) = "A1 840 x 594"
            ChoixFormat.Items.Item(4) = "A0 1188 x 840"
            ChoixFormat.Items.Item(5) = "HF 1680 x 1188"
        Else
            'format des papiers
            ChoixFormat.Items.Item(0) = "A4 210 x 297"
            ChoixFormat.Items.Item(1) = "A3 297 x 420"
            ChoixFormat.Items.Item(2) = "A2 420 x 594"
            ChoixFormat.Items.Item(3) = "A1 594 x 840"
            ChoixFormat.Items.Item(4) = "A0 840 x 1188"
            ChoixFormat.Items.Item(5) = "HF 1188 x 1680"
        End If
    End Sub

    Private Sub BoutonAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
        Me.Close()
    End Sub

    Private Sub BoutonValider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonValider.Click

        'CHOIX DU FORMAT DU DESSIN____________________________________
        Select Case ChoixFormat.Text

            ' Example: landscape with index 1 shows "A3 420 x 297", which gives Largeur 420 and
            ' hauteur 297.
            Case "A4 297 x 210"
                Largeur = 297
                hauteur = 210
            Case "A3 420 x 297"
                Largeur = 420
                hauteur = 297
            Case "A2 594 x 420"
                Largeur = 594
                hauteur = 420
            Case "A1 840 x 594"
                Largeur = 840
                hauteur = 594
            Case "A0 1188 x 840"
                Largeur = 1188
                hauteur = 840
            Case "A4 210 x 297"
                Largeur = 210
                hauteur = 297
            Case "A3 297 x 420"
                Largeur = 297
                hauteur = 420
            Case "A2 420 x 594"
                Largeur = 420
                hauteur = 594
            Case "A1 594 x 840"
                Largeur = 594
                hauteur = 840
            Case "A0 840 x 1188"
                Largeur = 840
                hauteur = 1188
            Case "HF 1680 x 1188"
                Largeur = 1680
                hauteur = 1188
            Case "HF 1188 x 1680"
                Largeur = 1188
                hauteur = 1680
        End Select

        ' The dialog closes only after the fields are set, so whoever opened it can read them once
        ' it is closed.
        Me.Close()

    End Sub

    Private Sub EditeurFormat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up in the ChmPath folder, and F1 opens its keyword index.
        HelpProvider1.HelpNamespace = ChmPath + "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
    End Sub

    ''' <summary>
    ''' The keyword set here is the entry the index opens on when help is requested for this form.
    ''' </summary>
    Public Sub Aide(ByVal Cléf As String)
        HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub
End Class
