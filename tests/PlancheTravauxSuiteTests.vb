''' <summary>
''' More of the sheet's jobs, each group run once from its menus on a drawing made for it:
''' Modifier, zones and hatching, figures, moves, copy and paste, dimensions, texts, symbols,
''' line styles, the sheet's own menu, and the MiCô curve's jobs.
''' </summary>
<Collection("Programme")>
Public Class PlancheTravauxSuiteTests

    ''' <summary>
    ''' Gives a line's two ends as sheet coordinates {H0, V0, H1, V1}, each passed through
    ''' SurPlanche; the depth of both ends is dropped, so index 2 is the H of the second end.
    ''' </summary>
    Private Function HV(P As Planche, D As Droite) As Double()
        Dim A As Coordonnées = SurPlanche(P, D.Pt0), B As Coordonnées = SurPlanche(P, D.Pt1)
        Return {A.X, A.Y, B.X, B.Y}
    End Function

    ''' <summary>
    ''' Counts the elements of Géométrie whose runtime type is T, wherever they sit in it, so the
    ''' assertions below do not depend on the order elements were added.
    ''' </summary>
    Private Function Compte(Of T)() As Integer
        Return Géométrie.Cast(Of Object).OfType(Of T).Count
    End Function

    <Fact>
    Public Sub SegmenterCoupeUneDroiteEtRaccorderLaJointÀUneAutreParUnArc()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        ' Two axes crossing at the origin; Segmenter then cuts the horizontal one between the two
        ' clicked points.
        Droite(P, -100, 0, 100, 0)
        Droite(P, 0, -100, 0, 100)
        Menu(P.MnuModifier, P.MnuModifierSegmenter)
        Clic(P, 60, 0)
        Clic(P, -50, 0)
        ' The horizontal line now in two pieces plus the untouched vertical one.
        Assert.Equal(3, Compte(Of Droite)())
        Menu(P.MnuModifier, P.MnuModifierRaccorder)
        Clic(P, 60, 0)
        ' The fillet of radius 20 between the positive H axis and the positive V axis is tangent
        ' to both, so its centre lies 20 from each: (20, 20).
        Clic(P, 0, 60, Sub(f) CType(f, EditeurLongueur).Nombre = 20)
        ' Single also fails if Raccorder made no arc or more than one.
        Dim Arc As Cercle = Géométrie.Cast(Of Object).OfType(Of Cercle).Single
        Proche(20, Arc.Rayon)
        Proche(20, SurPlanche(P, Arc.Centre.Coor).X)
        Proche(20, SurPlanche(P, Arc.Centre.Coor).Y)
    End Sub

    <Fact>
    Public Sub UnTriangleDonneUneZoneEtDesHachuresDansSonContour()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Droite(P, 100, 0, 0, 80)
        Droite(P, 0, 80, 0, 0)
        ' Each side of the triangle (0, 0), (100, 0), (0, 80) is picked at its midpoint: (50, 0),
        ' (50, 40), (0, 40).
        Bouton(P, P.BoutonZone)
        Clic(P, 50, 0) : Clic(P, 50, 40) : Clic(P, 0, 40)
        Touche(P, Keys.Enter)
        Assert.Equal(1, Compte(Of Zone)())
        Menu(P.MenuDroite, P.MnuHachures)
        Clic(P, 50, 0) : Clic(P, 50, 40) : Clic(P, 0, 40)
        ' Enter here opens a dialog, so it is sent through Dialogue and answered with OK rather
        ' than through Touche.
        Dialogue(Sub() Privé(P, "Planche_KeyDown", P, New KeyEventArgs(Keys.Enter)), Nothing)
        ' The first three lines are the triangle's sides, added before any hatching; everything
        ' after them is taken as a hatch line.
        Dim Hachures = Géométrie.Cast(Of Object).OfType(Of Droite).Skip(3).ToList
        Assert.NotEmpty(Hachures)
        For Each H As Droite In Hachures
            Dim C As Double() = HV(P, H)
            ' Both ends on the outline: x ≥ 0, y ≥ 0 and under the slanted side.
            Assert.InRange(C(0), -0.5, 100.5) : Assert.InRange(C(3), -0.5, 80.5)
            ' The slanted side runs from (100, 0) to (0, 80), so a point under it has H/100 + V/80
            ' ≤ 1; the midpoint (50, 40) gives exactly 1, and 0.01 allows for rounding.
            Assert.InRange(C(2) / 100 + C(3) / 80, 0, 1.01)
        Next
    End Sub

    <Fact>
    Public Sub LeCentreDeGravitéDUnContourOuvertNAjouteAucunPoint()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        ' A single line encloses nothing: each column crosses it once and gives no span.
        Droite(P, 0, 0, 100, 0)
        Menu(P.MenuPoint, P.MnuPointCentreGravité)
        ' The line is picked at its midpoint and Enter closes the selection.
        Clic(P, 50, 0)
        Touche(P, Keys.Enter)
        Assert.Equal(0, Compte(Of Point3D)())
    End Sub

    <Fact>
    Public Sub UneFigureAssembléeSeDéplaceToutEntière()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Droite(P, 100, 0, 0, 80)
        Menu(P.MnuFigure, P.MnuAssemblerFigure)
        ' Both lines are picked into one figure before it is closed with Enter.
        Clic(P, 50, 0)
        Clic(P, 50, 40)
        Touche(P, Keys.Enter)
        Menu(P.MnuDéplacement, P.MnuDéplacementTranslation)
        Clic(P, 200, 100)
        Clic(P, 210, 100, Sub(f) CType(f, EditeurHV).PositionHorizontale = 10)
        ' Clicking either line of the figure moves the whole figure, so picking only the first one
        ' is enough here.
        Clic(P, 50, 0)
        ' With Copie (the default) both lines of the figure are copied 10 to the right.
        Assert.Equal(4, Géométrie.Count)
        ' First copy: (0, 0)–(100, 0) moved 10 gives a second end at H 110; second copy: (100,
        ' 0)–(0, 80) gives a second end at H 10.
        Proche(110, HV(P, Géométrie(3))(2))
        Proche(10, HV(P, Géométrie(4))(2))
    End Sub

    <Fact>
    Public Sub UneRotationAvecCopieEtSonInverseRamènentLaDroite()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 20, 10, 100, 10)
        Menu(P.MnuDéplacement, P.MnuDéplacementRotation)
        ' The first click sets the centre (0, 0) and the dialog the angle, a quarter turn
        ' counter-clockwise.
        Clic(P, 0, 0, Sub(f) CType(f, EditeurAngle).Nombre = Math.PI / 2)
        Clic(P, 60, 10)
        Dim Tournée As Double() = HV(P, Géométrie(2))
        ' A quarter turn about the origin maps (H, V) to (−V, H): (20, 10) goes to (−10, 20) and
        ' (100, 10) to (−10, 100).
        Proche(-10, Tournée(0)) : Proche(20, Tournée(1)) : Proche(100, Tournée(3))
        Menu(P.MnuDéplacement, P.MnuDéplacementInverse)
        ' (−10, 60) is the midpoint of the turned copy; Inverse undoes the last move on it and
        ' adds a third line.
        Clic(P, -10, 60)
        ' Rounding to 6 places absorbs the small error left by turning there and back.
        Assert.Equal(HV(P, Géométrie(1)).Select(Function(x) Math.Round(x, 6)), HV(P, Géométrie(3)).Select(Function(x) Math.Round(x, 6)))
    End Sub

    <Fact>
    Public Sub CopierPuisCollerDansUnAutreProjetAjouteLaDroite()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Menu(P.MnuEditer, P.MnuCopier)
        Clic(P, 50, 0)
        Dim Q As Planche = NouvellePlanche()
        ' Pasting into the project the copy came from is refused: this one takes another name.
        Sur(Sub() Fmère.Racine = "Autre")
        ' This project already holds a figure (Lien 1).
        Droite(Q, 0, 50, 100, 50)
        Droite(Q, 100, 50, 0, 80)
        Menu(Q.MnuFigure, Q.MnuAssemblerFigure)
        ' The two lines are picked at their midpoints, (50, 50) and (50, 65).
        Clic(Q, 50, 50) : Clic(Q, 50, 65)
        Touche(Q, Keys.Enter)
        Menu(Q.MnuEditer, Q.MnuColler)
        Sur(Sub() Fmère.Racine = "Nouveau")
        ' The original line, the two lines of the figure, and the pasted one: Géométrie holds the
        ' elements of both sheets.
        Assert.Equal(4, Compte(Of Droite)())
        ' The copied line belonged to no figure, and it joins none when pasted.
        Assert.Equal(0L, CType(Géométrie(Géométrie.Count), Droite).Lien)
    End Sub

    <Fact>
    Public Sub LesCotesDeParallèlesDAngleDeDiamètreEtDeRayonPrennentLeursOptions()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Droite(P, 0, 30, 100, 30)
        Droite(P, -100, -100, -20, -20)
        Cercle(P, -80, 60, 20)
        Bouton(P, P.BoutonCote)
        ' The two parallels are picked, and the third click places the dimension between them.
        Clic(P, 50, 0) : Clic(P, 50, 30) : Clic(P, 130, 15)
        ' Three decimals give the format "0.###" checked below.
        Dialogue(Sub() P.MnuCoteDécimales.PerformClick(), Sub(f) CType(f, EditeurNombre).Compteur.Value = 3)
        Dialogue(Sub() P.MnuCoteFlèches.PerformClick(), Sub(f) CType(f, EditeurValeur).Nombre = 5)
        ' A size past 255 is ignored, and the arrows keep 5.
        Dialogue(Sub() P.MnuCoteFlèches.PerformClick(), Sub(f) CType(f, EditeurValeur).Nombre = 300)
        ' The typed text replaces the measured distance of 30 as the dimension's value.
        Dialogue(Sub() P.MnuCoteTexte.PerformClick(), Sub(f) CType(f, EditeurTexteCote).TextBox1.Text = "31.5")
        Touche(P, Keys.Enter)
        Bouton(P, P.BoutonCote)
        ' The line y = 0 and the diagonal y = x are picked, so this is an angle between two lines.
        Clic(P, 50, 0) : Clic(P, -60, -60) : Clic(P, 20, -10)
        Sur(Sub() P.MnuCoteComplément.PerformClick())
        Touche(P, Keys.Enter)
        Bouton(P, P.BoutonCote)
        ' Two points on the vertical through the circle's centre: its top (−80, 80) and a point
        ' beyond it; the value checked is 40, twice the radius.
        Clic(P, -80, 80) : Clic(P, -80, 100)
        Touche(P, Keys.Enter)
        Dim Cotes = Géométrie.Cast(Of Object).OfType(Of Cote).ToList
        ' The three dimensions in the order they were made, compared by their numeric Type.
        Assert.Equal({31, 33, 41}, Cotes.Select(Function(c) CInt(c.Type)))
        Assert.Equal(31.5, Cotes(0).Valeur, 6)
        Assert.Equal("0.###", Cotes(0).Format)
        Assert.Equal(5, Cotes(0).TailleDesFlèches)
        ' The lines meet at 135° on the clicked side; the complement is the other side of the turn.
        Proche(225, Cotes(1).Valeur)
        Proche(40, Cotes(2).Valeur)
    End Sub

    <Fact>
    Public Sub UnTexteEnMajusculesAligneÀDroiteEtUnSymboleReçoitSonTexte()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dialogue(Sub() Bouton(P, P.BoutonTexte), Sub(f) f.Controls.OfType(Of TextBox).First.Text = "abc")
        Clic(P, 20, 10)
        Sur(Sub() P.MnuTexteMajuscules.PerformClick())
        Sur(Sub() P.MnuTexteAlignDroite.PerformClick())
        Touche(P, Keys.Enter)
        Dim T As Texte = Géométrie(1)
        Assert.Equal("ABC", T.Chaine)
        Assert.Equal(2, CInt(T.Alignement))
        Cercle(P, 100, 60, 20)
        Dialogue(Sub() Bouton(P, P.BoutonSymbole),
                 Sub(f) Privé(CType(f, CatalogueSymbole).Panneau.Controls(2), "PictureBox1_MouseDown", Nothing, Nothing))
        Clic(P, 150, 100)
        ' (120, 60) is the rightmost point of the circle centred (100, 60) with radius 20, and it
        ' links the symbol to that circle.
        Clic(P, 120, 60)
        Dialogue(Sub() P.MnuTexte1.PerformClick(),
                 Sub(f)
                     CType(f, EditeurNorme).Valeur.Text = "0.05"
                     CType(f, EditeurNorme).BoutonValide.PerformClick()
                 End Sub)
        Touche(P, Keys.Enter)
        Dim S As Symbole = Géométrie(3)
        ' The element order is text, circle, symbol; the value typed with a dot is stored with a
        ' comma.
        Assert.Equal("0,05", CType(S.Ecritures(1), Texte).Chaine)
    End Sub

    <Fact>
    Public Sub ChaqueTraitDonneSonEpaisseurEtSonStyle()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Dim Traits As New List(Of String)
        ' All four styles are applied in turn to the same line, so the last one applied stays on
        ' it.
        For Each Article As MenuItem In {P.MnuTraitsForts, P.MnuTraitsPointillés, P.MnuTraitsMixtes, P.MnuTraitsFins}
            Menu(P.MnuTrait, Article)
            Clic(P, 50, 0)
            Dim D As Droite = Géométrie(1)
            ' A missing Style is written as an empty pattern, so "6:" reads as width 6 with no
            ' dashes.
            Traits.Add(D.Largeur & ":" & String.Join(" ", If(D.Style, {})))
        Next
        Assert.Equal({"6:", "3:2 1", "1:6 2 2 2", "1:"}, Traits)
    End Sub

    <Fact>
    Public Sub ImporterProjetteUnElementDeLEspaceDansLaPlancheEtTitreLaRenomme()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Sur(Sub() Fmère.MnuFenêtreEspace3D.PerformClick())
        ' A line of space, off the sheet's depth, as the 3D window makes it.
        Sur(Sub()
                Dim D As New Droite(0, 1)
                ' Replace takes sheet (H, V, depth) into space, the reverse of SurPlanche; the
                ' ends sit 40 and 80 beyond the sheet's depth.
                D.Pt0 = Replace(New Coordonnées(0, 0, P.Dessin1.Profondeur + 40), P.Dessin1.Matrice, New Vecteur)
                D.Pt1 = Replace(New Coordonnées(100, 50, P.Dessin1.Profondeur + 80), P.Dessin1.Matrice, New Vecteur)
                D.Visible = True
                Géométrie.Add(D)
                P.Activate()
            End Sub)
        Menu(P.MnuPlanche, P.MnuPlanche3D)
        Clic(P, 50, 25)
        Dim Projetée As Double() = HV(P, Géométrie(2))
        ' The projected copy lies at the sheet's depth while its H and V stay those of the
        ' original.
        Assert.Equal(P.Dessin1.Profondeur, SurPlanche(P, CType(Géométrie(2), Droite).Pt1).Z, 6)
        Assert.Equal({0.0, 0, 100, 50}, Projetée.Select(Function(x) Math.Round(x, 6)))
        Dialogue(Sub() P.MnuPlancheTitre.PerformClick(), Sub(f) f.Controls.OfType(Of TextBox).First.Text = "essai")
        Assert.Equal("ESSAI", P.Dessin1.Titre)
    End Sub

    <Fact>
    Public Sub UnPointDeCourbeMiCôTiréPuisEntréeChangeLaCourbe()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Bouton(P, P.BoutonCourbe)
        ' Five points; (40, 40) is the fourth, read back below as Lieu(4).
        Clic(P, -80, 0) : Clic(P, -40, -40) : Clic(P, 0, 0) : Clic(P, 40, 40) : Clic(P, 80, 0)
        Touche(P, Keys.Enter)
        Menu(P.MnuModifier, P.MnuModifierEditer)
        Clic(P, 40, 40)
        ' The point (40, 40) is dragged to (40, 70) through Dessin's mouse handlers.
        Sur(Sub()
                Dim D As Dessin = P.Dessin1
                Dim X As Integer = CInt(D.H0 + D.dH + 40 * D.RapportGlobal)
                ' Pixel Y falls as V grows, the same conversion Clic uses.
                Dim Y = Function(V As Double) CInt(D.V0 - D.dV - V * D.RapportGlobal)
                Privé(D, "PictureBox1_MouseDown", D, New MouseEventArgs(MouseButtons.Left, 1, X, Y(40), 0))
                ' The move carries the left button held, as a drag does between the down and up
                ' events.
                Privé(D, "PictureBox1_MouseMove", D, New MouseEventArgs(MouseButtons.Left, 0, X, Y(70), 0))
                Privé(D, "PictureBox1_MouseUp", D, New MouseEventArgs(MouseButtons.Left, 1, X, Y(70), 0))
            End Sub)
        Touche(P, Keys.Enter)
        Dim C As CourbeLT = Géométrie(1)
        ' The edited curve replaces the old one instead of being added next to it.
        Assert.Equal(1, Géométrie.Count)
        Proche(70, SurPlanche(P, C.Lieu(4)).Y)
        Menu(P.MenuCourbe, P.MnuCourbeParallèle)
        Clic(P, 0, 0)
        ' The parallel is offset 10 from the curve, on the side of the second click.
        Clic(P, 0, 20, Sub(f) CType(f, EditeurLongueur).Nombre = 10)
        Menu(P.MenuPoint, P.MnuPointsSurCourbe)
        Clic(P, 0, 0)
        Assert.Equal(2, Compte(Of CourbeLT)())
        ' One Point3D for each point of the first curve.
        Assert.Equal(C.Points.Count, Compte(Of Point3D)())
    End Sub

    <Fact>
    Public Sub UneTangenteNulleSaisieNeBloquePasLaCourbe()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Bouton(P, P.BoutonCourbe)
        Clic(P, -80, 0) : Clic(P, -40, -40) : Clic(P, 0, 0) : Clic(P, 40, 40)
        Touche(P, Keys.Enter)
        Menu(P.MnuModifier, P.MnuModifierEditer)
        Clic(P, -40, -40)
        ' The handle of the incoming tangent of point 2 lies at Lieu(2) + Tangentes0(2) / 2.
        Dim C0 As CourbeLT = Géométrie(1)
        ' Read before the edit, since the edit replaces the curve held in Géométrie(1).
        Dim L As Coordonnées = C0.Lieu(2), T As Coordonnées = C0.Tangentes0(2)
        Dim Poignée As Coordonnées = SurPlanche(P, New Coordonnées(L.X + T.X / 2, L.Y + T.Y / 2, L.Z + T.Z / 2))
        Touche(P, Keys.ShiftKey Or Keys.Shift)
        ' The tangent is typed as (0, 0). The outgoing tangent of point 1 must not become NaN,
        ' or Valider never returns: the click runs beside the test so that it can time out.
        Dim Fait = Threading.Tasks.Task.Run(Sub() Clic(P, Poignée.X, Poignée.Y,
                                                       Sub(f)
                                                           CType(f, EditeurHV).PositionHorizontale = 0
                                                           CType(f, EditeurHV).PositionVerticale = 0
                                                       End Sub))
        Assert.True(Fait.Wait(20000), "La validation de la courbe ne rend pas la main")
        Dim C As CourbeLT = Géométrie(1)
        Assert.DoesNotContain(C.Tangentes1.Cast(Of Coordonnées), Function(v) Double.IsNaN(v.X) OrElse Double.IsNaN(v.Y))
    End Sub

    <Fact>
    Public Sub PropriétésAvecLeFiltreCercleOuvreLeCercleEtNonLaDroiteVoisine()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, -100, 0, 100, 0)
        Cercle(P, 50, 12, 10)
        Dim Ouverts As New List(Of String)
        Menu(P.MnuEditer, P.MnuEditerPropriétés)
        Menu(P.MenuSélectionner, P.MnuSélectionnerCercles)
        ' Nearer the line than the circle, then on the line alone.
        Clic(P, 50, 1, Sub(f) Ouverts.Add(CType(f, FeuillePropriétés).Objet.GetType.Name))
        Clic(P, -50, 0, Sub(f) Ouverts.Add(CType(f, FeuillePropriétés).Objet.GetType.Name))
        ' One dialog only, for the circle: the click on the line alone opened nothing under the
        ' circle filter.
        Assert.Equal({"Cercle"}, Ouverts)
    End Sub
End Class
