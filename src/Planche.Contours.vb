' Chains a selection of Droite, Cercle, Bézier and CourbeLT elements into one ordered collection
' of Point3D vertices for a zone outline. ContourZone starts from the first selected element, then
' repeatedly picks the remaining element with an endpoint nearest the current free end and passes
' it to AjouteContour. AjouteContour appends that element's points in whichever direction
' continues the chain and returns the new free end. Both functions share the growing point
' collection and the free end P. If no element lies closer than 1 to the free end, the user is
' warned that the selection is not closed, and the points gathered so far are returned.
Imports System.Math
Imports System.Drawing.Brushes
Imports System.Drawing.Drawing2D
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Drawing.Color
Imports System.Drawing.SystemColors
Imports System.Drawing.Imaging.ColorMatrix
Imports System.Drawing.Imaging.ImageAttributes
Imports System.Runtime.InteropServices.Marshal
Imports Vallevo.ModuleGéométrie
Imports Vallevo.Formulettes
Imports System.Windows.Forms.DataFormats
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D.LinearGradientBrush
Imports System.Drawing.Drawing2D.GraphicsPath
Imports Vallevo.ModuleInterface

Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends the points of one element to ContourZone and returns its far end, mapped through
    ''' Replace with DS1.Matrice, so the caller can look for the next element. The type is matched
    ''' by its full type name, so an element of any other type adds nothing.
    ''' </summary>
    Private Function AjouteContour(ByVal Elément As Object, ByRef ContourZone As Collection, ByVal DS1 As Dessin) As Coordonnées

        ' With points already stored, the element is oriented against the last one; otherwise it
        ' is taken in its own order.
        If ContourZone.Count > 0 Then
            ' The last stored point is the chain's current end, held in the same space as the
            ' elements after Monter, so the distances below compare like with like.
            Dim A As Point3D = ContourZone(ContourZone.Count)
            Dim P As Coordonnées = A.Coor
            Select Case Elément.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim D As Droite = Monter(Elément, DS1.Matrice)
                    ' For a Droite, the end nearer the chain is taken to coincide with the last
                    ' stored point, so only the opposite end is added. For example, with the chain
                    ' ending at (0,0) and a Droite from (0.2,0) to (5,0), only (5,0) is appended.
                    If DistPP(P, D.Origine.Coor) < DistPP(P, D.Extrémité.Coor) Then
                        ContourZone.Add(New Point3D(D.Extrémité.Coor))
                        AjouteContour = Replace(D.Extrémité.Coor, DS1.Matrice)
                    Else
                        ContourZone.Add(New Point3D(D.Origine.Coor))
                        AjouteContour = Replace(D.Origine.Coor, DS1.Matrice)
                    End If

                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim C As Cercle = Monter(Elément, DS1.Matrice)
                    ' The Cercle is oriented by the points at Alpha0 and Alpha1, but its vertices
                    ' come from C.Points, walked forwards or backwards to match.
                    If DistPP(P, C.PointAlpha(C.Alpha0)) < DistPP(P, C.PointAlpha(C.Alpha1)) Then
                        For J As Integer = 1 To C.Points.Count
                            ContourZone.Add(New Point3D(C.Points(J)))
                        Next
                        AjouteContour = Replace(C.Points(C.Points.Count), DS1.Matrice)
                    Else
                        For J As Integer = C.Points.Count To 1 Step -1
                            ContourZone.Add(New Point3D(C.Points(J)))
                        Next
                        AjouteContour = Replace(C.Points(1), DS1.Matrice)
                    End If

                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim C As Bézier = Monter(Elément, DS1.Matrice)
                    ' Bézier and CourbeLT are oriented by their first and last stored points; the
                    ' whole point list is copied, including the shared end.
                    If DistPP(P, C.Lieu(1)) < DistPP(P, C.Lieu(C.Lieu.Count)) Then
                        For J As Integer = 1 To C.Lieu.Count
                            ContourZone.Add(New Point3D(C.Lieu(J)))
                        Next
                        AjouteContour = Replace(C.Lieu(C.Lieu.Count), DS1.Matrice)
                    Else
                        For J As Integer = C.Lieu.Count To 1 Step -1
                            ContourZone.Add(New Point3D(C.Lieu(J)))
                        Next
                        AjouteContour = Replace(C.Lieu(1), DS1.Matrice)
                    End If

                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim C As CourbeLT = Monter(Elément, DS1.Matrice)
                    If DistPP(P, C.Points(1)) < DistPP(P, C.Points(C.Points.Count)) Then
                        For J As Integer = 1 To C.Points.Count
                            ContourZone.Add(New Point3D(C.Points(J)))
                        Next
                        AjouteContour = Replace(C.Points(C.Points.Count), DS1.Matrice)
                    Else
                        For J As Integer = C.Points.Count To 1 Step -1
                            ContourZone.Add(New Point3D(C.Points(J)))
                        Next
                        AjouteContour = Replace(C.Points(1), DS1.Matrice)
                    End If
            End Select
        Else
            ' The first element of a chain is added in its stored order, and its last point
            ' becomes the free end.
            Select Case Elément.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Dim D As Droite = Monter(Elément, DS1.Matrice)
                    ContourZone.Add(New Point3D(D.Origine.Coor))
                    ContourZone.Add(New Point3D(D.Extrémité.Coor))
                    AjouteContour = Replace(D.Extrémité.Coor, DS1.Matrice)

                Case "Vallevo.ModuleGéométrie+Cercle"
                    Dim C As Cercle = Monter(Elément, DS1.Matrice)
                    For J As Integer = 1 To C.Points.Count
                        ContourZone.Add(New Point3D(C.Points(J)))
                    Next
                    AjouteContour = Replace(C.Points(C.Points.Count), DS1.Matrice)

                Case "Vallevo.ModuleGéométrie+Bézier"
                    Dim C As Bézier = Monter(Elément, DS1.Matrice)
                    For J As Integer = 1 To C.Lieu.Count
                        ContourZone.Add(New Point3D(C.Lieu(J)))
                    Next
                    AjouteContour = Replace(C.Lieu(C.Lieu.Count), DS1.Matrice)

                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Dim C As CourbeLT = Monter(Elément, DS1.Matrice)
                    For J As Integer = 1 To C.Points.Count
                        ContourZone.Add(New Point3D(C.Points(J)))
                    Next
                    AjouteContour = Replace(C.Points(C.Points.Count), DS1.Matrice)
            End Select
        End If

    End Function

    ''' <summary>
    ''' Contour must hold at least one element. Its items are removed as they are used; because
    ''' Collection is a reference type, this empties the caller's collection even though it is
    ''' passed ByVal.
    ''' </summary>
    Private Function ContourZone(ByVal Contour As Collection, ByVal DS1 As Dessin) As Collection
        ContourZone = New Collection
        Dim A = Contour(1)
        Dim C As Object
        Dim InxContour As Integer
        ' P is always the free end returned by AjouteContour, and it is compared below against the
        ' elements as they sit in Contour, without Monter.
        Dim P As Coordonnées = AjouteContour(A, ContourZone, DS1)
        Contour.Remove(1)

        While Contour.Count > 0
            ' A very large starting value, so the first endpoint examined always becomes the
            ' provisional nearest.
            Dim DistMin As Double = 1000000000
            InxContour = 0
            ' rechercher l'élément dont une extrémité est la plus proche du dernier ajouté
            For J As Integer = 1 To Contour.Count
                C = Contour(J)
                ' Both ends of each candidate are tested. The strict < keeps the first element
                ' found on a tie, and elements of unmatched types are never chosen.
                Select Case C.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim D As Droite = C
                        If DistPP(P, D.Origine.Coor) < DistMin Then
                            DistMin = DistPP(P, D.Origine.Coor)
                            InxContour = J
                        End If

                        If DistPP(P, D.Extrémité.Coor) < DistMin Then
                            DistMin = DistPP(P, D.Extrémité.Coor)
                            InxContour = J
                        End If

                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim C1 As Cercle = C
                        If DistPP(P, C1.PointAlpha(C1.Alpha0)) < DistMin Then
                            DistMin = DistPP(P, C1.PointAlpha(C1.Alpha0))
                            InxContour = J
                        End If
                        If DistPP(P, C1.PointAlpha(C1.Alpha1)) < DistMin Then
                            DistMin = DistPP(P, C1.PointAlpha(C1.Alpha1))
                            InxContour = J
                        End If

                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim C2 As Bézier = C
                        If DistPP(P, C2.Lieu(1)) < DistMin Then
                            DistMin = DistPP(P, C2.Lieu(1))
                            InxContour = J
                        End If
                        If DistPP(P, C2.Lieu(C2.Lieu.Count)) < DistMin Then
                            DistMin = DistPP(P, C2.Lieu(C2.Lieu.Count))
                            InxContour = J
                        End If

                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim C3 As CourbeLT = C
                        If DistPP(P, C3.Points(1)) < DistMin Then
                            DistMin = DistPP(P, C3.Points(1))
                            InxContour = J
                        End If
                        If DistPP(P, C3.Points(C3.Points.Count)) < DistMin Then
                            DistMin = DistPP(P, C3.Points(C3.Points.Count))
                            InxContour = J
                        End If
                End Select
            Next
            ' A join is accepted only when the gap is under 1 in the units DistPP returns. For
            ' example, a nearest gap of 0.4 adds the element, while a gap of 1.5, or no recognised
            ' element left (InxContour = 0), ends the search.
            If DistMin < 1 And InxContour > 0 And InxContour <= Contour.Count Then
                A = Contour(InxContour)
                P = AjouteContour(A, ContourZone, DS1)
                Contour.Remove(InxContour)
            Else
                ' The loop stops at the first gap too wide to bridge, and the partly built
                ' collection is still returned to the caller.
                MsgBox("Les éléments sélectionnés ne définissent pas un contour fermé", MsgBoxStyle.Information, "ZONE")
                Exit While
            End If

        End While

    End Function

End Class
