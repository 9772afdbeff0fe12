' Renders a 3D model as a 2D projection in a picture box and turns mouse input into model
' coordinates for the owning form. On each paint it rotates the three reference axes and every
' geometry entity through the view matrix Matrice. It then maps them to pixels with the shared
' scale Echelle and the origin offsets H0 and V0. Selected entities are drawn afterwards, in red,
' so they sit on top. Mouse handlers run the inverse mapping (pixels divided by Echelle, then
' Replace with the same Matrice) and report the result through events. Matrice, Echelle, H0, V0
' and Profondeur must agree between painting and picking, or clicks land away from the drawn
' shapes.
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal
Public Class Vue
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' View matrix with indices 0 to 2 in both dimensions. Every draw routine passes it to Déplace,
    ''' and every mouse handler passes it to Replace.
    ''' </summary>
    Public Matrice(2, 2) As Double
    ''' <summary>
    ''' Z given to the clicked point in MouseDown before it goes through Replace; the click's screen
    ''' X and Y alone cannot supply it.
    ''' </summary>
    Public Profondeur As Double = 0
    Public H0, V0 As Double ' Position du centre des coordonnées cartésiennes par rapport au centre de la fenêtre
    ''' <summary>
    ''' Axis directions after Déplace, recomputed on every paint. Their X and Y are used as pixel
    ''' offsets, without Echelle.
    ''' </summary>
    Dim AxX, AxY, AxZ As Coordonnées
    Dim PoliceXYZ As New Font("Arial", 8)
    ''' <summary>
    ''' True only between a middle-button press and the next mouse-up of any button; it switches
    ''' MouseMove from reporting position to panning.
    ''' </summary>
    Private Bouger As Boolean
    ''' <summary>
    ''' Both values are overwritten on every drag move, so each Focalisée carries only the step
    ''' since the previous move.
    ''' </summary>
    Private Hdown, Vdown As Double ' Position de la souris (coordonnées écran) lors de l'appui du Bouton

    ''' <summary>
    ''' Coordinates are the click after Replace, in model units. Z comes from Profondeur.
    ''' </summary>
    Public Event Cliquée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) ' Clic gauche
    Public Event Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
    Public Event Stopée()
    ''' <summary>
    ''' Pan step in model units, obtained from the pixel delta divided by Echelle and then passed
    ''' through Replace.
    ''' </summary>
    Public Event Focalisée(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double) ' Clic central
    Public Event Zoomée()

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' The pen and brushes are created once per paint and released at the end of this handler.
        Dim Crayon As New Pen(CouleurRéférentiels), Pinceau As New SolidBrush(CouleurPapier), PinceauTexte As New SolidBrush(CouleurRéférentiels)
        Dim Height1, Width1, dx, dy, Height2, Width2 As Single
        Dim Dim1 As New SizeF

     ' A failing statement is skipped and the next one runs, so an error inside one entity's
     ' drawing routine does not stop the remaining entities or the disposal at the end.
     On Error Resume Next
        e.Graphics.Clear(CouleurPapier)
        AxX = Déplace(AxeX, Matrice)
        AxY = Déplace(AxeY, Matrice)
        AxZ = Déplace(AxeZ, Matrice)
        ' Height1 and Width1 hold the horizontal and vertical pixel position of the model origin,
        ' despite their names. The vertical value is flipped because screen Y grows downward.
        Height1 = H0
        Width1 = Me.Height - V0
        ' The size of the letter "x" is used to centre each axis label and the paper-coloured box
        ' painted behind it.
        Dim1 = e.Graphics.MeasureString("x", PoliceXYZ, New SizeF(500, 500), StringFormat.GenericDefault, dx, dy)

        ' Dessin des axes
        Height2 = H0 + AxX.X
        ' The axis end is offset by the rotated axis in raw pixels, so the axis keeps the same
        ' on-screen length at any zoom.
        Width2 = Me.Height - (V0 + AxX.Y)
        e.Graphics.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        ' When the axis projects onto the origin (seen end-on), its label is skipped, so labels
        ' never pile up on the origin.
        If Height1 = Height2 And Width1 = Width2 Then
        Else
            ' The paper-coloured box clears the axis line under the label before the text is
            ' drawn.
            e.Graphics.FillRectangle(Pinceau, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2, Dim1.Width, Dim1.Height)
            e.Graphics.DrawString("x", PoliceXYZ, PinceauTexte, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2)
        End If
        ' Same steps as the X axis, for the Y axis.
        Height2 = H0 + AxY.X
        Width2 = Me.Height - (V0 + AxY.Y)
        e.Graphics.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        If Height1 = Height2 And Width1 = Width2 Then
        Else
            e.Graphics.FillRectangle(Pinceau, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2, Dim1.Width, Dim1.Height)
            e.Graphics.DrawString("y", PoliceXYZ, PinceauTexte, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2)
        End If
        ' Same steps again, for the Z axis.
        Height2 = H0 + AxZ.X
        Width2 = Me.Height - (V0 + AxZ.Y)
        e.Graphics.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        If Height1 = Height2 And Width1 = Width2 Then
        Else
            e.Graphics.FillRectangle(Pinceau, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2, Dim1.Width, Dim1.Height)
            e.Graphics.DrawString("z", PoliceXYZ, PinceauTexte, Height2 - Dim1.Width / 2, Width2 - Dim1.Height / 2)
        End If

        ' Dessin de la géométrie
        For Each Objet In Géométrie
            ' Hidden entities are drawn only when VoirEffacés is set. The drawing routine then
            ' gives them the erased colour.
            If Objet.Visible Or VoirEffacés Then
                ' Dispatch is on the exact runtime type name, a type nested in ModuleGéométrie
                ' written with "+". A derived type or any type not listed here is not drawn.
                Select Case Objet.GetType.ToString()
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        DessinePoint(DirectCast(Objet, Point3D), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+Droite"
                        DessineDroite(DirectCast(Objet, Droite), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        DessineCercle(DirectCast(Objet, Cercle), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        DessineCourbeBézier(DirectCast(Objet, Bézier), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        dessineCourbeLT(DirectCast(Objet, CourbeLT), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                        DessineSurfaceBézier(DirectCast(Objet, SurfaceBézier), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+Surface"
                        DessineSurface(DirectCast(Objet, Surface), e.Graphics, False)
                    Case "Vallevo.ModuleGéométrie+Plan"
                        DessinePlan(DirectCast(Objet, Plan), e.Graphics, False)
                End Select
            End If
        Next
        ' Dessin de la sélection
        For Each Objet In EntitésSélectionnées
            ' This pass runs after the normal pass, so selected entities are redrawn in red over
            ' their normal rendering.
            Select Case Objet.GetType.ToString()
                ' A Rappel draws its three lines with Sélection False, so they keep the colour
                ' chosen from each line's own visibility and colour rather than red.
                Case "Vallevo.ModuleGéométrie+Rappel"
                    DessineDroite(DirectCast(Objet.DroiteX, Droite), e.Graphics, False)
                    DessineDroite(DirectCast(Objet.DroiteY, Droite), e.Graphics, False)
                    DessineDroite(DirectCast(Objet.DroiteZ, Droite), e.Graphics, False)
                Case "Vallevo.ModuleGéométrie+Point3D"
                    DessinePoint(DirectCast(Objet, Point3D), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Droite"
                    DessineDroite(DirectCast(Objet, Droite), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    DessineCercle(DirectCast(Objet, Cercle), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Bézier"
                    DessineCourbeBézier(DirectCast(Objet, Bézier), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    dessineCourbeLT(DirectCast(Objet, CourbeLT), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                    DessineSurfaceBézier(DirectCast(Objet, SurfaceBézier), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Surface"
                    DessineSurface(DirectCast(Objet, Surface), e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Plan"
                    DessinePlan(DirectCast(Objet, Plan), e.Graphics, True)
            End Select
        Next
        Crayon.Dispose()
        Pinceau.Dispose()
        PinceauTexte.Dispose()
    End Sub

    ''' <summary>
    ''' Refresh on the picture box invalidates it and repaints it at once, so callers see the new
    ''' view before this call returns.
    ''' </summary>
    Public Overloads Overrides Sub Refresh()
        ' Réactualisation de l'affichage
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Converts a press to model coordinates. For H0 = 100, V0 = 50, Echelle = 2 and a height of
    ''' 400, a press at (120, 310) gives X = 10 and Y = (400 − 360) / 2 = 20.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Pt As Coordonnées
        Dim X, Y As Double
        ' Le clic gauche décrit un point du plan horizontal de la vue en direction d'un solide
        ' Le clic central agit sur le dessin (report, déplacement, focale)
        ' La position du point de la souris est ramenée dans le repère de la vue par la matrice
        X = (e.X - H0) / Echelle
        ' The picture box height flips the screen Y axis, matching the mapping used when drawing.
        Y = (PictureBox1.Height - (e.Y + V0)) / Echelle
        Pt = New Coordonnées(X, Y, Profondeur)
        ' Replace with Matrice is applied to the point built from screen values, while the draw
        ' routines apply Déplace with Matrice to model points.
        Pt = Replace(Pt, Matrice)
        ' Génération de la droite qui délimite le plan horizontal de référence de l'objet
        ' Cette droite est issue du clic et dirigée suivant les Z dans les deux sens
        DClick = New Droite(0, 1)
        ' The two ends at Z = ±1000000 in view space bracket the model along the viewing depth, so
        ' the line crosses the whole scene through the clicked pixel.
        DClick.Pt0 = New Coordonnées(X, Y, -1000000)
        DClick.Pt0 = Replace(DClick.Pt0, Matrice)
        DClick.Pt1 = New Coordonnées(X, Y, 1000000)
        DClick.Pt1 = Replace(DClick.Pt1, Matrice)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            RaiseEvent Cliquée(Pt.X, Pt.Y, Pt.Z)
        End If
        ' Only the middle button starts panning. The press position is stored so the first move
        ' gives a step from here.
        If e.Button = System.Windows.Forms.MouseButtons.Middle Then
            Bouger = True
            Hdown = e.X
            Vdown = e.Y
        End If
        ' A modal dialog opened by the click leaves the focus elsewhere under Mono.
        PictureBox1.Focus()
    End Sub

    ''' <summary>
    ''' The Else branch runs whenever no middle-button drag is active.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim X, Y As Double
        Dim Pt As Coordonnées
        If Bouger = True Then   ' Déplacement horizontal du dessin par glissé du bouton central de souris
            ' The step is measured from the last stored pixel position, which is then replaced at
            ' once. With Echelle = 2, a move of 10 px right and 4 px down gives (5, −2, 0) before
            ' Replace.
            X = (e.X - Hdown) / Echelle
            Hdown = e.X
            Y = (e.Y - Vdown) / Echelle
            Vdown = e.Y
            ' Y is negated because screen Y grows downward. Z is 0 so the pan stays in the view
            ' plane.
            Pt = New Coordonnées(X, -Y, 0)
            Pt = Replace(Pt, Matrice)
            RaiseEvent Focalisée(Pt.X, Pt.Y, Pt.Z)
        Else    ' Position de la souris dans le repère de la vue
            ' Unlike MouseDown, Z is 0 rather than Profondeur, and the division by Echelle comes
            ' after Replace instead of before.
            Pt = New Coordonnées(e.X - H0, PictureBox1.Height - (e.Y + V0), 0)
            Pt = Replace(Pt, Matrice)
            RaiseEvent Bougée(Pt.X / Echelle, Pt.Y / Echelle, Pt.Z / Echelle)
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        ' One notch (Delta 120) multiplies the scale by 1.06, and one notch back multiplies it by
        ' 0.94. A notch in and out leaves 0.9964 of the start rather than exactly the start.
        Echelle = Echelle * (2000 + e.Delta) / 2000
        ' The wheel handler does not repaint. Zoomée is the only signal that the scale changed.
        RaiseEvent Zoomée()
    End Sub

    ''' <summary>
    ''' Draws the part of the line between parameters u0 and u1. When selected, it also draws a
    ''' circle at the u0 end and an arrowhead at the u1 end.
    ''' </summary>
    Private Sub DessineDroite(ByVal Drt As Droite, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Crayon As New Pen(CouleurDroites)
        Dim Pt0, Pt1 As New Point3D
        Dim Height1, Height2, Width1, Width2 As Single
        ' Colour order: red when selected, CouleurDroites when visible. A hidden line whose
        ' Couleur equals CouleurLigneRappel keeps that colour; any other hidden line gets
        ' CouleurEffacé.
        If Sélection = True Then Crayon.Color = Color.Red Else If Drt.Visible = True Then Crayon.Color = CouleurDroites Else If Drt.Couleur.Equals(CouleurLigneRappel) Then Crayon.Color = CouleurLigneRappel Else Crayon.Color = CouleurEffacé
        Pt0.Coor = Déplace(Drt.Pt0, Matrice)
        Pt1.Coor = Déplace(Drt.Pt1, Matrice)

        ' Interpolation along Pt0 to Pt1 after rotation. If the rotated X runs from 0 to 10 with
        ' u0 = −1 and u1 = 2, the ends are at X = −10 and 20, times Echelle, plus H0.
        Height1 = (Drt.u0 * (Pt1.X - Pt0.X) + Pt0.X) * Echelle + H0
        Height2 = (Drt.u1 * (Pt1.X - Pt0.X) + Pt0.X) * Echelle + H0
        Width1 = PictureBox1.Height - ((Drt.u0 * (Pt1.Y - Pt0.Y) + Pt0.Y) * Echelle + V0)
        Width2 = PictureBox1.Height - ((Drt.u1 * (Pt1.Y - Pt0.Y) + Pt0.Y) * Echelle + V0)

        Graphique.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        If Sélection = True Then
            Crayon.Width = 2
            Crayon.DashStyle = Drawing2D.DashStyle.Solid
            Graphique.DrawEllipse(Crayon, New RectangleF(Height1 - 3, Width1 - 3, 6, 6))
            Dim dx, dy As Single
            ' C is the on-screen length of the drawn segment. The offsets below divide by it to
            ' get a unit direction.
            Dim C As Double = Math.Sqrt((Height2 - Height1) ^ 2 + (Width2 - Width1) ^ 2)
            ' Each barb starts 3.46 × TailleDesPoints back from the tip along the line and
            ' TailleDesPoints to one side, a half-angle of about 16 degrees. The second barb
            ' mirrors the side offset.
            dx = Height2 - (3.46 * TailleDesPoints / C * (Height2 - Height1) + TailleDesPoints / C * (Width2 - Width1))
            dy = Width2 - 3.46 * TailleDesPoints / C * (Width2 - Width1) + TailleDesPoints / C * (Height2 - Height1)
            Graphique.DrawLine(Crayon, Height2, Width2, dx, dy)
            dx = Height2 - 3.46 * TailleDesPoints / C * (Height2 - Height1) + TailleDesPoints / C * (Width2 - Width1)
            dy = Width2 - (3.46 * TailleDesPoints / C * (Width2 - Width1) + TailleDesPoints / C * (Height2 - Height1))
            Graphique.DrawLine(Crayon, Height2, Width2, dx, dy)
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a cross of half-width TailleDesPoints pixels. The arms are not multiplied by Echelle,
    ''' so the mark keeps its size at any zoom.
    ''' </summary>
    Private Sub DessinePoint(ByVal Pt As Point3D, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Crayon As New Pen(CouleurPoints)
        Dim X1, X2, Y1, Y2 As Single
        Dim CoP As Coordonnées = Déplace(Pt.Coor, Matrice)
        If Sélection = True Then
            Crayon.Color = Color.Red
        ElseIf Pt.Visible = True Then
            Crayon.Color = CouleurPoints
        Else
            Crayon.Color = CouleurEffacé
        End If
        ' Dessin d'un point (croix de 2 X TailleDesPoint)
        X1 = H0 + CoP.X * Echelle - TailleDesPoints
        Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
        X2 = H0 + CoP.X * Echelle + TailleDesPoints
        Y2 = Y1
        ' Dessin du point
        Graphique.DrawLine(Crayon, X1, Y1, X2, Y2)
        ' Vertical arm: the offset sits inside the subtraction from the height, so
        ' +TailleDesPoints moves the end up on screen.
        X1 = H0 + CoP.X * Echelle
        Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle + TailleDesPoints)
        X2 = X1
        Y2 = PictureBox1.Height - (V0 + CoP.Y * Echelle - TailleDesPoints)
        Graphique.DrawLine(Crayon, X1, Y1, X2, Y2)
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the sampled curve as a polyline. When selected, it also draws the control points, the
    ''' dashed control net, and an arrowhead at the last control point.
    ''' </summary>
    Private Sub DessineCourbeBézier(ByVal Bzr As Bézier, ByVal graphique As Graphics, ByVal Sélection As Boolean)
        Dim Crayon As Pen = New Pen(CouleurCourbeBézier)
        Dim X1, Y1, X12, Y12, Dx, Dy, C As Single
        Dim CoP As Coordonnées
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If Bzr.Visible = True Then
                Crayon.Color = CouleurCourbeBézier
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If
        ' Dessin de la courbe
        Dim PtsC(0 To Bzr.Taille - 1) As PointF
        ' Bzr is indexed from 1 to Taille, and the array slot i takes sample i + 1.
        For i As Integer = 0 To UBound(PtsC)
            CoP = Déplace(Bzr(i + 1), Matrice)
            X1 = H0 + CoP.X * Echelle
            Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            PtsC(i) = New PointF(X1, Y1)
        Next
        graphique.DrawLines(Crayon, PtsC)
        ' Sélection
        If Sélection = True Then
            Crayon.DashStyle = Drawing2D.DashStyle.Solid
            ' Dessin des points de contrôle
            ReDim PtsC(0 To Bzr.Réseau.Count - 1)
            For i As Integer = 0 To UBound(PtsC)
                ' X1 and Y1 keep the previous control point, so after the loop they hold the
                ' next-to-last point and X12, Y12 the last one.
                X1 = X12
                Y1 = Y12
                CoP = Déplace(Bzr.Réseau.Item(i + 1), Matrice)
                X12 = H0 + CoP.X * Echelle
                Y12 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                PtsC(i) = New PointF(X12, Y12)
                graphique.DrawEllipse(Crayon, New RectangleF(X12 - 3, Y12 - 3, 6, 6))
            Next
            ' Dessin du réseau de contrôle
            Crayon.DashPattern = StyleMixte
            graphique.DrawLines(Crayon, PtsC)
            ' Dessin des tangentes
            Crayon.DashStyle = Drawing2D.DashStyle.Solid
            Crayon.Width = 2
            ' The direction from the last control point back to the previous one is scaled to 12
            ' px. The barbs add ±1/3 of its perpendicular, a half-angle of about 18 degrees.
            Dx = X1 - X12
            Dy = Y1 - Y12
            C = Math.Sqrt(Dx ^ 2 + Dy ^ 2)
            Dx = Dx * 12 / C
            Dy = Dy * 12 / C
            X1 = X12 + Dx - Dy / 3
            Y1 = Y12 + Dy + Dx / 3
            graphique.DrawLine(Crayon, X1, Y1, X12, Y12)
            X1 = X12 + Dx + Dy / 3
            Y1 = Y12 + Dy - Dx / 3
            graphique.DrawLine(Crayon, X1, Y1, X12, Y12)
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a curve from its sampled Points. When selected, it also draws, for each segment
    ''' between consecutive Lieu nodes, a start tangent arrow and an end handle marked with a
    ''' square, then circles on every node.
    ''' </summary>
    Private Sub dessineCourbeLT(ByVal CLT As CourbeLT, ByVal graphique As Graphics, ByVal Sélection As Boolean)
        Dim Tgt As Droite
        Dim Crayon As New Pen(CouleurCourbeLT)
        Dim X1, Y1, X12, Y12 As Single
        Dim CoP As Coordonnées
        ' Abandon si le dessin n'est pas réalisable
        If CLT.Lieu.Count = 0 Or CLT.Tangentes0.Count = 0 Or CLT.Tangentes1.Count = 0 Then Crayon.Dispose() : Exit Sub
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If CLT.Visible = True Then
                Crayon.Color = CouleurCourbeLT
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If
        ' Dessin de la courbe au travers des points d'inflexion
        Dim PtsC(0 To CLT.Points.Count - 1) As PointF
        For i As Integer = 0 To UBound(PtsC)
            CoP = Déplace(CLT.Points(i + 1), Matrice)
            X1 = H0 + CoP.X * Echelle
            Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            PtsC(i) = New PointF(X1, Y1)
        Next
        ' Sécurité
        If UBound(PtsC) = 0 Then Crayon.Dispose() : Exit Sub
        ' Tracé de la courbe par points
        graphique.DrawLines(Crayon, PtsC)
        ' Parameters 0 and 1 make DessineDroite draw exactly from Pt0 to Pt1, with the arrowhead
        ' on Pt1.
        Tgt.u0 = 0
        Tgt.u1 = 1
        Tgt.Visible = True
        ' Tracé en mode sélection
        If Sélection = True Then
            Crayon.Color = Color.Red
            ' Points de contrôle et tangentes
            For i As Integer = 1 To CLT.Lieu.Count - 1
                ' Half of the start tangent is drawn. With Lieu(1) = (0, 0, 0) and Tangentes0(1) =
                ' (4, 2, 0), the arrow goes to (2, 1, 0).
                Tgt.Pt1.X = CLT.Lieu.Item(i).x + CLT.Tangentes0.Item(i).x / 2
                Tgt.Pt1.Y = CLT.Lieu.Item(i).y + CLT.Tangentes0.Item(i).y / 2
                Tgt.Pt1.Z = CLT.Lieu.Item(i).z + CLT.Tangentes0.Item(i).z / 2
                ' Pt0 is reset on every pass because the end-handle code below overwrites it.
                Tgt.Pt0 = CLT.Lieu.Item(i)
                DessineDroite(Tgt, graphique, True)
                CoP = Déplace(CLT.Lieu.Item(i + 1), Matrice)
                X1 = H0 + CoP.X * Echelle
                Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                ' The end handle sits half a Tangentes1 back from the segment's end node. It is
                ' joined to that node and marked with a square.
                Tgt.Pt0.X = CLT.Lieu.Item(i + 1).x - CLT.Tangentes1.Item(i).x / 2
                Tgt.Pt0.Y = CLT.Lieu.Item(i + 1).y - CLT.Tangentes1.Item(i).y / 2
                Tgt.Pt0.Z = CLT.Lieu.Item(i + 1).z - CLT.Tangentes1.Item(i).z / 2
                CoP = Déplace(Tgt.Pt0, Matrice)
                X12 = H0 + CoP.X * Echelle
                Y12 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                ' Joint
                graphique.DrawLine(Crayon, X1, Y1, X12, Y12)
                ' Carré à l'extrémité de la tangente
                CoP = Déplace(Tgt.Pt0, Matrice)
                X1 = H0 + CoP.X * Echelle
                Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                graphique.DrawRectangle(Crayon, New Rectangle(CInt(X1 - 3), CInt(Y1 - 3), 6, 6))
            Next
            ' Points d'inflexion
            For i As Integer = 1 To CLT.Lieu.Count
                CoP = Déplace(CLT.Lieu.Item(i), Matrice)
                X1 = H0 + CoP.X * Echelle
                Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                graphique.DrawEllipse(Crayon, New RectangleF(X1 - 3, Y1 - 3, 6, 6))
            Next
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the surface grid Trame. Interior rows and columns use the iso colour, and the four
    ''' border lines use the contour colour. Each family is drawn only when its TracerIsoU,
    ''' TracerIsoV or TracerContour switch is on.
    ''' </summary>
    Private Sub DessineSurfaceBézier(ByVal SurfBzr As SurfaceBézier, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Crayon As New Pen(CouleurIsoCarreau)
        Dim X As Single
        Dim Y As Single
        Dim CoP As Coordonnées
        Dim Pts() As PointF
        ' Sélection
     On Error Resume Next
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If SurfBzr.Visible = True Then
                Crayon.Color = CouleurIsoCarreau
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If
        ' Dessin de la trame sans les contours
        Dim UMax As Integer = UBound(SurfBzr.Trame, 1)
        Dim VMAx As Integer = UBound(SurfBzr.Trame, 2)
        ' Traçage des courbes iso U
        If TracerIsoU = True Then
            ReDim Pts(0 To VMAx)
            ' The loops run from 1 to Max − 1, leaving out the first and last index, because those
            ' lines are drawn as the contour.
            For i As Integer = 1 To UMax - 1
                For j As Integer = 0 To VMAx
                    CoP = Déplace(SurfBzr.Trame(i, j), Matrice)
                    X = H0 + CoP.X * Echelle
                    Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                    Pts(j) = New PointF(X, Y)
                Next
                ' DrawLines needs at least two points, so a grid one point wide in that direction
                ' is not drawn.
                If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
            Next
        End If
        ' Traçage des courbes iso V
        If TracerIsoV = True Then
            ReDim Pts(0 To UMax)
            For i As Integer = 1 To VMAx - 1
                For j As Integer = 0 To UMax
                    CoP = Déplace(SurfBzr.Trame(j, i), Matrice)
                    X = H0 + CoP.X * Echelle
                    Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                    Pts(j) = New PointF(X, Y)
                Next
                If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
            Next
        End If
        If TracerContour = True Then
            ' The contour colour replaces the current one only for visible, unselected surfaces.
            ' Selected stays red, and hidden stays CouleurEffacé.
            If SurfBzr.Visible = True And Sélection = False Then Crayon.Color = CouleurContourCarreau
            ' Dessin des contours
            ReDim Pts(0 To VMAx)
            For i As Integer = 0 To VMAx
                CoP = Déplace(SurfBzr.Trame(0, i), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
            For i As Integer = 0 To VMAx
                CoP = Déplace(SurfBzr.Trame(UMax, i), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
            ReDim Pts(0 To UMax)
            For i As Integer = 0 To UMax
                CoP = Déplace(SurfBzr.Trame(i, 0), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
            For i As Integer = 0 To UMax
                CoP = Déplace(SurfBzr.Trame(i, VMAx), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) > 0 Then Graphique.DrawLines(Crayon, Pts)
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Same grid traversal as DessineSurfaceBézier, but with the CouleurIsoSurfaceLT and
    ''' CouleurContourLT colours, and with Pts reallocated for each line.
    ''' </summary>
    Private Sub DessineSurface(ByVal Surf As Surface, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Crayon As New Pen(CouleurIsoSurfaceLT)
        Dim X As Single
        Dim Y As Single
        Dim CoP As Coordonnées
        Dim Pts() As PointF

     On Error Resume Next
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If Surf.Visible = True Then
                Crayon.Color = CouleurIsoSurfaceLT
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If

     On Error Resume Next
        Dim UMax As Integer = UBound(Surf.Trame, 1)
        Dim VMAx As Integer = UBound(Surf.Trame, 2)

        ' Traçage des courbes iso U (u croissant)
        If TracerIsoU = True Then
            For i As Integer = 1 To UMax - 1
                ReDim Pts(0 To VMAx)
                For j As Integer = 0 To VMAx
                    CoP = Déplace(Surf.Trame(i, j), Matrice)
                    X = H0 + CoP.X * Echelle
                    Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                    Pts(j) = New PointF(X, Y)
                Next
                ' The empty Then branch makes this the same test as UBound(Pts) > 0: only lines of
                ' two or more points are drawn.
                If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
            Next
        End If

        ' Traçage des courbes iso V (v croissant)
        If TracerIsoV = True Then
            For i As Integer = 1 To VMAx - 1
                ReDim Pts(0 To UMax)
                For j As Integer = 0 To UMax
                    CoP = Déplace(Surf.Trame(j, i), Matrice)
                    X = H0 + CoP.X * Echelle
                    Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                    Pts(j) = New PointF(X, Y)
                Next
                If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
            Next
        End If

        ' Traçage des contours
        If TracerContour = True Then
            ' As for Bézier surfaces, only visible, unselected surfaces switch to the contour
            ' colour.
            If Surf.Visible = True And Sélection = False Then Crayon.Color = CouleurContourLT
            ' 1er contour
            ReDim Pts(0 To VMAx)
            For i As Integer = 0 To VMAx
                CoP = Déplace(Surf.Trame(0, i), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
            ' 2ème contour
            For i As Integer = 0 To VMAx
                CoP = Déplace(Surf.Trame(UMax, i), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
            ' 3ème contour
            ReDim Pts(0 To UMax)
            For i As Integer = 0 To UMax
                CoP = Déplace(Surf.Trame(i, 0), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
            ' 4ème contour
            For i As Integer = 0 To UMax
                CoP = Déplace(Surf.Trame(i, VMAx), Matrice)
                X = H0 + CoP.X * Echelle
                Y = PictureBox1.Height - (V0 + CoP.Y * Echelle)
                Pts(i) = New PointF(X, Y)
            Next
            If UBound(Pts) < 1 Then Else Graphique.DrawLines(Crayon, Pts)
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the line from u0 to u1 one pixel wide, then a two-pixel arrowhead at the u1 end, built
    ''' like the one in DessineCourbeBézier.
    ''' </summary>
    Private Sub DessineTangente(ByVal Drt As Droite, ByVal Couleur As Color, ByVal Graphique As Graphics)
        Dim Crayon As New Pen(Couleur)
        Dim Pt0, Pt1 As New Point3D
        Dim Height1, Height2, Width1, Width2 As Single
        If Drt.Style Is Nothing Then Crayon.DashStyle = Drawing2D.DashStyle.Solid Else Crayon.DashPattern = Drt.Style
        Crayon.DashStyle = Drawing2D.DashStyle.Solid
        Pt0.Coor = Déplace(Drt.Pt0, Matrice)
        Pt1.Coor = Déplace(Drt.Pt1, Matrice)

        Height1 = (Drt.u0 * (Pt1.X - Pt0.X) + Pt0.X) * Echelle + H0
        Height2 = (Drt.u1 * (Pt1.X - Pt0.X) + Pt0.X) * Echelle + H0
        Width1 = PictureBox1.Height - ((Drt.u0 * (Pt1.Y - Pt0.Y) + Pt0.Y) * Echelle + V0)
        Width2 = PictureBox1.Height - ((Drt.u1 * (Pt1.Y - Pt0.Y) + Pt0.Y) * Echelle + V0)
        ' Dessin de la droite
        Crayon.Width = 1
        Graphique.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        ' Dessin de la tangente
        Crayon.Width = 2
        Crayon.Color = Couleur
        ' The vector from the tip back to the start is scaled to 12 px. The barbs are placed at
        ' ±1/3 of its perpendicular from the tip.
        Dim dx As Single = Height1 - Height2
        Dim dy As Single = Width1 - Width2
        Dim C As Single = Math.Sqrt(dx ^ 2 + dy ^ 2)
        dx = dx * 12 / C
        dy = dy * 12 / C
        Height1 = Height2 + dx - dy / 3
        Width1 = Width2 + dy + dx / 3
        Graphique.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        Height1 = Height2 + dx + dy / 3
        Width1 = Width2 + dy - dx / 3
        Graphique.DrawLine(Crayon, Height1, Width1, Height2, Width2)
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the circle from its sampled Points as a polyline. When selected, it also marks the
    ''' centre, puts a cross on the first point, and adds an arrowhead at the last point showing the
    ''' direction of travel.
    ''' </summary>
    Private Sub DessineCercle(ByVal Crc As Cercle, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Pts() As PointF
        Dim X1 As Single
        Dim Y1 As Single
        Dim L, C, X2, Y2 As Single
        Dim CoP As Coordonnées
        Dim Crayon As New Pen(CouleurCercle)
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If Crc.Visible = True Then
                Crayon.Color = CouleurCercle
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If
        ' Fewer than two points cannot form a polyline, so the routine leaves here after releasing
        ' the pen.
        If Crc.Points.Count < 2 Then Crayon.Dispose() : Exit Sub
        ' Tracé du cercle par points
        ReDim Pts(0 To Crc.Points.Count - 1)
        For i As Integer = 0 To UBound(Pts)
            CoP = Déplace(Crc.Points.Item(i + 1), Matrice)
            X1 = H0 + CoP.X * Echelle
            Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            Pts(i) = New PointF(X1, Y1)
        Next
        Graphique.DrawLines(Crayon, Pts)
        If Sélection = True Then
            ' Dessin du centre
            CoP = Déplace(Crc.Centre.Coor, Matrice)
            X1 = H0 + CoP.X * Echelle
            Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            Crayon.DashStyle = Drawing2D.DashStyle.Solid
            Graphique.DrawEllipse(Crayon, New RectangleF(X1 - 3, Y1 - 3, 6, 6))
            ' Dessin de la tangente
            ' Extremites de la courbe
            Dim Pt0 As New Point3D(Crc.Points.Item(1))
            ' DessinePoint runs with the same Sélection value, so the start cross is red.
            DessinePoint(Pt0, Graphique, Sélection)
            ' The arrowhead direction comes from the next-to-last sample toward the last one. Its
            ' barbs are 12 px long, with the same 1/3 side offset used for the tangent arrows.
            CoP = Déplace(Crc.Points.Item(Crc.Points.Count - 1), Matrice)
            X1 = H0 + CoP.X * Echelle
            Y1 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            CoP = Déplace(Crc.Points.Item(Crc.Points.Count), Matrice)
            X2 = H0 + CoP.X * Echelle
            Y2 = PictureBox1.Height - (V0 + CoP.Y * Echelle)
            ' Extremite de la tangente
            Crayon.Width = 2
            L = X1 - X2
            C = Y1 - Y2
            Dim l2 As Single = Math.Sqrt(L ^ 2 + C ^ 2)
            L = L * 12 / l2
            C = C * 12 / l2
            X1 = X2 + L - C / 3
            Y1 = Y2 + C + L / 3
            Graphique.DrawLine(Crayon, X1, Y1, X2, Y2)
            X1 = X2 + L + C / 3
            Y1 = Y2 + C - L / 3
            Graphique.DrawLine(Crayon, X1, Y1, X2, Y2)
        End If
        Crayon.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the shape stored in Picto for the plane. It is anchored at the plane's projected
    ''' Décalage and keeps a fixed pixel size at any zoom.
    ''' </summary>
    Private Sub DessinePlan(ByVal Pln As Plan, ByVal Graphique As Graphics, ByVal Sélection As Boolean)
        Dim Pts() As PointF
        Dim Height1 As Single
        Dim Width1 As Single
        Dim Height2 As Single
        Dim Width2 As Single
        Dim PtG As Coordonnées
        Dim Crayon As New Pen(CouleurPlan)
        If Sélection = True Then
            Crayon.Color = Color.Red
        Else
            If Pln.Visible = True Then
                Crayon.Color = CouleurPlan
            Else
                Crayon.Color = CouleurEffacé
            End If
        End If
        ' Plan CAO
        ReDim Pts(0 To Picto.Count - 1)
        ' Only the anchor is multiplied by Echelle and shifted by H0 and V0. Height1 and Width1
        ' hold its horizontal and vertical pixel position.
        PtG = Déplace(New Coordonnées(Pln.Décalage.X, Pln.Décalage.Y, Pln.Décalage.Z), Matrice)
        Height1 = H0 + PtG.X * Echelle
        Width1 = (PictureBox1.Height - (V0 + PtG.Y * Echelle))
        For i As Integer = 0 To UBound(Pts)
            ' Each shape point goes through the plane's own Matrice first and then the view
            ' Matrice. The result is added to the anchor in raw pixels.
            PtG = Déplace(CType(Picto.Item(i + 1), Coordonnées), Pln.Matrice)
            PtG = Déplace(PtG, Matrice)
            Height2 = PtG.X
            ' Y is negated because screen Y grows downward.
            Width2 = -PtG.Y
            Pts(i) = New PointF(Height1 + Height2, Width1 + Width2)
        Next
        Graphique.DrawLines(Crayon, Pts)
        If Sélection = True Then
        End If
        Crayon.Dispose()
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        ' Any button release ends panning and raises Stopée, even if no middle-button drag was
        ' active.
        Bouger = False
        RaiseEvent Stopée()
    End Sub

    ''' <summary>
    ''' This handler also runs on every MouseMove, so focus is requested again on each pointer move.
    ''' </summary>
    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter, PictureBox1.MouseMove
        ' Wheel and key input go to the focused control, so focus is taken as soon as the pointer
        ' enters or moves (a dialog leaves it elsewhere under Mono).
        PictureBox1.Focus()
    End Sub

    Private Sub PictureBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles PictureBox1.PreviewKeyDown
        ' The arrows are input keys, not focus moves, so they reach the window's KeyDown.
        If e.KeyCode >= Keys.Left And e.KeyCode <= Keys.Down Then e.IsInputKey = True
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub
End Class
