' Draws the drawing control's primitives (segments, arcs, labels, arrowheads and small filled
' reference markers) by mapping model coordinates through RapportGlobal, the origin H0/V0 and the
' shift dH/dV, with y turned upward. Every helper reads these shared fields, so they must hold
' either the screen state or the print state before anything is drawn. Reformater refits the
' screen scale to a new paper size and keeps the origin at the same fraction of the paper.
' Imprimer switches the fields to millimetre values, tiles the paper over printer sheets with one
' Print call per sheet, and then restores the screen state. The arrow and reference helpers build
' small lines or zones and pass them to DessineSegment and DessineZone2D.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing


Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Changes the paper size and refits it to the picture box, keeping the drawing origin at the
    ''' same fraction of the paper. EchEcran and the old paper sizes are divisors here, so they must
    ''' be non-zero before the call.
    ''' </summary>
    Public Sub Reformater(ByVal Largeur As Integer, ByVal Hauteur As Integer)
        Dim Ox As Double, Oy As Double, EchX As Double, EchY As Double
        ' The origin is taken as a fraction of the old paper in pixels before the sizes change.
        ' Example: H0 = 297 with EchEcran 2 and width 148.5 gives Ox = 1.
        Ox = H0 / (EchEcran * LargeurPapier)
        Oy = V0 / (EchEcran * HauteurPapier)
        LargeurPapier = Largeur
        HauteurPapier = Hauteur
        EchX = PictureBox1.Width / LargeurPapier
        EchY = PictureBox1.Height / HauteurPapier
        ' The smaller scale is kept so the whole sheet fits. For a 400×300 box and 200×100 paper,
        ' EchX = 2 and EchY = 3, so EchEcran = 2.
        If EchX < EchY Then
            EchEcran = EchX
        Else
            EchEcran = EchY
        End If
        ' The control shrinks to the paper's aspect ratio, so one axis may end up smaller than the
        ' picture box.
        Me.Width = EchEcran * LargeurPapier
        Me.Height = EchEcran * HauteurPapier
        Zoom = 1
        ' Model units go to pixels in two steps: drawing scale, then pixels per paper unit.
        RapportGlobal = EchDessin * EchEcran
        ' The old fraction is re-applied to the new size. With Ox = 0.5, EchEcran 2 and width 420,
        ' H0 becomes 420.
        H0 = Ox * EchEcran * LargeurPapier
        V0 = Oy * EchEcran * HauteurPapier
        ' The centring is kept in paper units so that Imprimer can reuse it when EchEcran is 1.
        CentrageH = H0 / EchEcran
        CentrageV = V0 / EchEcran
        Encadrement()
    End Sub

    ''' <summary>
    ''' Draws only the part of the line between parameters u0 and u1 on Pt0→Pt1. Example: Pt0 (0,0),
    ''' Pt1 (10,0), u0 0.2, u1 0.8, RapportGlobal 2, H0 100, dH 0 gives x from 104 to 116.
    ''' </summary>
    Private Sub DessineSegment(ByVal Drt As ModuleGéométrie.Droite, ByVal Graphique As Drawing.Graphics, ByVal Stylo As Pen)
        '' Dessine une droite correspondant à une arête de contour ou de calcul
        Dim x0 As Single, y0 As Single, x1 As Single, y1 As Single
        '' Attention le pen n'est pas en accord avec la position réelle des points
        '' Le pen est un outil et nécessite pour calculer la position une demie épaisseur
        '' Le dessin que l'on obtient est un cas particulier qui ne tient pas compte de cette demie épaisseur
        '' Ceci permet d'avoir une convergence des segments et donc un meilleur rendu visuel
        x0 = (Drt.u0 * (Drt.Pt1.X - Drt.Pt0.X) + Drt.Pt0.X) * RapportGlobal + H0 + dH
        x1 = (Drt.u1 * (Drt.Pt1.X - Drt.Pt0.X) + Drt.Pt0.X) * RapportGlobal + H0 + dH
        ' Screen y grows downward, so the model y is subtracted from V0.
        y0 = V0 - ((Drt.u0 * (Drt.Pt1.Y - Drt.Pt0.Y) + Drt.Pt0.Y) * RapportGlobal + dV)
        y1 = V0 - ((Drt.u1 * (Drt.Pt1.Y - Drt.Pt0.Y) + Drt.Pt0.Y) * RapportGlobal + dV)
        Graphique.DrawLine(Stylo, x0, y0, x1, y1)
    End Sub
    ''' <summary>
    ''' Draws the arc through the square that bounds the full circle, with angles converted from
    ''' model radians to GDI+ degrees.
    ''' </summary>
    Private Sub DessineArc(ByVal Arc As ModuleGéométrie.Cercle, ByVal Graphique As Drawing.Graphics, ByVal Stylo As Pen)
        '' Dessine un arc de cercle correspondant à une arête de contour ou de calcul
        Dim Xc As Single, Yc As Single, rx As Single, ry As Single '' Les coordonnées du coin supérieur gauche du rectangle entourant l'ellipse/cercle defini par : (Xc,Yc)
        ' Any drawing error, such as one from a zero or negative size, is skipped silently.
        On Error Resume Next
        Xc = (Arc.Centre.X - Arc.Rayon) * RapportGlobal + H0 + dH
        ' The top edge of the bounding square is the circle's highest model point, Centre.Y +
        ' Rayon, after the y flip.
        Yc = V0 - ((Arc.Centre.Y + Arc.Rayon) * RapportGlobal + dV)
        rx = Arc.Rayon * 2 * RapportGlobal
        ry = rx
        ' Nothing is drawn when the pen is at least as wide as the diameter on screen.
        If Stylo.Width < rx Then
            ' GDI+ measures angles clockwise with y down, so both start and sweep are negated.
            ' Alpha0 = 0 and Alpha1 = π/2 give start 0 and sweep −90, which is the upper-right
            ' quarter on screen.
            Graphique.DrawArc(Stylo, Xc, Yc, rx, ry, CSng(-(Arc.Alpha0 * 180 / Math.PI)), CSng(-((Arc.Alpha1 - Arc.Alpha0) * 180 / Math.PI)))
        End If
    End Sub
    ''' <summary>
    ''' Draws Texte1 followed by Texte2 on a white box at a model position and records the box in
    ''' ModuleGlobal.Etiquette. The same code serves the screen and millimetre print pages.
    ''' Alignement 0 centres the box on the point. Alignement 1 puts the point at the start of the
    ''' text. Alignement 2 puts it at the end. Any other value leaves the point at the box's
    ''' top-left corner.
    ''' </summary>
    Private Sub DessineTexte(ByVal Texte1 As String, ByVal Texte2 As String, ByVal Position As ModuleGéométrie.Coordonnées, ByVal Police As System.Drawing.Font,
                             ByVal Graphique As Drawing.Graphics, ByVal Couleur As Drawing.Color, Optional ByVal Alignement As Byte = 0, Optional ByVal Vertical As Boolean = False, Optional ByVal Encadré As Boolean = False)
        Dim x As Single, y As Single, Texte As String, Longueur As SizeF
        Texte = Texte1 + Texte2
        Longueur = New SizeF()
        On Error Resume Next
        '' =======================================================================
        '' Traitement des paramètres par défaut
        '' =======================================================================
        If Couleur.Equals(Drawing.Color.Empty) Then
            Couleur = ModuleGlobal.CouleurParDéfaut
        End If

        Dim Format As System.Drawing.StringFormat
        Format = New StringFormat
        If Vertical Then
            Format.Dispose()
            Format = New StringFormat(System.Drawing.StringFormatFlags.DirectionVertical)
        End If
        '' =======================================================================
        '' Calcul de la longueur du texte pour le positionner
        '' =======================================================================
        Dim NbreCarac As Integer, NbreLignes As Integer
        Dim Contour As System.Drawing.SolidBrush
        Contour = New System.Drawing.SolidBrush(Drawing.Color.White)

        Dim MaPolice As System.Drawing.Font
        ' The font size follows the zoom and screen scale, and on screen FacteurEcran turns it
        ' into millimetres per pixel. Imprimer sets all three factors to 1, so printed text keeps
        ' the font's own size.
        MaPolice = New System.Drawing.Font(Police.FontFamily, Police.Size * Zoom * EchEcran * FacteurEcran)
        ' Printed text is laid out in points: Mono's libgdiplus measures and places text in the
        ' printer's points whatever the page unit, so millimetres would put it 72 / 25.4 off.
        Dim Impression As Boolean = (Graphique.PageUnit = GraphicsUnit.Millimeter)
        If Impression Then Graphique.PageUnit = GraphicsUnit.Point
        ' The 5000×5000 layout box is large enough that a normal label is measured on one
        ' unwrapped line.
        Longueur = Graphique.MeasureString(Texte, MaPolice, New SizeF(5000, 5000), Format, NbreCarac, NbreLignes)
        x = Position.X * RapportGlobal + H0 + dH
        y = V0 - (Position.Y * RapportGlobal + dV)
        ' 72 / 25.4 ≈ 2.835 points per millimetre, so a position of 10 mm becomes 28.35 pt.
        If Impression Then x *= 72 / 25.4 : y *= 72 / 25.4
        ' In vertical mode, width and height are the measured box's, so "centred" refers to the
        ' other axis than in horizontal mode.
        Select Case Alignement
            Case 0
                x -= Longueur.Width / 2
                y -= Longueur.Height / 2
            Case 1
                If Vertical Then
                    x -= Longueur.Width / 2
                Else
                    y -= Longueur.Height / 2
                End If
            Case 2
                If Vertical Then
                    x -= Longueur.Width / 2
                    y -= Longueur.Height
                Else
                    x -= Longueur.Width
                    y -= Longueur.Height / 2
                End If
        End Select
        '' =======================================================================
        '' Dessin du texte
        '' =======================================================================
        Graphique.FillRectangle(Contour, x, y, Longueur.Width, Longueur.Height)
        If Encadré Then
            Dim Trait As New System.Drawing.Pen(Couleur)
            ' The frame line is 0.2 paper units at screen scale, and it is converted to points
            ' when printing like the position.
            Trait.Width = 0.2 * Zoom * EchEcran * If(Impression, 72 / 25.4, 1)
            Graphique.DrawRectangle(Trait, x, y, Longueur.Width, Longueur.Height)
            Trait.Dispose()
        End If
        Dim Pinceau As New SolidBrush(Couleur)
        If Vertical Then
            ' libgdiplus draws nothing with DirectionVertical: the text is turned a quarter turn
            ' clockwise instead, its top against the right side of the measured box.
            Dim Etat As Drawing2D.GraphicsState = Graphique.Save()
            Graphique.TranslateTransform(x + Longueur.Width, y)
            Graphique.RotateTransform(90)
            Graphique.DrawString(Texte, MaPolice, Pinceau, 0, 0)
            Graphique.Restore(Etat)
        Else
            Graphique.DrawString(Texte, MaPolice, Pinceau, x, y, Format)
        End If
        Pinceau.Dispose()
        Format.Dispose()
        Contour.Dispose()
        MaPolice.Dispose()
        If Impression Then Graphique.PageUnit = GraphicsUnit.Millimeter
        ' The box is stored in the units of the current page (points when printing), and each
        ' coordinate is rounded to an integer. Each call overwrites the value left by the previous
        ' label.
        ModuleGlobal.Etiquette = New Rectangle(CType(x, Integer), CType(y, Integer), CType(Longueur.Width, Integer), CType(Longueur.Height, Integer))
    End Sub
    ''' <summary>
    ''' Draws arrowheads of size Tdf (paper units) at the ends of a line or arc, chosen by the
    ''' runtime type name of Support. Any other type draws nothing. Nombre = 2 draws heads at both
    ''' ends of a line, and any other value draws one head at Pt0. Arcs always get two heads.
    ''' </summary>
    Private Sub DessineFlèche(ByVal Support As Object, ByVal Graphique As Drawing.Graphics, ByVal Couleur As Drawing.Color, ByVal Tdf As Byte, Optional ByVal Nombre As Byte = 2)
        Dim Flèche As Pen
        Flèche = New System.Drawing.Pen(Couleur)
        On Error Resume Next ' Evite les erreurs causées par la taille
        Flèche.DashStyle = Drawing2D.DashStyle.Solid
        ' The pen scales with zoom and screen scale, so on paper it stays 0.4 units wide.
        Flèche.Width = 0.4 * Zoom * EchEcran
        If Support.GetType().ToString().Equals("Vallevo.ModuleGéométrie+Droite") Then
            '' Traçage sur une droite
            Dim Drt As ModuleGéométrie.Droite, Drt1 As ModuleGéométrie.Droite, v As ModuleGéométrie.Vecteur
            Drt = CType(Support, ModuleGéométrie.Droite)
            Drt1 = New ModuleGéométrie.Droite(0, 1)
            v = New ModuleGéométrie.Vecteur(Drt.Pt0, Drt.Pt1)
            ' Tdf / EchDessin in model units becomes Tdf × EchEcran pixels after RapportGlobal,
            ' which is Tdf paper units.
            v.Longueur = Tdf / EchDessin
            ' And binds tighter than Or, so this reads (u1 > 1 And Nombre = 2) Or u0 < 0. When the
            ' drawn line runs past its end points, the head is turned to point inward from
            ' outside.
            If Drt.u1 > 1 And Nombre = 2 Or Drt.u0 < 0 Then
                v.Longueur = -Tdf / EchDessin
            End If
            '' Trace la flèche
            Drt1.Pt0 = Drt.Pt0
            ' Each barb runs from the tip to v plus or minus a quarter of its perpendicular, about
            ' 14° off the axis. With v = (4,0) the barbs end at Pt0 + (4,1) and Pt0 + (4,−1).
            Drt1.Pt1.X = Drt1.Pt0.X + v.X - (v.Y / 4)
            Drt1.Pt1.Y = Drt1.Pt0.Y + v.Y + (v.X / 4)
            DessineSegment(Drt1, Graphique, Flèche)
            Drt1.Pt1.X = Drt1.Pt0.X + v.X + (v.Y / 4)
            Drt1.Pt1.Y = Drt1.Pt0.Y + v.Y - (v.X / 4)
            DessineSegment(Drt1, Graphique, Flèche)
            If Nombre = 2 Then
                v = New ModuleGéométrie.Vecteur(Drt.Pt1, Drt.Pt0)
                v.Longueur = Tdf / EchDessin
                ' Unlike the first head, this test does not check Nombre, because it only runs
                ' when Nombre = 2.
                If Drt.u1 > 1 Or Drt.u0 < 0 Then
                    v.Longueur = -Tdf / EchDessin
                End If
                '' Trace la flèche
                Drt1.Pt0 = Drt.Pt1
                Drt1.Pt1.X = Drt1.Pt0.X + v.X - (v.Y / 4)
                Drt1.Pt1.Y = Drt1.Pt0.Y + v.Y + (v.X / 4)
                DessineSegment(Drt1, Graphique, Flèche)
                Drt1.Pt1.X = Drt1.Pt0.X + v.X + (v.Y / 4)
                Drt1.Pt1.Y = Drt1.Pt0.Y + v.Y - (v.X / 4)
                DessineSegment(Drt1, Graphique, Flèche)
            End If
        ElseIf Support.GetType().ToString().Equals("Vallevo.ModuleGéométrie+Cercle") Then
            '' Traçage sur un arc
            Dim Arc As ModuleGéométrie.Cercle, v As ModuleGéométrie.Vecteur, Dist As Double, Lng As Double
            Dim Drt1 As ModuleGéométrie.Droite
            Arc = CType(Support, ModuleGéométrie.Cercle)
            Drt1 = New ModuleGéométrie.Droite(0, 1)
            ' The chord between the arc's ends and its angular span together decide whether the
            ' heads fit inside the arc.
            Dist = ModuleGéométrie.DistPP(Arc.PointAlpha(Arc.Alpha0), Arc.PointAlpha(Arc.Alpha1))
            Lng = Arc.Alpha1 - Arc.Alpha0
            Drt1.u0 = 0
            Drt1.u1 = 1
            Drt1.Pt0 = Arc.PointAlpha(Arc.Alpha0)
            ' v is radial, so its perpendicular in the barb formulas is tangent to the arc at the
            ' end point.
            v = New ModuleGéométrie.Vecteur(Arc.Centre.Coor, Drt1.Pt0)
            ' For long arcs the heads sit inside the arc and point at its ends. Otherwise they are
            ' drawn outside, pointing inward. With Tdf 3 and EchDessin 1, the limit is a chord of
            ' 12 unless the span exceeds π.
            If Dist > 4 * Tdf / EchDessin Or Lng > Math.PI Then
                v.Longueur = Tdf / EchDessin
            Else
                v.Longueur = -Tdf / EchDessin
            End If
            ' The barb end is Pt0 + perpendicular(v) ± v/4: a step along the tangent, bent
            ' slightly in or out along the radius.
            Drt1.Pt1.X = Drt1.Pt0.X - (v.Y - (v.X / 4)) : Drt1.Pt1.Y = Drt1.Pt0.Y + v.X + (v.Y / 4)
            DessineSegment(Drt1, Graphique, Flèche)
            Drt1.Pt1.X = Drt1.Pt0.X - (v.Y + (v.X / 4)) : Drt1.Pt1.Y = Drt1.Pt0.Y + v.X - (v.Y / 4)
            DessineSegment(Drt1, Graphique, Flèche)

            ' At Alpha1 the signs are swapped, because the counterclockwise tangent there points
            ' out of the arc.
            Drt1.Pt0 = Arc.PointAlpha(Arc.Alpha1)
            v = New ModuleGéométrie.Vecteur(Arc.Centre.Coor, Drt1.Pt0)
            If Dist > 4 * Tdf / EchDessin Or Lng > Math.PI Then
                v.Longueur = -Tdf / EchDessin
            Else
                v.Longueur = Tdf / EchDessin
            End If
            Drt1.Pt1.X = Drt1.Pt0.X - (v.Y - (v.X / 4)) : Drt1.Pt1.Y = Drt1.Pt0.Y + v.X + (v.Y / 4)
            DessineSegment(Drt1, Graphique, Flèche)
            Drt1.Pt1.X = Drt1.Pt0.X - (v.Y + (v.X / 4)) : Drt1.Pt1.Y = Drt1.Pt0.Y + v.X - (v.Y / 4)
            DessineSegment(Drt1, Graphique, Flèche)
        End If
        Flèche.Dispose()
    End Sub
    ''' <summary>
    ''' Fills a small triangle at Pt0 with its tip pointing toward Pt1 and its base across the edge.
    ''' Each side is about Tdf paper units long.
    ''' </summary>
    Private Sub DessineRéférence(ByVal Support As ModuleGéométrie.Droite, ByVal Graphique As Drawing.Graphics, ByVal Couleur As Drawing.Color, ByVal Tdf As Byte)
        '' Dessine une croix au milieu de l'arête
        '' Chaque arête est matérialisée par une croix dont la longueur est Tdf
        '' La croix de coordonnées (0,0) est dessiner s'il s'agit d'une arête précédente
        '' (-1,0) s'il s'agit d'une arête suivante arrière
        '' (+1,0) s'il s'agit d'une arête suivante avant
        Dim cl As New Collection
        Dim v As ModuleGéométrie.Vecteur
        v = New ModuleGéométrie.Vecteur(Support.Pt0, Support.Pt1)
        v.Longueur = Tdf / EchDessin
        ' Dessine la croix
        cl.Add(New ModuleGéométrie.Coordonnées((Support.Pt0.X + (v.X / 2)), (Support.Pt0.Y + (v.Y / 2)), Support.Pt0.Z), )
        ' With Pt0 (0,0), Pt1 (10,0), Tdf 2 and EchDessin 1, v = (2,0), and the points are (1,0),
        ' (0,1) and (0,−1).
        cl.Add(New ModuleGéométrie.Coordonnées((Support.Pt0.X - (v.Y / 2)), (Support.Pt0.Y + (v.X / 2)), Support.Pt0.Z), )
        cl.Add(New ModuleGéométrie.Coordonnées((Support.Pt0.X + (v.Y / 2)), (Support.Pt0.Y - (v.X / 2)), Support.Pt0.Z), )
        Dim Zn As ModuleGéométrie.Zone
        Zn = New ModuleGéométrie.Zone(cl, Couleur, True, 255, "")  ' Creation de la petite zone contenant la croix
        ' The triangle is drawn through the zone drawing routine, so it is filled rather than
        ' outlined.
        DessineZone2D(Zn, Graphique, 0, False)
    End Sub

    '' Imprimer
    '' Objectif : Imprimer les données calculs ou données de base
    '' =======================================================================================================
    Public Sub Imprimer()
        '' Réglage de l'orientation de la page
        PrintDocument1.DefaultPageSettings.Landscape = False
        ' The first orientation follows the paper's shape. The chain further down may override it
        ' once the printer sheet size is known.
        If LargeurPapier > HauteurPapier Then
            PrintDocument1.DefaultPageSettings.Landscape = True
        End If
        Dim PrintDialog1 As New PrintDialog()
        PrintDialog1.UseEXDialog = True
        PrintDialog1.Document = PrintDocument1
        ' Any result other than Cancel starts printing.
        If PrintDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            '' Activation de l'option d'impression pour forcer la prise en compte de la marge
            PrintDocument1.OriginAtMargins = False '' Active/Désactive l'option marge
            ' PaperSize is in hundredths of an inch. 827 becomes 827 × 25.4 / 100 ≈ 210.06 mm.
            ModuleGlobal.LargeurImprimante = CDbl(PrintDocument1.DefaultPageSettings.PaperSize.Width) * 25.4 / 100 '' Donne un résultat en mm
            ModuleGlobal.HauteurImprimante = CDbl(PrintDocument1.DefaultPageSettings.PaperSize.Height) * 25.4 / 100 '' Donne un résultat en mm

            ' Each shared scale and shift field is saved here because the printing loop overwrites
            ' them.
            Dim ZoomEcran As Double = Zoom, dHEcran As Double = dH, dVEcran As Double = dV, RapportEcran As Double = RapportGlobal
            Dim EchEcranSauvé As Double = EchEcran, H0Ecran As Double = H0, V0Ecran As Double = V0
            ' With EchEcran forced to 1 below, one model unit maps straight to EchDessin
            ' millimetres on the page.
            RapportGlobal = EchDessin
            '' Initialisation du positionnement de la page
            Dim PoH As Double, PoV As Double
            '' Centrage du dessin par rapport à la page
            PoH = CentrageH + 0.2 - ModuleGlobal.Marge : PoV = CentrageV + 0.2 - ModuleGlobal.Marge
            ' Pan offsets are cleared, so only the tile origin places the drawing on each sheet.
            dH = 0 : dV = 0
            Zoom = 1 : EchEcran = 1 : FacteurEcran = 1
            ' The paper is matched against 1, 2 or 4 printer sheets, in either orientation, to
            ' pick landscape or portrait. If no case matches, the orientation already set stays.
            If LargeurPapier = ModuleGlobal.HauteurImprimante And HauteurPapier = ModuleGlobal.LargeurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            ElseIf LargeurPapier = ModuleGlobal.LargeurImprimante And HauteurPapier = ModuleGlobal.HauteurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            ElseIf LargeurPapier = 2 * ModuleGlobal.LargeurImprimante And HauteurPapier = ModuleGlobal.HauteurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            ElseIf LargeurPapier = ModuleGlobal.HauteurImprimante And HauteurPapier = 2 * ModuleGlobal.LargeurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            ElseIf LargeurPapier = 2 * ModuleGlobal.HauteurImprimante And HauteurPapier = 2 * ModuleGlobal.LargeurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            ElseIf LargeurPapier = 2 * ModuleGlobal.LargeurImprimante And HauteurPapier = 2 * ModuleGlobal.HauteurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            ElseIf LargeurPapier = 4 * ModuleGlobal.LargeurImprimante And HauteurPapier = 2 * ModuleGlobal.HauteurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            ElseIf LargeurPapier = 2 * ModuleGlobal.HauteurImprimante And HauteurPapier = 4 * ModuleGlobal.LargeurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            ElseIf LargeurPapier = 4 * ModuleGlobal.HauteurImprimante And HauteurPapier = 4 * ModuleGlobal.LargeurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            ElseIf LargeurPapier = 4 * ModuleGlobal.LargeurImprimante And HauteurPapier = 4 * ModuleGlobal.HauteurImprimante Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            '' Boucle d'impression
            Dim i As Integer, j As Integer
            If PrintDocument1.DefaultPageSettings.Landscape Then
                ' Tiles overlap by Marge, and a new row or column starts only when at least half a
                ' sheet is left. Portrait example: height 594, sheet 297, Marge 10 gives i = 0 and
                ' 287, so two rows.
                For i = 0 To HauteurPapier - ModuleGlobal.LargeurImprimante / 2 Step ModuleGlobal.LargeurImprimante - ModuleGlobal.Marge
                    For j = 0 To LargeurPapier - ModuleGlobal.HauteurImprimante / 2 Step ModuleGlobal.HauteurImprimante - ModuleGlobal.Marge
                        ' Moving the origin by the tile's offset makes each Print call print a
                        ' different part of the paper at the same scale.
                        H0 = PoH - j : V0 = PoV - i
                        PrintDocument1.Print()
                    Next
                Next
            Else
                For i = 0 To HauteurPapier - ModuleGlobal.HauteurImprimante / 2 Step ModuleGlobal.HauteurImprimante - ModuleGlobal.Marge
                    For j = 0 To LargeurPapier - ModuleGlobal.LargeurImprimante / 2 Step ModuleGlobal.LargeurImprimante - ModuleGlobal.Marge
                        H0 = PoH - j : V0 = PoV - i
                        PrintDocument1.Print()
                    Next
                Next
            End If
            '' Retour aux paramètres d'écran
            EchEcran = EchEcranSauvé
            Zoom = ZoomEcran : dH = dHEcran : dV = dVEcran
            H0 = H0Ecran : V0 = V0Ecran
            Dim g As Drawing.Graphics
            g = PictureBox1.CreateGraphics()
            ' FacteurEcran is recomputed from the screen DPI rather than restored: at 96 dpi, 25.4
            ' / 96 ≈ 0.265 mm per pixel.
            FacteurEcran = 25.4 / g.DpiX
            g.Dispose()
            RapportGlobal = RapportEcran
        End If
    End Sub
End Class
