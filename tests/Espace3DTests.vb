Imports System.Linq
Imports System.Reflection

''' <summary>
''' The 3D window's mended rules: a click ray picks lines, Iso U / Iso V, Recadrer, the perspective
''' view's turn, and repainting of the views.
''' </summary>
<Collection("Programme")>
Public Class Espace3DTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit disposes the test class after each test, passed or failed, so FinRéponses runs after
    ''' every test of this class.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        FinRéponses()
    End Sub
    <Fact>
    Public Sub UnClicSurUneDroitePrendSonMilieu()
        ' The line runs from (0, 0, 0) to (40, 20, 0), so its middle is (20, 10, 0). The click at
        ' (10, 5, 0) lies on the line a quarter of the way along, not at its middle, yet the
        ' middle is still the point expected.
        Dim F As QuatreVues = Ouvrir()
        Dim Points As New List(Of Point3D)
        Sur(Sub()
                Géométrie.Add(Ligne(0, 0, 0, 40, 20, 0))
                F.MnuPointMilieu.PerformClick()
                ClicVue(F.VueD, 10, 5, 0)
                Points = Éléments(Of Point3D)()
            End Sub)
        Assert.Single(Points)
        Assert.Equal(20, Points(0).X, 6)
        Assert.Equal(10, Points(0).Y, 6)
    End Sub

    <Fact>
    Public Sub IsoUEtIsoVAjoutentUneCourbeDeLaSurface()
        Dim F As QuatreVues = Ouvrir()
        Dim Courbes As New List(Of CourbeLT)
        Sur(Sub()
                Géométrie.Add(Nappe())
                F.MnuCourbeIsoU.PerformClick()
                Répondre(Valeur(0.5))
                ClicVue(F.VueD, 0, 0, 0)
                F.MnuCourbeIsoV.PerformClick()
                Répondre(Valeur(0.25))
                ClicVue(F.VueD, 40, 40, 0)
                Courbes = Éléments(Of CourbeLT)()
            End Sub)
        ' Joining with "|" puts every message the jobs raised into the failure text, and the empty
        ' string means none was raised.
        Assert.Equal("", String.Join("|", Messages))
        ' One curve is added for Iso U at 0.5 and one for Iso V at 0.25, each on the surface
        ' clicked afterwards.
        Assert.Equal(2, Courbes.Count)
    End Sub

    <Fact>
    Public Sub RecadrerPlaceLesVuesAuPointeurSousLaBarreDOutils()
        Dim F As QuatreVues = Ouvrir()
        Dim Bords As New List(Of Integer)
        Sur(Sub()
                ' Cursor.Position takes screen coordinates, so the point (300, 250) in the form's
                ' client area is converted first.
                Cursor.Position = F.PointToScreen(New Point(300, 250))
                F.MnuAffichageRecadrer.PerformClick()
                ClicVue(F.VueF, 0, 0, 0)
                ' Four gaps, each zero when the views touch: VueF meets the toolbar, VueD starts
                ' where VueF ends, VueD reaches the bottom of the client area, and VueP starts
                ' where VueG ends.
                Bords.AddRange({F.VueF.Top - F.BarreOutils.Height, F.VueD.Top - F.VueF.Bottom, F.VueD.Bottom - F.ClientSize.Height, F.VueP.Top - F.VueG.Bottom})
            End Sub)
        Assert.Equal({0, 0, 0, 0}, Bords)
    End Sub

    <Fact>
    Public Sub GlisserEnPerspectiveTourneAutourDeSonAxeVertical()
        Dim F As QuatreVues = Ouvrir()
        Dim Haut As Coordonnées
        Sur(Sub()
                Dim V As Vue = F.VueP
                ' Direction of space drawn upward in the perspective view.
                Dim Vertical As Coordonnées = Replace(New Coordonnées(0, 1, 0), V.Matrice)
                ' Shift is held through the press and the drag and released afterwards, so the
                ' steps that follow do not see it held.
                F.Shift = True
                ' The mouse handlers are private and are reached through reflection; if one is
                ' renamed, GetMethod returns Nothing and Invoke throws.
                Dim Glisser As MethodInfo = GetType(Vue).GetMethod("PictureBox1_MouseMove", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim Presser As MethodInfo = GetType(Vue).GetMethod("PictureBox1_MouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' A middle-button press at (100, 100), then a move to (160, 100): 60 pixels to the
                ' right and none up or down.
                Presser.Invoke(V, {V.PictureBox1, New MouseEventArgs(MouseButtons.Middle, 1, 100, 100, 0)})
                Glisser.Invoke(V, {V.PictureBox1, New MouseEventArgs(MouseButtons.Middle, 0, 160, 100, 0)})
                F.Shift = False
                Haut = Déplace(Vertical, V.Matrice)
            End Sub)
        ' A sideways drag turns about the view's own vertical, which stays drawn upward.
        Assert.Equal(0, Haut.X, 6)
        Assert.Equal(1, Haut.Y, 6)
    End Sub

    <Fact>
    Public Sub UnNouvelElementEstDessinéDansLesQuatreVues()
        Dim F As QuatreVues = Ouvrir()
        Dim Peintes As New HashSet(Of Vue)
        Sur(Sub()
                Géométrie.Add(Ligne(0, 0, 0, 40, 20, 0))
                F.MnuPointExtrémité.PerformClick()
                For Each V As Vue In {F.VueF, F.VueG, F.VueD, F.VueP}
                    ' A For Each variable declared in the loop is new on each pass, so each
                    ' handler adds its own view. The handlers are attached after the menu click,
                    ' so only paints that come later are counted.
                    AddHandler V.PictureBox1.Paint, Sub() Peintes.Add(V)
                Next
                ClicVue(F.VueD, 0, 0, 0)
            End Sub)
        ' The HashSet counts each view once however often it repaints, so 4 means every view
        ' painted at least once.
        Assert.Equal(4, Peintes.Count)
    End Sub

    <Fact>
    Public Sub OuvertSurUnePlancheMaximiséeLesVuesRemplissentLaFenêtre()
        ToutFermer()
        NouvellePlanche()
        ' F is set in the first Sur and read in the second; Application.DoEvents there handles the
        ' waiting messages before the edges are measured.
        Dim F As QuatreVues = Nothing
        Sur(Sub()
                Fmère.MnuFenêtreEspace3D.PerformClick()
                F = Fmère.MdiChildren.OfType(Of QuatreVues).First
            End Sub)
        Dim Bords As New List(Of Integer)
        Sur(Sub()
                Application.DoEvents()
                ' Both gaps are zero when VueG reaches the right edge of the client area and VueD
                ' reaches its bottom.
                Bords.AddRange({F.VueG.Right - F.ClientSize.Width, F.VueD.Bottom - F.ClientSize.Height})
            End Sub)
        Assert.Equal({0, 0}, Bords)
    End Sub
End Class
