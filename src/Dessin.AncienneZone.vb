' Fills a 2D zone on the control by turning its contour into one GraphicsPath and filling it with
' a single brush. Each contour element (a straight line, circle, Bézier or LT curve) is added as
' line segments, with model coordinates mapped to screen pixels. The end reached by one element
' decides which way the next is traversed, so consecutive pieces chain head to tail.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Vallevo.ModuleDessin
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleMath
Imports Vallevo.ModuleMatrice

Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

    Private Sub DessineZone2DOld(ByVal Zn As Zone, ByVal Graphique As Graphics)
        ' Writes black back into the zone itself when no colour is set, so the default persists
        ' for later draws.
        If Zn.Couleur.Equals(Color.Empty) Then Zn.Couleur = Color.Black
        Dim Pinceau As New SolidBrush(Zn.Couleur)
        ' Keeps the RGB of Couleur but replaces its alpha with Transparence, which must lie in 0
        ' to 255 or FromArgb throws.
        Pinceau.Color = Color.FromArgb(Zn.Transparence, Pinceau.Color.R, Pinceau.Color.G, Pinceau.Color.B)
        Dim Chemin As New GraphicsPath
        ' Tracks the last endpoint added, so the first element is oriented by whichever of its
        ' ends lies closer to the origin.
        Dim Dernier As New Point3D(0, 0, 0)
        Dim P1, P2 As PointF

        For Each Elément As Object In Zn.Contour
            ' Dispatches on the full runtime type name, so an element of any other type is skipped
            ' silently.
            Select Case Elément.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim Dr As Droite = CType(Elément, Droite)
                    ' The end strictly nearer to Dernier becomes the start; on a tie the else
                    ' branch runs and the segment is drawn reversed.
                    If DistPP(Dernier.Coor, Dr.Origine.Coor) < DistPP(Dernier.Coor, Dr.Extrémité.Coor) Then
                        ' Maps x to H0 + dH + x*RapportGlobal and y to V0 - y*RapportGlobal - dV,
                        ' flipping Y because screen rows grow downward. With H0=100, dH=10,
                        ' V0=200, dV=5 and RapportGlobal=2, the point (3,4) lands at (116,187).
                        P1 = New PointF(CSng(H0 + dH + Dr.Pt0.X * RapportGlobal), CSng(V0 - Dr.Pt0.Y * RapportGlobal - dV))
                        P2 = New PointF(CSng(H0 + dH + Dr.Pt1.X * RapportGlobal), CSng(V0 - Dr.Pt1.Y * RapportGlobal - dV))
                        Dernier = New Point3D(Dr.Pt1)
                    Else
                        P2 = New PointF(CSng(H0 + dH + Dr.Pt0.X * RapportGlobal), CSng(V0 - Dr.Pt0.Y * RapportGlobal - dV))
                        P1 = New PointF(CSng(H0 + dH + Dr.Pt1.X * RapportGlobal), CSng(V0 - Dr.Pt1.Y * RapportGlobal - dV))
                        Dernier = New Point3D(Dr.Pt0)
                    End If
                    Chemin.AddLine(P1, P2)

                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim Ce As Cercle = CType(Elément, Cercle)
                    ' Point lists are 1-based, so Points(1) and Points(Count) are the two ends,
                    ' and joining neighbouring pairs turns n points into n-1 segments.
                    If DistPP(Dernier.Coor, CType(Ce.Points(1), Coordonnées)) < DistPP(Dernier.Coor, CType(Ce.Points(Ce.Points.Count), Coordonnées)) Then
                        For i As Integer = 1 To Ce.Points.Count - 1
                            P1 = New PointF(CSng(H0 + dH + Ce.Points(i).X * RapportGlobal), CSng(V0 - Ce.Points(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Ce.Points(i + 1).X * RapportGlobal), CSng(V0 - Ce.Points(i + 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Ce.Points(Ce.Points.Count), Coordonnées))
                    Else
                        ' Walks the same points backward so the path continues from the end
                        ' nearest Dernier, which then becomes Points(1).
                        For i As Integer = Ce.Points.Count To 2 Step -1
                            P1 = New PointF(CSng(H0 + dH + Ce.Points(i).X * RapportGlobal), CSng(V0 - Ce.Points(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Ce.Points(i - 1).X * RapportGlobal), CSng(V0 - Ce.Points(i - 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Ce.Points(1), Coordonnées))
                    End If

                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim Bz As Bézier = CType(Elément, Bézier)
                    ' Draws the Bézier from its Lieu point list with the same nearest-end rule.
                    If DistPP(Dernier.Coor, CType(Bz.Lieu(1), Coordonnées)) < DistPP(Dernier.Coor, CType(Bz.Lieu(Bz.Lieu.Count), Coordonnées)) Then
                        For i As Integer = 1 To Bz.Lieu.Count - 1
                            P1 = New PointF(CSng(H0 + dH + Bz.Lieu(i).X * RapportGlobal), CSng(V0 - Bz.Lieu(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Bz.Lieu(i + 1).X * RapportGlobal), CSng(V0 - Bz.Lieu(i + 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Bz.Lieu(Bz.Lieu.Count), Coordonnées))
                    Else
                        For i As Integer = Bz.Lieu.Count To 2 Step -1
                            P1 = New PointF(CSng(H0 + dH + Bz.Lieu(i).X * RapportGlobal), CSng(V0 - Bz.Lieu(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Bz.Lieu(i - 1).X * RapportGlobal), CSng(V0 - Bz.Lieu(i - 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Bz.Lieu(1), Coordonnées))
                    End If

                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim Cb As CourbeLT = CType(Elément, CourbeLT)
                    If DistPP(Dernier.Coor, CType(Cb.Points(1), Coordonnées)) < DistPP(Dernier.Coor, CType(Cb.Points(Cb.Points.Count), Coordonnées)) Then
                        For i As Integer = 1 To Cb.Points.Count - 1
                            P1 = New PointF(CSng(H0 + dH + Cb.Points(i).X * RapportGlobal), CSng(V0 - Cb.Points(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Cb.Points(i + 1).X * RapportGlobal), CSng(V0 - Cb.Points(i + 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Cb.Points(Cb.Points.Count), Coordonnées))
                    Else
                        For i As Integer = Cb.Points.Count To 2 Step -1
                            P1 = New PointF(CSng(H0 + dH + Cb.Points(i).X * RapportGlobal), CSng(V0 - Cb.Points(i).Y * RapportGlobal - dV))
                            P2 = New PointF(CSng(H0 + dH + Cb.Points(i - 1).X * RapportGlobal), CSng(V0 - Cb.Points(i - 1).Y * RapportGlobal - dV))
                            Chemin.AddLine(P1, P2)
                        Next
                        Dernier = New Point3D(CType(Cb.Points(1), Coordonnées))
                    End If
            End Select
        Next

        ' FillPath closes the open figure back to its first point, so the contour need not return
        ' to its start explicitly.
        Graphique.FillPath(Pinceau, Chemin)
        ' The path and brush are created on each call and released here after the fill.
        Chemin.Dispose()
        Pinceau.Dispose()
    End Sub

End Class
