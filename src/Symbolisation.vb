' A control that shows one symbol: its name in the Titre label on the left half and its drawing in
' PictureBox1 on the right half. Painting runs from PictureBox1_Paint to Dessiner, which sets the
' origin H0, V0 and hands each geometry object to a per-type drawing routine. Every routine maps
' drawing coordinates the same way, x to H0 + x * RapportGlobal and y to V0 - y * RapportGlobal,
' so y grows upward in the drawing and downward on screen. A mouse press copies the symbol out,
' clears the parent's controls and records which control was clicked.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports Vallevo.ModuleGéométrie

Public Class Symbolisation
    ''' <summary>
    ''' The symbol being shown; the property builds a new Symbole from it on both read and write.
    ''' </summary>
    Private Smb As Symbole
    ''' <summary>
    ''' Pixel origin of the drawing, recomputed by Dessiner on every paint before any element is
    ''' drawn.
    ''' </summary>
    Public H0, V0 As Double
    ''' <summary>
    ''' Pixels per drawing unit, applied to every coordinate and radius.
    ''' </summary>
    Private RapportGlobal As Double = 3.2857

    Public Property Symbol()
        Get
            Return New Symbole(Smb)
        End Get
        Set(value)
            ' Only a value whose runtime type name is exactly the nested Symbole type is accepted;
            ' any other type is ignored without error.
            If value.GetType.ToString = "Vallevo.ModuleGéométrie+Symbole" Then
                Smb = New Symbole(value)
            End If
        End Set
    End Property
    Private Sub Symbolisation_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Titre.Top = 0
        Titre.Left = 0
        Titre.Height = Height
        ' Width / 2 is a Double rounded to even when assigned; with Width 101, 50.5 becomes 50, so
        ' the label and picture box are each 50 wide.
        Titre.Width = Me.Width / 2
        ' PictureBox1 sits one pixel below the top, and its height is two less than the control's,
        ' leaving a one-pixel band above and below it.
        PictureBox1.Top = 1
        PictureBox1.Left = Me.Width / 2
        PictureBox1.Width = Me.Width / 2
        PictureBox1.Height = Me.Height - 2
        Titre.Text = Smb.Nom
    End Sub
    Private Sub DessineSegment2D(ByVal Drt As Droite, ByVal Graphique As Graphics, ByVal Stylo As Pen)
        Dim X0, Y0, X1, Y1 As Double
        Stylo.Width = Drt.Largeur / 3
        ' A point on the line is Pt0 + u * (Pt1 - Pt0), so u0 = 0 and u1 = 1 draw Pt0 to Pt1, and
        ' u0 = 0.25 starts a quarter of the way along.
        X0 = H0 + ((Drt.u0 * (Drt.Pt1.X - Drt.Pt0.X)) + Drt.Pt0.X) * RapportGlobal
        X1 = H0 + ((Drt.u1 * (Drt.Pt1.X - Drt.Pt0.X)) + Drt.Pt0.X) * RapportGlobal
        ' Y is subtracted from V0 because screen rows grow downward.
        Y0 = V0 - ((Drt.u0 * (Drt.Pt1.Y - Drt.Pt0.Y)) + Drt.Pt0.Y) * RapportGlobal
        Y1 = V0 - ((Drt.u1 * (Drt.Pt1.Y - Drt.Pt0.Y)) + Drt.Pt0.Y) * RapportGlobal

        Graphique.DrawLine(Stylo, CSng(X0), CSng(Y0), CSng(X1), CSng(Y1))

    End Sub
    Private Sub DessineArc2D(ByVal Arc As Cercle, ByVal Graphique As Graphics, ByVal Stylo As Pen)
        Dim Pt0 As PointF
        Dim X0, Y0, Rx, Ry As Double
        Stylo.Width = Arc.Largeur / 3
        On Error Resume Next

        ' DrawArc takes the circle's bounding square, whose top-left corner is the point (Centre.X
        ' - Rayon, Centre.Y + Rayon) in drawing units.
        X0 = H0 + (Arc.Centre.X - Arc.Rayon) * RapportGlobal
        Y0 = V0 - (Arc.Centre.Y + Arc.Rayon) * RapportGlobal
        Rx = Arc.Rayon * 2 * RapportGlobal
        Ry = Rx
        ' The arc is drawn only when the pen is narrower than the circle's diameter in pixels.
        If Stylo.Width < Rx Then
            ' Angles go from radians to degrees and are negated, because GDI+ measures them
            ' clockwise on a y-down screen; Alpha0 = 0 and Alpha1 = π/2 give start 0 and sweep
            ' -90, a counter-clockwise quarter turn as seen.
            Graphique.DrawArc(Stylo, CSng(X0), CSng(Y0), CSng(Rx), CSng(Ry), -CSng(Arc.Alpha0 * 180 / Math.PI), -CSng((Arc.Alpha1 - Arc.Alpha0) * 180 / Math.PI))
        End If
    End Sub
    Private Sub dessineCourbeLT2D(ByVal CLT As CourbeLT, ByVal graphique As Graphics)
        Dim Coor As Coordonnées
        Dim H, V As Single

        ' The curve is skipped unless it has at least two locus entries, at least two points, at
        ' least one tangent at each end, and Visible set.
        If CLT.Lieu.Count < 2 Then Exit Sub
        If CLT.Tangentes0.Count = 0 Then Exit Sub
        If CLT.Tangentes1.Count = 0 Then Exit Sub
        If CLT.Points.Count < 2 Then Exit Sub
        If CLT.Visible = False Then Exit Sub
        Dim stylo As New Pen(CLT.Couleur)
        stylo.Width = CLT.Largeur / 3

        If CLT.Style Is Nothing Then
            stylo.DashStyle = Drawing2D.DashStyle.Solid
        Else
            ' GDI+ dash entries are multiples of the pen width, so dividing by the width makes
            ' each drawn dash as long as its Style value; with width 2 a Style value of 3 becomes
            ' 1.5, drawn as 3.
            Dim Motif(UBound(CLT.Style)) As Single
            For I As Integer = 0 To UBound(CLT.Style)
                If graphique.PageUnit = GraphicsUnit.Millimeter Then
                    Motif(I) = CLT.Style(I) / stylo.Width
                Else
                    Motif(I) = CLT.Style(I)
                    ' Outside millimetre units, widths of 1 or less keep the raw values.
                    If stylo.Width > 1 Then
                        Motif(I) /= stylo.Width
                    End If
                End If
            Next
            stylo.DashPattern = Motif
        End If

        Dim PtsC(CLT.Points.Count - 1) As PointF
        For I As Integer = 0 To UBound(PtsC)
            Coor = CLT.Points(I + 1)
            H = Me.H0 + Coor.X * RapportGlobal
            V = Me.V0 - Coor.Y * RapportGlobal
            PtsC(I) = New PointF(H, V)
        Next

        If UBound(PtsC) = 0 Then
            stylo.Dispose()
            Exit Sub
        End If
        graphique.DrawLines(stylo, PtsC)
        stylo.Dispose()
    End Sub
    Private Sub DessineZone2DOld(ByVal Zn As Zone, ByVal Graphique As Graphics)
        If Zn.Couleur.Equals(Empty) Then Zn.Couleur = Color.Black
        Dim Brosse As New SolidBrush(Zn.Couleur)
        Brosse.Color = Color.FromArgb(Zn.Transparence, Brosse.Color.R, Brosse.Color.G, Brosse.Color.B)
        Dim pen2 As New Pen(Zn.Couleur)
        Dim gp As New GraphicsPath

        Dim ptInit As New Point3D(0, 0, 0)
        Dim P12, P1, P2, P13, P14, P15, P16 As Point3D
        Dim PointA, PointB As PointF
        For Each item In Zn.Contour
            Select Case item.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim Drt As Droite = CType(item, Droite)
                    If DistPP(ptInit.Coor, Drt.Origine.Coor) < DistPP(ptInit.Coor, Drt.Extrémité.Coor) Then
                        P1 = Drt.Origine
                        P2 = Drt.Extrémité
                        PointA = New PointF((Me.H0 + Drt.Pt0.X * RapportGlobal), (Me.V0 - Drt.Pt0.Y * RapportGlobal))
                        PointB = New PointF((Me.H0 + Drt.Pt1.X * RapportGlobal), (Me.V0 - Drt.Pt1.Y * RapportGlobal))
                        ptInit = New Point3D(Drt.Pt1)
                    Else
                        PointB = New PointF((Me.H0 + Drt.Pt0.X * RapportGlobal), (Me.V0 - Drt.Pt0.Y * RapportGlobal))
                        PointA = New PointF((Me.H0 + Drt.Pt1.X * RapportGlobal), (Me.V0 - Drt.Pt1.Y * RapportGlobal))
                        ptInit = New Point3D(Drt.Pt1)
                    End If
                    gp.AddLine(PointA, PointB)

                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim Crcl As Cercle = CType(item, Cercle)
                    If DistPP(ptInit.Coor, Crcl.Points(1)) < DistPP(ptInit.Coor, Crcl.Points(Crcl.Points.Count)) Then
                        For I As Integer = 1 To Crcl.Points.Count - 1
                            PointA = New PointF(Me.H0 + Crcl.Points(I).X * RapportGlobal, Me.V0 - Crcl.Points(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + Crcl.Points(I + 1).X * RapportGlobal, Me.V0 - Crcl.Points(I + 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(Crcl.Points(Crcl.Points.Count))
                    Else
                        For I As Integer = Crcl.Points.Count To 2 Step -1
                            PointA = New PointF(Me.H0 + Crcl.Points(I).X * RapportGlobal, Me.V0 - Crcl.Points(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + Crcl.Points(I - 1).X * RapportGlobal, Me.V0 - Crcl.Points(I - 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(Crcl.Points(Crcl.Points.Count))
                    End If

                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim Bez As Bézier = CType(item, Bézier)
                    If DistPP(ptInit.Coor, Bez.Lieu(1)) < DistPP(ptInit.Coor, Bez.Lieu(Bez.Lieu.Count)) Then
                        For I As Integer = 1 To Bez.Lieu.Count - 1
                            PointA = New PointF(Me.H0 + Bez.Lieu(I).X * RapportGlobal, Me.V0 - Bez.Lieu(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + Bez.Lieu(I + 1).X * RapportGlobal, Me.V0 - Bez.Lieu(I + 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(Bez.Lieu(Bez.Lieu.Count))
                    Else
                        For I As Integer = Bez.Lieu.Count To 2 Step -1
                            PointA = New PointF(Me.H0 + Bez.Lieu(I).X * RapportGlobal, Me.V0 - Bez.Lieu(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + Bez.Lieu(I - 1).X * RapportGlobal, Me.V0 - Bez.Lieu(I - 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(Bez.Lieu(Bez.Lieu.Count))
                    End If

                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim CLT As CourbeLT = CType(item, CourbeLT)
                    If DistPP(ptInit.Coor, CLT.Points(1)) < DistPP(ptInit.Coor, CLT.Points(CLT.Points.Count)) Then
                        For I As Integer = 1 To CLT.Points.Count - 1
                            PointA = New PointF(Me.H0 + CLT.Points(I).X * RapportGlobal, Me.V0 - CLT.Points(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + CLT.Points(I + 1).X * RapportGlobal, Me.V0 - CLT.Points(I + 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(CLT.Points(CLT.Points.Count))
                    Else
                        For I As Integer = CLT.Points.Count To 2 Step -1
                            PointA = New PointF(Me.H0 + CLT.Points(I).X * RapportGlobal, Me.V0 - CLT.Points(I).Y * RapportGlobal)
                            PointB = New PointF(Me.H0 + CLT.Points(I - 1).X * RapportGlobal, Me.V0 - CLT.Points(I - 1).Y * RapportGlobal)
                            gp.AddLine(PointA, PointB)

                        Next
                        ptInit = New Point3D(CLT.Points(CLT.Points.Count))
                    End If

            End Select
        Next
        Graphique.FillPath(Brosse, gp)

    End Sub
    ''' <summary>
    ''' Indice is written to IZoneCliquée when the stored click point lies inside the path, and
    ''' Sélection draws a red outline in place of the fill.
    ''' </summary>
    Private Sub DessineZone2D(ByVal Zn As Zone, ByVal Graphique As Graphics, Optional ByVal Indice As Integer = 0, Optional ByVal Sélection As Boolean = False)
        ' An empty colour is replaced by CouleurParDéfaut before the brush is made.
        If Zn.Couleur.Equals(Empty) Then Zn.Couleur = CouleurParDéfaut
        Dim Brosse As New SolidBrush(Zn.Couleur)
        ' Zn.Transparence becomes the alpha channel, which FromArgb accepts only from 0 to 255.
        Brosse.Color = Color.FromArgb(Zn.Transparence, Brosse.Color.R, Brosse.Color.G, Brosse.Color.B)
        Dim gp As New GraphicsPath

        Dim ptInit As New Point3D(0, 0, 0)
        Dim PointA, PointB As PointF
        ' Contour is read from index 1 as a list of points, each joined to the next; the fill
        ' closes the figure from the last point back to the first.
        For I As Integer = 1 To Zn.Contour.Count - 1
            PointA = New PointF(Zn.Contour(I).X * RapportGlobal + H0, V0 - Zn.Contour(I).Y * RapportGlobal)
            PointB = New PointF(Zn.Contour(I + 1).X * RapportGlobal + H0, V0 - Zn.Contour(I + 1).Y * RapportGlobal)
            gp.AddLine(PointA, PointB)
        Next
        ' The hit test compares ColonneClick and LigneClick against the same pixel path that is
        ' drawn, so a zone hit this way is the one visible under that point.
        If gp.IsVisible(ColonneClick, LigneClick) Then
            IZoneCliquée = Indice
        End If
        If Sélection Then
            Dim pen2 As New Pen(Color.Red)
            pen2.Width = 2
            Graphique.DrawPath(pen2, gp)
            pen2.Dispose()
        Else
            Graphique.FillPath(Brosse, gp)
        End If
        ' The brush and path are disposed on both branches; the selection pen is disposed inside
        ' its branch.
        Brosse.Dispose()
        gp.Dispose()


    End Sub
    Private Sub Dessiner(ByVal Symbole As Symbole, ByVal Graphique As Graphics)
        ' Puts the symbol's Xmin at pixel column 1: with Xmin = 2, H0 = 1 - 6.5714 = -5.5714, and
        ' x = 2 maps to -5.5714 + 6.5714 = 1. Ymax lands on row 1 the same way.
        H0 = 1 - Symbole.Xmin * RapportGlobal
        V0 = 1 + Symbole.Ymax * RapportGlobal

        For Each objet In Symbole.Géométrie
            ' Objects are matched by full runtime type name, where "+" marks a type nested in
            ' ModuleGéométrie; a type whose name matches no case is not drawn.
            Select Case objet.GetType.ToString

                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim Drt As Droite = CType(objet, Droite)
                    ' Each line or arc gets its own black pen, whose width is set by the called
                    ' routine and which Using disposes after that call.
                    Using Stylo As New Pen(Color.Black)
                        DessineSegment2D(Drt, Graphique, Stylo)
                    End Using
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim Crcl As Cercle = CType(objet, Cercle)
                    Using Stylo As New Pen(Color.Black)
                        DessineArc2D(Crcl, Graphique, Stylo)
                    End Using
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim CLT As CourbeLT = CType(objet, CourbeLT)
                    dessineCourbeLT2D(CLT, Graphique)
                Case "Vallevo.ModuleGéométrie+Zone"
                    Dim Zn As Zone = CType(objet, Zone)
                    ' Called with the defaults, so Indice is 0 and the zone is filled rather than
                    ' outlined.
                    DessineZone2D(Zn, Graphique)
            End Select
        Next
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dessiner(Smb, e.Graphics)
    End Sub

    Private Sub PictureBox1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Symbole1 gets a new Symbole built from this control's symbol before the parent's
        ' controls, this control included, are removed.
        Symbole1 = New Symbole(Smb)
        Me.Parent.Controls.Clear()
        ' TabIndex + 1 gives a 1-based number for the clicked control.
        ISymboleCliqué = Me.TabIndex + 1
    End Sub

End Class
