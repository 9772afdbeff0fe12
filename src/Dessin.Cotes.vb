' Draws the dimension annotations of the Dessin control onto a Graphics surface. DessineCote picks
' a construction from the dimension type and builds temporary Droite, Vecteur and Cercle objects
' in drawing coordinates. It then hands them to DessineSegment, DessineArc, DessineFlèche and
' DessineTexte. The control's Zoom and EchEcran set the line width, and TailleDesPoints and
' EchDessin set how far extension lines overshoot, so these must be set before drawing. The
' routine creates one pen and disposes of it at the end, while arrows and text receive only the
' colour.
Imports System.Math
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Information
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text

Partial Public Class Dessin
    Inherits UserControl
#Region "Sous-programmes privés"
    ''' <summary>
    ''' Draws one dimension according to Cte.Type: the dimension line, its extension lines, arrows
    ''' and the label. Cases 31, 32, 41 and 42 are matched by their TypeCote name, and 33, which has none, by number.
    ''' </summary>
    Private Sub DessineCote(ByVal Cte As ModuleGéométrie.Cote, ByVal Graphique As System.Drawing.Graphics)
        ' DPerp is reused: in the linear cases it is the dimension line, and in the angular cases
        ' it is a scratch extension segment, with its points and bounds set again before each use.
        Dim DPerp As New Droite(0, 1)
        Dim VectPerp As New Vecteur
        Dim VectProd As Vecteur 'produit vectoriel
        Dim VectB As New Vecteur 'vecteur directeur de la droite support du coté
        Dim Atteinte1 As New Droite(0, 1) 'segment d’atteinte du premier point
        Dim Atteinte2 As New Droite(0, 1) 'segment d’atteinte du second point
        Dim VectTexte As New Vecteur
        Dim Att1 As New Droite(0, 1)
        ' ArcCote is only used by the two angular cases, which set its centre, radius and angle
        ' limits before drawing it.
        Dim ArcCote As New ModuleGéométrie.Cercle(0, 2 * PI)
        Dim u As Double
        Dim Centre As Point3D
        Dim Couleur As Color
        Dim Style As New Pen(Cte.Couleur)
        ' While this is in force, an error in any statement is skipped and execution resumes at
        ' the next one, so a dimension may come out partly drawn instead of raising.
        On Error Resume Next
        ' An unset colour falls back to the global default; because it is written into Cte, the
        ' arrows and text drawn below get the same default.
        If Cte.Couleur.Equals(Color.Empty) Then Cte.Couleur = ModuleGlobal.CouleurParDéfaut
        'définition des couleurs préférentielles des traits de cote
        Couleur = System.Drawing.Color.FromArgb(Cte.Couleur.R / 4 + 191, Cte.Couleur.G / 4 + 191, Cte.Couleur.B / 4 + 191)
        Couleur = Cte.Couleur
        'Style
        Style.DashStyle = Drawing2D.DashStyle.Solid
        ' The pen was built at its declaration from the colour as it was before the default
        ' substitution, so its colour is assigned again here.
        Style.Color = Couleur
        ' Pen width grows with both Zoom and EchEcran; for example Zoom 2 and EchEcran 5 give a
        ' width of 1.
        Style.Width = 0.1 * Zoom * EchEcran
        Select Case Cte.Type
            Case IdCote.absolue
                ' VectB runs from A to B and VectTexte from A to the label; the sign of the Z of
                ' their cross product tells which side of AB the label lies on.
                VectB.X = Cte.PointB.X - Cte.PointA.X
                VectB.Y = Cte.PointB.Y - Cte.PointA.Y
                VectTexte.X = Cte.PointTexte.X - Cte.PointA.X
                VectTexte.Y = Cte.PointTexte.Y - Cte.PointA.Y
                ' vecteur normal à la droite support de la cote
                VectProd = ProdVect(VectB, VectTexte)
                ' Turning VectB a quarter turn, signed by that cross product, gives a normal
                ' pointing toward the label. Example: A (0,0), B (10,0), label (5,3): VectB
                ' (10,0), VectTexte (5,3), Z = 10·3 − 0·5 = 30, sign 1, normal (0,10). A label
                ' exactly on AB gives sign 0 and a zero normal, so there is no offset.
                VectPerp.X = -VectB.Y * Sign(VectProd.Z)
                VectPerp.Y = VectB.X * Sign(VectProd.Z)
                DPerp.Pt0 = Cte.PointA.Coor
                DPerp.Pt1 = Cte.PointB.Coor
                ' The normal is rescaled to the label's distance from line AB; in the example it
                ' becomes (0,3), so the shifted line runs from (0,3) to (10,3).
                VectPerp.Longueur = DistPD(Cte.PointTexte.Coor, DPerp)
                ' droite support de la cote
                DPerp.Pt0.X += VectPerp.X
                DPerp.Pt0.Y += VectPerp.Y
                DPerp.Pt1.X += VectPerp.X
                DPerp.Pt1.Y += VectPerp.Y
                DPerp.u0 = 0
                DPerp.u1 = 1
                ' Upoint gives the label's parameter along the shifted line, where Pt0 sits at 0
                ' and Pt1 at 1; a label outside that range widens the bounds so the drawn segment
                ' reaches it. A label at (15,3) gives u = 1.5, so u1 becomes 1.5.
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                DessineSegment(DPerp, Graphique, Style)
                'Traits d'atteinte
                VectB = New Vecteur(Cte.PointA, New Point3D(DPerp.Pt0))
                VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte1.Pt0 = Cte.PointA.Coor
                Atteinte1.Pt1.X = Atteinte1.Pt0.X + VectB.X
                Atteinte1.Pt1.Y = Atteinte1.Pt0.Y + VectB.Y
                Atteinte1.u0 = 0
                Atteinte1.u1 = 1
                DessineSegment(Atteinte1, Graphique, Style)
                VectTexte = New Vecteur(Cte.PointB.Coor, DPerp.Pt1)
                VectTexte.Longueur = VectTexte.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte2.Pt0 = Cte.PointB.Coor
                Atteinte2.Pt1.X = Atteinte2.Pt0.X + VectTexte.X
                Atteinte2.Pt1.Y = Atteinte2.Pt0.Y + VectTexte.Y
                Atteinte2.u0 = 0
                Atteinte2.u1 = 1
                DessineSegment(Atteinte2, Graphique, Style)
                ' Arrowheads follow DPerp including any widening toward the label; every case
                ' except CoteRayonA passes 2 as the last argument.
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    ' Without custom text, the measured value is divided by Unité and formatted
                    ' with Cte.Format; for example Valeur 25, Unité 10 and Format "0.0" give
                    ' "2.5".
                    DessineTexte(Format(Cte.Valeur / Unité, Cte.Format), "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case IdCote.Abscisse
                ' The dimension line is horizontal at the label's Y and spans from A's X to B's X,
                ' whatever the Y values of A and B.
                DPerp.Pt0.X = Cte.PointA.X
                DPerp.Pt0.Y = Cte.PointTexte.Y
                DPerp.Pt1.X = Cte.PointB.X
                DPerp.Pt1.Y = Cte.PointTexte.Y
                DPerp.u0 = 0
                DPerp.u1 = 1
                ' droite support de la cote
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                DessineSegment(DPerp, Graphique, Style)
                'Traits d'atteinte
                VectB = New Vecteur(Cte.PointA, New Point3D(DPerp.Pt0))
                VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte1.Pt0 = Cte.PointA.Coor
                Atteinte1.Pt1.X = Atteinte1.Pt0.X
                Atteinte1.Pt1.Y = Atteinte1.Pt0.Y + VectB.Y
                Atteinte1.u0 = 0
                Atteinte1.u1 = 1
                DessineSegment(Atteinte1, Graphique, Style)
                VectTexte = New Vecteur(Cte.PointB.Coor, DPerp.Pt1)
                VectTexte.Longueur = VectTexte.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte2.Pt0 = Cte.PointB.Coor
                Atteinte2.Pt1.X = Atteinte2.Pt0.X
                Atteinte2.Pt1.Y = Atteinte2.Pt0.Y + VectTexte.Y
                Atteinte2.u0 = 0
                Atteinte2.u1 = 1
                DessineSegment(Atteinte2, Graphique, Style)
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    DessineTexte(Format(Cte.Valeur / Unité, Cte.Format), "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case IdCote.ordonnée
                ' The dimension line is vertical at the label's X, spanning A's Y to B's Y, with
                ' horizontal extension lines; every label here passes True as DessineTexte's
                ' eighth argument where the other cases pass False.
                DPerp.Pt0.X = Cte.PointTexte.X
                DPerp.Pt0.Y = Cte.PointA.Y
                DPerp.Pt1.X = Cte.PointTexte.X
                DPerp.Pt1.Y = Cte.PointB.Y
                DPerp.u0 = 0
                DPerp.u1 = 1
                ' droite support de la cote
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                DessineSegment(DPerp, Graphique, Style)
                'Traits d'atteinte
                VectB = New Vecteur(Cte.PointA, New Point3D(DPerp.Pt0))
                VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte1.Pt0 = Cte.PointA.Coor
                ' Pt0 shares A's Y, so VectB is horizontal and only its X is applied.
                Atteinte1.Pt1.X = Atteinte1.Pt0.X + VectB.X
                Atteinte1.Pt1.Y = Atteinte1.Pt0.Y
                Atteinte1.u0 = 0
                Atteinte1.u1 = 1
                DessineSegment(Atteinte1, Graphique, Style)
                VectTexte = New Vecteur(Cte.PointB.Coor, DPerp.Pt1)
                VectTexte.Longueur = VectTexte.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte2.Pt0 = Cte.PointB.Coor
                Atteinte2.Pt1.X = Atteinte2.Pt0.X + VectTexte.X
                Atteinte2.Pt1.Y = Atteinte2.Pt0.Y
                Atteinte2.u0 = 0
                Atteinte2.u1 = 1
                DessineSegment(Atteinte2, Graphique, Style)
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, True, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, True, False)
                    End If
                Else
                    DessineTexte(Format(Cte.Valeur / Unité, Cte.Format), "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, True, False)
                End If
            Case IdCote.Rayon 'Rayon intérieur
                ' The measured span goes from the point of DroiteA at PointA's parameter to PointA
                ' itself; the offset toward the label then follows the same cross-product rule as
                ' the first case.
                DPerp.Pt0 = Cte.DroiteA(Cte.DroiteA.Upoint(Cte.PointA.Coor))
                DPerp.Pt1 = Cte.PointA.Coor
                VectB = New Vecteur(DPerp.Pt0, DPerp.Pt1)
                VectTexte = New Vecteur(DPerp.Pt0, Cte.PointTexte.Coor)
                VectProd = ProdVect(VectB, VectTexte)
                VectPerp.X = -VectB.Y * Sign(VectProd.Z)
                VectPerp.Y = VectB.X * Sign(VectProd.Z)
                VectPerp.Longueur = DistPD(Cte.PointTexte.Coor, DPerp)
                DPerp.Pt0.X += VectPerp.X
                DPerp.Pt0.Y += VectPerp.Y
                DPerp.Pt1.X += VectPerp.X
                DPerp.Pt1.Y += VectPerp.Y
                DPerp.u0 = 0
                DPerp.u1 = 1
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                ' droite support de la cote
                DessineSegment(DPerp, Graphique, Style)
                'Traits d'atteinte
                u = Cte.DroiteA.Upoint(Cte.PointTexte.Coor)
                If u > Cte.DroiteA.u1 Then Atteinte1.Pt0 = Cte.DroiteA(Cte.DroiteA.u1)
                If u < Cte.DroiteA.u0 Then Atteinte1.Pt0 = Cte.DroiteA(Cte.DroiteA.u0)
                If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                    VectB = New Vecteur(Atteinte1.Pt0, DPerp.Pt0)
                    VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                    Atteinte1.Pt1.X = Atteinte1.Pt0.X + VectB.X
                    Atteinte1.Pt1.Y = Atteinte1.Pt0.Y + VectB.Y
                    Atteinte1.u0 = 0
                    Atteinte1.u1 = 1
                    DessineSegment(Atteinte1, Graphique, Style)
                End If
                ' PointA always gets an extension line, lengthened by the same half point size.
                VectTexte = New Vecteur(Cte.PointA.Coor, DPerp.Pt1)
                VectTexte.Longueur = VectTexte.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                Atteinte2.Pt0 = Cte.PointA.Coor
                Atteinte2.Pt1.X = Atteinte2.Pt0.X + VectTexte.X
                Atteinte2.Pt1.Y = Atteinte2.Pt0.Y + VectTexte.Y
                Atteinte2.u0 = 0
                Atteinte2.u1 = 1
                DessineSegment(Atteinte2, Graphique, Style)
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    DessineTexte(Format(Cte.Valeur / Unité, Cte.Format), "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case TypeCote.CoteParallèle 'IntervalleV2.Cote.Type.VV
                'Droites supports
                DPerp.Pt0 = Cte.DroiteA(Cte.DroiteA.Upoint(Cte.PointTexte.Coor))
                DPerp.Pt1 = Cte.DroiteB(Cte.DroiteB.Upoint(Cte.PointTexte.Coor))
                DPerp.u0 = 0
                DPerp.u1 = 1
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                ' droite support de la cote
                DessineSegment(DPerp, Graphique, Style)
                'Traits d'atteinte
                u = Cte.DroiteA.Upoint(Cte.PointTexte.Coor)
                If u > Cte.DroiteA.u1 Then Atteinte1.Pt0 = Cte.DroiteA(Cte.DroiteA.u1)
                If u < Cte.DroiteA.u0 Then Atteinte1.Pt0 = Cte.DroiteA(Cte.DroiteA.u0)
                If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                    VectB = New Vecteur(Atteinte1.Pt0, DPerp.Pt0)
                    VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                    Atteinte1.Pt1.X = Atteinte1.Pt0.X + VectB.X
                    Atteinte1.Pt1.Y = Atteinte1.Pt0.Y + VectB.Y
                    Atteinte1.u0 = 0
                    Atteinte1.u1 = 1
                    DessineSegment(Atteinte1, Graphique, Style)
                End If
                u = Cte.DroiteB.Upoint(Cte.PointTexte.Coor)
                If u > Cte.DroiteB.u1 Then Atteinte2.Pt0 = Cte.DroiteB(Cte.DroiteB.u1)
                If u < Cte.DroiteB.u0 Then Atteinte2.Pt0 = Cte.DroiteB(Cte.DroiteB.u0)
                If u > Cte.DroiteB.u1 Or u < Cte.DroiteB.u0 Then
                    VectB = New Vecteur(Atteinte2.Pt0, DPerp.Pt1)
                    VectB.Longueur = VectB.Longueur + TailleDesPoints / (2 * EchDessin) ' (décompte / 2)
                    Atteinte2.Pt1.X = Atteinte2.Pt0.X + VectB.X
                    Atteinte2.Pt1.Y = Atteinte2.Pt0.Y + VectB.Y
                    Atteinte2.u0 = 0
                    Atteinte2.u1 = 1
                    DessineSegment(Atteinte2, Graphique, Style)
                End If
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    DessineTexte(Format(Cte.Valeur / Unité, Cte.Format), "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case TypeCote.CoteIntersection 'IntervalleV2.Cote.Type.AngleSecteur
                ' The arc is centred where DroiteA and DroiteB meet, and its radius is the label's
                ' distance from that point, so the arc passes through the label.
                Centre = New Point3D(IntersectionDroites2D(Cte.DroiteA, Cte.DroiteB))
                ArcCote.Vecteur = New Vecteur(Centre.X, Centre.Y, Centre.Z)
                ArcCote.Rayon = DistPP(ArcCote.Centre.Coor, Cte.PointTexte.Coor)
                ' The lines DroitePara builds from each line and PointCote are crossed with the
                ' other line; ArcCote(point) gives the angle of each crossing around the centre,
                ' and these two angles become the arc limits.
                Atteinte1 = DroitePara(Cte.DroiteA, Cte.PointCote, 0)
                Dim Pt As Coordonnées = IntersectionDroites2D(Atteinte1, Cte.DroiteB)
                Atteinte2 = DroitePara(Cte.DroiteB, Cte.PointCote, 0)
                Dim Pt2 As Coordonnées = IntersectionDroites2D(Atteinte2, Cte.DroiteA)
                ArcCote.Alpha0 = ArcCote(Pt)
                ArcCote.Alpha1 = ArcCote(Pt2)
                ' The two tests bring the limits within π of each other by adding 2π to the
                ' smaller one, then the swap orders them so that Alpha0 ≤ Alpha1. Example: 0.1 and
                ' 6.0 differ by 5.9 > π, so Alpha0 becomes about 6.383; after the swap the arc
                ' runs from 6.0 to 6.383, crossing angle zero.
                If ArcCote.Alpha1 - ArcCote.Alpha0 > PI Then ArcCote.Alpha0 += 2 * PI
                If ArcCote.Alpha0 - ArcCote.Alpha1 > PI Then ArcCote.Alpha1 += 2 * PI
                If ArcCote.Alpha0 > ArcCote.Alpha1 Then u = ArcCote.Alpha0 : ArcCote.Alpha0 = ArcCote.Alpha1 : ArcCote.Alpha1 = u
                ' Arrowheads are placed on the limits before the arc is widened toward the label,
                ' so they stay at the measured angle.
                DessineFlèche(ArcCote, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                DPerp.u0 = 0
                ' With u1 at 1.1, each extension segment runs from the line end to 10% past the
                ' arc point.
                DPerp.u1 = 1.1
                DPerp.Pt1 = ArcCote.PointAlpha(ArcCote.Alpha0)
                ' The arc end is assigned to whichever line lies nearer to it. A segment from that
                ' line's Extrémité or Origine is drawn only when the arc end lies beyond the
                ' line's u range.
                If DistPD(DPerp.Pt1, Cte.DroiteA) < DistPD(DPerp.Pt1, Cte.DroiteB) Then
                    u = Cte.DroiteA.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                        If u > Cte.DroiteA.u1 Then DPerp.Pt0 = Cte.DroiteA.Extrémité.Coor
                        If u < Cte.DroiteA.u0 Then DPerp.Pt0 = Cte.DroiteA.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                Else
                    u = Cte.DroiteB.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteB.u1 Or u < Cte.DroiteB.u0 Then
                        If u > Cte.DroiteB.u1 Then DPerp.Pt0 = Cte.DroiteB.Extrémité.Coor
                        If u < Cte.DroiteB.u0 Then DPerp.Pt0 = Cte.DroiteB.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                End If
                DPerp.Pt1 = ArcCote.PointAlpha(ArcCote.Alpha1)
                If DistPD(DPerp.Pt1, Cte.DroiteA) < DistPD(DPerp.Pt1, Cte.DroiteB) Then
                    u = Cte.DroiteA.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                        If u > Cte.DroiteA.u1 Then DPerp.Pt0 = Cte.DroiteA.Extrémité.Coor
                        If u < Cte.DroiteA.u0 Then DPerp.Pt0 = Cte.DroiteA.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                Else
                    u = Cte.DroiteB.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteB.u1 Or u < Cte.DroiteB.u0 Then
                        If u > Cte.DroiteB.u1 Then DPerp.Pt0 = Cte.DroiteB.Extrémité.Coor
                        If u < Cte.DroiteB.u0 Then DPerp.Pt0 = Cte.DroiteB.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                End If
                ' The label's angle is raised by 2π when it is more than π below Alpha0, then the
                ' arc widens to include it, so a label placed outside the arrows still sits on a
                ' drawn arc.
                u = ArcCote(Cte.PointTexte.Coor)
                If ArcCote.Alpha0 - u > PI Then u += 2 * PI
                If u < ArcCote.Alpha0 Then ArcCote.Alpha0 = u
                If u > ArcCote.Alpha1 Then ArcCote.Alpha1 = u
                DessineArc(ArcCote, Graphique, Style)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    ' Angular values are formatted without dividing by Unité and are drawn with a
                    ' "°" suffix.
                    DessineTexte(Format(Cte.Valeur, Cte.Format), "°", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case 33 'IntervalleV2.Cote.Type.Angle
                Centre = New Point3D(IntersectionDroites2D(Cte.DroiteA, Cte.DroiteB))
                ' Setup matches the previous case up to the ordered limits.
                ArcCote.Vecteur = New Vecteur(Centre.X, Centre.Y, Centre.Z)
                ArcCote.Rayon = DistPP(ArcCote.Centre.Coor, Cte.PointTexte.Coor)
                Atteinte1 = DroitePara(Cte.DroiteA, Cte.PointCote, 0)
                Dim Pt As Coordonnées = IntersectionDroites2D(Atteinte1, Cte.DroiteB)
                Atteinte2 = DroitePara(Cte.DroiteB, Cte.PointCote, 0)
                Dim Pt2 As Coordonnées = IntersectionDroites2D(Atteinte2, Cte.DroiteA)
                ArcCote.Alpha0 = ArcCote(Pt)
                ArcCote.Alpha1 = ArcCote(Pt2)
                If ArcCote.Alpha1 - ArcCote.Alpha0 > PI Then ArcCote.Alpha0 += 2 * PI
                If ArcCote.Alpha0 - ArcCote.Alpha1 > PI Then ArcCote.Alpha1 += 2 * PI
                If ArcCote.Alpha0 > ArcCote.Alpha1 Then u = ArcCote.Alpha0 : ArcCote.Alpha0 = ArcCote.Alpha1 : ArcCote.Alpha1 = u
                ' This case switches to the complementary arc, running from the larger limit to
                ' the smaller one plus 2π; limits 0.5 and 1.5 become 1.5 and 6.783, a sweep of 2π
                ' − 1.
                u = ArcCote.Alpha0 + 2 * PI
                ArcCote.Alpha0 = ArcCote.Alpha1
                ArcCote.Alpha1 = u
                DessineFlèche(ArcCote, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                DPerp.u0 = 0
                DPerp.u1 = 1.1
                DPerp.Pt1 = ArcCote.PointAlpha(ArcCote.Alpha0)
                If DistPD(DPerp.Pt1, Cte.DroiteA) < DistPD(DPerp.Pt1, Cte.DroiteB) Then
                    u = Cte.DroiteA.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                        If u > Cte.DroiteA.u1 Then DPerp.Pt0 = Cte.DroiteA.Extrémité.Coor
                        If u < Cte.DroiteA.u0 Then DPerp.Pt0 = Cte.DroiteA.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                Else
                    u = Cte.DroiteB.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteB.u1 Or u < Cte.DroiteB.u0 Then
                        If u > Cte.DroiteB.u1 Then DPerp.Pt0 = Cte.DroiteB.Extrémité.Coor
                        If u < Cte.DroiteB.u0 Then DPerp.Pt0 = Cte.DroiteB.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                End If
                DPerp.Pt1 = ArcCote.PointAlpha(ArcCote.Alpha1)
                If DistPD(DPerp.Pt1, Cte.DroiteA) < DistPD(DPerp.Pt1, Cte.DroiteB) Then
                    u = Cte.DroiteA.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteA.u1 Or u < Cte.DroiteA.u0 Then
                        If u > Cte.DroiteA.u1 Then DPerp.Pt0 = Cte.DroiteA.Extrémité.Coor
                        If u < Cte.DroiteA.u0 Then DPerp.Pt0 = Cte.DroiteA.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                Else
                    u = Cte.DroiteB.Upoint(DPerp.Pt1)
                    If u > Cte.DroiteB.u1 Or u < Cte.DroiteB.u0 Then
                        If u > Cte.DroiteB.u1 Then DPerp.Pt0 = Cte.DroiteB.Extrémité.Coor
                        If u < Cte.DroiteB.u0 Then DPerp.Pt0 = Cte.DroiteB.Origine.Coor
                        DessineSegment(DPerp, Graphique, Style)
                    End If
                End If
                ' Instead of widening the arc, a label whose angle (or angle plus 2π) lies outside
                ' the arc is moved to the arc's mid-angle. With limits 1.5 and 6.783, a label at
                ' 1.0 tests 1.0 and 7.283, both outside, so it moves to about 4.14.
                u = ArcCote(Cte.PointTexte.Coor)
                If (u > ArcCote.Alpha0 And u < ArcCote.Alpha1) Or (u + 2 * PI > ArcCote.Alpha0 And u + 2 * PI < ArcCote.Alpha1) Then
                Else
                    Cte.PointTexte.Coor = ArcCote.PointAlpha((ArcCote.Alpha0 + ArcCote.Alpha1) / 2)
                End If
                DessineArc(ArcCote, Graphique, Style)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    DessineTexte(Format(Cte.Valeur, Cte.Format), "°", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case TypeCote.CoteRayonD 'IntervalleV2.Cote.Type.RayonCercle
                DPerp.Pt0 = Cte.PointTexte.Coor
                DPerp.Pt1 = Cte.Cercle.PointAlpha(Cte.Cercle(Cte.PointTexte.Coor))
                DPerp.u0 = 0
                DPerp.u1 = 1
                ' VectB goes from the circle point at the label's angle toward the centre;
                ' stretched to twice the radius, it puts Pt0 at the opposite point, so the segment
                ' spans a full diameter. Radius 5, centre (0,0), label angle 0 gives Pt1 (5,0) and
                ' Pt0 (−5,0).
                VectB = New Vecteur(DPerp.Pt1, Cte.Cercle.Centre.Coor)
                VectB.Longueur = Cte.Cercle.Rayon * 2
                DPerp.Pt0.X = DPerp.Pt1.X + VectB.X
                DPerp.Pt0.Y = DPerp.Pt1.Y + VectB.Y
                ' A label outside the circle widens the bounds so the diameter line reaches it.
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                ' droite support de la cote
                DessineSegment(DPerp, Graphique, Style)
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 2)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    ' The Chr(216) & " " prefix and the formatted value are passed as separate
                    ' first and second arguments, whereas the linear cases pass the whole label
                    ' first.
                    DessineTexte(Chr(216) & " ", Format(Cte.Valeur / Unité, Cte.Format), Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
            Case TypeCote.CoteRayonA 'IntervalleV2.Cote.Type.RayonArc
                ' If the label's angle lies between the arc limits, in either order, the radius
                ' points from the centre toward the label; otherwise the length −R points it
                ' directly away.
                VectB = New Vecteur(Cte.Cercle.Centre, Cte.PointTexte)
                u = Cte.Cercle(Cte.PointTexte.Coor)
                If (u >= Cte.Cercle.Alpha0 And u <= Cte.Cercle.Alpha1) Or (u >= Cte.Cercle.Alpha1 And u <= Cte.Cercle.Alpha0) Then
                    VectB.Longueur = Cte.Cercle.Rayon
                Else
                    VectB.Longueur = -Cte.Cercle.Rayon
                End If
                'Droites supports
                DPerp.Pt1 = Cte.Cercle.Centre.Coor
                DPerp.Pt0.X = DPerp.Pt1.X + VectB.X
                DPerp.Pt0.Y = DPerp.Pt1.Y + VectB.Y
                ' Pt0 takes Profondeur as its Z, while its X and Y come from the circle.
                DPerp.Pt0.Z = Profondeur
                DPerp.u0 = 0
                DPerp.u1 = 1
                u = DPerp.Upoint(Cte.PointTexte.Coor)
                If u > DPerp.u1 Then DPerp.u1 = u
                If u < DPerp.u0 Then DPerp.u0 = u
                ' droite support de la cote
                DessineSegment(DPerp, Graphique, Style)
                ' This is the only case that passes 1 as the last DessineFlèche argument.
                DessineFlèche(DPerp, Graphique, Cte.Couleur, Cte.TailleDesFlèches, 1)
                'Texte
                If Cte.Text <> "" Then
                    If InStr(Cte.Text, "absolu") > 0 Then
                        Dim TratT As String = Strings.Left(Cte.Text, InStr(Cte.Text, "absolu") - 1)
                        DessineTexte(TratT, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, True)
                    Else
                        DessineTexte(Cte.Text, "", Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                    End If
                Else
                    ' The label is "R=" followed by the radius divided by Unité and formatted with
                    ' Cte.Format.
                    DessineTexte("R=", Format(Cte.Valeur / Unité, Cte.Format), Cte.PointTexte.Coor, Cte.Police, Graphique, Cte.Couleur, 0, False, False)
                End If
        End Select
        ' The pen is owned by this routine and released after whichever case ran has finished
        ' drawing.
        Style.Dispose()
    End Sub

#End Region 'Sous-programmes privés

End Class
