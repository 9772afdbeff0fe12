' Handlers on the main form for editing a MiCô polynomial curve and a Bézier curve, for choosing a
' creation mode from the toolbar, and for opening a drawing sheet. Point replacement resolves what
' lies under the cursor into Point1, then swaps the entry at position IdEdit in the curve's point
' or pole collection. Reversal rebuilds those collections in the opposite order. Each edit then
' revalidates the curve, clears EntitésSélectionnées, redisplays the curve and resets Mode and the
' tooltip, so the form shares Mode, IdEdit, Point1, Rep, CourbeLT1 and Bézier1 across calls. The
' Bézier popup refreshes IdEdit before the replace item shows it.
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

#Region "Variables du Module"
#End Region

#Region "Edition Courbe MiCô & Courbe Bézier"
    Private Sub RemplacerPointCourbeMiCo(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        ' Nature starts as a list of the accepted kinds, and the tests below read it back as a
        ' single kind or "Rien" after Repère.
        Dim Nature As String = "Point Origine Extrémité Centre"
        Rep = Repère(Nature, Où, Près, , Dans)
        If Nature = "Point" Then
            Point1 = Géométrie(Rep)
        ElseIf Nature = "Origine" Or Nature = "Extrémité" Or Nature = "Centre" Then
            ' An origin, end or centre is taken from the location Où rather than from the picked
            ' entity's geometry.
            Point1 = New Point3D(Où)
        ElseIf Nature = "Rien" Then
            ' With nothing under the cursor, a successful PointageOK counts as a point pick, and
            ' the replacement below uses Point1 as it then stands.
            If PointageOK(Vue, X, Y, Z) Then Nature = "Point"
        End If
        If (Nature = "Point" Or Nature = "Origine" Or Nature = "Extrémité" Or Nature = "Centre") Then
            ' The third argument of Collection.Add is Before, so removing then inserting before
            ' IdEdit keeps the new point in the old slot. With 5 points and IdEdit = 3, removal
            ' leaves 4 and the insert puts the new point back at position 3.
            CourbeLT1.Lieu.Remove(IdEdit)
            CourbeLT1.Lieu.Add(Point1.Coor, , IdEdit)
            ' The curve is revalidated only after its point list has changed, so the redraw uses
            ' the new point.
            CourbeLT1.Valider()
            EntitésSélectionnées = New Collection
            Voir(CourbeLT1)
            Mode = "Editer Courbe MiCô"
            AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & Chr(13) & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, "Modifier point courbe MiCôSurf")
        End If
    End Sub
    Private Sub MnuModifCourbeMiCôSurfSens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCourbeMiCôSurfSens.Click
        'Inverser le sens d'une courbe polynomiale
        Dim Lieu As New Collection, Tan0 As New Collection, Tan1 As New Collection
        Dim Tg As Coordonnées
        Dim i As Integer
        For i = 1 To CourbeLT1.Lieu.Count
            ' Item i of the new list is item Count+1-i of the old. With 4 points, new 1 is old 4
            ' and new 4 is old 1.
            Lieu.Add(CourbeLT1.Lieu.Item(CourbeLT1.Lieu.Count + 1 - i))
        Next
        ' Going backwards, each end tangent becomes a start tangent, so the lists swap and each
        ' vector is negated. The loop count comes from Tangentes0, so Tangentes1 must have at
        ' least as many items.
        For i = 1 To CourbeLT1.Tangentes0.Count
            Tg = CourbeLT1.Tangentes0.Item(CourbeLT1.Tangentes0.Count + 1 - i)
            Tan1.Add(New Coordonnées(-Tg.X, -Tg.Y, -Tg.Z))
            Tg = CourbeLT1.Tangentes1.Item(CourbeLT1.Tangentes1.Count + 1 - i)
            Tan0.Add(New Coordonnées(-Tg.X, -Tg.Y, -Tg.Z))
        Next
        CourbeLT1.Lieu = Lieu
        CourbeLT1.Tangentes0 = Tan0
        CourbeLT1.Tangentes1 = Tan1
        CourbeLT1.Valider()
        EntitésSélectionnées = New Collection
        Voir(CourbeLT1)
        AfficheInfoBulle("Inverser le sens de la courbe")
        HelpProvider1.SetHelpKeyword(Me, "Inverser le sens d'une courbe MiCôSurf")
    End Sub
    Private Sub MnuModifBézierRemplacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifBézierRemplacer.Click
        ' Only the mode and tooltip change here. The pole number shown is IdEdit as last set by
        ' the popup.
        Mode = "Remplacer Point Courbe Bézier"
        AfficheInfoBulle("Sélectionner un point" & Chr(&HD) & "Pour remplacer le point N°" & IdEdit)
        HelpProvider1.SetHelpKeyword(Me, "")
    End Sub
    Private Sub RemplacerPointCourbeBézier(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim Nature As String = "Point Origine Extrémité Centre"
        Rep = Repère(Nature, Où, Près, , Dans)
        If Nature = "Point" Then
            Point1 = Géométrie(Rep)
        ElseIf Nature = "Origine" Or Nature = "Extrémité" Or Nature = "Centre" Then
            Point1 = New Point3D(Où)
        ElseIf Nature = "Rien" Then
            If PointageOK(Vue, X, Y, Z) Then Nature = "Point"
        End If
        If (Nature = "Point" Or Nature = "Origine" Or Nature = "Extrémité" Or Nature = "Centre") Then
            ' If IdEdit is past the last pole, the routine leaves without touching the net, the
            ' mode or the tooltip.
            If Bézier1.Réseau.Count < IdEdit Then Exit Sub
            Bézier1.Réseau.Remove(IdEdit)
            Bézier1.Réseau.Add(Point1.Coor, , IdEdit)
            Bézier1.Valider()
            EntitésSélectionnées = New Collection
            Voir(Bézier1)
            Mode = "Editer Courbe Bézier"
            AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & Chr(13) & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, "Modifier pôle réseau")
        End If
    End Sub
    Private Sub MenuModifCourbeBézier_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuModifCourbeBézier.Popup
        RepèreDansBézier(Bézier1)
        ' The label reads IdEdit after RepèreDansBézier(Bézier1) has run, so it shows the pole
        ' number as of this popup.
        MnuModifBézierRemplacer.Text = "Remplacer le point N°" & IdEdit
        AfficheInfoBulle("Modifier la courbe de Bézier")
        HelpProvider1.SetHelpKeyword(Me, "Editer courbe de Bézier")
    End Sub
    Private Sub MnuModifBézierSens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifBézierSens.Click
        'Inverser le sens d'une courbe de Bézier
        Dim Lieu As New Collection
        Dim i As Integer
        For i = 1 To Bézier1.Réseau.Count
            ' This reverses the order of the pole net only. Bézier poles carry no separate
            ' tangents, so nothing is negated.
            Lieu.Add(Bézier1.Réseau.Item(Bézier1.Réseau.Count + 1 - i))
        Next
        Bézier1.Réseau = Lieu
        Bézier1.Valider()
        EntitésSélectionnées = New Collection
        Voir(Bézier1)
        AfficheInfoBulle("Inverser le sens de la courbe")
        HelpProvider1.SetHelpKeyword(Me, "Modifier sens courbe Bézier")
    End Sub
