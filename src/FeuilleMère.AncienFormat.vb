' Reads a drawing saved in the older "MiCôPlan 3" sequential file format and rebuilds it as a new
' Planche child window, with one writer and one reader for single points. LireMiCôPlan3 sets the
' paper and view, then reads seven count-prefixed sections in a fixed order: points, lines,
' circles, dimensions, ellipses, polyline curves and texts. Each entity is added to the shared
' Géométrie collection. The order of Input calls must match the file exactly, because one missed
' or extra field shifts every value read after it. ConvertisseurTrait maps the stored line style
' and width onto the current stroke constants, and LirePoint reads fields in the same order that
' EcrirePoint writes them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Color

Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

    Private Sub LireMiCôPlan3(ByVal FF As Integer)
        Dim PP As New Planche
        Dim NP As Byte
        Dim Ept As New Ellipse
        Dim nb As Integer
        PP.MdiParent = Me
        With PP.Dessin1
            ReDim .Matrice(2, 2)
            ' The fixed 3x3 matrix has exactly one nonzero cell per row, one of them negative, so
            ' it reorders the axes and flips one of them; circles and radius dimensions copy it
            ' later.
            .Matrice(0, 0) = 1 : .Matrice(1, 2) = -1 : .Matrice(2, 1) = 1
            .Profondeur = 0
            Input(FF, .LargeurPapier)
            ' The height follows the A-series ratio: a width of 297 gives 297 / 1.41421, about
            ' 210.01, which rounds to 210.
            .HauteurPapier = System.Math.Round(.LargeurPapier / System.Math.Sqrt(2))
            Espace = New StructureEspace
            Espace.Xmaxi = .LargeurPapier
            ' The Y range is centred on zero, and Z runs up to the paper height.
            Espace.Ymini = -.HauteurPapier / 2
            Espace.Ymaxi = .HauteurPapier / 2
            Espace.Zmaxi = .HauteurPapier
            .EchDessin = 1
            .Titre = "MiCôPlan 3"
        End With
        PP.Text = PP.Dessin1.Titre
        NuméroPlanche = 1
        PP.Tag = NuméroPlanche
        ' The font, arrow size and border flag follow the paper width in the file, and they must
        ' be read before the geometry sections.
        Police = LirePolice(FF)
        Input(FF, TailleDesFlèches)
        Input(FF, PP.Dessin1.VoirBordure)
        PP.Show()
        PP.AdaptEcran()
        With PP.Dessin1
            .H0 = 0
            .V0 = .Height
            .CentrageH = 0
            ' These values are computed after Show and AdaptEcran, so they use whatever Height the
            ' control has at that point; the vertical origin is placed at the bottom edge.
            .CentrageV = .V0 / .EchEcran
            .Encadrement()
        End With
        Géométrie = New Collection
        Input(FF, nb)
        Dim i As Integer
        For i = 1 To nb
            ' The file stores each plane point as two values, which become X and Z, with Y fixed
            ' at zero.
            Input(FF, Point1.X)
            Input(FF, Point1.Z)
            Point1.Y = 0
            Dim Coul As Integer
            Input(FF, Coul)
            Point1.Couleur = FromArgb(Coul)
            If Point1.Couleur.R = Point1.Couleur.G And Point1.Couleur.R = Point1.Couleur.B Then
            End If
            Point1.Visible = True
            Géométrie.Add(Point1)
        Next
        Point1 = New Point3D
        Input(FF, nb)
        Dim j As Integer
        For j = 1 To nb
            Input(FF, Droite1.Pt0.X)
            Input(FF, Droite1.Pt0.Z)
            Droite1.Pt0.Y = 0
            Input(FF, Droite1.Pt1.X)
            Input(FF, Droite1.Pt1.Z)
            Droite1.Pt1.Y = 0
            Input(FF, Droite1.u0)
            Input(FF, Droite1.u1)
            ' Origine and Extrémité are read while u0 and u1 still hold the file values. The
            ' parameters are then reset to 0 and 1, so the segment is described by its endpoints
            ' alone.
            Dim Pt0, Pt1 As Coordonnées
            Pt0 = Droite1.Origine.Coor
            Pt1 = Droite1.Extrémité.Coor
            Droite1.u0 = 0
            Droite1.u1 = 1
            Droite1.Pt0 = Pt0
            Droite1.Pt1 = Pt1
            Dim Coul As Integer
            Input(FF, Coul)
            Droite1.Couleur = FromArgb(Coul)
            If Droite1.Couleur.R = Droite1.Couleur.G And Droite1.Couleur.R = Droite1.Couleur.B Then
            End If
            LireStyle(FF, Droite1.Style)
            Input(FF, Droite1.Largeur)
            ' This call runs after LireStyle and the width are read, because it rewrites both.
            ConvertisseurTrait(Droite1)

            Droite1.Visible = True
            Géométrie.Add(Droite1)
        Next j
        Droite1 = New Droite(0, 1)
        Input(FF, nb)
        Dim k As Integer
        For k = 1 To nb
            Input(FF, Cercle1.Vecteur.X)
            Input(FF, Cercle1.Vecteur.Z)
            Cercle1.Vecteur.Y = 0
            Input(FF, Cercle1.Rayon)
            Input(FF, Cercle1.Alpha0)
            Input(FF, Cercle1.Alpha1)
            ' Both arc angles are negated on load, which reverses the direction in which angles
            ' run.
            Cercle1.Alpha0 = -Cercle1.Alpha0
            Cercle1.Alpha1 = -Cercle1.Alpha1
            Dim Coul As Integer
            Input(FF, Coul)
            Cercle1.Couleur = FromArgb(Coul)
            If Cercle1.Couleur.R = Cercle1.Couleur.G And Cercle1.Couleur.R = Cercle1.Couleur.B Then
            End If
            LireStyle(FF, Cercle1.Style)
            Input(FF, Cercle1.Largeur)
            ConvertisseurTrait(Cercle1)
            ReDim Cercle1.Matrice(2, 2)
            Dim r, c As Integer
            For r = 0 To 2
                For c = 0 To 2
                    Cercle1.Matrice(r, c) = PP.Dessin1.Matrice(r, c)
                Next
            Next

            Cercle1.Visible = True
            ' Validation runs only after the centre, radius, angles, matrix and style are all set.
            Cercle1.Valider(36)
            Géométrie.Add(Cercle1)
        Next k
        Cercle1 = New Cercle
        Input(FF, nb)
        Dim k1 As Integer
        For k1 = 1 To nb
            Cote1 = New Cote
            ' NP selects the dimension kind and with it the layout of the fields that follow.
            ' Kinds 2 and 3 both give CoteDroiteDroite but read the point and the line in opposite
            ' order. For any NP outside 1 to 6, no type is set and only the common trailing fields
            ' are read. Dimension coordinates go into X and Y, unlike the X and Z used for points
            ' and lines.
            Input(FF, NP)
            Select Case NP
                Case 1
                    Cote1.Type = TypeCote.CoteSegment
                    Input(FF, Cote1.PointA.X)
                    Input(FF, Cote1.PointA.Y)
                    Input(FF, Cote1.PointB.X)
                    Input(FF, Cote1.PointB.Y)
                Case 2
                    Cote1.Type = TypeCote.CoteDroiteDroite
                    Input(FF, Cote1.PointA.X)
                    Input(FF, Cote1.PointA.Y)
                    Input(FF, Cote1.DroiteA.Pt0.X)
                    Input(FF, Cote1.DroiteA.Pt0.Y)
                    Input(FF, Cote1.DroiteA.Pt1.X)
                    Input(FF, Cote1.DroiteA.Pt1.Y)
                    Input(FF, Cote1.DroiteA.u0)
                    Input(FF, Cote1.DroiteA.u1)
                Case 3
                    Cote1.Type = TypeCote.CoteDroiteDroite
                    Input(FF, Cote1.DroiteA.Pt0.X)
                    Input(FF, Cote1.DroiteA.Pt0.Y)
                    Input(FF, Cote1.DroiteA.Pt1.X)
                    Input(FF, Cote1.DroiteA.Pt1.Y)
                    Input(FF, Cote1.DroiteA.u0)
                    Input(FF, Cote1.DroiteA.u1)
                    Input(FF, Cote1.PointA.X)
                    Input(FF, Cote1.PointA.Y)
                Case 4
                    Input(FF, Cote1.DroiteA.Pt0.X)
                    Input(FF, Cote1.DroiteA.Pt0.Y)
                    Input(FF, Cote1.DroiteA.Pt1.X)
                    Input(FF, Cote1.DroiteA.Pt1.Y)
                    Input(FF, Cote1.DroiteA.u0)
                    Input(FF, Cote1.DroiteA.u1)
                    Input(FF, Cote1.PointA.X)
                    Input(FF, Cote1.PointA.Y)

                    Input(FF, Cote1.DroiteB.Pt0.X)
                    Input(FF, Cote1.DroiteB.Pt0.Y)
                    Input(FF, Cote1.DroiteB.Pt1.X)
                    Input(FF, Cote1.DroiteB.Pt1.Y)
                    Input(FF, Cote1.DroiteB.u0)
                    Input(FF, Cote1.DroiteB.u1)
                    Input(FF, Cote1.PointB.X)
                    Input(FF, Cote1.PointB.Y)
                    ' Kind 4 derives its type from the absolute slopes of the two lines, and a
                    ' vertical line counts as Double.MaxValue. For example, lines (0,0)-(2,1) and
                    ' (0,3)-(4,1) both give 0.5, so the dimension is CoteParallèle; two vertical
                    ' lines also differ by zero. Because absolute values are compared, slopes of 1
                    ' and -1 are also treated as parallel.
                    Dim dx1, dx2, dy1, dy2, pente1, pente2 As Double
                    dx1 = Cote1.DroiteA.Pt1.X - Cote1.DroiteA.Pt0.X
                    dx2 = Cote1.DroiteB.Pt1.X - Cote1.DroiteB.Pt0.X
                    dy1 = Cote1.DroiteA.Pt1.Y - Cote1.DroiteA.Pt0.Y
                    dy2 = Cote1.DroiteB.Pt1.Y - Cote1.DroiteB.Pt0.Y
                    If dx1 <> 0 Then pente1 = Math.Abs(dy1 / dx1) Else pente1 = Double.MaxValue
                    If dx2 <> 0 Then pente2 = Math.Abs(dy2 / dx2) Else pente2 = Double.MaxValue
                    'Le cas droite horizontale ou verticale
                    If Math.Abs(pente1 - pente2) < 0.0001 Then
                        Cote1.Type = TypeCote.CoteParallèle
                    Else
                        Cote1.Type = TypeCote.CoteIntersection
                    End If
                Case 5
                    Cote1.Type = TypeCote.CoteRayonD
                    Input(FF, Cote1.Cercle.Vecteur.X)
                    Input(FF, Cote1.Cercle.Vecteur.Y)
                    Input(FF, Cote1.Cercle.Rayon)
                    ' A radius dimension of kind 5 has no stored angles, so its circle is set to a
                    ' full turn from 0 to 2π.
                    Cote1.Cercle.Alpha0 = 0
                    Cote1.Cercle.Alpha1 = 2 * Math.PI
                    ReDim Cote1.Cercle.Matrice(2, 2)
                    Dim r, c As Integer
                    For r = 0 To 2
                        For c = 0 To 2
                            Cote1.Cercle.Matrice(r, c) = PP.Dessin1.Matrice(r, c)
                        Next
                    Next
                Case 6
                    Cote1.Type = TypeCote.CoteRayonA
                    Input(FF, Cote1.Cercle.Vecteur.X)
                    Input(FF, Cote1.Cercle.Vecteur.Y)
                    Input(FF, Cote1.Cercle.Rayon)
                    Input(FF, Cote1.Cercle.Alpha0)
                    Input(FF, Cote1.Cercle.Alpha1)
                    ReDim Cote1.Cercle.Matrice(2, 2)
                    Dim r, c As Integer
                    For r = 0 To 2
                        For c = 0 To 2
                            Cote1.Cercle.Matrice(r, c) = PP.Dessin1.Matrice(r, c)
                        Next
                    Next
            End Select
            ' Every kind, including an unrecognised NP, ends with the dimension position, the text
            ' position, the text and the colour.
            Input(FF, Cote1.PointCote.X)
            Input(FF, Cote1.PointCote.Y)
            Input(FF, Cote1.PointTexte.X)
            Input(FF, Cote1.PointTexte.Y)
            Input(FF, Cote1.Text)
            Dim Coul As Integer
            Input(FF, Coul)
            Cote1.Couleur = FromArgb(Coul)
            Cote1.Visible = True
            ' The dimension is tied to the sheet through its Tag and takes the arrow size and font
            ' read at the top of the file.
            Cote1.Tag = PP.Tag
            Cote1.TailleDesFlèches = TailleDesFlèches
            Cote1.Police = Police
            Cote1.Format = FormatCote
            Géométrie.Add(Cote1)
        Next
        Cote1 = New Cote
        Input(FF, nb)
        For k1 = 1 To nb
            ' The same Ellipse instance is refilled on each pass, and only its Courbe is added to
            ' the collection.
            With Ept
                Input(FF, .XCentre)
                Input(FF, .YCentre)
                Input(FF, .Orientation)
                Input(FF, .Rapport)
                Input(FF, .Rayon)
                Input(FF, .u0)
                Input(FF, .u1)
                Dim Coul As Integer
                Input(FF, Coul)
                .Couleur = FromArgb(Coul)
                LireStyle(FF, .Style)
                Input(FF, .Largeur)
                ConvertisseurTrait(Ept)

                Géométrie.Add(Ept.Courbe)
            End With
        Next
        Input(FF, nb)
        For k1 = 1 To nb
            ' A new CourbeLT is made for each curve, and each stored pair (x, y) is placed at (x,
            ' 0, y).
            Dim gb As New CourbeLT(New Collection)

            Dim lp, i1 As Integer
            Dim x, y As Double
            Input(FF, lp)
            For i1 = 1 To lp
                Input(FF, x) : Input(FF, y)
                gb.Lieu.Add(New Coordonnées(x, 0, y))
            Next
            Dim Coul As Integer
            Input(FF, Coul)
            gb.Couleur = FromArgb(Coul)
            LireStyle(FF, gb.Style)
            Input(FF, gb.Largeur)
            ' Tangents are computed and the curve is validated after all points are read, before
            ' the stroke conversion runs.
            gb.Tangenter(Nothing)
            gb.Valider()
            gb.Visible = True
            ConvertisseurTrait(gb)

            Géométrie.Add(gb)

        Next
        Input(FF, nb)
        Dim t As New Texte
        Dim l1 As Integer
        ' Every text is placed on sheet 1 with alignment 0, and its font is read inline from the
        ' file.
        For l1 = 1 To nb
            Input(FF, t.Chaine)
            Dim Coul As Integer
            Input(FF, Coul)
            t.Couleur = FromArgb(Coul)
            t.Police = LirePolice(FF)
            Input(FF, t.Position.X)
            Input(FF, t.Position.Y)
            t.Visible = True
            t.Tag = 1
            t.Alignement = 0
            Géométrie.Add(t)
        Next


        'Dans cette fonction (désormais obsolète), il n'y a pas de matrice et les
        'Cercles sont stockées autrement que dans le module géométrique.
        'Les fonctions qui sont appelées par cette routine ont pour argument FF,
        'l'adresse du 'Fil' à lire.
        'Ces fonctions qui ont été oubliées lors de la refonte
        'de l'objet demeurent valables, mais n'ont pas de correspondance
        'dans le code actuel, elles ne sont donc pas appelées.
        Traçabilité = New Collection
        PetitPoucet()
    End Sub
    ''' <summary>
    ''' Entité is late-bound (Option Strict Off), so any object that exposes Style and Largeur can
    ''' be passed. With no saved style, the width alone picks the stroke: a width of 2 gives
    ''' EpaisseurTraitFort, and a width of 1 or less gives EpaisseurTraitFin. A saved style with an
    ''' upper bound of 3 becomes StyleMixte at the thin width, and an upper bound of 1 becomes
    ''' StylePointillé at the medium width. Any other bound leaves the style and width as read.
    ''' </summary>
    Private Sub ConvertisseurTrait(ByRef Entité As Object)
        With Entité
            If .Style Is Nothing Then 'Veut dire qu'aucun trait n'avait été sauvegardé
                If .Largeur > 1 Then
                    .Largeur = EpaisseurTraitFort
                Else
                    .Largeur = EpaisseurTraitFin
                End If

            Else 'Le trait est sauvegardé
                If UBound(.Style) = 3 Then 'Style mixte
                    .Style = StyleMixte
                    .Largeur = EpaisseurTraitFin
                ElseIf UBound(.Style) = 1 Then
                    'Style point ou pointillé
                    .Style = StylePointillé
                    .Largeur = EpaisseurTraitMoyen
                End If

            End If
        End With
    End Sub
    ''' <summary>
    ''' The fields are written as the coordinates, ARGB colour, style and visibility, in the exact
    ''' order that LirePoint reads them back.
    ''' </summary>
    Private Sub EcrirePoint(ByVal FF As Integer, ByVal Pt As Point3D)
        With Pt
            Write(FF, .Coor.X)
            Write(FF, .Coor.Y)
            Write(FF, .Coor.Z)
            Write(FF, .Couleur.ToArgb)
            EcrireStyle(FF, .Style)
            Write(FF, .Visible)
        End With
    End Sub


    Private Function LirePoint(ByVal FF As Integer) As Point3D
        Dim P As New Point3D(0, 0, 0)
        With P
            ' The coordinates are read directly into X, Y and Z, the same three values that
            ' EcrirePoint writes from Coor.
            Input(FF, .X)
            Input(FF, .Y)
            Input(FF, .Z)
            Dim Coul As Integer
            Input(FF, Coul)
            .Couleur = FromArgb(Coul)
            ' When the stored integer equals this specific value, the named colour Black replaces
            ' the colour built by FromArgb.
            If Coul = -16777216 Then .Couleur = Black
            LireStyle(FF, .Style)
            Input(FF, .Visible)
        End With
        Return P
    End Function

End Class
