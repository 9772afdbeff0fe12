' Builds, in drawing units, the printed page's border and its decorations, and then the optional
' background grid. Encadrement fills Bordure with the four sides of the margin frame, a band line
' near the bottom, and a small symbol of lines and two circles, then empties Grille. Grillager
' rebuilds Grille as evenly spaced vertical and horizontal lines inside that same frame. Both turn
' paper measurements into drawing coordinates the same way, by subtracting the centring offsets
' and dividing by EchDessin, so the grid lines up with the border.
Option Strict Off
Option Explicit On

Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

    'centrage et taille de la page imprimée

    Public Sub Encadrement()
        Dim Droit As Droite
        Dim Cercle As Cercle
        'Encadrement
        Bordure = New Collection
        Droit = New Droite(0, 1)
        Cercle = New Cercle(0, 2 * Math.PI)
        ' A zero scale is forced to 1 so that the divisions below cannot divide by zero.
        If EchDessin = 0 Then EchDessin = 1
        ' From here on, any runtime error skips its line, so a failed assignment leaves that
        ' coordinate as it was instead of stopping the build.
        On Error Resume Next
        ' Y grows upward: the top edge is at (CentrageV - Marge) and the bottom edge is at (Marge
        ' + CentrageV - HauteurPapier). For example, with Marge 10, centring 0, a 297 by 210 page
        ' and a scale of 1, the frame runs from x 10 to 287 and from y -200 to -10.
        Droit.Pt0.X = (Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (CentrageV - Marge) / EchDessin
        Droit.Pt1.X = (Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Visible = True
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (LargeurPapier - (Marge + CentrageH)) / EchDessin
        Droit.Pt1.Y = (Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Visible = True
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (LargeurPapier - (Marge + CentrageH)) / EchDessin
        Droit.Pt0.Y = (Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (LargeurPapier - (Marge + CentrageH)) / EchDessin
        Droit.Pt1.Y = (CentrageV - Marge) / EchDessin
        Droit.Visible = True
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (LargeurPapier - (Marge + CentrageH)) / EchDessin
        Droit.Pt0.Y = (CentrageV - Marge) / EchDessin
        Droit.Pt1.X = (Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (CentrageV - Marge) / EchDessin
        Droit.Visible = True
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        ' This horizontal line runs across the full frame 10 units above its bottom edge; the grid
        ' starts above it.
        Droit.Pt0.X = (LargeurPapier - (Marge + CentrageH)) / EchDessin
        Droit.Pt0.Y = (10 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (10 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Visible = True
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        ' The symbol is placed from the frame's bottom-left corner: a horizontal line at height 5
        ' and a vertical line at x 15 cross at the centre of the circles added below.
        Droit.Pt0.X = (2 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (5 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (20 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (5 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (15 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (1 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (15 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (9 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        'drapeau de vue de face
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (10 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (2 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (10 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (8 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (4 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (3 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (4 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (7 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (10 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (2 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (4 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (3 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        Droit = New Droite(0, 1)
        Droit.Pt0.X = (10 + Marge - CentrageH) / EchDessin
        Droit.Pt0.Y = (8 + Marge + CentrageV - HauteurPapier) / EchDessin
        Droit.Pt1.X = (4 + Marge - CentrageH) / EchDessin
        Droit.Pt1.Y = (7 + Marge + CentrageV - HauteurPapier) / EchDessin
        Bordure.Add(Droit)
        ' Two circles of radius 2 and 3, scaled, are centred on that crossing point.
        Cercle.Vecteur = New Vecteur((15 + Marge - CentrageH) / EchDessin, (5 + Marge + CentrageV - HauteurPapier) / EchDessin, 0)
        Cercle.Rayon = 2 / EchDessin
        Bordure.Add(Cercle)
        Cercle.Rayon = 3 / EchDessin
        Bordure.Add(Cercle)
        ' The old grid is dropped because the frame may have moved; call Grillager again to
        ' rebuild it.
        Grille = New Collection
    End Sub

    Public Sub Grillager()
        On Error Resume Next
        ' If no spacing is set, a default is used: 5 times the width divided by 297, rounded. A
        ' width of 297 or 420 gives 5, 594 gives 10, and each is then divided by the scale.
        If EcartementDeGrille = 0 Then EcartementDeGrille = 5 * Math.Round(LargeurPapier / 297) / EchDessin
        Grille = New Microsoft.VisualBasic.Collection
        Dim Droit As New Droite(0, 1)
        'verticales
        Dim x0 As Double
        x0 = (Marge - CentrageH) / EchDessin
        ' This snaps to the first multiple of the spacing strictly inside the left edge. For
        ' example, a left edge of -12 with spacing 5 gives -10, and an edge of exactly -10 gives
        ' -5.
        x0 = EcartementDeGrille * Int(x0 / EcartementDeGrille) + EcartementDeGrille
        ' Vertical lines reach from the band line up to the top edge at depth Profondeur.
        For x As Double = x0 To (LargeurPapier - (Marge + CentrageH)) / EchDessin Step EcartementDeGrille
            Droit.Pt0 = New Coordonnées(x, (10 + Marge + CentrageV - HauteurPapier) / EchDessin, Profondeur)
            Droit.Pt1 = New Coordonnées(x, (CentrageV - Marge) / EchDessin, Profondeur)
            Grille.Add(Droit)
        Next
        'horizontales
        x0 = (10 + Marge + CentrageV - HauteurPapier) / EchDessin
        ' Horizontal lines start at the first multiple above the band line and span the full frame
        ' width.
        x0 = EcartementDeGrille * Int(x0 / EcartementDeGrille) + EcartementDeGrille
        For y As Double = x0 To (CentrageV - Marge) / EchDessin Step EcartementDeGrille
            Droit.Pt0 = New Coordonnées((Marge - CentrageH) / EchDessin, y, Profondeur)
            Droit.Pt1 = New Coordonnées((LargeurPapier - (Marge + CentrageH)) / EchDessin, y, Profondeur)
            Grille.Add(Droit)
        Next

    End Sub
End Class
