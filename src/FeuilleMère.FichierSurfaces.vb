' Saves and reloads geometric objects (surfaces, planes, dimensions, texts and zones) through a
' file number, using the sequential Write and Input statements. The format stores values with no
' field names, so each writer and its reader must handle the same fields in the same order.
' Surface generators are stored with their runtime type name first, and that name picks the
' matching reader. Colours are stored as ARGB integers. Points, lines, circles, styles, fonts and
' matrices go through EcrirePoint/LirePoint, EcrireDroite/LireDroite and the other paired helpers.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.io
Imports System.windows.forms

Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the generator count, then for each generator its full type name followed by its data.
    ''' Then the grid, the two colours, the two styles, the width and the visibility flag.
    ''' </summary>
    Private Sub EcrireSurface(ByVal FF As Integer, ByVal Surf As ModuleGéométrie.Surface)
        Write(FF, Surf.Génératrices.Count)
        Dim Génératrice As Object
        For Each Génératrice In Surf.Génératrices
            Write(FF, Génératrice.gettype.tostring)
            Select Case Génératrice.gettype.tostring
                ' The type-name strings must match those tested in LireSurface exactly, or reading
                ' drops the generator's data and loses the stream position.
                Case "Vallevo.ModuleGéométrie+Droite" : EcrireDroite(FF, Génératrice)
                Case "Vallevo.ModuleGéométrie+Cercle" : EcrireCercle(FF, Génératrice)
                Case "Vallevo.ModuleGéométrie+Bézier" : EcrireBézier(FF, Génératrice)
                Case "Vallevo.ModuleGéométrie+CourbeLT" : EcrireCourbeLT(FF, Génératrice)
            End Select
        Next

        ' Upper bounds are stored, not lengths. For example, a grid indexed 0..2 by 0..3 writes 2
        ' and 3, and ReDim in LireSurface rebuilds those same bounds.
        Write(FF, UBound(Surf.Trame, 1))
        Write(FF, UBound(Surf.Trame, 2))
        For I = 0 To UBound(Surf.Trame, 1)
            For J = 0 To UBound(Surf.Trame, 2)
                Write(FF, Surf.Trame(I, J).X)
                Write(FF, Surf.Trame(I, J).Y)
                Write(FF, Surf.Trame(I, J).Z)
            Next J
        Next I

        ' ToArgb packs alpha, red, green and blue into one Integer, so the colour comes back
        ' intact through Color.FromArgb.
        Write(FF, Surf.CouleurContours.ToArgb)
        Write(FF, Surf.CouleurIsos.ToArgb)
        EcrireStyle(FF, Surf.StyleContours)
        EcrireStyle(FF, Surf.StyleIsos)
        Write(FF, Surf.Largeur)
        Write(FF, Surf.Visible)
    End Sub
    ''' <summary>
    ''' Reads fields in exactly the order EcrireSurface wrote them.
    ''' </summary>
    Private Function LireSurface(ByVal FF As Integer) As ModuleGéométrie.Surface
        Dim Surf As ModuleGéométrie.Surface
        Dim NBGen As Integer
        Dim NI As Integer, NJ As Integer
        Dim X As Double, Y As Double, Z As Double
        Dim C As Integer
        Dim Mode As String = ""

        Input(FF, NBGen)
        Surf.Génératrices = New Collection
        For I = 1 To NBGen
            ' The stored type name selects the reader, and each reader consumes exactly what its
            ' writer emitted.
            Input(FF, Mode)
            Select Case Mode
                Case "Vallevo.ModuleGéométrie+Droite" : Surf.Génératrices.Add(LireDroite(FF))
                Case "Vallevo.ModuleGéométrie+Cercle" : Surf.Génératrices.Add(LireCercle(FF))
                Case "Vallevo.ModuleGéométrie+Bézier" : Surf.Génératrices.Add(LireBézier(FF))
                Case "Vallevo.ModuleGéométrie+CourbeLT" : Surf.Génératrices.Add(LireCourbeLT(FF))
            End Select
        Next

        Input(FF, NI)
        Input(FF, NJ)
        ' NI and NJ are upper bounds, so the loops below run from 0 to NI and from 0 to NJ
        ' inclusive.
        ReDim Surf.Trame(NI, NJ)
        For I = 0 To NI
            For J = 0 To NJ
                Input(FF, X)
                Input(FF, Y)
                Input(FF, Z)
                Surf.Trame(I, J) = New ModuleGéométrie.Coordonnées(X, Y, Z)
            Next J
        Next I

        Input(FF, C)

        Surf.CouleurContours = color.FromArgb(C)
        ' FromArgb of opaque black has black's value but is not the named Color.Black, and Color
        ' equality also compares the name. Substituting Color.Black lets comparisons with
        ' Color.Black succeed after loading.
        If C = CInt(&HFF000000) Then Surf.CouleurContours = Color.Black
        Input(FF, C)
        Surf.CouleurIsos = color.FromArgb(C)
        If C = CInt(&HFF000000) Then Surf.CouleurIsos = Color.Black

        ' Each style is set to StyleContinu before LireStyle reads into it.
        Surf.StyleContours = StyleContinu : LireStyle(FF, Surf.StyleContours)
        Surf.StyleIsos = StyleContinu : LireStyle(FF, Surf.StyleIsos)
        Input(FF, Surf.Largeur)
        Input(FF, Surf.Visible)

        Return Surf
    End Function

    ''' <summary>
    ''' Order: matrix, offset X/Y/Z, colour, style, visibility. LirePlan reads in this same order.
    ''' </summary>
    Private Sub EcrirePlan(ByVal FF As Integer, Pln As ModuleGéométrie.Plan)
        EcrireMatrice(FF, Pln.Matrice)
        Write(FF, Pln.Décalage.X)
        Write(FF, Pln.Décalage.Y)
        Write(FF, Pln.Décalage.Z)
        Write(FF, Pln.Couleur.ToArgb)
        EcrireStyle(FF, Pln.Style)
        Write(FF, Pln.Visible)
    End Sub
    Private Function LirePlan(ByVal FF As Integer) As ModuleGéométrie.Plan
        Dim Plan As ModuleGéométrie.Plan
        Dim C As Integer

        ' A new Plan is created before LireMatrice and the Input calls fill its members.
        Plan = New ModuleGéométrie.Plan
        LireMatrice(FF, Plan.Matrice)
        Input(FF, Plan.Décalage.X)
        Input(FF, Plan.Décalage.Y)
        Input(FF, Plan.Décalage.Z)
        Input(FF, C)

        Plan.Couleur = color.FromArgb(c)
        If C = CInt(&HFF000000) Then Plan.Couleur = Color.Black
        LireStyle(FF, Plan.Style)
        Input(FF, Plan.Visible)
        Return Plan
    End Function

    ''' <summary>
    ''' Writes the type, four points, two lines, a circle, then the text, value, format, colour,
    ''' visibility, tag, arrow size and font, in the order LireCote expects.
    ''' </summary>
    Private Sub EcrireCote(ByVal FF As Integer, ByVal Cte As ModuleGéométrie.Cote)

        Write(FF, Cte.Type)
        EcrirePoint(FF, Cte.PointA)
        EcrirePoint(FF, Cte.PointB)
        EcrirePoint(FF, Cte.PointCote)
        EcrirePoint(FF, Cte.PointTexte)
        EcrireDroite(FF, Cte.DroiteA)
        EcrireDroite(FF, Cte.DroiteB)
        EcrireCercle(FF, Cte.Cercle)
        ' A Nothing text is written as an empty string, so the record always has a string field
        ' there.
        If Cte.Text Is Nothing Then Write(FF, "") Else Write(FF, Cte.Text)
        Write(FF, Cte.Valeur)
        Write(FF, Cte.Format)
        Write(FF, Cte.Couleur.ToArgb)
        Write(FF, Cte.Visible)
        Write(FF, Cte.Tag)
        Write(FF, Cte.TailleDesFlèches)
        EcrirePolice(FF, Cte.Police)
    End Sub
    Private Function LireCote(ByVal FF As Integer) As ModuleGéométrie.Cote
        Dim Cte As ModuleGéométrie.Cote
        Dim C As Integer
        Input(FF, Cte.Type)
        Cte.PointA = LirePoint(FF)
        Cte.PointB = LirePoint(FF)
        Cte.PointCote = LirePoint(FF)
        Cte.PointTexte = LirePoint(FF)

        Cte.DroiteA = LireDroite(FF)
        Cte.DroiteB = LireDroite(FF)
        Cte.Cercle = LireCercle(FF)

        ' Text, Format and Tag are given a string value before Input reads into them.
        Cte.Text = ""
        Input(FF, Cte.Text)
        Input(FF, Cte.Valeur)

        Cte.Format = ""
        Input(FF, Cte.Format)
        Input(FF, C) : Cte.Couleur = color.FromArgb(c)
        If C = CInt(&HFF000000) Then Cte.Couleur = Color.Black
        Input(FF, Cte.Visible)
        Cte.Tag = ""
        Input(FF, Cte.Tag)
        Input(FF, Cte.TailleDesFlèches)
        Cte.Police = LirePolice(FF)

        Return Cte
    End Function
    ''' <summary>
    ''' Order: position X/Y/Z, string, colour, visibility, tag, font, alignment.
    ''' </summary>
    Private Sub EcrireTexte(ByVal FF As Integer, ByVal Txt As ModuleGéométrie.Texte)
        Write(FF, Txt.Position.X)
        Write(FF, Txt.Position.Y)
        Write(FF, Txt.Position.Z)
        Write(FF, Txt.Chaine)
        Write(FF, Txt.Couleur.ToArgb)
        Write(FF, Txt.Visible)
        Write(FF, Txt.Tag)
        EcrirePolice(FF, Txt.Police)
        Write(FF, Txt.Alignement)
    End Sub

    Private Sub EcrireZone(ByVal FF As Integer, ByVal Zon As ModuleGéométrie.Zone)
        ' A zone with no contour is stored as a count of 0. Otherwise the point count is followed
        ' by each point.
        If Zon.Contour Is Nothing Then
            Write(FF, 0)
        Else
            Write(FF, Zon.Contour.Count)
            For Each Objet In Zon.Contour
                EcrirePoint(FF, Objet)
            Next
        End If
        Write(FF, Zon.Couleur.ToArgb())
        Write(FF, Zon.Tag)
        Write(FF, Zon.Visible)
        Write(FF, Zon.Transparence)
    End Sub

End Class
