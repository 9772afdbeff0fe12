''' <summary>
''' Sets up a new drawing project from a dialog. On opening it measures the current Espace, picks
''' landscape or portrait depending on whether the X/Y extent or the Z extent is largest, names the
''' printer's paper size, and shows a size in the chosen unit. The unit radio buttons and the
''' custom-factor box keep OptionUnité and the displayed size in step, and TextBoxTaille_TextChanged
''' turns any size text back into Encombrement in millimetres. On validation the global unit and
''' Espace are rewritten from Encombrement, and one Planche, three Planche views or a QuatreVues
''' window open inside Fmère.
''' </summary>
Public Class FeuilleProjet

    ''' <summary>
    ''' Largest extent of the space in millimetres, later overwritten from the size the user types,
    ''' and the single input used to rebuild Espace on validation.
    ''' </summary>
    Dim Encombrement As Double
    Dim EX, EY, EZ As Double
    ''' <summary>
    ''' Fraction of Encombrement placed below zero on the main axis, with the rest above: for 1000
    ''' the range becomes -67.34 to 932.66.
    ''' </summary>
    Dim Garde As Double = 0.06734
    Dim Taille As Double
    ''' <summary>
    ''' Millimetres per displayed unit (1, 10, 100, 1000 or a custom factor); every size shown is
    ''' Taille divided by it.
    ''' </summary>
    Dim OptionUnité As Double
    ''' <summary>
    ''' Stays "(?)" when the paper is smaller than every threshold tested on opening.
    ''' </summary>
    Dim Standard As String = "(?)"

    ''' <summary>
    ''' Runs once when the dialog opens (Mono does not raise Activated for it), and loads the unit
    ''' and sizes from ModuleGlobal.Unité and Espace.
    ''' </summary>
    Private Sub FeuilleProjet_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Calcul de l'encombrement par rapport aux données initiales
        ' Recherche de l'unité courante
        OptionUnité = ModuleGlobal.Unité

        EX = Espace.Xmaxi - Espace.Xmini
        EY = Espace.Ymaxi - Espace.Ymini
        EZ = Espace.Zmaxi - Espace.Zmini

        ' Only X and Y are compared here; Z is tested after the printer text is built, because a
        ' dominant Z also switches the page to portrait.
        Encombrement = EX
        If EY > Encombrement Then Encombrement = EY
        CadreFormat.Width = 149
        CadreFormat.Height = 105
        PrintDocument1.DefaultPageSettings.Landscape = True

        ' PaperSize is in hundredths of an inch, so times 25.4 / 100 gives millimetres: 827
        ' becomes 210.058, rounded to 210.
        LargeurImprimante = CInt(PrintDocument1.DefaultPageSettings.PaperSize.Width * 25.4 / 100)
        HauteurImprimante = CInt(PrintDocument1.DefaultPageSettings.PaperSize.Height * 25.4 / 100)

        ' The tests run from smallest to largest, so the last one that passes wins: 297 x 420
        ' passes A4, then A3, and is named A3.
        If (LargeurImprimante >= 210 And HauteurImprimante >= 297) Then Standard = "A4"
        If (LargeurImprimante >= 297 And HauteurImprimante >= 420) Then Standard = "A3"
        If (LargeurImprimante >= 420 And HauteurImprimante >= 594) Then Standard = "A2"
        If (LargeurImprimante >= 594 And HauteurImprimante >= 840) Then Standard = "A1"
        If (LargeurImprimante >= 840 And HauteurImprimante >= 1188) Then Standard = "A0"

        ' In landscape the larger dimension is written first; the portrait branch below reverses
        ' the order.
        Imprimante.Text = "(" & Standard & ") " & HauteurImprimante & " x " & LargeurImprimante
        FormatHorizontal.Checked = True
        If EZ > Encombrement Then
            Encombrement = EZ
            PrintDocument1.DefaultPageSettings.Landscape = False
            CadreFormat.Width = 105
            CadreFormat.Height = 149
            Imprimante.Text = "(" & Standard & ") " & LargeurImprimante & " x " & HauteurImprimante
            FormatVertical.Checked = True
        End If
        Taille = Encombrement * (1 - Garde)
        TextBoxTaille.Text = Caranum(Taille / OptionUnité, "0.##")
        mmUnité.Enabled = False

        ' Setting Checked raises the matching CheckedChanged handler when the state changes, which
        ' rewrites the size text again.
        If OptionUnité = 1 Then
            Unité1.Checked = True
            TitreEspace.Text = " mm "
        ElseIf OptionUnité = 10 Then
            Unité10.Checked = True
            TitreEspace.Text = " cm "
        ElseIf OptionUnité = 100 Then
            Unité100.Checked = True
            TitreEspace.Text = " dm "
        ElseIf OptionUnité = 1000 Then
            Unité1000.Checked = True
            TitreEspace.Text = " m "
        Else
            ' Any factor other than the four standard ones is shown in the custom box, which is
            ' the only case where that box starts enabled.
            mmUnité.Text = Caranum(Unité, "0.00")
            UnitéAutre.Checked = True
            mmUnité.Enabled = True
            TitreEspace.Text = " - "
        End If
    End Sub

    ''' <summary>
    ''' OptionUnité changes only when this button becomes checked, but the title and size text are
    ''' rewritten on both check and uncheck; the four standard unit handlers share this pattern.
    ''' </summary>
    Private Sub Unité1_CheckedChanged(sender As Object, e As EventArgs) Handles Unité1.CheckedChanged
        If Unité1.Checked Then OptionUnité = 1
        TitreEspace.Text = " mm "
        TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
    End Sub

    Private Sub Unité10_CheckedChanged(sender As Object, e As EventArgs) Handles Unité10.CheckedChanged
        If Unité10.Checked Then OptionUnité = 10
        TitreEspace.Text = " cm "
        TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
    End Sub

    Private Sub Unité100_CheckedChanged(sender As Object, e As EventArgs) Handles Unité100.CheckedChanged
        If Unité100.Checked Then OptionUnité = 100
        TitreEspace.Text = " dm "
        TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
    End Sub

    Private Sub Unité1000_CheckedChanged(sender As Object, e As EventArgs) Handles Unité1000.CheckedChanged
        If Unité1000.Checked Then OptionUnité = 1000
        TitreEspace.Text = " m "
        TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
    End Sub

    Private Sub UnitéAutre_CheckedChanged(sender As Object, e As EventArgs) Handles UnitéAutre.CheckedChanged
        If UnitéAutre.Checked Then
            mmUnité.Enabled = True
            ' A zero or unreadable factor is ignored, keeping the previous OptionUnité and
            ' avoiding a division by zero below.
            If Numcara(mmUnité.Text) <> 0 Then OptionUnité = Numcara(mmUnité.Text)
            TitreEspace.Text = " - "
            TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
        Else
            mmUnité.Enabled = False
        End If
    End Sub

    Private Sub mmUnité_TextChanged(sender As Object, e As EventArgs) Handles mmUnité.TextChanged
        ' Modified is only true after typing, because setting Text in code clears it, so the value
        ' written on opening does not come back here.
        If mmUnité.Modified AndAlso Numcara(mmUnité.Text) <> 0 Then
            ' The same nonzero guard as the radio handler applies here.
            OptionUnité = Numcara(mmUnité.Text)
            TitreEspace.Text = " - "
            TextBoxTaille.Text = Caranum(Taille / OptionUnité, "#.##")
        End If
    End Sub

    ''' <summary>
    ''' Only the landscape option is handled; unchecking it means portrait, with the frame and the
    ''' order of the printer dimensions swapped to match.
    ''' </summary>
    Private Sub FormatHorizontal_CheckedChanged(sender As Object, e As EventArgs) Handles FormatHorizontal.CheckedChanged
        If FormatHorizontal.Checked Then
            PrintDocument1.DefaultPageSettings.Landscape = True
            CadreFormat.Width = 149
            CadreFormat.Height = 105
            Imprimante.Text = "(" & Standard & ") " & HauteurImprimante & " x " & LargeurImprimante
        Else
            PrintDocument1.DefaultPageSettings.Landscape = False
            CadreFormat.Width = 105
            CadreFormat.Height = 149
            Imprimante.Text = "(" & Standard & ") " & LargeurImprimante & " x " & HauteurImprimante
        End If
    End Sub

    Private Sub BoutonValider_Click(sender As Object, e As EventArgs) Handles BoutonValider.Click
        ' Mémoire des choix
        Unité = OptionUnité
        Dim Y, X As Double
        If FormatHorizontal.Checked Then
            ' The main axis (X in landscape, Z in portrait) gets the Garde split; the other two
            ' copy a rounded 12/20 of it. For 1000: -67.34 and 932.66 give -40 and 560.
            Espace.Xmini = -Encombrement * Garde
            Espace.Xmaxi = Encombrement * (1 - Garde)
            Espace.Ymini = Math.Round(Espace.Xmini * 12 / 20)
            Espace.Ymaxi = Math.Round(Espace.Xmaxi * 12 / 20)
            Espace.Zmini = Espace.Ymini
            Espace.Zmaxi = Espace.Ymaxi
            ' In landscape the printer height becomes the drawing's paper width (Y feeds
            ' LargeurPapier), so the longer side runs across.
            Y = HauteurImprimante
            X = LargeurImprimante
        Else
            Espace.Zmini = -Encombrement * Garde
            Espace.Zmaxi = Encombrement * (1 - Garde)
            Espace.Xmini = Math.Round(Espace.Zmini * 12 / 20)
            Espace.Xmaxi = Math.Round(Espace.Zmaxi * 12 / 20)
            Espace.Ymini = Espace.Xmini
            Espace.Ymaxi = Espace.Xmaxi
            Y = LargeurImprimante
            X = HauteurImprimante
        End If

        If Recommandé.Checked Then
            Dim Pl As New Planche
            Pl.MdiParent = Fmère
            ' Matrix rows are (1,0,0), (0,0,-1), (0,1,0), the same entries used for the front view
            ' below.
            Pl.Dessin1.Matrice = New Double(2, 2) {}
            Pl.Dessin1.Matrice(0, 0) = 1
            Pl.Dessin1.Matrice(2, 1) = 1
            Pl.Dessin1.Matrice(1, 2) = -1
            Pl.Dessin1.LargeurPapier = Y
            Pl.Dessin1.HauteurPapier = X
            Pl.Dessin1.Profondeur = -Encombrement
            Pl.Show()
            Pl.WindowState = FormWindowState.Normal
            ' Passing through Normal before Maximized applies the maximized state even if the
            ' child opened in another state.
            Pl.WindowState = FormWindowState.Maximized
            ' From here to the end of the procedure, a run-time error moves on to the next
            ' statement instead of stopping, so the later On Error Resume Next lines add nothing.
            On Error Resume Next
            Pl.Formatage()
            Pl.Refresh()
            Pl.HelpProvider1.SetHelpKeyword(Pl, "Planche")
        Else
            If Initié.Checked Then
                Dim Pl As New Planche
                Pl.MdiParent = Fmère
                Pl.Dessin1.Matrice = New Double(2, 2) {}
                Pl.Dessin1.Matrice(0, 0) = 1
                Pl.Dessin1.Matrice(2, 1) = 1
                Pl.Dessin1.Matrice(1, 2) = -1
                Pl.Dessin1.LargeurPapier = Y
                Pl.Dessin1.HauteurPapier = X
                Pl.Dessin1.Profondeur = -Encombrement
                Pl.Show()
                Pl.WindowState = FormWindowState.Normal
                Pl.WindowState = FormWindowState.Maximized
                On Error Resume Next
                Pl.Formatage()
                Pl.Dessin1.Titre = "VUE DE FACE"
                Pl.Text = "VUE DE FACE"
                Pl.Refresh()
                Pl.HelpProvider1.SetHelpKeyword(Pl, "Planche")

                ' Matrix rows are (0,0,-1), (-1,0,0), (0,1,0), with the same negative depth as the
                ' front view.
                Dim GAU As New Planche
                GAU.MdiParent = Fmère
                GAU.Dessin1.Matrice = New Double(2, 2) {}
                GAU.Dessin1.Matrice(1, 0) = -1
                GAU.Dessin1.Matrice(2, 1) = 1
                GAU.Dessin1.Matrice(0, 2) = -1
                GAU.Dessin1.LargeurPapier = Y
                GAU.Dessin1.HauteurPapier = X
                GAU.Dessin1.Profondeur = -Encombrement
                GAU.Show()
                On Error Resume Next
                GAU.Formatage()
                GAU.Dessin1.Titre = "VUE DE GAUCHE"
                GAU.Text = "VUE DE GAUCHE"
                GAU.Refresh()
                GAU.HelpProvider1.SetHelpKeyword(GAU, "Planche")

                ' Identity matrix, and the only view given a positive Profondeur.
                Dim Dessus As New Planche
                Dessus.MdiParent = Fmère
                Dessus.Dessin1.Matrice = New Double(2, 2) {}
                Dessus.Dessin1.Matrice(0, 0) = 1
                Dessus.Dessin1.Matrice(1, 1) = 1
                Dessus.Dessin1.Matrice(2, 2) = 1
                Dessus.Dessin1.LargeurPapier = Y
                Dessus.Dessin1.HauteurPapier = X
                Dessus.Dessin1.Profondeur = Encombrement
                Dessus.Show()
                On Error Resume Next
                Dessus.Formatage()
                Dessus.Dessin1.Titre = "VUE DE DESSUS"
                Dessus.Text = "VUE DE DESSUS"
                Dessus.Refresh()
                Dessus.HelpProvider1.SetHelpKeyword(Dessus, "Planche")
            Else
                ' Neither single nor three-view: a QuatreVues window is kept in Vues4 and opened
                ' instead of any Planche.
                Vues4 = New QuatreVues
                Vues4.MdiParent = Fmère
                Vues4.Show()
            End If
        End If
        Me.Close()
        ' Encombrement is in millimetres, so 2770000 is the 2770 m named in the message; both
        ' warnings appear after the dialog has been closed.
        If Encombrement > 2770000 Then MsgBox("Le système n'est pas adapté aux objets supérieurs à 2770 mètres", MsgBoxStyle.Information, "ATTENTION")
        If Encombrement < 10 Then MsgBox("Le système n'est pas adapté aux objets inférieurs à 10 millimètres", MsgBoxStyle.Information, "ATTENTION")
    End Sub

    Private Sub TextBoxTaille_TextChanged(sender As Object, e As EventArgs) Handles TextBoxTaille.TextChanged
        ' Inverse of the Taille calculation on opening: 932.66 mm gives back an extent of 1000.
        Taille = Numcara(TextBoxTaille.Text) * OptionUnité
        Encombrement = Taille / (1 - Garde)
    End Sub
End Class
