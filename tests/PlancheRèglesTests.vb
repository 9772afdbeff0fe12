Imports System.IO

''' <summary>
''' The rules the sheet's jobs rest on: SVG positions at a drawing scale, concentric and tangent
''' circles, where an edited line goes back, symbols linked to a circle, symbol picking at scale, the
''' printed title block, the screen view after printing, the number of a vertical dimension.
''' </summary>
<Collection("Programme")>
Public Class PlancheRèglesTests

    <Fact>
    Public Sub LeSVGPlaceLesTracésSelonLEchelleDuDessinEtSonEnTêteEstDuXMLStrict()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dialogue(Sub() P.MnuPlancheEchelle.PerformClick(), Sub(f) CType(f, EditeurEchelle).Echelle = 0.5)
        Assert.Equal(0.5, P.Dessin1.EchDessin)
        Droite(P, 0, 0, 100, 0)
        Menu(P.MnuImprimer, P.MnuSortieSVG)
        Clic(P, 50, 0)
        Dim Fichier As String = Path.Combine(Path.GetTempPath(), "planche-echelle.svg")
        Sur(Sub() Privé(P, "InterfaceSVG", Fichier))
        Dim Svg = XDocument.Parse(File.ReadAllText(Fichier), LoadOptions.None)
        Dim Tracé As String = Svg.Descendants.First(Function(x) x.Name.LocalName = "path").Attribute("d").Value
        Dim Nombres = Tracé.Replace("M", "").Replace("C", "").Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(t) CDbl(Val(t))).ToArray
        Dim D As Dessin = P.Dessin1
        Dim A As Coordonnées = SurPlanche(P, CType(Géométrie(1), Droite).Pt0)
        Dim B As Coordonnées = SurPlanche(P, CType(Géométrie(1), Droite).Pt1)
        ' The line's ends in hundredths of paper millimetres: centre + H × scale, centre − V × scale.
        Assert.Equal(Int((D.CentrageH + A.X * 0.5) * 100), Nombres(0))
        Assert.Equal(Int((D.CentrageV - A.Y * 0.5) * 100), Nombres(1))
        Assert.Equal(Int((D.CentrageH + B.X * 0.5) * 100), Nombres(Nombres.Length - 2))
        Assert.Equal("http://www.w3.org/Graphics/SVG/1.1/DTD/svg11.dtd", Svg.DocumentType.SystemId)
        Assert.Equal("preserve", Svg.Root.Attribute(XNamespace.Xml + "space").Value)
        Assert.Empty(Svg.Descendants.Where(Function(x) x.Attribute("clip-path") IsNot Nothing))
        Assert.Equal(D.LargeurPapier.ToString(Globalization.CultureInfo.InvariantCulture) & "mm", Svg.Root.Attribute("width").Value)
    End Sub

    <Fact>
    Public Sub LeCercleConcentriquePasseParLePointMêmeSurUnAutreCercle()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Cercle(P, 0, 0, 10)
        Cercle(P, 0, 0, 30)
        Menu(P.MenuCercle, P.MnuCercleConcentrique)
        Clic(P, 10, 0)
        Clic(P, 0, 30, Sub(f) Proche(20, CType(f, EditeurLongueur).Nombre))
        Assert.Equal(3, Géométrie.Count)
        Proche(30, CType(Géométrie(3), Cercle).Rayon)
        ' Cancelled, the distance adds nothing, and the next clicks start a new circle.
        Clic(P, 10, 0)
        Clic(P, 0, 30, Nothing, DialogResult.Cancel)
        Assert.Equal(3, Géométrie.Count)
        Clic(P, 30, 0)
        Clic(P, 0, 10)
        Proche(10, CType(Géométrie(4), Cercle).Rayon)
    End Sub

    <Fact>
    Public Sub LeCercleTangentEstDansLePlanDeLaPlanche()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        ' A quarter turn of the sheet (Planche > Rotation, default angle) makes its matrix
        ' differ from its transpose in the plane they map.
        Dialogue(Sub() P.MPlancheRotation.PerformClick(), Nothing)
        Droite(P, -50, 0, 50, 0)
        Droite(P, 0, -50, 0, 50)
        Menu(P.MenuCercle, P.MnuCercleTangent)
        Clic(P, 20, 0)
        Clic(P, 0, 20, Sub(f) CType(f, EditeurLongueur).Nombre = 10)
        Dim C As Cercle = Géométrie(3)
        For Each Pt As Coordonnées In C.Points
            Dim HV As Coordonnées = SurPlanche(P, Pt)
            Assert.Equal(P.Dessin1.Profondeur, HV.Z, 6)
            Proche(10, Math.Sqrt((HV.X - 10) ^ 2 + (HV.Y - 10) ^ 2))
        Next
    End Sub

    <Fact>
    Public Sub UneDroiteModifiéeAuxValeursResteÀSaPlaceEtEntréeNEnlèveRienDAutre()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 100, 0)
        Droite(P, 0, 50, 100, 50)
        Menu(P.MnuModifier, P.MnuModifierEditer)
        Clic(P, 50, 0)
        Touche(P, Keys.ShiftKey Or Keys.Shift)
        Clic(P, 10, 0, Sub(f) CType(f, EditeurHV).PositionHorizontale = -20)
        Touche(P, Keys.Enter)
        Assert.Equal(2, Géométrie.Count)
        Assert.Equal(-20, SurPlanche(P, CType(Géométrie(1), Droite).Pt0).X, 6)
        Proche(50, SurPlanche(P, CType(Géométrie(2), Droite).Pt0).Y)
    End Sub

    <Fact>
    Public Sub UnSymboleLiéÀUnCercleSeDéplaceAvecSonLien()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Cercle(P, 0, 0, 20)
        Dialogue(Sub() Bouton(P, P.BoutonSymbole),
                 Sub(f) Privé(CType(f, CatalogueSymbole).Panneau.Controls(0), "PictureBox1_MouseDown", Nothing, Nothing))
        Clic(P, 60, 40)
        Clic(P, 20, 0)
        Touche(P, Keys.Enter)
        Assert.IsType(Of Symbole)(Géométrie(2))
        Menu(P.MnuDéplacement, P.MnuDéplacementTranslation)
        Clic(P, 100, 100)
        Clic(P, 110, 100, Sub(f) CType(f, EditeurHV).PositionHorizontale = 10)
        Clic(P, 60, 40)
        Dim S As Symbole = Géométrie(Géométrie.Count)
        Proche(70, S.Position.X)
        Dim Lien As Cercle = S.LienRéférent(3)
        Proche(10, SurPlanche(P, Lien.Centre.Coor).X)
    End Sub

    <Fact>
    Public Sub UnSymboleSeRepèreÀUneEchelleAutreQueUn()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dialogue(Sub() P.MnuPlancheEchelle.PerformClick(), Sub(f) CType(f, EditeurEchelle).Echelle = 0.1)
        Dialogue(Sub() Bouton(P, P.BoutonSymbole),
                 Sub(f) Privé(CType(f, CatalogueSymbole).Panneau.Controls(0), "PictureBox1_MouseDown", Nothing, Nothing))
        Clic(P, 300, 300)
        Touche(P, Keys.Enter)
        ' The symbol spans ±4 mm on paper, ±40 at 1/10: a click 30 away still picks it.
        Menu(P.MnuAffichage, P.MnuAffichageEffacer)
        Clic(P, 330, 300)
        Assert.False(CType(Géométrie(1), Symbole).Visible)
    End Sub

    ''' <summary>
    ''' Prints onto a page of points, as the printer stand-in's surface is.
    ''' </summary>
    Private Class VersImage
        Inherits Drawing.Printing.PrintController
        Public Image As New Bitmap(842, 595)
        Public Overrides Function OnStartPage(document As Drawing.Printing.PrintDocument, e As Drawing.Printing.PrintPageEventArgs) As Graphics
            Image.SetResolution(72, 72)
            Dim g As Graphics = Graphics.FromImage(Image)
            g.Clear(Color.White)
            Return g
        End Function
    End Class

    <Fact>
    Public Sub LeCartoucheImpriméResteDansSaBandeSousLeCadre()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dim Page As New VersImage
        P.Dessin1.PrintDocument1.PrintController = Page
        Dialogue(Sub() P.MnuSortieImprimante.PerformClick(), Nothing)
        Dim Noir = Function(x As Integer, y As Integer) Page.Image.GetPixel(x, y).GetBrightness < 0.5
        ' An A4 sheet with a 7 mm margin, printed from 0.2 mm: the band's top line at 186.2 mm.
        Dim Bande As Integer = CInt((210 - 2 * Marge + 0.2 - 10) * 72 / 25.4)
        Assert.All(Enumerable.Range(30, 470), Sub(x) Assert.True(Noir(x, Bande - 1) Or Noir(x, Bande) Or Noir(x, Bande + 1)))
        ' The scale and the title are written in the band, nothing above it.
        Assert.Contains(Enumerable.Range(Bande + 3, 20), Function(y) Noir(100, y) Or Noir(700, y))
        Assert.DoesNotContain(Enumerable.Range(5, Bande - 10), Function(y) Enumerable.Range(5, 750).Any(Function(x) Noir(x, y)))
    End Sub

    ''' <summary>
    ''' A sheet zoomed twice with + and panned with an arrow, then printed: the screen gets back
    ''' the view it had.
    ''' </summary>
    <Fact>
    Public Sub LImpressionRendLaVueÀLEcranTelleQuElleEtait()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dim D As Dessin = P.Dessin1
        Touche(P, Keys.Add)
        Touche(P, Keys.Add)
        Touche(P, Keys.Right)
        Dim Avant As Double() = {D.Zoom, D.H0, D.V0, D.dH, D.dV, D.EchEcran, D.RapportGlobal}
        D.PrintDocument1.PrintController = New VersImage
        Dialogue(Sub() P.MnuSortieImprimante.PerformClick(), Nothing)
        Assert.Equal(Avant, {D.Zoom, D.H0, D.V0, D.dH, D.dV, D.EchEcran, D.RapportGlobal})
    End Sub

    <Fact>
    Public Sub LeNombreDUneCoteVerticaleEstEcritDansSonEtiquette()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Droite(P, 0, 0, 60, 30)
        Bouton(P, P.BoutonCote)
        Clic(P, 0, 0)
        Clic(P, 60, 30)
        Sur(Sub() P.MnuCoteVerticale.PerformClick())
        Clic(P, 40, -30)
        Touche(P, Keys.Enter)
        Dim Image As New Bitmap(P.Dessin1.PictureBox1.Width, P.Dessin1.PictureBox1.Height)
        Sur(Sub()
                Dim g As Graphics = Graphics.FromImage(Image)
                g.Clear(Color.White)
                Privé(P.Dessin1, "DessineCote", Géométrie(2), g)
            End Sub)
        ' The label's white box, where the number is written turned a quarter turn.
        Dim Boîte As Rectangle = Etiquette
        Assert.True(Boîte.Height > Boîte.Width)
        Assert.Contains(Enumerable.Range(Boîte.Left, Boîte.Width), Function(x) Enumerable.Range(Boîte.Top, Boîte.Height).Any(Function(y) Image.GetPixel(x, y).GetBrightness < 0.5))
    End Sub
End Class
