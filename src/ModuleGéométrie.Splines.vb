Partial Module ModuleGéométrie

#Region "Courbes_de_spline"

    '_____________________________________________________________________________COURBES DE SPLINES
    ''' <summary>
    ''' Structure représentant les courbes de Spline.
    ''' Inclue des fonctionnalitées de base, mais aussi d'autres capacités avancées de projections.
    ''' </summary>
    ''' <remarks>Lieu : Ensemble de pts suivant untracé.
    ''' Tanguentes0 et Tangentes1 : 2 Ensembles de vecteurs tangeants au sommet</remarks>
    Partial Structure CourbeLT

        Public Sub Valider()
            ' Parameter width of one segment: with 5 points, I = 0.25.
            Dim I As Double = 1 / (Lieu.Count - 1)
            Dim Uref, u1, Současnost, Upred, Un As Double
            Dim V1 As New Vecteur, V2 As New Vecteur
            Dim aaa, xx As Double
            Dim Ul_Ajo As New Collection 'ensemble des créations de courbure d'un point sur l'autre
            Points = New Collection
            ' Threshold on the summed cross-product lengths between the start tangent and tangents
            ' sampled every 1/100 of a segment.
            aaa = 0.4
            ' An empty Lieu leaves Points empty.
            If Lieu.Count = 0 Then Exit Sub
            If Lieu.Count = 1 Then
                Points.Add(Lieu.Item(1))
            Else

                For k = 1 To Lieu.Count - 1
                    Ul_Ajo = New Collection
                    'On définit les bornes du parcours
                    Uref = I * (k - 1)
                    u1 = I * k
                    'on initialise le parcours
                    Současnost = Uref
                    'on ajoute le 1er point à UL
                    Ul_Ajo.Add(0)
                    Do
                        V1 = TangenteU(Současnost)
                        Upred = Současnost
                        xx = 0
                        Do
                            'Boucle interne pour vérifier la courbure
                            'permet de vérifier si lesd points de UL sont bien placés
                            Upred += I / 100
                            V2 = TangenteU(Upred)
                            xx += ProdVect(V1, V2).Longueur
                            'quand la somme de ces courbures dépasse la norme alors enregistre
                        Loop While xx <= aaa And Upred <= u1
                        If xx > aaa Then 'une majoration de la valeur par rapport à la distance est nécessaire ( car les longeurs les + courtes ont des portions - courbées que les - courtes)
                            'Ajoute un point à la liste
                            Un = (Upred - Uref) / (u1 - Uref)
                            Ul_Ajo.Add(Un)
                            Současnost = Upred
                        End If
                    Loop While Upred <= u1
                    'On vérifie que la multiplication des tronçons a abouti à une multiplication de la courbure
                    If Ul_Ajo.Count > 2 Then
                        xx = 1 / Ul_Ajo.Item(Ul_Ajo.Count)
                        For C = 1 To Ul_Ajo.Count - 1
                            Un = Ul_Ajo.Item(C) * xx
                            Upred = Uref + Un * (u1 - Uref)
                            Points.Add(Me.PointU(Upred))
                        Next
                    Else 'Ul_Ajo.Count > 2
                        ' With fewer than two bends recorded, only the segment start is kept.
                        Points.Add(Me.PointU(Uref))
                    End If 'Ul_Ajo.Count > 2
                Next 'k = 1 To Lieu.Count - 1
                Points.Add(Lieu.Item(Lieu.Count))
            End If 'Lieu.Count = 1
        End Sub

        Public Sub ValiderRapide()
            Dim uu As Double
            Points = New Collection
            uu = 0.0
            ' Collects 0, 0.01 … 0.99. The loop stops above 0.999 so accumulated rounding cannot
            ' add a near-1 duplicate, then 1 is added exactly, giving 101 points.
            Do
                Points.Add(Me.PointU(uu))
                uu += 0.01
            Loop Until uu > 0.999
            Points.Add(Me.PointU(1))
        End Sub

        Public Sub Approximer()
            Dim untroncon As Coordonnées
            ' Removes every other point. After Lieu.Remove(I) the next point shifts to I, so
            ' original points 2, 4, 6… go.
            For I As Integer = 2 To (Lieu.Count + 1) / 2
                If I <= Tangentes0.Count Then
                    Lieu.Remove(I)
                    untroncon = Tangentes0.Item(I - 1)
                    Tangentes0.Remove(I - 1)
                    ' Each merged segment covers twice the parameter span, so its end tangents are
                    ' doubled to keep the same shape.
                    untroncon.X *= 2
                    untroncon.Y *= 2
                    untroncon.Z *= 2
                    ' Reinserts the doubled start tangent at I−1, then drops the start tangent of
                    ' the absorbed segment.
                    Tangentes0.Add(untroncon, , I - 1)
                    Tangentes0.Remove(I)
                    untroncon = Tangentes1.Item(I)
                    Tangentes1.Remove(I)
                    untroncon.X *= 2
                    untroncon.Y *= 2
                    untroncon.Z *= 2
                    Tangentes1.Add(untroncon, , I)
                    Tangentes1.Remove(I - 1)
                End If
            Next
        End Sub

        Public ReadOnly Property Intervalles As Integer
            Get
                Dim I As Integer
                I = Points.Count - 1
                ' Never below 1, even with zero or one sampled point.
                If I < 1 Then I = 1
                Return I
            End Get
        End Property


        ''' <summary>
        ''' Maps U in [0,1] onto segment i_Pt and a local t in [0,1]. With 5 points, U = 0.6 gives 4
        ''' × 0.6 = 2.4, so i_Pt = 3 and t = 0.4. Exactly 0 and 1 return the end points directly.
        ''' </summary>
        Default ReadOnly Property PointU(U As Double) As Coordonnées
            Get
                Dim x1, x2, x3, x4, y1, y2, z1, z2, z3, z4 As Double
                Dim ap, bp, cp, dp, t As Double
                Dim i_Pt As Integer
                If U < 0.0 Then U = 0.0
                If U > 1.0 Then U = 1.0
                If U = 0 Then
                    Return Lieu.Item(1)
                ElseIf U = 1 Then
                    Return Lieu.Item(Lieu.Count)
                Else

                    'On récupère le Point amenant à la tangente
                    i_Pt = Int((Lieu.Count - 1) * U) + 1 ' INT() conversion à l'entier inférieur
                    If i_Pt < 1 Then i_Pt = 1
                    ' Caps the index at the tangent count so Tangentes0(i_Pt) exists. Lieu must
                    ' still hold item i_Pt + 1.
                    If i_Pt > Tangentes0.Count Then i_Pt = Tangentes0.Count
                    t = (U * (Lieu.Count - 1)) - (i_Pt - 1)

                    ' Cubic coefficients per axis: a = T0 + T1 + 2·P0 − 2·P1, b = P1 − a − T0 −
                    ' P0, c = T0, d = P0. At t = 0 this gives P0, and at t = 1, a + b + c + d =
                    ' P1.
                    ap = Tangentes0(i_Pt).x + Tangentes1(i_Pt).x + (2 * Lieu.Item(i_Pt).x) - (2 * Lieu.Item(i_Pt + 1).x)
                    bp = Lieu.Item(i_Pt + 1).x - (ap + Tangentes0.Item(i_Pt).x + Lieu.Item(i_Pt).x)
                    cp = Tangentes0(i_Pt).x
                    dp = Lieu.Item(i_Pt).x

                    x3 = Tangentes0(i_Pt).y + Tangentes1(i_Pt).y + (2 * Lieu.Item(i_Pt).y) - (2 * Lieu.Item(i_Pt + 1).y)
                    x4 = Lieu.Item(i_Pt + 1).y - (x3 + Tangentes0.Item(i_Pt).y + Lieu.Item(i_Pt).y)
                    y1 = Tangentes0(i_Pt).y
                    y2 = Lieu.Item(i_Pt).y
                    z1 = Tangentes0(i_Pt).z + Tangentes1(i_Pt).z + (2 * Lieu.Item(i_Pt).z) - (2 * Lieu.Item(i_Pt + 1).z)
                    z2 = Lieu.Item(i_Pt + 1).z - (z1 + Tangentes0.Item(i_Pt).z + Lieu.Item(i_Pt).z)
                    z3 = Tangentes0(i_Pt).z
                    z4 = Lieu.Item(i_Pt).z
                    'Equation cubique
                    'Calcul des axes de coordonnées
                    x1 = (ap * t ^ 3) + (bp * t ^ 2) + (cp * t) + dp
                    ' y1 still holds the start tangent's y here and is overwritten only by this
                    ' line, so these assignments must not be reordered.
                    y1 = (x3 * t ^ 3) + (x4 * t ^ 2) + (y1 * t) + y2
                    ' x2 receives the z coordinate, which is why the result is built from (x1, y1,
                    ' x2).
                    x2 = (z1 * t ^ 3) + (z2 * t ^ 2) + (z3 * t) + z4
                    'instanciation du point
                    Return New Coordonnées(x1, y1, x2)

                End If
            End Get
        End Property

        Public ReadOnly Property TangenteU(U As Double) As Vecteur
            Get
                Dim V As Vecteur
                Dim Pt1, Pt2 As Coordonnées
                If U < 0.0 Then U = 0.0
                If U > 1.0 Then U = 1.0

                ' Central difference over ±0.001. PointU clamps its input, so near the ends this
                ' becomes one-sided.
                Pt1 = PointU(U - 0.001)
                Pt2 = PointU(U + 0.001)
                V.X = Pt2.X - Pt1.X
                V.Y = Pt2.Y - Pt1.Y
                V.Z = Pt2.Z - Pt1.Z
                ' At the exact ends the stored first start tangent or last end tangent replaces
                ' the difference.
                If U = 0 Then
                    V = New Vecteur(Tangentes0.Item(1).X, Tangentes0.Item(1).Y, Tangentes0.Item(1).Z)
                ElseIf U = 1 Then
                    V = New Vecteur(Tangentes1.Item(Tangentes1.Count).X, Tangentes1.Item(Tangentes1.Count).Y, Tangentes1.Item(Tangentes1.Count).Z)
                End If
                V.Longueur = 1
                Return V
            End Get
        End Property

        Public ReadOnly Property Upoint(Pt As Coordonnées) As Double
            Get
                Dim UL As New Collection
                Dim ULok As Collection
                Dim L As Double
                Dim x1, x2, x3, x4, y1, y2, y3, y4, z1, z2, z3, z4, D As Double
                'Pour chaque tronçon
                Upoint = 0
                ' Snaps the point onto the sampled polyline first, so Points must already be
                ' filled.
                Pt = ProjPoint(Pt)
                For I = 1 To Lieu.Count - 1
                    'déterminer les coeff. de l'équation cubique
                    'Calcul des axes de coordonnées
                    x1 = Tangentes0.Item(I).x + Tangentes1.Item(I).x + (2 * Lieu.Item(I).x) - (2 * Lieu.Item(I + 1).x)
                    x2 = Lieu.Item(I + 1).x - (x1 + Tangentes0.Item(I).x + Lieu.Item(I).x)
                    x3 = Tangentes0.Item(I).x
                    x4 = Lieu.Item(I).x - Pt.X
                    y1 = Tangentes0.Item(I).y + Tangentes1.Item(I).y + (2 * Lieu.Item(I).y) - (2 * Lieu.Item(I + 1).y)
                    y2 = Lieu.Item(I + 1).y - (y1 + Tangentes0.Item(I).y + Lieu.Item(I).y)
                    y3 = Tangentes0.Item(I).y
                    y4 = Lieu.Item(I).y - Pt.Y
                    z1 = Tangentes0.Item(I).z + Tangentes1.Item(I).z + (2 * Lieu.Item(I).z) - (2 * Lieu.Item(I + 1).z)
                    z2 = Lieu.Item(I + 1).z - (z1 + Tangentes0.Item(I).z + Lieu.Item(I).z)
                    z3 = Tangentes0.Item(I).z
                    z4 = Lieu.Item(I).z - Pt.Z
                    'Résoudre l'équation cubique
                    ' Ax3 + Bx2 + Cx + D = 0
                    ULok = RacineDegré3(x1, x2, x3, x4) 'renvoi uLok solutions duntroncon ( de 0 à 1 généralement)
                    'on ajoute les valeurs acceptables à UL
                    For Each i2 As Double In ULok
                        If i2 >= 0 And i2 <= 1 Then ' rayon écarté des bords
                            UL.Add((I + i2 - 1) / (Lieu.Count - 1))
                        End If
                    Next
                    ULok = RacineDegré3(y1, y2, y3, y4) 'renvoi uLok solutions duntroncon ( de 0 à 1 généralement)
                    'on ajoute les valeurs acceptables à UL
                    For Each RN As Double In ULok
                        If RN >= 0 And RN <= 1 Then ' rayon écarté des bords
                            UL.Add(((I + RN) - 1) / (Lieu.Count - 1))
                        End If
                    Next
                    ULok = RacineDegré3(z1, z2, z3, z4) 'renvoi uLok solutions duntroncon ( de 0 à 1 généralement)
                    'on ajoute les valeurs acceptables à UL
                    For Each i2 As Double In ULok
                        If i2 >= 0 And i2 <= 1 Then ' rayon écarté des bords
                            UL.Add(((I + i2) - 1) / (Lieu.Count - 1))
                        End If
                    Next
                Next
                'puis valider le point juste le plus proche
                D = 1000000
                For Each RN As Double In UL
                    L = DistPP(Pt, Me.PointU(RN))
                    If L < D Then
                        D = L
                        Upoint = RN
                    End If

                Next
            End Get
        End Property

        Public ReadOnly Property ProjPoint(Pt As Coordonnées) As Coordonnées
            Get
                Dim Dp, DCour As Double
                Dim Point As Coordonnées
                Dim Dr As Droite
                Dp = 1000000
                For I = 1 To Points.Count - 1
                    Dr = New Droite(0, 1)
                    Dr.Pt0 = Points.Item(I)
                    Dr.Pt1 = Points.Item(I + 1)
                    DCour = Dr.Upoint(Pt)
                    ' A value in [0,1] means the perpendicular foot falls within this chord.
                    If DCour >= 0 And DCour <= 1 Then
                        Dim e = DistPD(Pt, Dr)
                        If e < Dp Then
                            Dp = e
                            Point = Dr.PointU(DCour)
                        End If
                    End If
                Next
                ' No chord contained the foot, so the nearest sampled vertex is used instead. With
                ' an empty Points the default Coordonnées is returned.
                If Dp = 1000000 Then 'traitement des cas spéciaux en sortie d'intervalle
                    For Each Ptcour As Coordonnées In Points
                        DCour = DistPP(Pt, Ptcour)
                        If DCour < Dp Then Dp = DCour : Point = Ptcour
                    Next
                End If
                Return Point      'retour du point par distance sur droite
            End Get
        End Property

    End Structure
#End Region
End Module
