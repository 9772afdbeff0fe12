' Draws a Cercle arc onto a Graphics surface in two variants, each returning a flag that is
' cleared when the arc is drawn as hidden, greyed or off the viewing plane. Both build a Pen from
' the circle's colour, width and dash style, then branch on the page unit: millimetres (paper
' output, where only arcs in the Profondeur plane are drawn, through DessineArc) or screen pixels.
' Screen coordinates come from the shared H0, dH, V0, dV and RapportGlobal fields, with Y
' inverted. Off-plane arcs are drawn grey and dashed only when Voir3D is set. Selection adds a
' centre marker and an arrowhead at the last point.
Option Explicit On
Imports System.Drawing.Drawing2D
Partial Public Class Dessin
    Inherits UserControl

    ''' <summary>
    ''' Draws Crc as an exact arc through DessineArc on millimetre pages, or on screen as a polyline
    ''' through its stored points projected by Déplace. The result starts True and turns False when
    ''' any checked point leaves the Profondeur plane or the circle is invisible. An invisible
    ''' circle with VoirEffacés off leaves before drawing and still returns True.
    ''' </summary>
    Private Function DessineCercle2(ByVal Crc As Cercle, ByVal Graphique As Graphics, ByVal Sélection As Boolean) As Boolean
        Dim PlanParallèle As Boolean
        Dim a() As PointF, b1 As Single, c1 As Single, d1 As Single, e1 As Single, f1 As Single, g1 As Single, h1 As Single
        Dim M As Coordonnées
        Dim CrcBis As Cercle, autreCrc As Cercle
        Dim crayon As New Pen(Crc.Couleur)
        PlanParallèle = True
        ' Hidden circles are drawn in CouleurEffacé when VoirEffacés is set; otherwise nothing is
        ' drawn.
        If Not (Crc.Visible) Then
            If ModuleGlobal.VoirEffacés = True Then
                crayon.Color = CouleurEffacé
            Else
                GoTo sortie1
            End If
        End If

        ' Largeur is scaled by 0.1 and by the zoom and screen scale; for example Largeur 5, Zoom 2
        ' and EchEcran 1 give a pen 1 unit wide.
        crayon.Width = CSng(Crc.Largeur * 0.1 * Zoom * EchEcran)
        If Crc.Style Is Nothing Then
            crayon.DashStyle = Drawing2D.DashStyle.Solid
        Else
            ' GDI+ dash lengths are multiples of the pen width, so dividing by the width turns
            ' Style lengths into absolute lengths; on screen the division is skipped for pens 1
            ' wide or less.
            Dim b(0 To UBound(Crc.Style)) As Single
            Dim jj As Integer
            For jj = 0 To UBound(Crc.Style)
                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                    b(jj) = Crc.Style(jj) / crayon.Width
                Else
                    b(jj) = CSng(EchEcran * Crc.Style(jj) * Zoom)
                    If crayon.Width > 1 Then
                        b(jj) = b(jj) / crayon.Width
                    End If
                End If
            Next
            crayon.DashPattern = b
        End If

        If Graphique.PageUnit = GraphicsUnit.Millimeter Then
            If Crc.Visible = False Then GoTo sortie1
            ' On paper the arc is drawn only if the transformed centre and first two points all
            ' lie within 1e-6 of Profondeur; otherwise the function leaves returning False.
            CrcBis = Crc.MontageRapide(Matrice)
            If (Math.Abs(CrcBis.Centre.Z - Profondeur) > 0.000001) _
            Or (Math.Abs(CrcBis.Points(1).Z - Profondeur) > 0.000001) _
            Or (Math.Abs(CrcBis.Points(2).Z - Profondeur) > 0.000001) Then
                PlanParallèle = False
                GoTo sortie1
            End If
            ' A fresh full-range Cercle takes the transformed vector, radius, colour and style,
            ' and its start angle comes from the first transformed point through the circle's
            ' default member.
            autreCrc = New Cercle(0, 2 * Math.PI)
            autreCrc.Vecteur = CrcBis.Vecteur
            autreCrc.Rayon = CrcBis.Rayon
            autreCrc.Couleur = CrcBis.Couleur
            autreCrc.Style = CrcBis.Style
            autreCrc.Alpha0 = autreCrc(CrcBis.Points(1))
            ' When the transform flips the circle (Matrice(2,2) negative) the sweep is reversed,
            ' and the swap below restores Alpha0 <= Alpha1: start 1.0 with sweep 0.5 and sign -1
            ' gives 0.5 to 1.0.
            autreCrc.Alpha1 = autreCrc.Alpha0 + (CrcBis.Alpha1 - CrcBis.Alpha0) * Math.Sign(CrcBis.Matrice(2, 2))
            If autreCrc.Alpha1 < autreCrc.Alpha0 Then
                Dim tp As Double
                tp = autreCrc.Alpha1
                autreCrc.Alpha1 = autreCrc.Alpha0
                autreCrc.Alpha0 = tp
            End If

            ' On paper a zero sweep is treated as a full circle.
            If (Math.Abs(autreCrc.Alpha1 - autreCrc.Alpha0) < 0.000001) Then
                autreCrc.Alpha1 = autreCrc.Alpha0 + 2 * Math.PI '360Degrés
            End If
            DessineArc(autreCrc, Graphique, crayon)
            '------------------------------
            '-------Dessin dans l'écran----
            '------------------------------
        Else
            ' Points is indexed from 1, so a(jj) holds Points(jj + 1); fewer than two points
            ' cannot form a polyline.
            If Crc.Points.Count < 2 Then GoTo sortie1
            If Sélection = True Then
                crayon.Color = Color.Red
            End If
            ReDim a(0 To Crc.Points.Count - 1)
            Dim jj As Integer
            For jj = 0 To UBound(a)
                M = Déplace(Crc.Points(jj + 1), Matrice)
                If Math.Abs(M.Z - Profondeur) > 0.000001 Then
                    PlanParallèle = False
                End If
                ' Screen X is H0 + dH plus the scaled X; screen Y subtracts the scaled Y from V0
                ' because pixel rows grow downward.
                b1 = CSng((H0 + dH + M.X * RapportGlobal))
                c1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                a(jj) = New PointF(b1, c1)
            Next
            If PlanParallèle = True Then
                If (Crc.Visible = True) Or (VoirEffacés = True) Then
                    Graphique.DrawLines(crayon, a)
                End If
            Else
                ' Off-plane circles appear only in 3D view, as a thin dashed polyline in
                ' CouleurEffacé sized by Zoom and EchEcran.
                If Voir3D = True Then
                    crayon.Color = CouleurEffacé
                    crayon.Width = CSng(Zoom)
                    Dim CC(0 To 1) As Single
                    CC(0) = CSng(EchEcran * StylePointillé(0))
                    CC(1) = CSng(EchEcran * StylePointillé(1))
                    crayon.DashPattern = CC
                    Graphique.DrawLines(crayon, a)
                End If
            End If

            If Sélection = True Then
                ' Width 0 gives a one-pixel pen for the markers: a 6-pixel circle on the centre
                ' and an arrowhead at the last point.
                crayon.Width = 0
                M = Déplace(Crc.Centre.Coor, Matrice)
                b1 = CSng((H0 + dH + M.X * RapportGlobal))
                c1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                crayon.DashStyle = Drawing2D.DashStyle.Solid
                Graphique.DrawEllipse(crayon, New RectangleF(b1 - 3, c1 - 3, 6, 6))
                M = Déplace(Crc.Points(Crc.Points.Count - 1), Matrice)
                b1 = CSng((H0 + dH + M.X * RapportGlobal))
                c1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                M = Déplace(Crc.Points(Crc.Points.Count), Matrice)
                d1 = CSng((H0 + dH + M.X * RapportGlobal))
                e1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                ' The arrowhead direction runs from the last point back to the one before it,
                ' scaled to 12 pixels, and the two wings are offset sideways by a third of that.
                ' For points (0,0) then (10,0): f1 becomes -12 and g1 0, giving wings at (-2,-4)
                ' and (-2,4), both joined to (10,0).
                f1 = b1 - d1
                g1 = c1 - e1
                h1 = CSng(Math.Sqrt(f1 ^ 2 + g1 ^ 2))
                f1 = CSng(f1 * 12 / h1)
                g1 = CSng(g1 * 12 / h1)
                b1 = CSng(d1 + f1 - g1 / 3)
                c1 = CSng(e1 + g1 + f1 / 3)
                Graphique.DrawLine(crayon, b1, c1, d1, e1)
                b1 = CSng(d1 + f1 + g1 / 3)
                c1 = CSng(e1 + g1 - f1 / 3)
                Graphique.DrawLine(crayon, b1, c1, d1, e1)
            End If
        End If
        ' An invisible circle drawn because VoirEffacés is set still reports False.
        If Crc.Visible = False Then
            PlanParallèle = False
        End If
sortie1:
        crayon.Dispose()
        Return PlanParallèle
    End Function

    ''' <summary>
    ''' Draws Crc from its transformed copy CrcTri. A plane not facing the viewer is drawn only on
    ''' screen in 3D view, as a dashed polyline through points regenerated by Valider(36). A facing
    ''' plane is drawn as an exact arc through DessineArc, greyed according to the editing mode. The
    ''' result is False whenever the arc is greyed, off-plane, off-depth or invisible.
    ''' </summary>
    Private Function DessineCercle3(ByVal Crc As Cercle, ByVal Graphique As Graphics, ByVal Sélection As Boolean) As Boolean
        Dim PlanParallèle As Boolean
        Dim a() As PointF, b1 As Single, c1 As Single, d1 As Single, e1 As Single, f1 As Single, g1 As Single, h1 As Single
        Dim M As Coordonnées
        Dim CrcTri As Cercle
        Dim crayon As New Pen(Crc.Couleur)
        PlanParallèle = True
        If (Crc.Visible = False) Then
            If VoirEffacés = True Then
                crayon.Color = CouleurEffacé
            Else
                GoTo sortie1
            End If
        End If

        crayon.Width = CSng(Crc.Largeur * 0.1 * Zoom * EchEcran)
        If Crc.Style Is Nothing Then
            crayon.DashStyle = Drawing2D.DashStyle.Solid
        Else
            Dim b(0 To UBound(Crc.Style)) As Single
            Dim jj As Integer
            For jj = 0 To UBound(Crc.Style)
                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                    b(jj) = Crc.Style(jj) / crayon.Width
                Else
                    b(jj) = CSng(EchEcran * Crc.Style(jj) * Zoom)
                    If crayon.Width > 1 Then
                        b(jj) = b(jj) / crayon.Width
                    End If
                End If
            Next
            crayon.DashPattern = b
        End If
        CrcTri = Crc.MontageRapide(Matrice)
        ' Matrice(2,2) near ±1 means the circle's plane faces the viewer; any other value counts
        ' as off-plane, which is skipped on paper and shown only in 3D view.
        If 1 - Math.Abs(CrcTri.Matrice(2, 2)) > 0.0000001 Then
            If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                PlanParallèle = False
                GoTo sortie1
            Else
                PlanParallèle = False
                If Voir3D = True Then
                    ' CrcTri is already transformed, so its regenerated points are mapped straight
                    ' to the screen without Déplace.
                    CrcTri.Valider(36)
                    If CrcTri.Points.Count < 2 Then GoTo sortie1
                    ReDim a(0 To CrcTri.Points.Count - 1)
                    Dim jj As Integer
                    For jj = 0 To UBound(a)
                        b1 = CSng((H0 + dH + CrcTri.Points(jj + 1).X * RapportGlobal))
                        c1 = CSng((V0 - (dV + CrcTri.Points(jj + 1).Y * RapportGlobal)))
                        a(jj) = New PointF(b1, c1)
                    Next
                    crayon.Color = CouleurEffacé
                    crayon.Width = CSng(Zoom)
                    Dim CC(0 To 1) As Single
                    CC(0) = CSng(EchEcran * StylePointillé(0))
                    CC(1) = CSng(EchEcran * StylePointillé(1))
                    crayon.DashPattern = CC
                    Graphique.DrawLines(crayon, a)
                End If
            End If

        Else
            ' Each editing mode greys out circles that are not candidates for the current
            ' operation, judged from Lien and FigureCourante; greyed circles are still drawn but
            ' report False.
            If (ModuleGlobal.Mode = "Assembler une figure") And (Crc.Lien > 0) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If
            If (ModuleGlobal.Mode = "Eclater une figure") And (Crc.Lien = 0) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If
            If (ModuleGlobal.Mode = "Figure à Modifier") And (Crc.Lien = 0) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If
            If (ModuleGlobal.Mode = "Ajouter/Supprimer") And (Crc.Lien <> ModuleGlobal.FigureCourante) And (Crc.Lien > 0) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If
            If (ModuleGlobal.Mode = "Figure à fusionner") And (Crc.Lien = 0) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If
            If (ModuleGlobal.Mode = "Fusionner figures") And ((Crc.Lien = 0) Or (Crc.Lien = ModuleGlobal.FigureCourante)) Then
                PlanParallèle = False
                crayon.Color = CouleurEffacé
            End If

            ' A facing plane at the wrong depth is skipped on paper, drawn grey and dashed on
            ' screen in 3D view, and skipped otherwise.
            If Math.Abs(CrcTri.Centre.Z - Profondeur) > 0.000001 Then
                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                    PlanParallèle = False
                    GoTo sortie1
                Else
                    PlanParallèle = False
                    If Voir3D = True Then
                        crayon.Color = CouleurEffacé
                        crayon.Width = CSng(Zoom)
                        Dim CC(0 To 1) As Single
                        CC(0) = CSng(EchEcran * StylePointillé(0))
                        CC(1) = CSng(EchEcran * StylePointillé(1))
                        crayon.DashPattern = CC
                    Else
                        PlanParallèle = False
                        GoTo sortie1
                    End If
                End If
            End If
            ' The red selection colour is set after the greying, so it overrides any grey chosen
            ' above.
            If Sélection = True Then
                crayon.Color = Color.Red
            End If
            Dim trc As New Cercle(0, 2 * Math.PI)
            trc.Vecteur = CrcTri.Vecteur
            trc.Rayon = CrcTri.Rayon
            trc.Couleur = CrcTri.Couleur
            trc.Style = CrcTri.Style
            trc.Alpha0 = trc(CrcTri.Points(1))
            trc.Alpha1 = trc.Alpha0 + (CrcTri.Alpha1 - CrcTri.Alpha0) * Math.Sign(CrcTri.Matrice(2, 2))
            If trc.Alpha1 < trc.Alpha0 Then
                Dim tp As Double
                tp = trc.Alpha1
                trc.Alpha1 = trc.Alpha0
                trc.Alpha0 = tp
            End If

            ' Unlike DessineCercle2, a zero sweep is not drawn here and also skips the selection
            ' markers.
            If (Math.Abs(trc.Alpha1 - trc.Alpha0) < 0.000001) Then
                GoTo sortie1
            End If
            DessineArc(trc, Graphique, crayon)
            ' Arcs shorter than one degree get no selection markers.
            If Math.Abs(trc.Alpha1 - trc.Alpha0) * 180 / Math.PI < 1 Then GoTo sortie1
        End If

        If Sélection = True Then
            crayon.Width = 0
            M = Déplace(Crc.Centre.Coor, Matrice)
            b1 = CSng((H0 + dH + M.X * RapportGlobal))
            c1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
            crayon.DashStyle = Drawing2D.DashStyle.Solid
            Graphique.DrawEllipse(crayon, New RectangleF(b1 - 3, c1 - 3, 6, 6))
            ' The arrowhead uses the untransformed Crc points through Déplace and needs at least
            ' two of them; the off-plane 3D path also reaches these markers.
            If Crc.Points.Count > 1 Then
                M = Déplace(Crc.Points(Crc.Points.Count - 1), Matrice)
                b1 = CSng((H0 + dH + M.X * RapportGlobal))
                c1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                M = Déplace(Crc.Points(Crc.Points.Count), Matrice)
                d1 = CSng((H0 + dH + M.X * RapportGlobal))
                e1 = CSng((V0 - (dV + M.Y * RapportGlobal)))
                f1 = b1 - d1
                g1 = c1 - e1
                h1 = CSng(Math.Sqrt(f1 ^ 2 + g1 ^ 2))
                f1 = CSng(f1 * 12 / h1)
                g1 = CSng(g1 * 12 / h1)
                b1 = CSng(d1 + f1 - g1 / 3)
                c1 = CSng(e1 + g1 + f1 / 3)
                Graphique.DrawLine(crayon, b1, c1, d1, e1)
                b1 = CSng(d1 + f1 + g1 / 3)
                c1 = CSng(e1 + g1 - f1 / 3)
                Graphique.DrawLine(crayon, b1, c1, d1, e1)
            End If
        End If
        ' An invisible circle drawn because VoirEffacés is set still reports False.
        If Crc.Visible = False Then
            PlanParallèle = False
        End If
sortie1:
        crayon.Dispose()
        Return PlanParallèle
    End Function

End Class
