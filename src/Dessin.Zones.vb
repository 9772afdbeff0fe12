' Draws zone outlines and point sequences from the geometry model onto a GDI+ Graphics in 2D.
' Every model point goes through the same mapping: X·RapportGlobal + H0 + dH horizontally and V0 −
' (Y·RapportGlobal + dV) vertically, so larger Y values land higher on screen. Both zone routines
' build a GraphicsPath and hit-test it against ColonneClick/LigneClick to record IZoneCliquée.
' They then either fill the path with the zone colour or, when the zone is selected, outline it in
' red. DessineZoneOld chains mixed contour elements end to end, while DessineZone2D simply joins a
' list of points.
Imports System
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

#Region "Dessins 2D"
    ''' <summary>
    ''' Each contour element is passed through Monter with Matrice, then drawn in whichever
    ''' direction starts nearest the point where the previous element ended, so the pieces join head
    ''' to tail.
    ''' </summary>
    Private Sub DessineZoneOld(ByVal Zn As ModuleGéométrie.Zone, ByVal Graphique As Graphics, ByVal Indice As Integer, Optional ByVal Sélection As Boolean = False)
        ' A zone without a colour gets CouleurParDéfaut written back into the zone itself, so
        ' later draws see it already set.
        If Zn.Couleur.Equals(Color.Empty) Then Zn.Couleur = CouleurParDéfaut
        Dim B As New SolidBrush(Zn.Couleur)
        ' Only the alpha channel comes from Transparence; Color.FromArgb throws if that value is
        ' outside 0–255.
        B.Color = Color.FromArgb(Zn.Transparence, B.Color.R, B.Color.G, B.Color.B)
        Dim chemin As New Drawing2D.GraphicsPath
        ' The chaining reference starts at the origin, so the first element is oriented by
        ' whichever end is closer to (0,0,0).
        Dim Pt0 As New ModuleGéométrie.Point3D(0, 0, 0)
        Dim P0, P1 As PointF
        For Each gnr As Object In Zn.Contour
            ' Dispatch is on the full runtime type name; any element type not listed adds nothing
            ' to the path.
            Select Case gnr.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim D As ModuleGéométrie.Droite = ModuleGéométrie.Monter(gnr, Matrice, Nothing)
                    If ModuleGéométrie.DistPP(Pt0.Coor, D.Origine.Coor) < ModuleGéométrie.DistPP(Pt0.Coor, D.Extrémité.Coor) Then
                        P0 = New PointF(D.Pt0.X * RapportGlobal + H0 + dH, V0 - (D.Pt0.Y * RapportGlobal + dV))
                        P1 = New PointF(D.Pt1.X * RapportGlobal + H0 + dH, V0 - (D.Pt1.Y * RapportGlobal + dV))
                        Pt0 = New ModuleGéométrie.Point3D(D.Pt1)
                    Else
                        P1 = New PointF(D.Pt0.X * RapportGlobal + H0 + dH, V0 - (D.Pt0.Y * RapportGlobal + dV))
                        P0 = New PointF(D.Pt1.X * RapportGlobal + H0 + dH, V0 - (D.Pt1.Y * RapportGlobal + dV))
                        Pt0 = New ModuleGéométrie.Point3D(D.Pt0)
                    End If
                    chemin.AddLine(P0, P1)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim C As ModuleGéométrie.Cercle = ModuleGéométrie.Monter(gnr, Matrice, Nothing)
                    ' If Pt0 is (0,0) and the polyline's first point is at distance 1 while its
                    ' last is at distance 4, the points are walked forwards and Pt0 becomes the
                    ' last point. A tie takes the reverse branch because the test is strict.
                    If ModuleGéométrie.DistPP(Pt0.Coor, C.Points(1)) < ModuleGéométrie.DistPP(Pt0.Coor, C.Points(C.Points.Count)) Then
                        For i = 1 To C.Points.Count - 1
                            P0 = New PointF(C.Points(i).X * RapportGlobal + H0 + dH, V0 - (C.Points(i).Y * RapportGlobal + dV))
                            P1 = New PointF(C.Points(i + 1).X * RapportGlobal + H0 + dH, V0 - (C.Points(i + 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(C.Points(C.Points.Count))
                    Else
                        For i = C.Points.Count To 2 Step -1
                            P0 = New PointF(C.Points(i).X * RapportGlobal + H0 + dH, V0 - (C.Points(i).Y * RapportGlobal + dV))
                            P1 = New PointF(C.Points(i - 1).X * RapportGlobal + H0 + dH, V0 - (C.Points(i - 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(C.Points(1))
                    End If
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim Z As ModuleGéométrie.Bézier = ModuleGéométrie.Monter(gnr, Matrice, Nothing)
                    If ModuleGéométrie.DistPP(Pt0.Coor, Z.Lieu(1)) < ModuleGéométrie.DistPP(Pt0.Coor, Z.Lieu(Z.Lieu.Count)) Then
                        For i = 1 To Z.Lieu.Count - 1
                            P0 = New PointF(Z.Lieu(i).X * RapportGlobal + H0 + dH, V0 - (Z.Lieu(i).Y * RapportGlobal + dV))
                            P1 = New PointF(Z.Lieu(i + 1).X * RapportGlobal + H0 + dH, V0 - (Z.Lieu(i + 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(Z.Lieu(Z.Lieu.Count))
                    Else
                        For i = Z.Lieu.Count To 2 Step -1
                            P0 = New PointF(Z.Lieu(i).X * RapportGlobal + H0 + dH, V0 - (Z.Lieu(i).Y * RapportGlobal + dV))
                            P1 = New PointF(Z.Lieu(i - 1).X * RapportGlobal + H0 + dH, V0 - (Z.Lieu(i - 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(Z.Lieu(1))
                    End If
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim LT As ModuleGéométrie.CourbeLT = ModuleGéométrie.Monter(gnr, Matrice, Nothing)
                    If ModuleGéométrie.DistPP(Pt0.Coor, LT.Points(1)) < ModuleGéométrie.DistPP(Pt0.Coor, LT.Points(LT.Points.Count)) Then
                        For i = 1 To LT.Points.Count - 1
                            P0 = New PointF(LT.Points(i).X * RapportGlobal + H0 + dH, V0 - (LT.Points(i).Y * RapportGlobal + dV))
                            P1 = New PointF(LT.Points(i + 1).X * RapportGlobal + H0 + dH, V0 - (LT.Points(i + 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(LT.Points(LT.Points.Count))
                    Else
                        For i = LT.Points.Count To 2 Step -1
                            P0 = New PointF(LT.Points(i).X * RapportGlobal + H0 + dH, V0 - (LT.Points(i).Y * RapportGlobal + dV))
                            P1 = New PointF(LT.Points(i - 1).X * RapportGlobal + H0 + dH, V0 - (LT.Points(i - 1).Y * RapportGlobal + dV))
                            chemin.AddLine(P0, P1)
                        Next
                        Pt0 = New ModuleGéométrie.Point3D(LT.Points(1))
                    End If
            End Select
        Next
        ' The hit test runs on every call, selected or not. When zones are drawn in turn, the last
        ' one containing the click keeps its index in IZoneCliquée.
        If chemin.IsVisible(ColonneClick, LigneClick) Then IZoneCliquée = Indice
        ' A selected zone is only outlined with a 2-pixel red pen, not filled.
        If Sélection Then
            Dim P As New Pen(Color.Red)
            P.Width = 2
            Graphique.DrawPath(P, chemin)
            P.Dispose()
        Else
            Graphique.FillPath(B, chemin)
        End If
        B.Dispose()
        chemin.Dispose()
    End Sub
    Private Sub DessineZone2D(ByVal Zn As ModuleGéométrie.Zone, ByVal Graphique As Graphics, Optional ByVal Indice As Integer = 0, Optional ByVal Sélection As Boolean = False)
        ' A missing or empty contour draws nothing and leaves IZoneCliquée untouched.
        If Zn.Contour Is Nothing Then Exit Sub
        If Zn.Contour.Count = 0 Then Exit Sub
        If Zn.Couleur.Equals(Color.Empty) Then Zn.Couleur = CouleurParDéfaut
        Dim B As New SolidBrush(Zn.Couleur)
        B.Color = Color.FromArgb(Zn.Transparence, B.Color.R, B.Color.G, B.Color.B)
        Dim chemin As New Drawing2D.GraphicsPath
        Dim Pt0 As New ModuleGéométrie.Point3D(0, 0, 0)
        Dim P0, P1 As PointF
        ' Contour is a 1-based collection of points, and each point is joined to the next. A
        ' single point yields an empty path.
        For i = 1 To Zn.Contour.Count - 1
            P0 = New PointF(Zn.Contour(i).X * RapportGlobal + H0 + dH, V0 - (Zn.Contour(i).Y * RapportGlobal + dV))
            P1 = New PointF(Zn.Contour(i + 1).X * RapportGlobal + H0 + dH, V0 - (Zn.Contour(i + 1).Y * RapportGlobal + dV))
            chemin.AddLine(P0, P1)
        Next
        If chemin.IsVisible(ColonneClick, LigneClick) Then IZoneCliquée = Indice
        If Sélection Then
            Dim P As New Pen(Color.Red)
            P.Width = 2
            Graphique.DrawPath(P, chemin)
            P.Dispose()
        Else
            ' FillPath treats the open figure as closed, so the last point is implicitly joined
            ' back to the first.
            Graphique.FillPath(B, chemin)
        End If
        B.Dispose()
        chemin.Dispose()
    End Sub
    Private Sub DessineLieu2D(ByVal Lieu As Collection, ByVal Graphique As Graphics, ByVal Stylo As Pen)
        ' A line needs at least two points. With fewer, the method returns before drawing.
        If Lieu.Count < 2 Then Exit Sub
        Dim X, Y As Single
        Dim Pt As ModuleGéométrie.Coordonnées
        Dim Pts(Lieu.Count - 1) As PointF
        ' The array is 0-based while the Collection is 1-based, so Pts(i) takes Lieu(i + 1). For
        ' example, three points fill Pts(0) to Pts(2).
        For i = 0 To UBound(Pts)
            Pt = Lieu(i + 1)
            X = H0 + dH + Pt.X * RapportGlobal
            Y = V0 - dV - Pt.Y * RapportGlobal
            Pts(i) = New PointF(X, Y)
        Next
        If UBound(Pts) = 0 Then
            Stylo.Dispose()
            Exit Sub
        End If
        Graphique.DrawLines(Stylo, Pts)
        ' The pen passed in is disposed here after drawing, so the caller must not use it again.
        Stylo.Dispose()
    End Sub
#End Region
End Class
