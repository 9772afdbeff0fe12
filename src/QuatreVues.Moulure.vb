' Builds a swept surface ("moulure") from two picked curves over two successive calls to Moulure.
' The first call stores the path curve and its runtime type name in the form fields. The second
' call takes the profile and, depending on the path's type, either translates the profile
' (straight line) or carries it through a chain of local frames along the path (circle, CourbeLT,
' Bézier). For the frame cases, Démonter is given the profile once with the starting frame, and
' Monter places that result at each later station. The generators are gathered into a Surface that
' is added to Géométrie and shown, and the fields are then cleared so the next call starts again.
Imports System.Math
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Génératrice1 and TypeGénératrice1 keep the first pick between the two calls to Moulure. The
    ''' type string is the full runtime name of the picked object, and the branches below compare it
    ''' against those names exactly.
    ''' </summary>
    Private Génératrice1 As Object, Génératrice2 As Object, TypeGénératrice1 As String

    Private Sub Moulure()
        ' The names of the entity kinds that may be picked are passed in Type to Repère. The test
        ' below depends on Repère being able to overwrite Type with "Rien".
        Dim Type$ = "Droite Cercle Courbe MiCô Courbe de Bézier"
        Dim C0 As New Vecteur
        ' Rep is the key of the picked entity, and Géométrie(Rep) reads that entity back.
        Rep = Repère(Type, Où, Près, Sauf, Dans)
        If Type = "Rien" Then ' COMMANDE ANNULÉE
            Exit Sub
        ElseIf Génératrice1 Is Nothing Then ' PREMIERE GENERATRICE
            Génératrice1 = Géométrie(Rep)
            Voir(Génératrice1)
            ' GetType.ToString returns the namespace-qualified name, with "+" before the nested
            ' type, so a change of namespace or module name would make every branch below fail to
            ' match.
            TypeGénératrice1$ = Génératrice1.GetType.ToString
            Sauf.Add(Rep) ' Pour ne pas reprendre la même.
            Exit Sub
        Else ' DEUXIÈME GÉNÉRATRICE
            Sauf = New Collection ' plus besoin.
            Génératrice2 = Géométrie(Rep)
            Voir(Génératrice2)
            ' A straight-line path gives a plain translation: the profile is copied and shifted by
            ' the line's vector. For example, with a line from (0,0,0) to (0,0,5), every profile
            ' point rises by 5 in Z.
            If TypeGénératrice1$ = "Vallevo.ModuleGéométrie+Droite" Then
                Droite1 = CType(Génératrice1, Droite)
                Dim Vect1 As New Vecteur(Droite1.Origine, Droite1.Extrémité)
                ' The surface starts with the unshifted profile as its first generator; the
                ' shifted copy becomes its second.
                Surface1 = New Surface(New Collection)
                Surface1.Génératrices.Add(Génératrice2)
                Select Case Génératrice2.GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Droite1 = CType(Génératrice2, Droite)
                        ' Both ends of the profile line are moved by the path vector.
                        Droite1.Pt0.X += Vect1.X
                        Droite1.Pt0.Y += Vect1.Y
                        Droite1.Pt0.Z += Vect1.Z
                        Droite1.Pt1.X += Vect1.X
                        Droite1.Pt1.Y += Vect1.Y
                        Droite1.Pt1.Z += Vect1.Z
                        Surface1.Génératrices.Add(Droite1)
                        Surface1.Valider()
                        Surface1.Visible = True
                        Géométrie.Add(Surface1)
                        PetitPoucet()
                        Refresh()
                        ' Droite1 is left holding a new default line instead of the one just
                        ' placed in the surface.
                        Droite1 = New Droite(0, 1)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Cercle1 = CType(Génératrice2, Cercle)
                        ' A circle is shifted by moving its Vecteur only, so its radius and
                        ' orientation stay the same.
                        Cercle1.Vecteur.X += Vect1.X
                        Cercle1.Vecteur.Y += Vect1.Y
                        Cercle1.Vecteur.Z += Vect1.Z
                        Surface1.Génératrices.Add(Cercle1)
                        Surface1.Valider()
                        Surface1.Visible = True
                        Géométrie.Add(Surface1)
                        PetitPoucet()
                        Refresh()
                        Cercle1 = New Cercle(0, 2 * PI)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        CourbeLT1 = New CourbeLT(New Collection)
                        ' Génératrice2 is declared As Object, so Lieu, Tangentes0 and Réseau are
                        ' resolved by late binding at run time.
                        For Each Point3D1 As Coordonnées In Génératrice2.Lieu
                            With Point3D1
                                .X += Vect1.X
                                .Y += Vect1.Y
                                .Z += Vect1.Z
                            End With
                            CourbeLT1.Lieu.Add(Point3D1)
                        Next
                        ' The tangents are copied unchanged because a translation does not alter
                        ' directions.
                        CourbeLT1.Tangentes0 = Génératrice2.Tangentes0
                        CourbeLT1.Tangentes1 = Génératrice2.Tangentes1
                        CourbeLT1.Valider()
                        Surface1.Génératrices.Add(CourbeLT1)
                        Surface1.Valider()
                        Surface1.Visible = True
                        Géométrie.Add(Surface1)
                        PetitPoucet()
                        Refresh()
                        CourbeLT1 = New CourbeLT(New Collection)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Bézier1 = New Bézier(New Collection)
                        For Each Point3D1 As Coordonnées In Génératrice2.Réseau
                            With Point3D1
                                .X += Vect1.X
                                .Y += Vect1.Y
                                .Z += Vect1.Z
                            End With
                            Bézier1.Réseau.Add(Point3D1)
                        Next
                        Bézier1.Valider()
                        Surface1.Génératrices.Add(Bézier1)
                        Surface1.Valider()
                        Surface1.Visible = True
                        Géométrie.Add(Surface1)
                        PetitPoucet()
                        Refresh()
                        Bézier1 = New Bézier(New Collection)
                End Select

            ElseIf TypeGénératrice1$ = "Vallevo.ModuleGéométrie+Cercle" Then
                Dim PointVolant As New Coordonnées
                Dim Y As New Vecteur, X As New Vecteur, Z As Vecteur
                Cercle1 = CType(Génératrice1, Cercle)

                ' Y is the unit vector from the circle's first point toward its centre. Together
                ' with row 2 of the circle's Matrice (X) and their cross product (Z), it forms the
                ' frame at the start of the arc.
                Y = New Vecteur(New Point3D(CType(Cercle1.Points(1), Coordonnées)), Cercle1.Centre)
                Y.Longueur = 1
                X.X = Cercle1.Matrice(2, 0)
                X.Y = Cercle1.Matrice(2, 1)
                X.Z = Cercle1.Matrice(2, 2)
                Z = ProdVect(Y, X)
                Dim Mobile(2, 2) As Double
                Mobile(0, 0) = X.X : Mobile(0, 1) = X.Y : Mobile(0, 2) = X.Z
                Mobile(1, 0) = Y.X : Mobile(1, 1) = Y.Y : Mobile(1, 2) = Y.Z
                Mobile(2, 0) = Z.X : Mobile(2, 1) = Z.Y : Mobile(2, 2) = Z.Z
                ' The start frame is anchored at the point of angle Alpha0.
                PointVolant = Cercle1.PointAlpha(Cercle1.Alpha0)
                C0 = New Vecteur(PointVolant.X, PointVolant.Y, PointVolant.Z)
                ' The profile is passed once, with the start frame and anchor, to Démonter. Each
                ' station below then passes that result, with its own frame and anchor, to Monter.
                Dim Surface0 = Démonter(Génératrice2, Mobile, C0)

                Surface1 = New Surface(New Collection)
                Surface1.Génératrices.Add(Génératrice2)

                ' Only the odd indices from 3 up to Count-2 become stations. For example, with
                ' Count=9, sections are built at points 3, 5 and 7, and point 9 is handled after
                ' the loop. X stays fixed, so only Y and Z turn with the arc.
                For Jp = 3 To Cercle1.Points.Count - 2 Step 2
                    Y = New Vecteur(New Point3D(CType(Cercle1.Points(Jp), Coordonnées)), Cercle1.Centre)
                    Y.Longueur = 1
                    Z = ProdVect(Y, X)
                    Mobile(0, 0) = X.X : Mobile(0, 1) = X.Y : Mobile(0, 2) = X.Z
                    Mobile(1, 0) = Y.X : Mobile(1, 1) = Y.Y : Mobile(1, 2) = Y.Z
                    Mobile(2, 0) = Z.X : Mobile(2, 1) = Z.Y : Mobile(2, 2) = Z.Z
                    PointVolant = CType(Cercle1.Points(Jp), Coordonnées)
                    C0 = New Vecteur(PointVolant.X, PointVolant.Y, PointVolant.Z)
                    Dim Section = Monter(Surface0, Mobile, C0)
                    ' Each intermediate section is displayed as it is made; the line and curve
                    ' branches do not do this.
                    Voir(Section)
                    Surface1.Génératrices.Add(Section)
                Next

                ' The last frame uses the direction from Points(Count), while its anchor comes
                ' from PointAlpha(Alpha1).
                Y = New Vecteur(New Point3D(CType(Cercle1.Points(Cercle1.Points.Count), Coordonnées)), Cercle1.Centre)
                Y.Longueur = 1
                Z = ProdVect(Y, X)
                Mobile(0, 0) = X.X : Mobile(0, 1) = X.Y : Mobile(0, 2) = X.Z
                Mobile(1, 0) = Y.X : Mobile(1, 1) = Y.Y : Mobile(1, 2) = Y.Z
                Mobile(2, 0) = Z.X : Mobile(2, 1) = Z.Y : Mobile(2, 2) = Z.Z
                PointVolant = Cercle1.PointAlpha(Cercle1.Alpha1)
                C0 = New Vecteur(PointVolant.X, PointVolant.Y, PointVolant.Z)
                Dim Surface2 = Monter(Surface0, Mobile, C0)
                Surface1.Génératrices.Add(Surface2)
                Surface1.Valider()

                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Refresh()
                Cercle1 = New Cercle(0, 2 * PI)
            ElseIf TypeGénératrice1$ = "Vallevo.ModuleGéométrie+CourbeLT" Then
                Dim Y As New Vecteur, X As Vecteur, Z As Vecteur
                CourbeLT1 = CType(Génératrice1, CourbeLT)
                ' The first frame's Y is the unit tangent at the curve's first point.
                Y = New Vecteur(CourbeLT1.Tangentes0(1).X, CourbeLT1.Tangentes0(1).Y, CourbeLT1.Tangentes0(1).Z)
                Y.Longueur = 1
                ' A seed axis is chosen that is not the tangent's dominant axis, so the cross
                ' product below does not vanish. For example, Y=(0.8,0.6,0) is dominated by X, so
                ' the seed is (0,1,0). Ties fall through to (1,0,0).
                If Abs(Y.X) > Abs(Y.Y) And Abs(Y.X) > Abs(Y.Z) Then
                    X = New Vecteur(0, 1, 0)
                ElseIf Abs(Y.Y) > Abs(Y.X) And Abs(Y.Y) > Abs(Y.Z) Then
                    X = New Vecteur(0, 0, 1)
                Else
                    X = New Vecteur(1, 0, 0)
                End If
                ' Z = Y×X is normalised, and X = Z×Y is then unit and orthogonal to both, giving
                ' an orthonormal frame.
                Z = ProdVect(Y, X)
                Z.Longueur = 1
                X = ProdVect(Z, Y)
                Dim Mobile(2, 2) As Double
                ' Here the rows are ordered Z, X, Y, so the tangent is in the last row. The circle
                ' branch puts Matrice row 2 in the first row instead.
                Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                C0.X = CourbeLT1.Lieu(1).X
                C0.Y = CourbeLT1.Lieu(1).Y
                C0.Z = CourbeLT1.Lieu(1).Z
                Dim Surface0 = Démonter(Génératrice2, Mobile, C0)

                Surface1 = New Surface(New Collection)
                Surface1.Génératrices.Add(Génératrice2)

                ' The stations are the interior points 2 to Count-1. Each frame is rebuilt from
                ' the previous X, so the section turns only as much as the tangent does and does
                ' not jump between seed axes.
                For Jp = 2 To CourbeLT1.Lieu.Count - 1
                    Y = New Vecteur(CourbeLT1.Tangentes0(Jp).X, CourbeLT1.Tangentes0(Jp).Y, CourbeLT1.Tangentes0(Jp).Z)
                    Y.Longueur = 1
                    Z = ProdVect(Y, X)
                    Z.Longueur = 1
                    X = ProdVect(Z, Y)
                    Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                    Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                    Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                    C0.X = CourbeLT1.Lieu(Jp).X
                    C0.Y = CourbeLT1.Lieu(Jp).Y
                    C0.Z = CourbeLT1.Lieu(Jp).Z
                    Dim Section = Monter(Surface0, Mobile, C0)
                    Surface1.Génératrices.Add(Section)
                Next

                ' The final frame uses the last entry of Tangentes1, and its anchor is the last
                ' entry of Points.
                Y.X = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).X
                Y.Y = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).Y
                Y.Z = CourbeLT1.Tangentes1(CourbeLT1.Tangentes1.Count).Z
                Y.Longueur = 1
                Z = ProdVect(Y, X)
                Z.Longueur = 1
                X = ProdVect(Z, Y)
                Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                C0.X = CourbeLT1.Points(CourbeLT1.Points.Count).X
                C0.Y = CourbeLT1.Points(CourbeLT1.Points.Count).Y
                C0.Z = CourbeLT1.Points(CourbeLT1.Points.Count).Z
                Dim Surface2 = Monter(Surface0, Mobile, C0)
                Surface1.Génératrices.Add(Surface2)

                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Refresh()
                CourbeLT1 = New CourbeLT(New Collection)
            ElseIf TypeGénératrice1$ = "Vallevo.ModuleGéométrie+Bézier" Then
                Dim Y As New Vecteur, X As Vecteur, Z As Vecteur
                Bézier1 = CType(Génératrice1, Bézier)
                ' The first frame's Y follows the first leg of the control polygon, from Réseau(1)
                ' to Réseau(2).
                Y = New Vecteur(New Point3D(CType(Bézier1.Réseau(1), Coordonnées)), New Point3D(CType(Bézier1.Réseau(2), Coordonnées)))
                Y.Longueur = 1
                If Abs(Y.X) > Abs(Y.Y) And Abs(Y.X) > Abs(Y.Z) Then
                    X = New Vecteur(0, 1, 0)
                ElseIf Abs(Y.Y) > Abs(Y.X) And Abs(Y.Y) > Abs(Y.Z) Then
                    X = New Vecteur(0, 0, 1)
                Else
                    X = New Vecteur(1, 0, 0)
                End If
                Z = ProdVect(Y, X)
                Z.Longueur = 1
                X = ProdVect(Z, Y)
                Dim Mobile(2, 2) As Double
                Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                C0.X = Bézier1.Réseau(1).X
                C0.Y = Bézier1.Réseau(1).Y
                C0.Z = Bézier1.Réseau(1).Z
                Dim Surface0 = Démonter(Génératrice2, Mobile, C0)

                Surface1 = New Surface(New Collection)
                Surface1.Génératrices.Add(Génératrice2)

                ' Each interior point Jp of the curve takes its direction from the chord between
                ' its neighbours. For example, Jp=2 uses points 1 and 3. As in the CourbeLT
                ' branch, the previous X is carried forward.
                For Jp = 2 To Bézier1.NbPoints - 1
                    Y = New Vecteur(New Point3D(Bézier1(Jp - 1)), New Point3D(Bézier1(Jp + 1)))
                    Y.Longueur = 1
                    Z = ProdVect(Y, X)
                    Z.Longueur = 1
                    X = ProdVect(Z, Y)
                    Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                    Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                    Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                    C0.X = Bézier1(Jp).X
                    C0.Y = Bézier1(Jp).Y
                    C0.Z = Bézier1(Jp).Z
                    Dim Section = Monter(Surface0, Mobile, C0)
                    Surface1.Génératrices.Add(Section)
                Next

                ' The last frame follows the final control-polygon leg and is anchored at the last
                ' control point.
                Y = New Vecteur(New Point3D(CType(Bézier1.Réseau(Bézier1.Réseau.Count - 1), Coordonnées)), New Point3D(CType(Bézier1.Réseau(Bézier1.Réseau.Count), Coordonnées)))
                Y.Longueur = 1
                Z = ProdVect(Y, X)
                Z.Longueur = 1
                X = ProdVect(Z, Y)
                Mobile(0, 0) = Z.X : Mobile(0, 1) = Z.Y : Mobile(0, 2) = Z.Z
                Mobile(1, 0) = X.X : Mobile(1, 1) = X.Y : Mobile(1, 2) = X.Z
                Mobile(2, 0) = Y.X : Mobile(2, 1) = Y.Y : Mobile(2, 2) = Y.Z
                C0.X = Bézier1.Réseau(Bézier1.Réseau.Count).X
                C0.Y = Bézier1.Réseau(Bézier1.Réseau.Count).Y
                C0.Z = Bézier1.Réseau(Bézier1.Réseau.Count).Z
                Dim Surface2 = Monter(Surface0, Mobile, C0)
                Surface1.Génératrices.Add(Surface2)

                Surface1.Valider()
                Surface1.Visible = True
                Géométrie.Add(Surface1)
                PetitPoucet()
                Refresh()
                Bézier1 = New Bézier(New Collection)
            End If

            ' The fields are cleared so the next call to Moulure treats its pick as a new first
            ' generator.
            Génératrice1 = Nothing
            Génératrice2 = Nothing
            TypeGénératrice1$ = ""
        End If
    End Sub
End Class
