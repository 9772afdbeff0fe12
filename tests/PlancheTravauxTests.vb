Imports System.Reflection

''' <summary>
''' The sheet's jobs, each run once from its button or menu on a drawing made for it.
''' </summary>
<Collection("Programme")>
Public Class PlancheTravauxTests

    <Fact>
    Public Sub LesOutilsPointDroiteCercleEtCourbeAjoutentLeurElément()
        ' ToutFermer disposes every sheet and gives Géométrie a new Collection, so each test
        ' starts with none, and Géométrie(1) is the first element added.
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Bouton(P, P.BoutonPoint)
        Clic(P, -80, 60)
        Droite(P, 0, 0, 100, 0)
        Cercle(P, 0, 50, 20)
        Bouton(P, P.BoutonCourbe)
        Clic(P, -60, -20)
        Clic(P, -30, -40)
        Clic(P, 0, -20)
        Touche(P, Keys.Enter)
        ' Géométrie keeps insertion order, so the type names must come in the order the tools were
        ' used: point, line, circle, then the curve that Enter closes after its three clicks.
        Assert.Equal({"Point3D", "Droite", "Cercle", "CourbeLT"}, Géométrie.Cast(Of Object).Select(Function(o) o.GetType.Name))
    End Sub

    <Fact>
    Public Sub ChaqueGenreDeCoteEstTracéEtPrisSelonSonIdCote()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 60, 30)
        Bouton(P, P.BoutonPoint)
        Clic(P, 0, 80)
        ' Each pass draws a dimension between the line's two ends, (0,0) and (60,30), and picks
        ' its kind from the menu before the third click places it.
        For Each Genre As MenuItem In {P.MnuCoteOblique, P.MnuCoteHorizontale, P.MnuCoteVerticale}
            Bouton(P, P.BoutonCote)
            Clic(P, 0, 0)
            Clic(P, 60, 30)
            Sur(Sub() Genre.PerformClick())
            Clic(P, 40, -30)
            Touche(P, Keys.Enter)
        Next
        Bouton(P, P.BoutonCote)
        Clic(P, 0, 80)
        ' (30,15) is the midpoint of the line, so this dimension joins the point at (0,80) to the
        ' line rather than to an end.
        Clic(P, 30, 15)
        Clic(P, -40, 40)
        Touche(P, Keys.Enter)
        Dim Cotes = Géométrie.Cast(Of Object).OfType(Of Cote).ToList
        Assert.Equal({CByte(IdCote.absolue), CByte(IdCote.Abscisse), CByte(IdCote.ordonnée), CByte(IdCote.Rayon)}, Cotes.Select(Function(c) CByte(c.Type)))
        ' The oblique kind measures the true length, √(60²+30²) = √4500 ≈ 67.08.
        Proche(Math.Sqrt(60 ^ 2 + 30 ^ 2), Cotes(0).Valeur)
        Proche(60, Cotes(1).Valeur)
        Proche(30, Cotes(2).Valeur)
        ' The distance from (0,80) to the line through the origin and (60,30) is |60·80 − 30·0| /
        ' √4500 ≈ 71.55.
        Proche(80 * 60 / Math.Sqrt(60 ^ 2 + 30 ^ 2), Cotes(3).Valeur)
        ' Dessin draws each one with its label, where Editer then picks it.
        Sur(Sub() P.Refresh())
        ' Géométrie holds the line (1) and the point (2), so the four dimensions sit at positions
        ' 3 to 6.
        For i As Integer = 3 To 6
            Assert.IsType(Of Rectangle)(Etiquettes(i))
        Next
    End Sub

    <Fact>
    Public Sub UnTexteSaisiSePoseOùLOnCliqueEtEntréeLeGarde()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        ' The text box is filled while the dialog is open, before the click that places the text.
        Dialogue(Sub() Bouton(P, P.BoutonTexte), Sub(f) Saisie(f).Text = "ESSAI")
        Clic(P, 20, 10)
        Touche(P, Keys.Enter)
        Dim T As Texte = Géométrie(1)
        Assert.Equal("ESSAI", T.Chaine)
        ' The text takes the X of the click, 20.
        Proche(20, T.Position.X)
    End Sub

    <Fact>
    Public Sub EffacerAvecEntréeMasqueUneCourbeMiCôEtRappelerLaRamène()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Bouton(P, P.BoutonCourbe)
        Clic(P, -60, -20)
        Clic(P, -30, -40)
        Clic(P, 0, -20)
        Touche(P, Keys.Enter)
        Menu(P.MnuAffichage, P.MnuAffichageEffacer)
        Touche(P, Keys.Enter)
        Assert.False(CType(Géométrie(1), CourbeLT).Visible)
        Menu(P.MnuAffichage, P.MnuAffichageRappeler)
        Clic(P, -30, -40)
        Assert.True(CType(Géométrie(1), CourbeLT).Visible)
        ' A hidden circle centred on the sheet but across it is not the sheet's to recall.
        Droite(P, 0, 0, 100, 0)
        Droite(P, 0, 0, 0, 50)
        ' This circle is built from the second line and the end point of the third element.
        Dim Travers As New Cercle(CType(Géométrie(2), Droite), New Point3D(CType(Géométrie(3), Droite).Pt1))
        Travers.Visible = False
        Géométrie.Add(Travers)
        ' PerformSelect runs the menu's select handler, which sets whether Rappeler is enabled.
        Sur(Sub() P.MnuAffichage.PerformSelect())
        Assert.False(P.MnuAffichageRappeler.Enabled)
    End Sub

    <Fact>
    Public Sub LesPropriétésDUneDroiteLimitéeSontSurPlusieursLignesAvecSaLongueur()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Menu(P.MnuModifier, P.MnuModifierLimiter)
        Clic(P, 80, 0)
        ' The clicks at 80 then 50 cut the line from 0 to 100, and the kept part is expected to
        ' measure 50.
        Clic(P, 50, 0)
        Dim Lignes As String() = Nothing
        Sur(Sub() P.MnuEditerPropriétés.PerformClick())
        ' The callback reads the text of the properties window that the click opens.
        Clic(P, 90, 0, Sub(f) Lignes = CType(f, FeuillePropriétés).ZoneTexte.Lines)
        Assert.Equal("DROITE", Lignes(0))
        Dim Longueur As String = Lignes.First(Function(l) l.StartsWith("Longueur"))
        ' Substring(11) drops the label before the number, and the comma becomes a point because
        ' Val reads only a point as the decimal separator.
        Proche(50, Val(Longueur.Substring(11).Replace(",", ".")))
    End Sub

    <Fact>
    Public Sub LaFlècheDroiteDuClavierDécaleLaPlanche()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dim Ecran As Point
        Dim dH As Double
        Sur(Sub()
                ' xdotool takes screen coordinates, so the centre of the drawing is converted on
                ' the program's thread.
                Ecran = P.Dessin1.PointToScreen(New Point(P.Dessin1.Width \ 2, P.Dessin1.Height \ 2))
                dH = P.Dessin1.dH
            End Sub)
        ' A real key press, which Mono passes through the focused picture box's key path.
        Process.Start("xdotool", $"mousemove {Ecran.X} {Ecran.Y} click 1 sleep 0.5 key Right sleep 0.5").WaitForExit()
        ' One Right key shifts dH by 10.
        Assert.Equal(dH + 10, P.Dessin1.dH)
    End Sub

    <Fact>
    Public Sub EchapAnnuleLeDernierTracéSaufQuandIlFermeUnMenu()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Droite(P, 0, 50, 100, 50)
        Dim Dessin, Titre As Point
        Sur(Sub()
                ' The title of Figures in the menu bar the main window shows, placed by Mono.
                Dim Interne As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                Dim Figures As MenuItem = CopieMontrée(P.MnuFigure)
                ' X and Width are read by reflection as non-public members, and the X plus half
                ' the width is the centre of the Figures title.
                Dim X As Integer = GetType(MenuItem).GetProperty("X", Interne).GetValue(Figures) + GetType(MenuItem).GetProperty("Width", Interne).GetValue(Figures) \ 2
                ' A Y of minus half the menu height is the middle of the menu bar above the client
                ' area.
                Titre = Fmère.PointToScreen(New Point(X, -SystemInformation.MenuHeight \ 2))
                Dessin = P.Dessin1.PointToScreen(New Point(P.Dessin1.Width \ 2, P.Dessin1.Height \ 2))
            End Sub)
        ' Real keys: an Escape with the list of Figures open only closes it, the next one undoes.
        Process.Start("xdotool", $"mousemove {Dessin.X} {Dessin.Y} sleep 0.3 mousemove {Titre.X} {Titre.Y} click 1 sleep 0.5 key Escape sleep 0.5").WaitForExit()
        ' Both lines are still there after the first Escape.
        Assert.Equal(2, Géométrie.Count)
        Process.Start("xdotool", $"mousemove {Dessin.X} {Dessin.Y} sleep 0.3 key Escape sleep 0.5").WaitForExit()
        ' The second Escape removes the last line drawn.
        Assert.Equal(1, Géométrie.Count)
    End Sub

    <Fact>
    Public Sub AprèsUnDialogueUnMouvementDeLaSourisRendLeClavierALaPlanche()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Sur(Sub() P.MnuModifierEditer.PerformClick())
        Clic(P, 50, 0)
        Dim Ecran As Point
        Sur(Sub() Ecran = P.Dessin1.PointToScreen(New Point(P.Dessin1.Width \ 2, P.Dessin1.Height \ 2)))
        Process.Start("xdotool", $"mousemove {Ecran.X} {Ecran.Y} sleep 0.5").WaitForExit()
        ' The pointer rests on the drawing while the Longueur editor is open, then moves a little.
        Dialogue(Sub() P.MnuModifDroiteLongueur.PerformClick(), Sub(f) CallByName(f, "Nombre", CallType.Let, 50))
        Process.Start("xdotool", "mousemove_relative 5 5 sleep 0.5 key Escape sleep 0.5").WaitForExit()
        ' The planche must still be in Editer mode after the pointer moves and Escape is pressed.
        Assert.Equal("Editer", Mode)
    End Sub

    ''' <summary>
    ''' Searches the control tree depth first and returns the first TextBox found, or Nothing if the
    ''' tree has none.
    ''' </summary>
    Private Function Saisie(f As Control) As TextBox
        For Each c As Control In f.Controls
            If TypeOf c Is TextBox Then Return c
            Dim t As TextBox = Saisie(c)
            If t IsNot Nothing Then Return t
        Next
        Return Nothing
    End Function
End Class
