' Saves and restores the program's lines, circles, Bézier curves, LT curves and Bézier patches as
' plain field sequences in a file the caller has opened under the number FF, using the VB Write
' and Input statements. Each Ecrire routine has a Lire partner that must read exactly the same
' fields in exactly the same order. The file stores no field names, so one mismatch shifts every
' later value. Variable-length lists are stored as a count followed by X, Y, Z triples. Colours
' are stored as ARGB integers, and line styles go through EcrireStyle and LireStyle.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports Microsoft

Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

#Region "LECTURE / ECRITURE"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' LECTURE ECRITURE
    '''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub EcrireDroite(ByVal FF As Integer, ByVal Drt As Droite)
        ' The field order here is the file format for a line: both end points, u0 and u1, colour,
        ' style, width and visibility, and LireDroite must follow it.
        Write(FF, Drt.Pt0.X) : Write(FF, Drt.Pt0.Y) : Write(FF, Drt.Pt0.Z)
        Write(FF, Drt.Pt1.X) : Write(FF, Drt.Pt1.Y) : Write(FF, Drt.Pt1.Z)
        Write(FF, Drt.u0) : Write(FF, Drt.u1)
        Write(FF, Drt.Couleur.ToArgb)
        EcrireStyle(FF, Drt.Style)
        Write(FF, Drt.Largeur)
        Write(FF, Drt.Visible)
    End Sub

    Private Function LireDroite(ByVal FF As Integer) As Droite
        Dim Drt As Droite
        Input(FF, Drt.Pt0.X) : Input(FF, Drt.Pt0.Y) : Input(FF, Drt.Pt0.Z)
        Input(FF, Drt.Pt1.X) : Input(FF, Drt.Pt1.Y) : Input(FF, Drt.Pt1.Z)
        Input(FF, Drt.u0) : Input(FF, Drt.u1)
        Dim c As Integer
        Input(FF, c)
        Drt.Couleur = Color.FromArgb(c)
        ' Color.FromArgb gives an unnamed colour, which does not compare equal to the named
        ' Color.Black even with the same ARGB value, so that value is swapped for Color.Black to
        ' keep comparisons against Color.Black working after a reload.
        If c = -16777216 Then Drt.Couleur = Color.Black
        ' The style is set to StyleContinu first so it holds that value should LireStyle not
        ' assign it.
        Drt.Style = StyleContinu : LireStyle(FF, Drt.Style)
        Input(FF, Drt.Largeur)
        Input(FF, Drt.Visible)
        Return Drt
    End Function

    Private Sub EcrireCercle(ByVal FF As Integer, ByVal Crc As Cercle)
        Dim i As Integer
        ' A circle with no point collection is saved with a count of 0. On reading, a zero count
        ' leaves Points as the Cercle constructor set it.
        If Crc.Points Is Nothing Then
            Write(FF, 0)
        Else
            Write(FF, Crc.Points.Count)
            ' Collection indices start at 1, hence the loop from 1 to Count.
            For i = 1 To Crc.Points.Count
                Write(FF, Crc.Points(i).X)
                Write(FF, Crc.Points(i).Y)
                Write(FF, Crc.Points(i).Z)
            Next i
        End If
        Write(FF, Crc.Rayon)
        Write(FF, Crc.Alpha0)
        Write(FF, Crc.Alpha1)
        ' The matrix sits between the angles and Vecteur, and LireCercle calls LireMatrice at the
        ' same position.
        EcrireMatrice(FF, Crc.Matrice)
        Write(FF, Crc.Vecteur.X)
        Write(FF, Crc.Vecteur.Y)
        Write(FF, Crc.Vecteur.Z)
        Write(FF, Crc.Visible)
        Write(FF, Crc.Couleur.ToArgb)
        Write(FF, Crc.Largeur)
        EcrireStyle(FF, Crc.Style)
    End Sub

    Private Function LireCercle(ByVal FF As Integer) As Cercle
        ' The circle starts from the values given by the constructor with 0 and 2*PI, so fields
        ' not reached before an early return keep those values.
        Dim Crc As New Cercle(0, 2 * PI)
        Dim n As Integer
        Input(FF, n)
        Dim i As Integer
        Dim x, y, z As Double
        If n > 0 Then
            Crc.Points = New Collection
            For i = 1 To n
                Input(FF, x)
                ' If the file ends right after an X coordinate, the circle is returned with only
                ' the complete points read so far and none of the later fields. The incomplete
                ' triple is dropped, not added.
                If EOF(FF) Then Return Crc
                Input(FF, y)
                Input(FF, z)
                Crc.Points.Add(New Coordonnées(x, y, z))
            Next i
        End If
        Input(FF, Crc.Rayon)
        Input(FF, Crc.Alpha0)
        Input(FF, Crc.Alpha1)
        LireMatrice(FF, Crc.Matrice)
        Input(FF, Crc.Vecteur.X)
        Input(FF, Crc.Vecteur.Y)
        Input(FF, Crc.Vecteur.Z)
        Input(FF, Crc.Visible)
        Dim c As Integer
        Input(FF, c)
        Crc.Couleur = Color.FromArgb(c)
        If c = -16777216 Then Crc.Couleur = Color.Black
        Input(FF, Crc.Largeur)
        LireStyle(FF, Crc.Style)
        Return Crc
    End Function

    Private Sub EcrireBézier(ByVal FF As Integer, ByVal Cbz As Bézier)
        Dim n As Integer
        ' The control network is stored first, then Taille points taken through the object's
        ' default indexer.
        Write(FF, Cbz.Réseau.Count)
        For n = 1 To Cbz.Réseau.Count
            Write(FF, Cbz.Réseau(n).X)
            Write(FF, Cbz.Réseau(n).Y)
            Write(FF, Cbz.Réseau(n).Z)
        Next n
        Write(FF, Cbz.Taille)
        ' Example: a Taille of 3 writes 3, then nine coordinates.
        For n = 1 To Cbz.Taille
            Write(FF, Cbz(n).X)
            Write(FF, Cbz(n).Y)
            Write(FF, Cbz(n).Z)
        Next n
        Write(FF, Cbz.Couleur.ToArgb)
        EcrireStyle(FF, Cbz.Style)
        EcrireStyle(FF, Cbz.StyleRéseau)
        Write(FF, Cbz.Largeur)
        Write(FF, Cbz.u0)
        Write(FF, Cbz.u1)
        Write(FF, Cbz.Visible)
    End Sub

    Private Function LireBézier(ByVal FF As Integer) As Bézier
        Dim Cbz As Bézier
        Dim n As Integer
        Input(FF, n)
        Cbz.Réseau = New Collection
        Dim n1 As Integer
        Dim x, y, z As Double
        For n1 = 1 To n
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Cbz.Réseau.Add(New Coordonnées(x, y, z))
        Next n1
        ' n1 is reused as the second count once the first loop is done, and the points it counts,
        ' written from the indexer, are loaded into Lieu.
        Input(FF, n1)
        Cbz.Lieu = New Collection
        For n = 1 To n1
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Cbz.Lieu.Add(New Coordonnées(x, y, z))
        Next n
        Dim c As Integer
        Input(FF, c)
        Cbz.Couleur = Color.FromArgb(c)
        If c = -16777216 Then Cbz.Couleur = Color.Black
        Cbz.Style = StyleContinu : LireStyle(FF, Cbz.Style)
        ' Both styles are read in the order EcrireBézier wrote them: curve style, then network
        ' style.
        Cbz.StyleRéseau = StyleContinu : LireStyle(FF, Cbz.StyleRéseau)
        Input(FF, Cbz.Largeur)
        Input(FF, Cbz.u0)
        Input(FF, Cbz.u1)
        Input(FF, Cbz.Visible)
        Return Cbz
    End Function

    Private Sub EcrireCourbeLT(ByVal FF As Integer, ByVal Clt As CourbeLT)
        Dim n As Integer
        ' Four point lists follow one another: Lieu, Tangentes0, Tangentes1 and Points, each as a
        ' count then triples. Each list must exist, since Count is read with no Nothing check.
        Write(FF, Clt.Lieu.Count)
        For n = 1 To Clt.Lieu.Count
            Write(FF, Clt.Lieu(n).X)
            Write(FF, Clt.Lieu(n).y)
            Write(FF, Clt.Lieu(n).z)
        Next n
        Write(FF, Clt.Tangentes0.Count)
        For n = 1 To Clt.Tangentes0.Count
            Write(FF, Clt.Tangentes0(n).X)
            Write(FF, Clt.Tangentes0(n).Y)
            Write(FF, Clt.Tangentes0(n).Z)
        Next n
        Write(FF, Clt.Tangentes1.Count)
        For n = 1 To Clt.Tangentes1.Count
            Write(FF, Clt.Tangentes1(n).X)
            Write(FF, Clt.Tangentes1(n).Y)
            Write(FF, Clt.Tangentes1(n).Z)
        Next n
        Write(FF, Clt.Points.Count)
        For n = 1 To Clt.Points.Count
            Write(FF, Clt.Points(n).X)
            Write(FF, Clt.Points(n).Y)
            Write(FF, Clt.Points(n).Z)
        Next n
        ' The curve colour comes before the tangent colour, and LireCourbeLT reads them in that
        ' order.
        Write(FF, Clt.Couleur.ToArgb)
        Write(FF, Clt.CouleurTg.ToArgb)
        EcrireStyle(FF, Clt.Style)
        Write(FF, Clt.Largeur)
        Write(FF, Clt.Visible)
    End Sub

    Private Function LireCourbeLT(ByVal FF As Integer) As CourbeLT
        Dim Clt As CourbeLT
        Dim n As Integer
        ' n is reused for each of the four counts, and every list is created afresh, so a zero
        ' count still yields an empty collection rather than Nothing.
        Input(FF, n)
        Clt.Lieu = New Collection
        Dim x, y, z As Double
        For i As Integer = 1 To n
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Clt.Lieu.Add(New Coordonnées(x, y, z))
        Next i
        Input(FF, n)
        Clt.Tangentes0 = New Collection
        For i As Integer = 1 To n
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Clt.Tangentes0.Add(New Coordonnées(x, y, z))
        Next i
        Input(FF, n)
        Clt.Tangentes1 = New Collection
        For i As Integer = 1 To n
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Clt.Tangentes1.Add(New Coordonnées(x, y, z))
        Next i
        Input(FF, n)
        Clt.Points = New Collection
        For i As Integer = 1 To n
            Input(FF, x) : Input(FF, y) : Input(FF, z)
            Clt.Points.Add(New Coordonnées(x, y, z))
        Next i
        Dim c As Integer
        Input(FF, c)
        Clt.Couleur = Color.FromArgb(c)
        If c = -16777216 Then Clt.Couleur = Color.Black
        Input(FF, c)
        Clt.CouleurTg = Color.FromArgb(c)
        If c = -16777216 Then Clt.CouleurTg = Color.Black
        Clt.Style = StyleContinu
        LireStyle(FF, Clt.Style)
        Input(FF, Clt.Largeur)
        Input(FF, Clt.Visible)
        Return Clt
    End Function

    Private Sub EcrireCarreau(ByVal FF As Integer, ByVal Car As SurfaceBézier)
        Dim Réseau As Collection
        ' Réseaux is a collection of collections: the outer count, then for each inner network its
        ' own count and triples.
        Write(FF, Car.Réseaux.Count)
        For i As Integer = 1 To Car.Réseaux.Count
            Réseau = Car.Réseaux(i)
            Write(FF, Réseau.Count)
            For j As Integer = 1 To Réseau.Count
                Write(FF, Réseau(j).X)
                Write(FF, Réseau(j).Y)
                Write(FF, Réseau(j).Z)
            Next j
        Next i
        ' The upper bounds of Trame are written rather than its sizes, because the reader passes
        ' them straight to ReDim. Example: a 4 by 5 grid writes 3 and 4, then 20 triples row by
        ' row.
        Write(FF, UBound(Car.Trame, 1))
        Write(FF, UBound(Car.Trame, 2))
        For j As Integer = 0 To UBound(Car.Trame, 1)
            For k As Integer = 0 To UBound(Car.Trame, 2)
                Write(FF, Car.Trame(j, k).X)
                Write(FF, Car.Trame(j, k).Y)
                Write(FF, Car.Trame(j, k).Z)
            Next k
        Next j
        ' Three colours follow, then only two styles, for contours and isos.
        Write(FF, Car.CouleurContours.ToArgb)
        Write(FF, Car.CouleurRéseaux.ToArgb)
        Write(FF, Car.CouleurIsos.ToArgb)
        EcrireStyle(FF, Car.StyleContours)
        EcrireStyle(FF, Car.StyleIsos)
        Write(FF, Car.Largeur)
        Write(FF, Car.Visible)
    End Sub

    Private Function LireCarreau(ByVal FF As Integer) As SurfaceBézier
        Dim Car As SurfaceBézier
        Dim n As Integer
        Input(FF, n)
        Car.Réseaux = New Collection
        Dim n1 As Integer
        Dim x, y, z As Double
        Dim Réseau As Collection
        For i As Integer = 1 To n
            Input(FF, n1)
            Réseau = New Collection
            For j As Integer = 1 To n1
                Input(FF, x) : Input(FF, y) : Input(FF, z)
                Réseau.Add(New Coordonnées(x, y, z))
            Next j
            Car.Réseaux.Add(Réseau)
        Next i
        Dim p, q As Integer
        Input(FF, p) : Input(FF, q)
        ' ReDim Trame(p, q) gives indices 0 to p and 0 to q, rebuilding the grid size the writer
        ' recorded.
        ReDim Car.Trame(p, q)
        For i As Integer = 0 To p
            For j As Integer = 0 To q
                Input(FF, x) : Input(FF, y) : Input(FF, z)
                Car.Trame(i, j) = New Coordonnées(x, y, z)
            Next j
        Next i
        Dim c As Integer
        Input(FF, c)
        Car.CouleurContours = Color.FromArgb(c)
        ' The same black substitution is applied to each of the three colours.
        If c = -16777216 Then Car.CouleurContours = Color.Black
        Input(FF, c)
        Car.CouleurRéseaux = Color.FromArgb(c)
        If c = -16777216 Then Car.CouleurRéseaux = Color.Black
        Input(FF, c)
        Car.CouleurIsos = Color.FromArgb(c)
        If c = -16777216 Then Car.CouleurIsos = Color.Black
        Car.StyleContours = StyleContinu
        LireStyle(FF, Car.StyleContours)
        Car.StyleIsos = StyleContinu
        LireStyle(FF, Car.StyleIsos)
        ' Width and visibility close the record, matching the end of EcrireCarreau.
        Input(FF, Car.Largeur)
        Input(FF, Car.Visible)
        Return Car
    End Function

#End Region

End Class
