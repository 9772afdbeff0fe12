' Draws a symbol onto a Graphics surface and sets the sheet's drawing and screen scales.
' DessineSymbole builds a rotation-and-scale matrix from the symbol's orientation, EchDessin and
' position. It uses that matrix to place leader lines toward a linked line or circle, then to move
' and draw each geometry item and each text. Cadrage derives a rounded EchDessin from a horizontal
' and vertical extent, then the screen scale, centring offsets and millimetre-per-pixel factor,
' and finally calls Encadrement. AdaptEcran recomputes only the screen-dependent values and keeps
' EchDessin and the centring. The mouse and key handlers clear drag and capture flags, take focus
' on hover and mark arrow keys as input keys.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D


Partial Public Class Dessin

    Inherits System.Windows.Forms.UserControl

    
    ''' <summary>
    ''' Draws one symbol in four passes, in this order: the main link leader, the referent link
    ''' leader, an extension toward a line for HVA "A" or "HVA", then the geometry, then the texts.
    ''' The pen is created here and disposed in Finally, so every Exit Sub below still releases it.
    ''' </summary>
    Private Sub DessineSymbole(ByVal Smb As Symbole, ByVal Graphique As Graphics, Optional ByVal Sélection As Boolean = False)


        ' Colour precedence is black, then the symbol's own colour when it is set, then red when
        ' the symbol is selected.
        Dim PenDessin As Pen = New Pen(Color.Black)
        Try
        If Not Smb.Couleur.Equals(Color.Empty) Then PenDessin.Color = Smb.Couleur
        If Sélection Then
            PenDessin.Color = Color.Red
        End If

        ' A symbol at exactly (0,0) is treated as unplaced and draws nothing at all.
        If Smb.Position.X = 0 And Smb.Position.Y = 0 Then Exit Sub

        Dim A, b, c, d, Dl, Df As Double
        Dim dr, drf, dre, drs As Droite
        Dim Arc0 As Cercle

        ' The 2x2 block rotates by Orientation and divides by EchDessin; for example, Orientation
        ' 0 and EchDessin 0.01 give 100 on the diagonal and 0 elsewhere. Position is the
        ' translation, and the third row and column stay zero except for the 1.
        Dim Dep As Déplacement
        Dep.Matrice = New Double(2, 2) {}
        Dep.Matrice(0, 0) = Math.Cos(Smb.Orientation) / EchDessin
        Dep.Matrice(0, 1) = Math.Sin(Smb.Orientation) / EchDessin
        Dep.Matrice(1, 0) = -Math.Sin(Smb.Orientation) / EchDessin
        Dep.Matrice(1, 1) = Math.Cos(Smb.Orientation) / EchDessin
        Dep.Matrice(2, 2) = 1
        Dep.Vecteur = Smb.Position

        ' Item 1 of the 1-based collection is a flag, tested loosely under Option Strict Off, and
        ' item 2 is the anchor point in symbol-local coordinates. Items 3 and 4 are the target (a
        ' line or a circle) and the target point. Count > 3 guarantees that item 4 exists.
        If Smb.LienPrincipal(1) Then
            Dim Ptd As Coordonnées = Déplace(CType(Smb.LienPrincipal(2), Coordonnées), Dep.Matrice, Dep.Vecteur)
            Dim drt As Droite
            Dim ptt As Coordonnées
            If Smb.LienPrincipal.Count > 3 Then
                ' The target type is matched by its full nested type name as a string, so renaming
                ' the namespace or module makes this branch silently skip.
                If Smb.LienPrincipal(3).GetType().ToString = "Vallevo.ModuleGéométrie+Droite" Then
                    drt = CType(Smb.LienPrincipal(3), Droite)
                    ptt = CType(Smb.LienPrincipal(4), Coordonnées)
                    ' A and b are the rise and run of the target line.
                    A = drt.Pt1.Y - drt.Pt0.Y
                    b = drt.Pt1.X - drt.Pt0.X
                    ' For a vertical target, the corner sits under or over the anchor at the
                    ' target point's height, so the leg touching the target is horizontal and
                    ' meets it at a right angle. The arrow is drawn along that leg.
                    If b = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, ptt.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineFlèche(drf, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                    ElseIf A = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(ptt.X, Ptd.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineFlèche(drf, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                    Else
                        ' c is the slope of the normal to the target line (the product of the
                        ' slopes is -1), and d makes that normal pass through ptt. Two corners are
                        ' tried: one keeps the anchor's X, the other keeps its Y. The shorter
                        ' total path wins. For example, a target from (0,0) to (1,1) with ptt
                        ' (2,2) and anchor (5,0) gives c -1 and d 4. The first corner (5,-1) gives
                        ' about 5.24 and the second (4,0) about 3.83, so the second is drawn.
                        c = -b / A
                        d = ptt.Y - ptt.X * c
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, c * Ptd.X + d, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Dl = dr.Longueur + drf.Longueur
                        dre = New Droite(0, 1)
                        dre.Pt0 = New Coordonnées((Ptd.Y - d) / c, Ptd.Y, Ptd.Z)
                        dre.Pt1 = Ptd
                        drs = New Droite(0, 1)
                        drs.Pt0 = ptt
                        drs.Pt1 = dre.Pt0
                        Df = dre.Longueur + drs.Longueur
                        ' On a tie the second corner is used. When it is chosen, dr and drf are
                        ' replaced so that the segments drawn after the arrow are the chosen pair.
                        If Dl < Df Then
                            Call DessineFlèche(drf, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                        Else
                            Call DessineFlèche(drs, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                            dr = dre
                            drf = drs
                        End If
                    End If
                    ' When ptt falls before the target's u0 or after its u1, a segment from the
                    ' nearer end of the target to ptt is added, so the leader meets a drawn line.
                    If drt.Upoint(ptt) < drt.u0 Then
                        Dim drh As New Droite(0, 1.1)
                        drh.Pt1 = ptt
                        drh.Pt0 = drt.Origine.Coor
                        Call DessineSegment(drh, Graphique, PenDessin)
                    End If
                    If drt.Upoint(ptt) > drt.u1 Then
                        Dim drh As New Droite(0, 1.1)
                        drh.Pt1 = ptt
                        drh.Pt0 = drt.Extrémité.Coor
                        Call DessineSegment(drh, Graphique, PenDessin)
                    End If
                    ' Leader legs are 0.1 drawing unit wide, scaled by Zoom and EchEcran.
                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr, Graphique, PenDessin)
                    Call DessineSegment(drf, Graphique, PenDessin)
                ElseIf Smb.LienPrincipal(3).GetType().ToString = "Vallevo.ModuleGéométrie+Cercle" Then
                    Arc0 = CType(Smb.LienPrincipal(3), Cercle)
                    ptt = CType(Smb.LienPrincipal(4), Coordonnées)
                    A = (ptt.Y - Arc0.Centre.Y)
                    b = (ptt.X - Arc0.Centre.X)
                    ' When ptt is straight above or below the centre, the radius is vertical and
                    ' the corner takes ptt's X.
                    If b = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(ptt.X, Ptd.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineFlèche(drf, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                    Else
                        ' When ptt is level with the centre, A and c are 0, so the Double division
                        ' for the second corner gives an infinite X instead of an error. Df is
                        ' then infinite and the first corner is kept. Here drt is reused as the
                        ' second candidate leg, not as a target.
                        c = A / b
                        d = ptt.Y - ptt.X * c
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, c * Ptd.X + d, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Dl = dr.Longueur + drf.Longueur
                        dre = New Droite(0, 1)
                        dre.Pt0 = New Coordonnées((Ptd.Y - d) / c, Ptd.Y, Ptd.Z)
                        dre.Pt1 = Ptd
                        drt = New Droite(0, 1)
                        drt.Pt0 = ptt
                        drt.Pt1 = dre.Pt0
                        Df = dre.Longueur + drt.Longueur
                        If Dl < Df Then
                            Call DessineFlèche(drf, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                        Else
                            Call DessineFlèche(drt, Graphique, PenDessin.Color, TailleDesFlèches, 1)
                            dr = dre
                            drf = drt
                        End If
                    End If
                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr, Graphique, PenDessin)
                    Call DessineSegment(drf, Graphique, PenDessin)
                End If

            End If


        End If
        ' Same construction for the referent link, except that DessineRéférence marks the end in
        ' place of an arrow.
        If Smb.LienRéférent(1) Then
            Dim Ptd As Coordonnées = Déplace(CType(Smb.LienRéférent(2), Coordonnées), Dep.Matrice, Dep.Vecteur)
            Dim drt As Droite
            Dim ptt As Coordonnées
            If Smb.LienRéférent.Count > 3 Then
                If Smb.LienRéférent(3).GetType().ToString = "Vallevo.ModuleGéométrie+Droite" Then
                    drt = CType(Smb.LienRéférent(3), Droite)
                    ptt = CType(Smb.LienRéférent(4), Coordonnées)
                    A = drt.Pt1.Y - drt.Pt0.Y
                    b = drt.Pt1.X - drt.Pt0.X
                    If b = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, ptt.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineRéférence(drf, Graphique, PenDessin.Color, TailleDesFlèches)
                    ElseIf A = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(ptt.X, Ptd.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineRéférence(drf, Graphique, PenDessin.Color, TailleDesFlèches)
                    Else
                        c = -b / A
                        d = ptt.Y - ptt.X * c
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, c * Ptd.X + d, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Dl = dr.Longueur + drf.Longueur
                        dre = New Droite(0, 1)
                        dre.Pt0 = New Coordonnées((Ptd.Y - d) / c, Ptd.Y, Ptd.Z)
                        dre.Pt1 = Ptd
                        drs = New Droite(0, 1)
                        drs.Pt0 = ptt
                        drs.Pt1 = dre.Pt0
                        Df = dre.Longueur + drs.Longueur
                        If Dl < Df Then
                            Call DessineRéférence(drf, Graphique, PenDessin.Color, TailleDesFlèches)
                        Else
                            Call DessineRéférence(drs, Graphique, PenDessin.Color, TailleDesFlèches)
                            dr = dre
                            drf = drs
                        End If
                    End If
                    If drt.Upoint(ptt) < drt.u0 Then
                        Dim drh As New Droite(0, 1.1)
                        drh.Pt1 = ptt
                        drh.Pt0 = drt.Origine.Coor
                        Call DessineSegment(drh, Graphique, PenDessin)
                    End If
                    If drt.Upoint(ptt) > drt.u1 Then
                        Dim drh As New Droite(0, 1.1)
                        drh.Pt1 = ptt
                        drh.Pt0 = drt.Extrémité.Coor
                        Call DessineSegment(drh, Graphique, PenDessin)
                    End If


                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr, Graphique, PenDessin)
                    Call DessineSegment(drf, Graphique, PenDessin)
                ElseIf Smb.LienRéférent(3).GetType().ToString = "Vallevo.ModuleGéométrie+Cercle" Then
                    Arc0 = CType(Smb.LienRéférent(3), Cercle)
                    ptt = CType(Smb.LienRéférent(4), Coordonnées)
                    A = (ptt.Y - Arc0.Centre.Y)
                    b = (ptt.X - Arc0.Centre.X)
                    If b = 0 Then
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(ptt.X, Ptd.Y, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Call DessineRéférence(drf, Graphique, PenDessin.Color, TailleDesFlèches)
                    Else
                        c = A / b
                        d = ptt.Y - ptt.X * c
                        dr = New Droite(0, 1)
                        dr.Pt0 = New Coordonnées(Ptd.X, c * Ptd.X + d, Ptd.Z)
                        dr.Pt1 = Ptd
                        drf = New Droite(0, 1)
                        drf.Pt0 = ptt
                        drf.Pt1 = dr.Pt0
                        Dl = dr.Longueur + drf.Longueur
                        dre = New Droite(0, 1)
                        dre.Pt0 = New Coordonnées((Ptd.Y - d) / c, Ptd.Y, Ptd.Z)
                        dre.Pt1 = Ptd
                        drt = New Droite(0, 1)
                        drt.Pt0 = ptt
                        drt.Pt1 = dre.Pt0
                        Df = dre.Longueur + drt.Longueur
                        If Dl < Df Then
                            Call DessineRéférence(drf, Graphique, PenDessin.Color, TailleDesFlèches)
                        Else
                            Call DessineRéférence(drt, Graphique, PenDessin.Color, TailleDesFlèches)
                            dr = dre
                            drf = drt
                        End If
                    End If
                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr, Graphique, PenDessin)
                    Call DessineSegment(drf, Graphique, PenDessin)
                End If
            End If

        End If
        ' Here item 2 of LienPrincipal is a line rather than a point, and the type test tells the
        ' two uses apart. If the untransformed symbol position falls outside that line's u0..u1
        ' range, a segment is drawn from the nearer end to the position.
        If (Smb.HVA = "A" Or Smb.HVA = "HVA") And Smb.LienPrincipal.Count >= 2 Then
            If Smb.LienPrincipal(2).GetType().ToString = "Vallevo.ModuleGéométrie+Droite" Then
                Dim drt As Droite = CType(Smb.LienPrincipal(2), Droite)
                Dim Point As Coordonnées = New Coordonnées(Smb.Position.X, Smb.Position.Y, Smb.Position.Z)
                Dim h As Double = drt.Upoint(Point)
                Dim dr2 As Droite
                If h < drt.u0 Then
                    dr2 = New Droite(0, 1.1)
                    dr2.Pt1 = Point
                    dr2.Pt0 = drt.Origine.Coor
                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr2, Graphique, PenDessin)
                End If
                If h > drt.u1 Then
                    dr2 = New Droite(0, 1.1)
                    dr2.Pt1 = Point
                    dr2.Pt0 = drt.Extrémité.Coor
                    PenDessin.Width = 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr2, Graphique, PenDessin)
                End If
            End If

        End If

        ' Each item can carry its own colour, which is used only when the symbol has none.
        ' Selection still forces red.
        For Each Geom As Object In Smb.Géométrie
            If Smb.Couleur.Equals(Color.Empty) Then PenDessin.Color = Geom.Couleur
            If Sélection Then
                PenDessin.Color = Color.Red
            End If

            Select Case Geom.GetType().ToString()
                Case "Vallevo.ModuleGéométrie+Droite"

                    ' Monter carries the line through the same matrix and translation. A width
                    ' code of 2 is drawn as 6.1, and the pen width is Largeur × 0.1 × Zoom ×
                    ' EchEcran, so Largeur 1 with EchEcran 3 gives 0.3.
                    Dim dr3 As Droite = ModuleGéométrie.Monter(Geom, Dep.Matrice, Dep.Vecteur)
                    If dr3.Largeur = 2 Then dr3.Largeur = 6.1
                    PenDessin.Width = dr3.Largeur * 0.1 * Zoom * EchEcran
                    Call DessineSegment(dr3, Graphique, PenDessin)
                Case "Vallevo.ModuleGéométrie+Cercle"

                    ' The centre is moved with the matrix and the radius is divided by EchDessin.
                    ' Both angles are shifted by Orientation so the arc turns with the symbol.
                    Dim Arc3 As Cercle = CType(Geom, Cercle)
                    Dim pt1 As Coordonnées = ModuleGéométrie.Déplace(Arc3.Centre.Coor, Dep.Matrice, Dep.Vecteur)
                    Arc3.Vecteur = New Vecteur(pt1.X, pt1.Y, pt1.Z)
                    Arc3.Rayon = Arc3.Rayon / EchDessin
                    Arc3.Alpha0 = Arc3.Alpha0 + Smb.Orientation
                    Arc3.Alpha1 = Arc3.Alpha1 + Smb.Orientation
                    If Arc3.Largeur = 2 Then Arc3.Largeur = 6.1
                    PenDessin.Width = Arc3.Largeur * 0.1 * Zoom * EchEcran
                    Call DessineArc(Arc3, Graphique, PenDessin)
                ' Points, Largeur and the width code are read through late binding on Geom.
                Case "Vallevo.ModuleGéométrie+CourbeLT"

                    Dim Lieu2D As New Collection
                    For Each Pts As Object In Geom.Points  ' Dans la géométrie LT, on accepte unique des points pas divers objets
                        If Pts.GetType().ToString = "Vallevo.ModuleGéométrie+Coordonnées" Then
                            Lieu2D.Add(Déplace(CType(Pts, Coordonnées), Dep.Matrice, Dep.Vecteur))
                        End If
                    Next
                    If Geom.largeur = 2 Then Geom.largeur = 6.1
                    PenDessin.Width = Geom.Largeur * 0.1 * Zoom * EchEcran
                    Call DessineLieu2D(Lieu2D, Graphique, PenDessin)
                ' Each contour item is transformed into a new collection, which then replaces the
                ' zone's contour before drawing.
                Case "Vallevo.ModuleGéométrie+Zone"
                    Dim Zon3 As Zone = CType(Geom, Zone)
                    Dim Contour3 As New Collection
                    For Each Pts As Object In Zon3.Contour
                        Contour3.Add(Monter(Pts, Dep.Matrice, Dep.Vecteur))
                    Next
                    Zon3.Contour = Contour3
                    Call DessineZone2D(Zon3, Graphique, 0, False)

            End Select
        Next


        ' Without texts the method ends here, and Finally still disposes the pen.
        If Smb.Ecritures Is Nothing Then Exit Sub
        ' Orientations within 1e-6 of ±π/2 or ±π are snapped to the exact value, and the snapped
        ' value is written back to the symbol. This lets the exact equality tests below select the
        ' quarter-turn branches.
        If Math.Abs(Smb.Orientation - Math.PI / 2) < 0.000001 Then Smb.Orientation = Math.PI / 2
        If Math.Abs(Smb.Orientation + Math.PI / 2) < 0.000001 Then Smb.Orientation = -Math.PI / 2
        If Math.Abs(Smb.Orientation - Math.PI) < 0.000001 Then Smb.Orientation = Math.PI
        If Math.Abs(Smb.Orientation + Math.PI) < 0.000001 Then Smb.Orientation = -Math.PI
        For Each Ecr As Object In Smb.Ecritures
            Dim ecr2 As Texte = CType(Ecr, Texte)
            ' At π/2 or π, alignment codes 1 and 2 are exchanged; other codes are left unchanged.
            If Smb.Orientation = Math.PI / 2 Or Smb.Orientation = Math.PI Then
                If ecr2.Alignement = 1 Then
                    ecr2.Alignement = 2
                ElseIf ecr2.Alignement = 2 Then
                    ecr2.Alignement = 1
                End If
            End If
            If Not Smb.Couleur.Equals(Color.Empty) Then ecr2.Couleur = Smb.Couleur
            If Sélection Then
                ecr2.Couleur = Color.Red
            End If

            ' The text "0,000" is faded by moving each channel two thirds of the way toward 255.
            ' For example, black becomes (170,170,170) and pure red becomes (255,170,170).
            If ecr2.Chaine = "0,000" Then
                ecr2.Couleur = Color.FromArgb(CInt((ecr2.Couleur.R + 510) / 3), CInt((ecr2.Couleur.G + 510) / 3), CInt((ecr2.Couleur.B + 510) / 3))
            End If
            ' At -π/2 and π/2 the offsets are rotated by swapping X and Y with one sign change,
            ' then divided by EchDessin, and the text is drawn with the vertical flag set. At 0
            ' the offset is only scaled. Any other angle, including ±π, goes through Déplace and
            ' is drawn horizontally.
            If Smb.Orientation = -Math.PI / 2 Then
                ecr2.Position = New Coordonnées(Smb.Position.X + ecr2.Position.Y / EchDessin, Smb.Position.Y - ecr2.Position.X / EchDessin, ecr2.Position.Z)
                Call DessineTexte(ecr2.Chaine, "", ecr2.Position, ecr2.Police, Graphique, ecr2.Couleur, ecr2.Alignement, True, False)
            ElseIf Smb.Orientation = 0 Then
                ecr2.Position = New Coordonnées(ecr2.Position.X / EchDessin + Smb.Position.X, ecr2.Position.Y / EchDessin + Smb.Position.Y, ecr2.Position.Z)
                Call DessineTexte(ecr2.Chaine, "", ecr2.Position, ecr2.Police, Graphique, ecr2.Couleur, ecr2.Alignement, False, False)
            ElseIf Smb.Orientation = Math.PI / 2 Then
                ecr2.Position = New Coordonnées(Smb.Position.X - ecr2.Position.Y / EchDessin, Smb.Position.Y + ecr2.Position.X / EchDessin, ecr2.Position.Z)
                Call DessineTexte(ecr2.Chaine, "", ecr2.Position, ecr2.Police, Graphique, ecr2.Couleur, ecr2.Alignement, True, False)
            Else
                ecr2.Position = Déplace(ecr2.Position, Dep.Matrice, Dep.Vecteur)
                Call DessineTexte(ecr2.Chaine, "", ecr2.Position, ecr2.Police, Graphique, ecr2.Couleur, ecr2.Alignement, False, False)
            End If
        Next
        Finally
            PenDessin.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Releasing the button ends any move or capture and raises Stopée.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Bouger = False
        ModeCapture = False
        Capturer = False
        RaiseEvent Stopée()

    End Sub

    ''' <summary>
    ''' Taking focus on hover lets key and wheel events reach the picture box without a click. A
    ''' move takes it back after a dialog, which leaves it elsewhere under Mono.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter, PictureBox1.MouseMove
        PictureBox1.Focus()
    End Sub

    Private Sub PictureBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles PictureBox1.PreviewKeyDown
        ' The arrows are input keys, not focus moves, so they reach the sheet's KeyDown.
        If e.KeyCode >= Keys.Left And e.KeyCode <= Keys.Down Then e.IsInputKey = True
    End Sub

    
    ''' <summary>
    ''' Echell is the smaller of the paper-to-extent ratios, so both axes fit, and EchDessin becomes
    ''' the largest 1-2-5 step from 0.0001 to 10 that does not exceed it. For example, paper 400 by
    ''' 280 with extent 1000 by 500 gives ratios 0.4 and 0.56, so EchDessin is 0.2. A zero or
    ''' reversed extent gives a ratio of 0 or less, which meets no threshold and leaves EchDessin
    ''' unchanged. On Error Resume Next skips any failing step.
    ''' </summary>
    Public Sub Cadrage(ByVal Hmin As Double, ByVal Hmax As Double, ByVal Vmin As Double, ByVal Vmax As Double)

        On Error Resume Next

        Dim pt As Coordonnées

        
        Dim RapportH As Double
        If Hmax - Hmin <> 0 Then
            RapportH = Me.LargeurPapier / (Hmax - Hmin)
        End If
        Dim RapportV As Double
        If Vmax - Vmin <> 0 Then
            RapportV = Me.HauteurPapier / (Vmax - Vmin)

        End If
        Dim Echell As Double
        If RapportH < RapportV Then
            Echell = RapportH
        Else
            Echell = RapportV
        End If

        If Echell >= 0.0001 Then Me.EchDessin = 0.0001
        If Echell >= 0.0002 Then Me.EchDessin = 0.0002
        If Echell >= 0.0005 Then Me.EchDessin = 0.0005

        If Echell >= 0.001 Then Me.EchDessin = 0.001
        If Echell >= 0.002 Then Me.EchDessin = 0.002
        If Echell >= 0.005 Then Me.EchDessin = 0.005

        If Echell >= 0.01 Then Me.EchDessin = 0.01
        If Echell >= 0.02 Then Me.EchDessin = 0.02
        If Echell >= 0.05 Then Me.EchDessin = 0.05

        If Echell >= 0.1 Then Me.EchDessin = 0.1
        If Echell >= 0.2 Then Me.EchDessin = 0.2
        If Echell >= 0.5 Then Me.EchDessin = 0.5

        ' The threshold 0.99 is just under 1, so a ratio such as 0.995 still selects scale 1.
        If Echell >= 0.99 Then Me.EchDessin = 1
        If Echell >= 2 Then Me.EchDessin = 2
        If Echell >= 5 Then Me.EchDessin = 5
        If Echell >= 10 Then Me.EchDessin = 10

        ' EchEcran is pixels per paper unit, taking the smaller ratio so the whole sheet fits the
        ' picture box. The control is then sized to the paper's proportions.
        RapportH = Me.PictureBox1.Width / Me.LargeurPapier
        RapportV = Me.PictureBox1.Height / Me.HauteurPapier
        If RapportH < RapportV Then
            Me.EchEcran = RapportH
        Else
            Me.EchEcran = RapportV
        End If
        Me.Width = CInt(Me.EchEcran * Me.LargeurPapier)
        Me.Height = CInt(Me.EchEcran * Me.HauteurPapier)
        Me.Zoom = 1

        Me.RapportGlobal = Me.EchDessin * Me.EchEcran
        ' The focal point is rotated by Matrice with no translation, then placed at the centre of
        ' the paper. The vertical term is added rather than subtracted, which flips Y.
        pt = Déplace(Focal.Coor, Matrice, Nothing)
        Me.CentrageH = Me.LargeurPapier / 2 - pt.X * Me.EchDessin
        Me.CentrageV = Me.HauteurPapier / 2 + pt.Y * Me.EchDessin
        Me.H0 = Me.CentrageH * Me.EchEcran
        Me.V0 = Me.CentrageV * Me.EchEcran

        Dim Graphique As Graphics = Me.PictureBox1.CreateGraphics()
        ' FacteurEcran is millimetres per pixel (25.4 per inch divided by dpi), about 0.2646 at 96
        ' dpi.
        Me.FacteurEcran = 25.4 / Graphique.DpiX
        Graphique.Dispose()
        ' Encadrement runs last, after every scale and offset has been set.
        Call Encadrement()

    End Sub

    
    ''' <summary>
    ''' Recomputes only EchEcran, the control size, Zoom, H0, V0, RapportGlobal and FacteurEcran.
    ''' EchDessin and CentrageH and CentrageV are kept from the last Cadrage.
    ''' </summary>
    Public Sub AdaptEcran()

        On Error Resume Next

        Dim RapportH As Double = Me.PictureBox1.Width / Me.LargeurPapier
        Dim RapportV As Double = Me.PictureBox1.Height / Me.HauteurPapier
        If RapportH < RapportV Then
            Me.EchEcran = RapportH
        Else
            Me.EchEcran = RapportV
        End If

        Me.Width = CInt(Me.EchEcran * Me.LargeurPapier)
        Me.Height = CInt(Me.EchEcran * Me.HauteurPapier)

        Me.Zoom = 1
        Me.H0 = Me.CentrageH * Me.EchEcran
        Me.V0 = Me.CentrageV * Me.EchEcran
        Me.RapportGlobal = Me.EchDessin * Me.EchEcran

        Dim Graphique As Graphics = Me.PictureBox1.CreateGraphics()
        Me.FacteurEcran = 25.4 / Graphique.DpiX
        Graphique.Dispose()

    End Sub

End Class