#End Region

    Private Sub BarreOutils_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles BarreOutils.ButtonClick
        MenuInitialise()
        ' The position of the clicked button in the toolbar chooses the mode, the tooltip and the
        ' context menu. MenuInitialise runs first, whatever the index.
        Select Case Me.BarreOutils.Buttons.IndexOf(e.Button)
            Case 0
                Mode = "Point pointage"
                ' This clears the flags for the X, Y and Z values so that a new point starts with
                ' none of them set.
                ValidX = False : ValidY = False : ValidZ = False
                AfficheInfoBulle("Création de point")
                Me.ContextMenu = MenuPoint
                HelpProvider1.SetHelpKeyword(Me, "Bouton Point 3D")
            Case 1
                Mode = "Droite 2 points"
                AfficheInfoBulle("Création de droite")
                Me.ContextMenu = MenuDroite
                HelpProvider1.SetHelpKeyword(Me, "Bouton Droite 3D")
            Case 2
                Mode = "Cercle Axe+Point"
                AfficheInfoBulle("Cercle Axe+Point")
                Me.ContextMenu = MenuCercle
                HelpProvider1.SetHelpKeyword(Me, "Bouton Cercle 3D")
            Case 3
                Mode = "Courbe MiCô"
                AfficheInfoBulle("Lieu de points définissant une courbe" & Chr(13) & "<Return> ou <Entrée> pour valider")
                Me.ContextMenu = MenuCourbe
                HelpProvider1.SetHelpKeyword(Me, "Bouton Courbe (3D)")
            Case 4
                Mode = "Surface MiCô"
                ' A new Construction collection starts an empty list of the curves that will
                ' define the surface.
                Construction = New Collection
                AfficheInfoBulle("Courbes définissant une surface" & Chr(13) & "<Return> ou <Entrée> pour valider")
                Me.ContextMenu = MenuSurface
                HelpProvider1.SetHelpKeyword(Me, "Bouton Surface")
            Case 5
                Mode = "Plan (Point & droite)"
                AfficheInfoBulle("Plan perpendiculaire à une direction" & Chr(13) & "... et passant par un point")
                Me.ContextMenu = MenuPlan
                HelpProvider1.SetHelpKeyword(Me, "Bouton Plan")
        End Select
    End Sub
    Private Sub PlancheDessin(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Mode = ""
        AfficheInfoBulle("")
        HelpProvider1.SetHelpKeyword(Me, "")
        FeuilleDessin = New Planche
        FeuilleDessin.MdiParent = Fmère
        ' This gives a 3 by 3 matrix, indices 0 to 2, for the sheet's orientation.
        ReDim FeuilleDessin.Dessin1.Matrice(2, 2)
        Dim Nature As String = "Plan"
        Rep = Repère(Nature, Où, Près, , Dans)
        If Nature = "Plan" Then
            Plan1 = Géométrie(Rep)
            Dim i, j As Byte
            For i = 0 To 2
                For j = 0 To 2
                    ' The plane's matrix is copied transposed, i,j from j,i, while the view branch
                    ' below copies the view's matrix unchanged.
                    FeuilleDessin.Dessin1.Matrice(i, j) = Plan1.Matrice(j, i)
                Next j
            Next i
            FeuilleDessin.Dessin1.Profondeur = Plan1.D
            Perspective(Plan1)
            ' Plan1 is replaced with a new Plan once its matrix, depth and perspective have been
            ' used.
            Plan1 = New Plan
        Else
            Dim i, j As Byte
            For i = 0 To 2
                For j = 0 To 2
                    FeuilleDessin.Dessin1.Matrice(i, j) = Vue.Matrice(i, j)
                Next j
            Next i
            FeuilleDessin.Dessin1.Profondeur = Vue.Profondeur
        End If
        ' An orthogonal rotation has a determinant of 1. A value off by more than 1e-7, such as -1
        ' for a mirrored frame, shows a warning, but the sheet still opens.
        If Math.Abs(Déterminant(FeuilleDessin.Dessin1.Matrice) - 1) > 10 ^ -7 Then MsgBox(("La matrice de vue n'est pas orthogonale"), MsgBoxStyle.Critical, "ATTENTION")
        FeuilleDessin.Show()
        ' Formatage runs after Show, so it acts on a sheet that is already displayed.
        FeuilleDessin.Formatage()
    End Sub
End Class
