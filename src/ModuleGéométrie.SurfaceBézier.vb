Imports System.Math

Partial Module ModuleGéométrie

    Partial Structure SurfaceBézier


        ''' <summary>
        ''' Collection Beziers
        ''' </summary>
        Public Réseaux As Collection

        ''' <summary>
        ''' Maillage
        ''' </summary>
        Public Trame As Coordonnées(,)

        Public CouleurContours As Color
        Public CouleurIsos As Color
        Public Visible As Boolean

        ''' <summary>
        ''' Isoparamétrique V <paramref name="v"/>
        ''' </summary>
        Public ReadOnly Property IsoV(ByVal v As Double) As Object
            Get

                'Déterminer si une isoparamétrique u est construite à partir de maillage de réseaux
                Dim NbPointsTrame As Integer
                ' Réseaux needs at least one network. The point count of the first network is the
                ' one every other network must match for the direct path.
                NbPointsTrame = Réseaux(1).Count
                'Réseaux est un tableau de courbes Bézier
                For Each Reseau As Collection In Me.Réseaux
                    If Not (Reseau.Count = NbPointsTrame) Then
                        ' If any network has a different count, the loop is left and the
                        ' generators are rebuilt by interpolation instead.
                        GoTo ConstruireIsoparamétriqueV
                    End If
                Next

                'Rechercheur des points contigus Reseau[i][pt]
                Dim Résarc As ModuleGéométrie.SurfaceBézier
                Résarc = New ModuleGéométrie.SurfaceBézier(New Collection)
                ' When all counts are equal, point NumPoint of every network becomes one curve.
                ' This turns the networks across, so the default IsoU of the new surface gives the
                ' iso V.
                For NumPoint As Integer = 1 To NbPointsTrame
                    Dim Trajectoire As Collection
                    Trajectoire = New Collection
                    For Each Réseau As Collection In Me.Réseaux
                        Trajectoire.Add(Réseau(NumPoint))
                    Next
                    Résarc.Réseaux.Add(Trajectoire)
                Next
                Return Résarc(v)

ConstruireIsoparamétriqueV:
                'isoV est une surface construite sur les génératrices calculées d'après chaque isoparamétrique u
                Dim RésarcV As ModuleGéométrie.Surface
                RésarcV = New ModuleGéométrie.Surface(New Collection)
                'Nombre de génératrices
                Dim NbGén As Integer
                ' Trame must already be filled by Valider. UBound gives its last row index, and
                ' the Double quotient is rounded into the Integer: UBound 8 gives 4 generators,
                ' and UBound 9 gives 4.5, which rounds to 4.
                NbGén = UBound(Me.Trame) / 2
                If NbGén < 2 Then NbGén = 2


                'Déterminer l'intervalle d'interpolation pour avoir le nombre de génératrices = NbGén
                Dim t As Double
                For i As Integer = 1 To NbGén
                    'Pour chaque point de Réseaux, calculer le point cumulé d'après u
                    t = (i - 1) / (NbGén - 1)
                    RésarcV.Génératrices.Add(Me.IsoU(t))
                Next
                Return RésarcV(v)
            End Get
        End Property

        ''' <summary>
        ''' Isoparamétrique U
        ''' </summary>
        Default Public ReadOnly Property IsoU(ByVal u As Double) As ModuleGéométrie.Bézier
            Get
                'Interpolation du Réseaux d'après u
                'Parcourir les Béziers
                'Créer une nouvelle bézier avec un coordonnée déduit par l'isoparamétrique u

                Dim CourbeIso As ModuleGéométrie.Bézier
                CourbeIso = New ModuleGéométrie.Bézier(New Collection)
                ' One point is taken per network, at the same u on each, so the iso curve has as
                ' many defining points as there are networks.
                For i As Integer = 1 To Réseaux.Count
                    CourbeIso.Réseau.Add(New ModuleGéométrie.Bézier(Réseaux(i)).PointU(u))
                Next
                CourbeIso.Valider()
                CourbeIso.Style = ModuleGlobal.StyleMixte
                CourbeIso.Visible = True
                Return CourbeIso
            End Get

        End Property

        ''' <summary>
        ''' Déterminer si Réseaux est un rectangulaire
        ''' </summary>
        Public Function Valider(Optional ByVal InterU As Integer = -1, Optional ByVal InterV As Integer = -1) As Boolean
            Dim V As Boolean
            Dim ValeurMax As Double
            Dim valeur As Double
            Dim Reseau As Collection
            Dim SelonV As Collection


            'Calcul de la trame
            Reseau = New Collection

            'Déterminer le nombre de Béziers à compléter
            'Déterminer l'intervalle maximal des Bézier
            If Réseaux.Count < 2 Then
                ' With fewer than two networks there is nothing to span across, and Trame keeps
                ' its previous contents.
                Debug.Print("Rien à tramer")
                Return False
            End If

            V = True

            'Réseaux tableau de Collection
            'En parcourant tous les Bézier
            Dim B1 As ModuleGéométrie.Bézier
            ' -1 means no count was given. The largest Intervalles among the networks is used, so
            ' the densest network sets the number of rows.
            If InterU = -1 Then
                For Each b In Réseaux
                    B1 = New ModuleGéométrie.Bézier(b)
                    B1.Valider()
                    If B1.Intervalles > InterU Then
                        'On choisit le Bezier le plus complet, i.e. avec le plus d'intervalles
                        InterU = B1.Intervalles
                    End If
                Next
            End If

            'calculer la courbe correspondante si elle passe par Valeur
            'Passer d'un isoparamétrique à un réseau de points et créer une collection de coordonnées filtré par numéro consécutif du Bézier
            'Rechercheur Bézier par point

            ValeurMax = 1 + 0.5 / InterU
            ' Half a step is added to the limit so that rounding in the repeated 1 / InterU steps
            ' still lets valeur reach 1 without one more step. With InterU = 4 the values are 0,
            ' 0.25, 0.5, 0.75 and 1, which gives 5 cross curves.
            For valeur = 0 To ValeurMax Step 1 / InterU
                Dim B2 As ModuleGéométrie.Bézier
                Dim c As Coordonnées
                B2 = New ModuleGéométrie.Bézier(New Collection)
                SelonV = New Collection
                For Each b In Réseaux
                    B1 = New ModuleGéométrie.Bézier(b)
                    c = B1.PointU(valeur)
                    SelonV.Add(c)
                Next
                B2 = New ModuleGéométrie.Bézier(SelonV)
                ' Each cross curve passes through one point per network at the same valeur, so
                ' Reseau ends with InterU + 1 curves.
                Reseau.Add(B2)
            Next

            ' The same rule applies across: unless InterV is given, the densest cross curve sets
            ' the number of columns.
            If InterV = -1 Then
                For Each Bezier As ModuleGéométrie.Bézier In Reseau
                    B1 = Bezier
                    B1.Valider()
                    If B1.Intervalles > InterV Then
                        InterV = B1.Intervalles
                    End If
                Next
            End If

            ' Trame is 0-based with (InterU + 1) x (InterV + 1) nodes, while the Collection Reseau
            ' is 1-based, hence Diviseur + 1 below.
            ReDim Trame(0 To Reseau.Count - 1, 0 To InterV)
            Dim pivot As Double
            For Diviseur As Integer = 0 To Reseau.Count - 1
                'calcul de fonction de base des Points de contrôles
                For i As Integer = 0 To InterV
                    pivot = i / InterV
                    Trame(Diviseur, i) = Reseau(Diviseur + 1).PointU(pivot)
                Next
            Next

        ' Only the early exit above returns False.
        Return True

        End Function


        Public ReadOnly Property UVPoint(ByVal Pt As ModuleGéométrie.Coordonnées) As Collection
            Get

                Dim DistPtoON As Double
                Dim DistMin As Double
                ' If every node is at least this far from Pt, both parameters stay 0.
                DistMin = 1 * 10 ^ 7
                Dim IsoU As Double
                Dim IsoV As Double


                'Traiter Pt sur chaque Point de la Trame
                UVPoint = New Collection
                For Diviseur As Integer = 0 To UBound(Trame) 'Points contigus de gératrice
                    For i As Integer = 0 To UBound(Trame, 2) 'Points de définition de Bézier de trame
                        ' The strict comparison below keeps the first node found among equally
                        ' near ones. Every node is visited, so the cost grows with rows times
                        ' columns.
                        DistPtoON = DistPP(Pt, Trame(Diviseur, i)) 'calcule la disatnce entre Pt et le Point courant de la trame
                        'Si la distance ponctuelle est plus faible que l'ancienne valeur minimale
                        If DistPtoON < DistMin Then
                            'Actualiser la valeur minimale
                            DistMin = DistPtoON
                            'Sauvegarder le numéro de Bézier et le point associés
                            IsoU = Diviseur / UBound(Trame)
                            ' Indices become fractions of the grid size. On a 5 x 9 grid, node (2,
                            ' 4) gives u = 0.5 and v = 0.5, in the same order PointUV takes them.
                            IsoV = i / UBound(Trame, 2)
                        End If
                    Next
                Next
                ' The collection holds u first, then v.
                UVPoint.Add(IsoU)
                UVPoint.Add(IsoV)
            End Get
        End Property

        Public ReadOnly Property PointUV(ByVal u As Double, ByVal v As Double) As Coordonnées
            Get
                ' u is evaluated along every network first, then v along the resulting iso curve.
                Return IsoU(u).PointU(v) 'Parcourir les valeurs de la courbe creuse
            End Get
        End Property

        Public Property Couleur As Color
            Get
                ' Reading returns the iso colour only, while writing sets both colours.
                Couleur = CouleurIsos
            End Get
            Set(ByVal value As Color)
                CouleurContours = value
                CouleurIsos = value
            End Set
        End Property


    End Structure


    ''' <summary>
    ''' Courbe Lissée Tensionnale
    ''' </summary>
    <Serializable()> Partial Structure CourbeLT

        ''' <summary>
        ''' Collection de points de contrôle
        ''' </summary>
        Public Lieu As Collection

        ''' <summary>
        ''' Collection des vecteurs orientés sur x
        ''' </summary>
        Public Tangentes0 As Collection

        ''' <summary>
        ''' Collection des vecteurs orientés sur s
        ''' </summary>
        Public Tangentes1 As Collection

        ''' <summary>
        ''' Collection de Points
        ''' </summary>
        Public Points As Collection

        Public Couleur As Color
        Public CouleurTg As Color
        ''' <summary>
        ''' Définition du style
        ''' </summary>
        Public Style As Single()
        Public Largeur As Single
        Public Visible As Boolean
        Public Lien As Long

        ''' <summary>
        ''' Tangentes
        ''' </summary>
        ''' <returns>
        ''' Déterminer Tangentes
        ''' </returns>
        Public Function Tangenter(Optional ByVal Orientation As Collection = Nothing) As Boolean

            Tangenter = True
            ' Both collections are rebuilt on every call. Entry k of Tangentes0 is the start
            ' tangent, and entry k of Tangentes1 the end tangent, of the segment from Lieu(k) to
            ' Lieu(k + 1).
            Tangentes0 = New Collection
            Tangentes1 = New Collection
            Dim P1 As Coordonnées
            Dim P2 As Coordonnées

            If Me.Lieu.Count < 2 Then
                Debug.Print("Pas de courbes tensionnales, manque de point de contrôle")
                ' This is the only False result, and it leaves both collections empty.
                Tangenter = False
                Exit Function
            ElseIf Me.Lieu.Count = 2 Then
                Dim V As New ModuleGéométrie.Coordonnées
                'i = 1 graduelle
                'Determiner les tangentes avec les deux points de contrôle (valeurs arbitraires)
                V.X = Me.Lieu(2).X - Me.Lieu(1).X
                V.Y = Me.Lieu(2).Y - Me.Lieu(1).Y
                V.Z = Me.Lieu(2).Z - Me.Lieu(1).Z
                ' With two points there is one segment, and both of its ends take the chord itself
                ' as tangent.
                Me.Tangentes0.Add(V)
                Me.Tangentes1.Add(V)
            Else
                ' From here on at least three control points are needed, since Lieu(3) is read.
                Dim TgSurX0, TgSurX1 As Double
                Dim TgSurY0, TgSurY1 As Double
                Dim TgSurZ0, TgSurZ1 As Double

                'Si Y absent, Réseaux calculé grâce au maillage uniquement
                If Orientation Is Nothing Then
                    'Y à calculer grâce aux points de contrôle uniquement
                    '2 points de contrôle, 1 point Graduelle

                    'i = 1 graduelle
                    'i = count graduelle
                    'Autres
                    'P1.x(i) - t0 = 2*((P1(i) - P2(i-1))/2 + (P2(i) - P1(i))/2))
                    'P1.x(i + 1) - t1 = 2*((P1(i + 1) - P2(i)/2 + (P2(i + 1) - P1(i+1))/2))
                    'P1.x(i + 2) - t0 = 2*((P1(i + 1) - P2(i)/2 + (P2(i + 1) - P1(i+1))/2))

                    'Initialisation i = 2
                    'Définir les tangentes pour chaque point de contrôle
                    'i = 1
                    '2*(P1(2).x - P1(1).x) +  (P1(1).x - P1(3).x))/2 - t0 = 0
                    TgSurX0 = 2 * (Me.Lieu(2).x - Me.Lieu(1).x) + (Me.Lieu(1).x - Me.Lieu(3).x) / 2
                    TgSurY0 = 2 * (Me.Lieu(2).y - Me.Lieu(1).y) + (Me.Lieu(1).y - Me.Lieu(3).y) / 2
                    TgSurZ0 = 2 * (Me.Lieu(2).z - Me.Lieu(1).z) + (Me.Lieu(1).z - Me.Lieu(3).z) / 2
                    ' For evenly spaced points x = 0, 1, 2, the start tangent 2*1 + (0 - 2)/2 = 1
                    ' equals the end tangent (2 - 0)/2 = 1.
                    Me.Tangentes0.Add(New ModuleGéométrie.Coordonnées(TgSurX0, TgSurY0, TgSurZ0))
                    '
                    'i = 1
                    '(P1(3).x - P1(1).x)/2 - t1 = 0
                    'ou 2*((P1(3).x - P1(2).x)/2 + (P1(2).x - P1(1).x)/2) - t1 = 0
                    ' <=> (P1(3).x - P1(1).x) - t1 = 0
                    TgSurX1 = (Me.Lieu(3).x - Me.Lieu(1).x) / 2
                    TgSurY1 = (Me.Lieu(3).y - Me.Lieu(1).y) / 2
                    TgSurZ1 = (Me.Lieu(3).z - Me.Lieu(1).z) / 2
                    Me.Tangentes1.Add(New ModuleGéométrie.Coordonnées(TgSurX1, TgSurY1, TgSurZ1))
                    '
                    'i = 2 -> count - 1
                    'si cyclique, t1 pour numéro = 1 est t0 pour numéro = count - 1, (ou t0 pour numéro = count + 1)
                    'p1 et p2, points de contrôle contigus au point de contrôle courant n° Me.Lieu(i)
                    For i As Integer = 2 To Me.Lieu.Count - 2
                        ' The loop covers segments 2 to Count - 2 and runs only with four or more
                        ' points. Each segment uses its neighbours P1 and P4.
                        P1 = Me.Lieu(i - 1)
                        P2 = Me.Lieu(i)
                        Dim P3 As ModuleGéométrie.Coordonnées
                        Dim P4 As ModuleGéométrie.Coordonnées
                        P3 = Me.Lieu(i + 1)
                        P4 = Me.Lieu(i + 2)
                        Dim V1 As New ModuleGéométrie.Vecteur(P1, P3)
                        Dim V2 As New ModuleGéométrie.Vecteur(P4, P2)
                        Dim V3 As New ModuleGéométrie.Vecteur(P2, P3)
                        Dim d1, d2 As Double
                        'Calcul de tangente
                        d1 = V1.Longueur / V3.Longueur
                        d2 = V2.Longueur / V3.Longueur

                        ' Dividing by d1 and d2 rescales the chords P1P3 and P2P4 to the length of
                        ' segment P2P3. With x = 0, 1, 2, 3, d1 = 2, so the tangent is 2 / 2 = 1.
                        TgSurX0 = (P3.X - P1.X) / d1
                        TgSurX1 = (P4.X - P2.X) / d2

                        TgSurY0 = (P3.Y - P1.Y) / d1
                        TgSurY1 = (P4.Y - P2.Y) / d2

                        TgSurZ0 = (P3.Z - P1.Z) / d1
                        TgSurZ1 = (P4.Z - P2.Z) / d2


                        Me.Tangentes0.Add(New ModuleGéométrie.Coordonnées(TgSurX0, TgSurY0, TgSurZ0))
                        Me.Tangentes1.Add(New ModuleGéométrie.Coordonnées(TgSurX1, TgSurY1, TgSurZ1))
                    Next

                    '
                    '
                    'TgSurX1 = 2*((Me.Lieu[count].x - Me.Lieu[count-1].x) + (Me.Lieu[count-1].x - M.Lieu[count-2].x)) - t1 = 0
                    'TgSurX1 = t1 = Me.Lieu[count].x - Me.Lieu[count-2].x/2
                    TgSurX0 = (Me.Lieu(Me.Lieu.Count).x - Me.Lieu(Me.Lieu.Count - 2).x) / 2
                    TgSurY0 = (Me.Lieu(Me.Lieu.Count).y - Me.Lieu(Me.Lieu.Count - 2).y) / 2
                    TgSurZ0 = (Me.Lieu(Me.Lieu.Count).z - Me.Lieu(Me.Lieu.Count - 2).z) / 2
                    ' The last segment mirrors the first: its start tangent is half the chord from
                    ' Lieu(Count - 2) to Lieu(Count).
                    Me.Tangentes0.Add(New ModuleGéométrie.Coordonnées(TgSurX0, TgSurY0, TgSurZ0))

                    '2*((Me.Lieu[count-2].x - Me.Lieu[count-1].x)/2 + (Me.Lieu[count].x - Me.Lieu[count-1].x)/2)
                    '<=> P(count - 2).x - P(count).x - t1 = 0
                    'TgSurX1 = Me.Lieu[count - 2].x - Me.Lieu[count].x
                    TgSurX1 = 2 * (Me.Lieu(Me.Lieu.Count - 1).x - Me.Lieu(Me.Lieu.Count).x) + (Me.Lieu(Me.Lieu.Count).x - Me.Lieu(Me.Lieu.Count - 2).x) / 2
                    TgSurY1 = 2 * (Me.Lieu(Me.Lieu.Count - 1).y - Me.Lieu(Me.Lieu.Count).y) + (Me.Lieu(Me.Lieu.Count).y - Me.Lieu(Me.Lieu.Count - 2).y) / 2
                    TgSurZ1 = 2 * (Me.Lieu(Me.Lieu.Count - 1).z - Me.Lieu(Me.Lieu.Count).z) + (Me.Lieu(Me.Lieu.Count).z - Me.Lieu(Me.Lieu.Count - 2).z) / 2

                    ' The sum is built from the far end, so it is negated to point forward. With x
                    ' = 0, 1, 2 it gives 2*1 - 1 = 1, matching the start tangent.
                    Me.Tangentes1.Add(New ModuleGéométrie.Coordonnées(-TgSurX1, -TgSurY1, -TgSurZ1))

                    P1 = Me.Lieu(1)
                    P2 = Me.Lieu(Me.Lieu.Count)
                    'Si Réseaux cyclique
                    If ModuleGéométrie.DistPP(P1, P2) < 0.001 Then
                        ' First and last points closer than 0.001 are treated as a closed curve.
                        Debug.Print("Lissage cyclique")
                        Dim i As Integer
                        i = Me.Tangentes1.Count
                        Dim A As ModuleGéométrie.Coordonnées
                        Dim B As ModuleGéométrie.Coordonnées
                        A = Me.Tangentes0(1)
                        B = Me.Tangentes1(i)
                        Dim Vect As New ModuleGéométrie.Vecteur(New ModuleGéométrie.Vecteur(A.X, A.Y, A.Z), New ModuleGéométrie.Vecteur(B.X, B.Y, B.Z))
                        ' Both end tangents share one unit direction but keep their own lengths,
                        ' so the curve leaves and returns along the same line.
                        Vect.Longueur = 1
                        Dim NormeT0 As Double
                        NormeT0 = Sqrt(A.X ^ 2 + A.Y ^ 2 + A.Z ^ 2)
                        Dim NormeT1 As Double
                        NormeT1 = Sqrt(B.X ^ 2 + B.Y ^ 2 + B.Z ^ 2)
                        A.X = Vect.X * NormeT0
                        A.Y = Vect.Y * NormeT0
                        A.Z = Vect.Z * NormeT0

                        B.X = Vect.X * NormeT1
                        B.Y = Vect.Y * NormeT1
                        B.Z = Vect.Z * NormeT1

                        ' Removing and re-inserting at position 1, and appending to Tangentes1
                        ' where i was its last index, keeps the segment order unchanged.
                        Me.Tangentes0.Remove(1)
                        Me.Tangentes0.Add(A, , 1)
                        Me.Tangentes1.Remove(i)
                        Me.Tangentes1.Add(B)
                    End If

                Else
                    ' Orientation needs one entry per control point, readable as Vecteur. Entries
                    ' i and i + 1 give the directions at the two ends of segment i.
                    Tangentes0 = New Collection
                    Tangentes1 = New Collection
                    Dim Tg As ModuleGéométrie.Coordonnées
                    Dim V As ModuleGéométrie.Vecteur
                    For i As Integer = 1 To Me.Lieu.Count - 1
                        P1 = Me.Lieu(i)
                        P2 = Me.Lieu(i + 1)

                        V = New ModuleGéométrie.Vecteur(P1, P2)

                        Dim ValeurSca As Double = V.Longueur
                        V = Orientation(i)
                        ' Each direction is scaled by the chord length: a chord of 3 with
                        ' direction (0, 1, 0) gives (0, 3, 0).
                        Tg.X = V.X * ValeurSca
                        Tg.Y = V.Y * ValeurSca
                        Tg.Z = V.Z * ValeurSca

                        Me.Tangentes0.Add(Tg)
                        V = Orientation(i + 1)
                        Tg.X = V.X * ValeurSca
                        Tg.Y = V.Y * ValeurSca
                        Tg.Z = V.Z * ValeurSca

                        Me.Tangentes1.Add(Tg)
                    Next
                End If
            End If


        End Function

    End Structure


End Module
