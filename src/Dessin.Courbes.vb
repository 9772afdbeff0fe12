' Draws the geometric elements of the drawing (lines, points, Bézier curves and tangent-driven
' curves) onto a Graphics surface. Each element is moved into view by Déplace with the shared
' Matrice, then mapped to the page through RapportGlobal, the H0/dH and V0/dV offsets, with Y
' flipped. Each routine picks its pen colour in the same order: elements off the current depth
' plane, then hidden elements, then the current editing Mode against the element's Lien, and
' finally selection, which turns the pen red. Millimetre-unit pages skip hidden and off-plane
' elements instead of greying them. Each routine returns whether the element was drawn in its
' normal state.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Draws the part of the segment Pt0→Pt1 between parameters u0 and u1. It returns True only
    ''' when both ends lie on the Profondeur plane and neither visibility nor Mode greyed the line;
    ''' selection does not change the result.
    ''' </summary>
    Private Function DessineDroite(ByVal Drt As Droite, ByVal Graphique As Graphics, ByVal Sélection As Boolean) As Boolean

        Dim Pinceau As New Pen(Drt.Couleur), Pt0 As New Point3D(0, 0, 0), Pt1 As New Point3D(0, 0, 0)
        ' On a millimetre page the width keeps its fraction. On screen it is rounded to whole
        ' units, so Largeur 7 at Zoom 1 and EchEcran 1 gives 0.7, which rounds to 1.
        If Graphique.PageUnit = GraphicsUnit.Millimeter Then
            Pinceau.Width = Drt.Largeur * 0.1 * Zoom * EchEcran
        Else
            Pinceau.Width = CType(Drt.Largeur * 0.1 * Zoom * EchEcran, Long)
        End If
        If Drt.Style Is Nothing Then
            Pinceau.DashStyle = Drawing2D.DashStyle.Solid
        Else
            ' GDI+ multiplies dash lengths by the pen width, so each length is divided by the
            ' width to keep its real size: a 2 mm dash with a 4 mm pen is stored as 0.5.
            Dim Style(UBound(Drt.Style)) As Single
            For i As Integer = 0 To UBound(Drt.Style)
                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                    Style(i) = Drt.Style(i) / Pinceau.Width
                Else
                    Style(i) = EchEcran * Drt.Style(i) * Zoom
                    ' On screen the lengths are first scaled by EchEcran and Zoom, for example 3 →
                    ' 6 at Zoom 2. They are divided only for pens wider than 1, so thin pens keep
                    ' the scaled lengths as they are.
                    If Pinceau.Width > 1 Then Style(i) = Style(i) / Pinceau.Width
                End If
            Next
            Pinceau.DashPattern = (Style)
        End If
        Pt0.Coor = Déplace(Drt.Pt0, Matrice)
        Pt1.Coor = Déplace(Drt.Pt1, Matrice)

        ' If either end is off the depth plane by more than 1e-6, the line is skipped when
        ' printing in millimetres or when Voir3D is off. Otherwise it is shown as a grey dotted
        ' line of width Zoom.
        If Math.Abs(Pt0.Z - Profondeur) > 0.000001 Or Math.Abs(Pt1.Z - Profondeur) > 0.000001 Then
            DessineDroite = False
            If Graphique.PageUnit = GraphicsUnit.Millimeter Or Not Voir3D Then Pinceau.Dispose() : Exit Function
            Pinceau.Color = CouleurEffacé
            Pinceau.Width = Zoom
            Dim Style(1) As Single
            Style(0) = EchEcran * StylePointillé(0)
            Style(1) = EchEcran * StylePointillé(1)
            Pinceau.DashPattern = (Style)
        Else
            DessineDroite = True
        End If
        ' A hidden line is never printed on a millimetre page. On screen it is drawn grey only
        ' when VoirEffacés is set.
        If Drt.Visible = False Then
            DessineDroite = False
            If Graphique.PageUnit = GraphicsUnit.Millimeter Then Pinceau.Dispose() : Exit Function
            If VoirEffacés Then
                Pinceau.Color = CouleurEffacé
            Else
                Pinceau.Dispose() : Exit Function
            End If
        End If

        ' Each editing mode greys the elements it does not act on, using Lien (0 meaning not in a
        ' figure) and FigureCourante. The line is still drawn, but the result becomes False.
        If Mode = "Assembler une figure" And Drt.Lien > 0 Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Eclater une figure" And Drt.Lien = 0 Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à Modifier" And Drt.Lien = 0 Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Ajouter/Supprimer" And Drt.Lien <> FigureCourante And Drt.Lien > 0 Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à fusionner" And Drt.Lien = 0 Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Fusionner figures" And (Drt.Lien = 0 Or Drt.Lien = FigureCourante) Then
            DessineDroite = False
            Pinceau.Color = CouleurEffacé
        End If
        If Sélection Then Pinceau.Color = Color.Red

        ' u0 and u1 interpolate along the moved segment before scaling. With Pt0.X=0, Pt1.X=10,
        ' u0=0.2, u1=0.8, RapportGlobal=2 and H0+dH=100, this gives x0=104 and x1=116. Y is
        ' subtracted from V0 so that larger Y goes up the screen.
        Dim x0 As Single = (Drt.u0 * (Pt1.X - Pt0.X) + Pt0.X) * RapportGlobal + H0 + dH
        Dim x1 As Single = (Drt.u1 * (Pt1.X - Pt0.X) + Pt0.X) * RapportGlobal + H0 + dH
        Dim y0 As Single = V0 - ((Drt.u0 * (Pt1.Y - Pt0.Y) + Pt0.Y) * RapportGlobal + dV)
        Dim y1 As Single = V0 - ((Drt.u1 * (Pt1.Y - Pt0.Y) + Pt0.Y) * RapportGlobal + dV)
        Graphique.DrawLine(Pinceau, x0, y0, x1, y1)

        'Dessine les extremites
        If Sélection Then
            ' A width of 0 makes GDI+ draw a one-pixel hairline, so the markers do not grow with
            ' Zoom.
            Pinceau.Width = 0
            Pinceau.DashStyle = DashStyle.Solid
            Graphique.DrawEllipse(Pinceau, New RectangleF(x0 - 3, y0 - 3, 6, 6))
            Dim l As Double = Math.Sqrt((x1 - x0) ^ 2 + (y1 - y0) ^ 2)
            ' The two wings of the arrowhead start at the end point. Each goes back
            ' 3.46·TailleDesPoints along the line and TailleDesPoints sideways, one to each side,
            ' giving a half-angle of about 16°.
            Dim x As Single = x1 - (3.46 * TailleDesPoints / l * (x1 - x0) + TailleDesPoints / l * (y1 - y0))
            Dim y As Single = y1 - 3.46 * TailleDesPoints / l * (y1 - y0) + TailleDesPoints / l * (x1 - x0)
            Graphique.DrawLine(Pinceau, x1, y1, x, y)
            x = x1 - 3.46 * TailleDesPoints / l * (x1 - x0) + TailleDesPoints / l * (y1 - y0)
            y = y1 - (3.46 * TailleDesPoints / l * (y1 - y0) + TailleDesPoints / l * (x1 - x0))
            Graphique.DrawLine(Pinceau, x1, y1, x, y)

        End If

        Pinceau.Dispose()

    End Function

    ''' <summary>
    ''' Draws a point as a cross whose arms are TailleDesPoints·Zoom long from the centre. It uses
    ''' the same plane, visibility and Mode rules as lines, but off-plane points only change colour
    ''' and get no dotted pattern.
    ''' </summary>
    Private Function DessinePoint(ByVal Pt As Point3D, ByVal Graphique As Graphics, ByVal Sélection As Boolean) As Boolean

        Dim Pinceau As New Pen(Pt.Couleur)
        Dim Pt0 As Coordonnées
        Pt0 = Déplace(Pt.Coor, Matrice)

        ' From here on, any runtime error moves on to the next statement, so a failing draw call
        ' leaves the result as last assigned.
        On Error Resume Next

        If Math.Abs(Pt0.Z - Profondeur) > 0.000001 Then
            DessinePoint = False
            If Graphique.PageUnit = GraphicsUnit.Millimeter Or Not Voir3D Then Pinceau.Dispose() : Exit Function
            Pinceau.Color = CouleurEffacé
        Else
            DessinePoint = True
        End If
        If Pt.Visible = False Then
            DessinePoint = False
            If Graphique.PageUnit = GraphicsUnit.Millimeter Then Pinceau.Dispose() : Exit Function
            If VoirEffacés Then
                Pinceau.Color = CouleurEffacé
            Else
                Pinceau.Dispose() : Exit Function
            End If
        End If

        If Mode = "Assembler une figure" And Pt.Lien > 0 Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Eclater une figure" And Pt.Lien = 0 Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à Modifier" And Pt.Lien = 0 Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Ajouter/Supprimer" And Pt.Lien <> FigureCourante And Pt.Lien > 0 Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à fusionner" And Pt.Lien = 0 Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Fusionner figures" And (Pt.Lien = 0 Or Pt.Lien = FigureCourante) Then
            DessinePoint = False
            Pinceau.Color = CouleurEffacé
        End If
        If Sélection Then Pinceau.Color = Color.Red

        Pinceau.DashStyle = DashStyle.Solid
        ' The horizontal arm comes first, then the vertical arm. Both use the same mapped centre
        ' as lines do.
        Graphique.DrawLine(Pinceau, CSng(H0 + dH + Pt0.X * RapportGlobal - TailleDesPoints * Zoom), CSng((V0 - dV) - Pt0.Y * RapportGlobal), _
                                    CSng(H0 + dH + Pt0.X * RapportGlobal + TailleDesPoints * Zoom), CSng((V0 - dV) - Pt0.Y * RapportGlobal))
        Graphique.DrawLine(Pinceau, CSng(H0 + dH + Pt0.X * RapportGlobal), CSng((V0 - dV) - Pt0.Y * RapportGlobal - TailleDesPoints * Zoom), _
                                    CSng(H0 + dH + Pt0.X * RapportGlobal), CSng((V0 - dV) - Pt0.Y * RapportGlobal + TailleDesPoints * Zoom))
        Pinceau.Dispose()

    End Function

    ''' <summary>
    ''' Draws a Bézier curve as a polyline through its Taille sampled points. When the curve is
    ''' selected, it also draws the control net with circles and an arrow at the last control point.
    ''' The final result is set at the end by comparing the pen colour with the curve's own colour.
    ''' </summary>
    Private Function DessineCourbeBézier(ByVal Bzr As Bézier, ByVal graphique As Graphics, ByVal Sélection As Boolean) As Boolean

        Dim Pinceau As New Pen(Bzr.Couleur)

        If Bzr.Visible = False Then
            DessineCourbeBézier = False
            If graphique.PageUnit = GraphicsUnit.Millimeter Then Pinceau.Dispose() : Exit Function
            If VoirEffacés Then
                Pinceau.Color = CouleurEffacé
            Else
                Pinceau.Dispose() : Exit Function
            End If
        End If

        ' As for lines, the width keeps its fraction on a millimetre page and is rounded to whole
        ' units on screen.
        If graphique.PageUnit = GraphicsUnit.Millimeter Then
            Pinceau.Width = Bzr.Largeur * 0.1 * Zoom * EchEcran
        Else
            Pinceau.Width = CType(Bzr.Largeur * 0.1 * Zoom * EchEcran, Long)
        End If

        If Bzr.Style Is Nothing Then
            Pinceau.DashStyle = DashStyle.Solid
        Else
            Dim Style(UBound(Bzr.Style)) As Single
            For i As Integer = 0 To UBound(Bzr.Style)
                If graphique.PageUnit = GraphicsUnit.Millimeter Then
                    Style(i) = Bzr.Style(i) / Pinceau.Width
                Else
                    Style(i) = EchEcran * Bzr.Style(i) * Zoom
                    If Pinceau.Width > 1 Then Style(i) = Style(i) / Pinceau.Width
                End If
            Next
            Pinceau.DashPattern = (Style)
        End If

        Dim Pt0 As Coordonnées
        Dim x, y As Single
        ' The curve is indexed from 1, so point k+1 fills array slot k.
        Dim Courbe(Bzr.Taille - 1) As PointF
        For k As Integer = 0 To UBound(Courbe)
            Pt0 = Déplace(Bzr(k + 1), Matrice)
            ' One off-plane sample is enough to switch the whole curve to the grey dotted pen.
            ' Later samples keep that pen.
            If Math.Abs(Pt0.Z - Profondeur) > 0.000001 Then
                DessineCourbeBézier = False
                If graphique.PageUnit = GraphicsUnit.Millimeter Or Not Voir3D Then Pinceau.Dispose() : Exit Function
                Pinceau.Color = CouleurEffacé
                Pinceau.Width = Zoom
                Dim Style(1) As Single
                Style(0) = EchEcran * StylePointillé(0)
                Style(1) = EchEcran * StylePointillé(1)
                Pinceau.DashPattern = (Style)
            End If
            x = H0 + dH + Pt0.X * RapportGlobal
            y = V0 - dV - Pt0.Y * RapportGlobal
            Courbe(k) = New PointF(x, y)
        Next

        If Mode = "Assembler une figure" And Bzr.Lien > 0 Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Eclater une figure" And Bzr.Lien = 0 Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à Modifier" And Bzr.Lien = 0 Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Ajouter/Supprimer" And Bzr.Lien <> FigureCourante And Bzr.Lien > 0 Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à fusionner" And Bzr.Lien = 0 Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Fusionner figures" And (Bzr.Lien = 0 Or Bzr.Lien = FigureCourante) Then
            DessineCourbeBézier = False
            Pinceau.Color = CouleurEffacé
        End If
        If Sélection Then Pinceau.Color = Color.Red

        graphique.DrawLines(Pinceau, Courbe)

        'Dessine les points de contrôle
        If Sélection Then
            Pinceau.Color = Color.Red
            Pinceau.Width = 0.1 * Zoom * EchEcran
            Pinceau.DashStyle = DashStyle.Solid
            Dim x0, y0, x1, y1 As Single
            ' Each control point gets a circle of size 6·Zoom. x0/y0 keep the previous point, so
            ' after the loop they hold the second-to-last control point.
            Dim Réseau(Bzr.Réseau.Count - 1) As PointF
            For Indice As Integer = 0 To UBound(Réseau)
                x0 = x1 : y0 = y1
                Pt0 = Déplace(Bzr.Réseau.Item(Indice + 1), Matrice)
                x1 = H0 + dH + Pt0.X * RapportGlobal
                y1 = V0 - (dV + Pt0.Y * RapportGlobal)
                Réseau(Indice) = New PointF(x1, y1)
                graphique.DrawEllipse(Pinceau, New RectangleF(CType(x1 - 3 * Zoom, Single), CType(y1 - 3 * Zoom, Single), CType(6 * Zoom, Single), CType(6 * Zoom, Single)))
            Next
            If Bzr.StyleRéseau Is Nothing Then
                Pinceau.DashStyle = DashStyle.Solid
            Else
                ' StyleRéseau is used as the dash pattern as it is, without the width or zoom
                ' scaling applied to Style.
                Pinceau.DashPattern = Bzr.StyleRéseau
            End If
            graphique.DrawLines(Pinceau, Réseau)
            Pinceau.DashStyle = DashStyle.Solid
            Pinceau.Width = 0.2 * Zoom * EchEcran
            Dim dx, dy, l As Single
            ' The arrow at the last control point points in from the previous one. The direction
            ' is scaled to 12·Zoom, and the wings are offset by a third of it sideways, a
            ' half-angle of about 18°.
            dx = x0 - x1 : dy = y0 - y1
            l = CType(Sqrt(dx ^ 2 + dy ^ 2), Single)
            dx = dx * 12 * Zoom / l : dy = dy * 12 * Zoom / l
            x0 = x1 + dx - dy / 3 : y0 = y1 + dy + dx / 3
            graphique.DrawLine(Pinceau, x0, y0, x1, y1)
            x0 = x1 + dx + dy / 3 : y0 = y1 + dy - dx / 3
            graphique.DrawLine(Pinceau, x0, y0, x1, y1)
        End If
        ' This replaces every earlier assignment to the result. Any grey or red colour gives False
        ' unless it equals the curve's own colour.
        If Pinceau.Color.Equals(Bzr.Couleur) Then DessineCourbeBézier = True Else DessineCourbeBézier = False
        Pinceau.Dispose()

    End Function

    ''' <summary>
    ''' Draws a curve defined by the points in Lieu and the tangents at each end of every segment,
    ''' as a polyline through its computed Points. When the curve is selected, it also shows the
    ''' tangent handles and the Lieu points.
    ''' </summary>
    Private Function dessineCourbeLT(ByVal CLT As CourbeLT, ByVal graphique As Graphics, ByVal Sélection As Boolean) As Boolean

        Dim Tgt As New Droite, Pinceau As New Pen(CLT.Couleur)
        ' Too few passing points or computed points, or no tangents, ends the call with the
        ' default result False and draws nothing.
        If CLT.Lieu.Count < 2 Then Pinceau.Dispose() : Exit Function
        If CLT.Tangentes0.Count = 0 Then Pinceau.Dispose() : Exit Function
        If CLT.Tangentes1.Count = 0 Then Pinceau.Dispose() : Exit Function
        If CLT.Points.Count < 2 Then Pinceau.Dispose() : Exit Function

        If CLT.Visible = False Then
            dessineCourbeLT = False
            If graphique.PageUnit = GraphicsUnit.Millimeter Then Pinceau.Dispose() : Exit Function
            If VoirEffacés Then
                Pinceau.Color = CouleurEffacé
            Else
                Pinceau.Dispose() : Exit Function
            End If
        End If

        ' Unlike lines and Bézier curves, the width is never rounded, even on screen.
        Pinceau.Width = CLT.Largeur * 0.1 * Zoom * EchEcran

        If CLT.Style Is Nothing Then
            Pinceau.DashStyle = DashStyle.Solid
        Else
            Dim Style(UBound(CLT.Style)) As Single
            For i As Integer = 0 To UBound(CLT.Style)
                If graphique.PageUnit = GraphicsUnit.Millimeter Then
                    Style(i) = CLT.Style(i) / Pinceau.Width
                Else
                    Style(i) = EchEcran * CLT.Style(i) * Zoom
                    If Pinceau.Width > 1 Then Style(i) = Style(i) / Pinceau.Width
                End If
            Next
            Pinceau.DashPattern = (Style)
        End If

        Dim PtL As Coordonnées
        Dim x, y As Single
        Dim Courbe(CLT.Points.Count - 1) As PointF
        For k As Integer = 0 To UBound(Courbe)
            PtL = Déplace(CType(CLT.Points.Item(k + 1), Coordonnées), Matrice)
            If Math.Abs(PtL.Z - Profondeur) > 0.000001 Then
                dessineCourbeLT = False
                If graphique.PageUnit = GraphicsUnit.Millimeter Or Not Voir3D Then Pinceau.Dispose() : Exit Function
                Pinceau.Color = CouleurEffacé
                Pinceau.Width = Zoom
                Dim Style(1) As Single
                Style(0) = EchEcran * StylePointillé(0)
                Style(1) = EchEcran * StylePointillé(1)
                Pinceau.DashPattern = (Style)
            End If
            x = H0 + dH + PtL.X * RapportGlobal
            y = V0 - (dV + PtL.Y * RapportGlobal)
            Courbe(k) = New PointF(x, y)
        Next
        If UBound(Courbe) = 0 Then Pinceau.Dispose() : Exit Function

        If Mode = "Assembler une figure" And CLT.Lien > 0 Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Eclater une figure" And CLT.Lien = 0 Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à Modifier" And CLT.Lien = 0 Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Ajouter/Supprimer" And CLT.Lien <> FigureCourante And CLT.Lien > 0 Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Figure à fusionner" And CLT.Lien = 0 Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        If Mode = "Fusionner figures" And (CLT.Lien = 0 Or CLT.Lien = FigureCourante) Then
            dessineCourbeLT = False
            Pinceau.Color = CouleurEffacé
        End If
        ' A selected curve is drawn as a red hairline, and the markers below use that same
        ' hairline pen.
        If Sélection Then
            Pinceau.Color = Color.Red
            Pinceau.Width = 0
        End If
        graphique.DrawLines(Pinceau, Courbe)

        'Dessine les points de contrôle
        If Sélection Then
            Tgt.u0 = 0 : Tgt.u1 = 1 : Tgt.Largeur = 0
            Tgt.Visible = True : Tgt.Couleur = Color.Red
            ' Segment i runs from Lieu(i) to Lieu(i+1). Its start handle is Lieu(i) plus half of
            ' Tangentes0(i), drawn with an arrow by DessineTangente. This needs at least
            ' Lieu.Count−1 items in each tangent collection.
            For Indice As Integer = 1 To CLT.Lieu.Count - 1
                Tgt.Pt1.X = CLT.Lieu.Item(Indice).x + CLT.Tangentes0.Item(Indice).x / 2
                Tgt.Pt1.Y = CLT.Lieu.Item(Indice).y + CLT.Tangentes0.Item(Indice).y / 2
                Tgt.Pt1.Z = CLT.Lieu.Item(Indice).z + CLT.Tangentes0.Item(Indice).z / 2
                Tgt.Pt0 = CLT.Lieu.Item(Indice)
                DessineTangente(Tgt, Color.Red, graphique)
                ' The end handle runs from Lieu(i+1) minus half of Tangentes1(i) up to Lieu(i+1).
                ' It is drawn through DessineDroite, so the plane and Mode greying rules apply to
                ' it, and a 6×6 square marks its free end.
                Tgt.Pt0.X = CLT.Lieu.Item(Indice + 1).x - CLT.Tangentes1.Item(Indice).x / 2
                Tgt.Pt0.Y = CLT.Lieu.Item(Indice + 1).y - CLT.Tangentes1.Item(Indice).y / 2
                Tgt.Pt0.Z = CLT.Lieu.Item(Indice + 1).z - CLT.Tangentes1.Item(Indice).z / 2
                Tgt.Pt1 = CLT.Lieu.Item(Indice + 1)
                DessineDroite(Tgt, graphique, False)
                PtL = Déplace(Tgt.Pt0, Matrice)
                x = H0 + dH + PtL.X * RapportGlobal
                y = V0 - (dV + PtL.Y * RapportGlobal)
                graphique.DrawRectangle(Pinceau, New Rectangle(CType(x - 3, Integer), CType(y - 3, Integer), 6, 6))
            Next
            ' Each passing point gets a 6-pixel circle, including the last one, which the handle
            ' loop only reaches as an end point.
            For Indice As Integer = 1 To CLT.Lieu.Count
                PtL = Déplace(CLT.Lieu.Item(Indice), Matrice)
                x = H0 + dH + PtL.X * RapportGlobal
                y = V0 - (dV + PtL.Y * RapportGlobal)
                graphique.DrawEllipse(Pinceau, New RectangleF(x - 3, y - 3, 6, 6))
            Next
        End If
        ' As for Bézier curves, the result depends only on whether the pen still has the curve's
        ' own colour.
        If Pinceau.Color.Equals(CLT.Couleur) Then dessineCourbeLT = True Else dessineCourbeLT = False
        Pinceau.Dispose()

    End Function

    ''' <summary>
    ''' Draws the u0–u1 part of a segment as a solid hairline in the given colour, with an arrowhead
    ''' at the u1 end. It ignores depth, visibility and Mode.
    ''' </summary>
    Private Sub DessineTangente(ByVal Drt As Droite, ByVal Couleur As Color, ByVal Graphique As Graphics)

        Dim Pinceau As New Pen(Couleur), Pt0 As New Point3D(0, 0, 0), Pt1 As New Point3D(0, 0, 0)
        Pinceau.DashStyle = DashStyle.Solid
        Pt0.Coor = Déplace(Drt.Pt0, Matrice)
        Pt1.Coor = Déplace(Drt.Pt1, Matrice)
        Dim x0 As Single = (Drt.u0 * (Pt1.X - Pt0.X) + Pt0.X) * RapportGlobal + H0 + dH
        Dim x1 As Single = (Drt.u1 * (Pt1.X - Pt0.X) + Pt0.X) * RapportGlobal + H0 + dH
        Dim y0 As Single = V0 - ((Drt.u0 * (Pt1.Y - Pt0.Y) + Pt0.Y) * RapportGlobal + dV)
        Dim y1 As Single = V0 - ((Drt.u1 * (Pt1.Y - Pt0.Y) + Pt0.Y) * RapportGlobal + dV)
        Pinceau.Width = 0
        Graphique.DrawLine(Pinceau, x0, y0, x1, y1)
        Pinceau.Width = 0
        Pinceau.Color = Couleur
        Dim x, y As Single
        x = x0 - x1 : y = y0 - y1
        Dim l As Single = CType(Sqrt(x ^ 2 + y ^ 2), Single)
        ' The back-pointing direction is scaled to 12 units, not multiplied by Zoom as in the
        ' Bézier arrow. Each wing adds a third of it sideways, about 18° from the line.
        x = x * 12 / l : y = y * 12 / l
        x0 = x1 + x - y / 3 : y0 = y1 + y + x / 3
        Graphique.DrawLine(Pinceau, x0, y0, x1, y1)
        x0 = x1 + x + y / 3 : y0 = y1 + y - x / 3
        Graphique.DrawLine(Pinceau, x0, y0, x1, y1)
        Pinceau.Dispose()

    End Sub

End Class
