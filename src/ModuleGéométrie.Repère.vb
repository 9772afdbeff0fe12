' Picks the geometry entity, and the point on it, that lies nearest a mouse click. Repère first
' checks the global axes, then each visible entity of Géométrie (or a given list of its indices),
' keeping a running minimum distance D to the click line DClick. It returns that entity's index,
' rewrites Quoi to the kind found, and sets Où to the point reached. RepèreDansCercle does the
' same over one circle's handles and reports only through the module fields IdEdit and TypEdit.
' The click state (DClick, Pclick, ColonneClick, LigneClick) must be set before either is called.
Option Strict Off

Imports System.Math

Partial Module ModuleGéométrie

    ''' <summary>
    ''' Handle index picked by RepèreDansCercle: a position in the circle's Points, or 0 for the
    ''' centre.
    ''' </summary>
    Public IdEdit As Integer
    ''' <summary>
    ''' Set together with IdEdit by RepèreDansCercle. Both keep their previous values when the
    ''' circle has no Points.
    ''' </summary>
    Public TypEdit As Short
    ''' <summary>
    ''' The scale of the drawing last clicked: symbols are sized in paper millimetres.
    ''' </summary>
    Public EchClick As Double = 1

    ''' <summary>
    ''' Quoi is a filter tested with InStr, so one string can request several kinds, e.g. "Point
    ''' Droite Origine". On return it is overwritten with the kind found. Près is the acceptance
    ''' distance, and the result is 0 for an axis or when nothing matched.
    ''' </summary>
    Public Function Repère(ByRef Quoi As String, ByRef Où As Coordonnées, ByVal Près As Double, Optional ByVal Sauf As Collection = Nothing, Optional ByVal Dans As Collection = Nothing) As Integer
        ' Renvoie l'index de la géométrie sélectionnée par un clique de souris.
        ' Si l'utilisateur clique sur un point de la géométrie, la fonction repère ce point "Quoi" = "Point"
        ' Si l'utilisateur clique sur une droite, la fonction repère cette droite "Quoi" = "Droite"
        ' 2013-02-04 Si l'utilisateur clique sur une origine ou une extrémité de droite, "Quoi" prend la valeur "Origine" ou "Extrémité"
        ' L'option "Sauf" permet de ne pas repérer certaines entités graphique
        ' L'option "Dans" permet de spécifier dans quelle collection travailler "dans" pour une une collection des objets courants
        Dim i, j As Integer
        ' D starts far above any expected distance. If nothing matches, it stays above Près, so
        ' Quoi becomes "Rien" and the result is 0.
        Dim DIST, D As Double
        D = 1000000
        Dim Trouvé As String = ""
        'Repère les axes globaux
        If InStr(Quoi, "Axe") > 0 Then
            ' Each axis is probed through a point on it scaled by Echelle. Où keeps only that
            ' axis's coordinate of DClick.Pt0. j stays 0 because axes are not in Géométrie.
            DIST = DistPD(New Coordonnées(AxeX.X / Echelle, 0, 0), DClick)
            If DIST < D Then
                D = DIST : j = 0 : Trouvé = "AxeX" : Où = New Coordonnées(DClick.Pt0.X, 0, 0)
            End If
            DIST = DistPD(New Coordonnées(0, AxeY.Y / Echelle, 0), DClick)
            If DIST < D Then
                D = DIST : j = 0 : Trouvé = "AxeY" : Où = New Coordonnées(0, DClick.Pt0.Y, 0)
            End If
            DIST = DistPD(New Coordonnées(0, 0, AxeZ.Z / Echelle), DClick)
            If DIST < D Then
                D = DIST : j = 0 : Trouvé = "AxeZ" : Où = New Coordonnées(0, 0, DClick.Pt0.Z)
            End If
        End If
        'Repère dans la collection spécifiée
        If Dans Is Nothing Then
            ' Without Dans, the list 1..Géométrie.Count is built, so Dans always holds Géométrie
            ' indices, never objects.
            Dans = New Collection
            For i = 1 To Géométrie.Count
                Dans.Add(i)
            Next i
        End If
        For i = 1 To Dans.Count
            If Sauf IsNot Nothing Then
                'Si les éléments ne sont pas recherchés
                For Each k As Integer In Sauf
                    ' Sauf holds indices to ignore, and a match jumps straight to the next
                    ' candidate.
                    If Dans(i) = k Then GoTo SuivantGom
                Next k
            End If
            ' Skips indices in a caller-supplied Dans that no longer exist in Géométrie.
            If Dans(i) > Géométrie.Count Then GoTo SuivantGom
            ' Hidden entities are candidates only while VoirEffacés is set.
            If Géométrie(Dans(i)).Visible Or VoirEffacés Then
                ' Matching uses the full runtime type name, with namespace and "+" for nested
                ' types. An entity whose name matches no Case is silently ignored.
                Select Case Géométrie((Dans(i))).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        If InStr(Quoi, "Point") > 0 Then
                            Dim CoorPt As Coordonnées = Géométrie((Dans(i))).Coor
                            DIST = DistPD(CoorPt, DClick)
                            ' Because of the early exit below, the first point within Près in Dans
                            ' order wins, not necessarily the nearest. Où comes from ProjectPtDrt,
                            ' not from the point's stored coordinates.
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Point" : Où = ProjectPtDrt(CoorPt, DClick)
                                ' Leaves the loop at once, so no later entity can replace a point
                                ' within tolerance.
                                If D <= Près Then GoTo FINDESTHEMES
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim Drt As Droite = Géométrie(Dans(i))
                        Dim NewOù As Coordonnées
                        If InStr(Quoi, "Droite") > 0 Then
                            ' The line's hit point comes back through NewOù and is kept only if
                            ' this line is the nearest so far.
                            DIST = DistDD(Drt, DClick, False, NewOù)
                            If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Droite" : Où = NewOù
                        End If
                        If InStr(Quoi, "Origine") > 0 Then
                            DIST = DistPD(Drt.Origine.Coor, DClick)
                            ' The "Or DIST <= Près" lets an endpoint within tolerance beat a
                            ' closer candidate. With a line at 0.5, its origin at 1.5 and Près 2,
                            ' Origine wins and D becomes 1.5.
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Origine"
                                Où = Drt.Origine.Coor
                            End If
                        End If
                        If InStr(Quoi, "Extrémité") > 0 Then
                            DIST = DistPD(Drt.Extrémité.Coor, DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Extrémité"
                                Où = Drt.Extrémité.Coor
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim Crc As Cercle = Géométrie(Dans(i))
                        If InStr(Quoi, "Cercle") > 0 Then
                            Dim QUOIDUCERCLE As Coordonnées
                            DIST = DistDC(DClick, Crc, QUOIDUCERCLE)
                            Dim Beta As Double = Crc(QUOIDUCERCLE)
                            ' And binds tighter than Or, so each pair tests whether Beta, Beta+2π
                            ' or Beta−2π lies between Alpha0 and Alpha1 in either order. For
                            ' example, Alpha0 5.5, Alpha1 7 and Beta 0.5 give Beta+2π ≈ 6.78,
                            ' which is accepted, so only the drawn arc is hit.
                            If Beta >= Crc.Alpha0 And Beta <= Crc.Alpha1 Or Beta <= Crc.Alpha0 And Beta >= Crc.Alpha1 Or Beta + 2 * PI >= Crc.Alpha0 And Beta + 2 * PI <= Crc.Alpha1 Or Beta + 2 * PI <= Crc.Alpha0 And Beta + 2 * PI >= Crc.Alpha1 Or Beta - 2 * PI >= Crc.Alpha0 And Beta - 2 * PI <= Crc.Alpha1 Or Beta - 2 * PI <= Crc.Alpha0 And Beta - 2 * PI >= Crc.Alpha1 Then
                                If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Cercle" : Où = QUOIDUCERCLE
                            End If
                        End If
                        If InStr(Quoi, "Origine") > 0 Then
                            ' Here a circle's origin and end are the first and last entries of
                            ' Points. RepèreDansCercle uses Points(2) and Points(Count-1) instead.
                            DIST = DistPD(Crc.Points(1), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Origine"
                                Où = Crc.Points(1)
                            End If
                        End If
                        If InStr(Quoi, "Extrémité") > 0 Then
                            DIST = DistPD(Crc.Points(Crc.Points.Count), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Extrémité"
                                Où = Crc.Points(Crc.Points.Count)
                            End If
                        End If
                        If InStr(Quoi, "Centre") > 0 Then
                            DIST = DistPD(Crc.Centre.Coor, DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Centre"
                                Où = Crc.Centre.Coor
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim Bz As Bézier = Géométrie(Dans(i))
                        Dim NewOù As Coordonnées
                        If InStr(Quoi, "Courbe de Bézier") > 0 Then
                            DIST = DistDrtBzr(DClick, Bz, NewOù)
                            If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Courbe de Bézier" : Où = NewOù
                        End If
                        If InStr(Quoi, "Origine") > 0 Then
                            ' The Bézier's own indexer is 1-based, running up to NbPoints.
                            DIST = DistPD(Bz(1), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Origine"
                                Où = Bz(1)
                            End If
                        End If
                        If InStr(Quoi, "Extrémité") > 0 Then
                            DIST = DistPD(Bz(Bz.NbPoints), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Extrémité"
                                Où = Bz(Bz.NbPoints)
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim CLT As CourbeLT = Géométrie(Dans(i))
                        Dim NewOù As Coordonnées
                        If InStr(Quoi, "Courbe MiCô") > 0 Then
                            DIST = DistDrtCLT(DClick, CLT, NewOù)
                            If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Courbe MiCô" : Où = NewOù
                        End If
                        ' Points is checked for Nothing and emptiness before indexing, unlike the
                        ' circle and Bézier cases.
                        If InStr(Quoi, "Origine") > 0 AndAlso CLT.Points IsNot Nothing AndAlso CLT.Points.Count > 0 Then
                            DIST = DistPD(CLT.Points(1), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Origine"
                                Où = CLT.Points(1)
                            End If
                        End If
                        If InStr(Quoi, "Extrémité") > 0 AndAlso CLT.Points IsNot Nothing AndAlso CLT.Points.Count > 0 Then
                            DIST = DistPD(CLT.Points(CLT.Points.Count), DClick)
                            If DIST < D Or DIST <= Près Then
                                D = DIST : j = Dans(i) : Trouvé = "Extrémité"
                                Où = CLT.Points(CLT.Points.Count)
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                        If InStr(Quoi, "Surface Bézier") > 0 Then
                            Dim SB As SurfaceBézier = Géométrie(Dans(i))
                            ' Only the grid nodes of Trame are measured, in both dimensions from
                            ' 0, so Où snaps to the nearest node, not to the surface itself.
                            For ra As Integer = 0 To UBound(SB.Trame, 1)
                                For co As Integer = 0 To UBound(SB.Trame, 2)
                                    DIST = DistPD(SB.Trame(ra, co), DClick)
                                    If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Surface Bézier" : Où = SB.Trame(ra, co)
                                Next co
                            Next ra
                        End If
                    Case "Vallevo.ModuleGéométrie+Surface"
                        If InStr(Quoi, "Surface MiCô") > 0 Then
                            Dim SB As Surface = Géométrie(Dans(i))
                            For ra As Integer = 0 To UBound(SB.Trame, 1)
                                For co As Integer = 0 To UBound(SB.Trame, 2)
                                    DIST = DistPD(SB.Trame(ra, co), DClick)
                                    If DIST < D Then D = DIST : j = Dans(i) : Trouvé = "Surface MiCô" : Où = SB.Trame(ra, co)
                                Next co
                            Next ra
                        End If
                    Case "Vallevo.ModuleGéométrie+Plan"
                        If InStr(Quoi, "Plan") > 0 Then
                            Dim PN As Plan = Géométrie((Dans(i)))
                            DIST = DistPicto(PN, DClick)
                            ' Uses <= rather than <, so an equal distance still hands the pick to
                            ' this plan. Où is where the click line meets the plane.
                            If DIST <= D Then D = DIST : j = Dans(i) : Trouvé = "Plan" : Où = IntDrtPln(DClick, PN)
                        End If
                    Case "Vallevo.ModuleGéométrie+Texte"
                        If InStr(Quoi, "Texte") > 0 Then
                            ' Texts and dimensions are hit in screen pixels against their label
                            ' rectangle in Etiquettes, only when that entry is a Rectangle. A hit
                            ' sets D to 0, yet a later endpoint, centre or plane test that accepts
                            ' DIST <= D or <= Près can still replace it.
                            If Etiquettes(Dans(i)).GetType.ToString = "System.Drawing.Rectangle" Then
                                Dim TXT As Rectangle = Etiquettes(Dans(i))
                                If ColonneClick >= TXT.X And ColonneClick <= TXT.X + TXT.Width And LigneClick >= TXT.Y And LigneClick <= TXT.Y + TXT.Height Then
                                    D = 0 : j = Dans(i) : Trouvé = "Texte" : Où = Géométrie(Dans(i)).Position
                                End If
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Cote"
                        If InStr(Quoi, "Cote") > 0 Then
                            If Etiquettes(Dans(i)).GetType.ToString = "System.Drawing.Rectangle" Then
                                Dim Cote0 As Rectangle = Etiquettes(Dans(i))
                                If ColonneClick >= Cote0.X And ColonneClick <= Cote0.X + Cote0.Width And LigneClick >= Cote0.Y And LigneClick <= Cote0.Y + Cote0.Height Then
                                    D = 0 : j = Dans(i) : Trouvé = "Cote" : Où = Géométrie(Dans(i)).PointTexte.Coor
                                End If
                            End If
                        End If
                    Case "Vallevo.ModuleGéométrie+Symbole"
                        If InStr(Quoi, "Symbole") > 0 Then
                            Dim Símb As Symbole = Géométrie(Dans(i))
                            ' The click offset from the symbol's position is scaled by EchClick in
                            ' X and Y only, then rotated by −Orientation into the symbol's frame.
                            ' With Orientation π/2, an offset (0,1) becomes (1,0). The result is
                            ' compared strictly with the symbol's Xmin..Xmax and Ymin..Ymax box.
                            Dim Pos As New Coordonnées((Pclick.X - Símb.Position.X) * EchClick, (Pclick.Y - Símb.Position.Y) * EchClick, Pclick.Z - Símb.Position.Z)
                            Pos = New Coordonnées(Pos.X * Cos(-Símb.Orientation) - Pos.Y * Sin(-Símb.Orientation), Pos.X * Sin(-Símb.Orientation) + Pos.Y * Cos(-Símb.Orientation), Pos.Z)
                            If Pos.X > Símb.Xmin And Pos.X < Símb.Xmax And Pos.Y > Símb.Ymin And Pos.Y < Símb.Ymax Then
                                D = 0 : j = Dans(i) : Trouvé = "Symbole" : Où = Pclick
                            End If
                        End If
                End Select
            End If
' Target of every skip, so the scan moves on to the next index of Dans.
SuivantGom:
        Next i
' Reached either after the full scan or from a point within tolerance.
FINDESTHEMES:
        Quoi = Trouvé ' Retourne une string de ce qui a été trouvé
        ' j is still returned when the best distance exceeds Près, and Où still holds the nearest
        ' point, so callers must check Quoi for "Rien" first.
        If D > Près Then Quoi = "Rien"
        Repère = j ' retourne l'index dans la collection
    End Function

    ''' <summary>
    ''' Handles are tried in this order: construction points 3..Count-2, then centre, start and end.
    ''' Strict &lt; means the earlier one wins a tie. No tolerance applies, so the nearest handle is
    ''' always chosen.
    ''' </summary>
    Sub RepèreDansCercle(ByVal Crc As Cercle)
        ' Repère le point de déplacement d'un cercle
        ' TypEdit = 1 : Déplace un point de construction d'un cercle
        ' TypEdit = 2 : Déplace le début du cercle
        ' TypEdit = 3 : Déplace la fin du cercle
        ' TypEdit = 0 : Déplace le centre du cercle
        Dim i As Integer
        Dim DIST As Double
        Dim D As Double = 1000000
        If Crc.Points Is Nothing Then Exit Sub
        ' A runtime error skips only the failing statement. With fewer than five points the loop
        ' is empty, and a failed lookup leaves DIST at its last value, which then cannot beat D.
        On Error Resume Next
        For i = 3 To Crc.Points.Count - 2
            DIST = DistPD(Crc.Points(i), DClick)
            If DIST < D Then D = DIST : TypEdit = 1 : IdEdit = i
        Next i
        DIST = DistPD(Crc.Centre.Coor, DClick)
        If DIST < D Then D = DIST : TypEdit = 0 : IdEdit = 0
        ' The start handle is Points(2) and the end handle is Points(Count-1), and IdEdit stores
        ' these same indices.
        DIST = DistPD(Crc.Points(2), DClick)
        If DIST < D Then D = DIST : TypEdit = 2 : IdEdit = 2
        DIST = DistPD(Crc.Points(Crc.Points.Count - 1), DClick)
        If DIST < D Then D = DIST : TypEdit = 3 : IdEdit = Crc.Points.Count - 1
    End Sub
End Module
