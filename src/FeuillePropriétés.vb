' Builds a read-only text sheet describing one drawing object (point, line, circle or arc, Bézier
' curve, LT curve, dimension, text, filled zone or symbol) and shows it in ZoneTexte. The caller
' fills the public fields Objet, Matrice and Echelle before the form loads. The load handler picks
' the unit suffix from Unité and then simulates a click on the 2D view. Each menu handler (2D
' plane, 3D, paper, colour, figure) rebuilds the whole text into the shared buffer Texte, greys
' out its own menu item and re-enables the others. The TextChanged handler then turns the vbCr
' line breaks into vbLf.
Imports System.Math
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal

''' <summary>
''' One form instance shows one object; switching views rereads the same Objet, so the views always
''' stay consistent with each other.
''' </summary>
Public Class FeuillePropriétés
    'cette feuille permet d'afficher les propriétés des divers objets
    'c'est le contenant des propriétés sous forme d'affichage
    Public Objet As Object, Matrice(,) As Double, Echelle As Double 'objet à traiter et son échelle
    ''' <summary>
    ''' Accumulator rebuilt by each view handler; most cases reset it with "=", but the paper view
    ''' starts it with the scale header and the cases append to it.
    ''' </summary>
    Dim Texte As String 'texte contenu dans la feuille de propriétés
    ''' <summary>
    ''' Reused for every converted coordinate; in the 2D and paper views it holds plane coordinates
    ''' (X read as H, Y as V), in the 3D view it holds raw global coordinates.
    ''' </summary>
    Dim HV As Coordonnées 'coordonnées dans le plan du dessin
    ''' <summary>
    ''' Number format used for all lengths in the 2D and 3D views: up to two decimals and no
    ''' thousands separator; it stays suffix-free if Unité is not one of the four handled values.
    ''' </summary>
    Dim Présentation As String = "0.##"
    ''' <summary>
    ''' Unit name appended to dimension sheets; " Spéciale" remains when Unité matches none of the
    ''' Select cases.
    ''' </summary>
    Dim UnitéMesure As String = " Spéciale"

    ''' <summary>
    ''' Order matters here: Présentation and UnitéMesure must be set before the 2D view is
    ''' triggered, because that handler formats every length with them immediately.
    ''' </summary>
    Private Sub FeuillePropriétés_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'AFFICHE LES PROPRIETES DE L'OBJET SELECTIONNE

        Select Case Unité
            ' Unité is the divisor that turns stored lengths into display units, so 1 means
            ' millimetres and 1000 metres; for example a length of 1234.5 with Unité = 10 is shown
            ' as "123.45 cm ".
            Case 1
                Présentation = "0.## mm "
                UnitéMesure = " millimètre"
            Case 10
                Présentation = "0.## cm "
                UnitéMesure = " centimètre"
            Case 100
                Présentation = "0.## dm"
                UnitéMesure = " décimètre"
            Case 1000
                Présentation = "0.## m "
                UnitéMesure = " mètre"
        End Select
        'on démarre par la vue en plan 2d
        Menu2D.PerformClick()

        ' F1 on this form opens the Torbelia.chm keyword index at "Propriétés", looked up under
        ' ChmPath.
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        ' The keyword index navigator makes F1 open the help index positioned on the keyword set
        ' just below rather than a topic page.
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        HelpProvider1.SetHelpKeyword(Me, "Propriétés")

    End Sub

    ''' <summary>
    ''' Shows coordinates projected into the drawing plane: each global point goes through Déplace
    ''' with Matrice and only the H and V components are printed, divided by Unité.
    ''' </summary>
    Private Sub Menu2D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu2D.Click

        ' Each view handler greys out its own item and enables the four others, so the disabled
        ' item always marks the current view.
        Menu2D.Enabled = False
        Menu3D.Enabled = True
        MenuPapier.Enabled = True
        MenuCouleur.Enabled = True
        MenuFigure.Enabled = True


        ' Dispatch is on the full runtime type name, where "+" separates ModuleGéométrie from the
        ' nested type; renaming or moving a type makes its case miss silently and the text box
        ' keeps its previous content.
        Select Case Objet.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D" 'le point est défini par 3 coordonnées dans le système global
                ' Point1 is borrowed as a typed handle on Objet and is replaced by an empty point
                ' at the end of the case, so it does not stay pointing at the displayed object.
                Point1 = CType(Objet, Point3D)
                Texte = "POINT" & vbCr & vbCr 'vue en plan
                ' Example: with Unité = 10, a point whose plane coordinates are (250, 40) prints
                ' "H = 25 cm " and "V = 4 cm ".
                HV = Déplace(Point1.Coor, Matrice) 'coordonnées dans le système local
                Texte += "Coordonnées" & vbCr
                Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Point1 = New Point3D(0, 0, 0)
            Case "Vallevo.ModuleGéométrie+Droite"
                Droite1 = CType(Objet, Droite)
                Texte = "DROITE" & vbCr & vbCr
                HV = Déplace(Droite1.Origine.Coor, Matrice) 'coordonnées du point origine
                Texte += "Origine" & vbCr
                Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                HV = Déplace(Droite1.Extrémité.Coor, Matrice) 'coordonnées du point extrémité
                Texte += "Extrémité" & vbCr
                Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                ' The length is measured between the global coordinates of the two ends, so it is
                ' the true 3D length, not the length of the projection shown above it.
                Texte += "Longueur = " & Format(DistPP(Droite1.Origine.Coor, Droite1.Extrémité.Coor) / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Droite1 = New Droite(0, 1) 'droite vide
            Case "Vallevo.ModuleGéométrie+Cercle"
                Cercle1 = CType(Objet, Cercle)
                Texte = "ELEMENT CIRCULAIRE" & vbCr & vbCr
                HV = Déplace(Cercle1.Centre.Coor, Matrice) 'coordonnées du centre
                Texte += "Centre" & vbCr
                Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                Texte += "Rayon = " & Format(Cercle1.Rayon / Unité, Présentation) & vbCr & vbCr
                ' A sweep of a full turn or more counts as a closed circle: Alpha0 = 0 with Alpha1
                ' = 2π is closed, while Alpha0 = 0.5 with Alpha1 = 2 is an arc of about 86°.
                If Math.Abs(Cercle1.Alpha1 - Cercle1.Alpha0) >= 2 * Math.PI Then 'cercle entier
                    Texte += "Cercle fermé" & vbCr
                Else
                    Texte += "Arc de cercle" & vbCr
                    ' PointAlpha gives the global point at the given angle on the circle; it is
                    ' then projected like any other point.
                    HV = Déplace(Cercle1.PointAlpha(Cercle1.Alpha0), Matrice) 'coordonnées locales du point origine
                    Texte += "Origine" & vbCr
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                    HV = Déplace(Cercle1.PointAlpha(Cercle1.Alpha1), Matrice) 'coordonnées du point extrémité
                    Texte += "Extrémité" & vbCr
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr

                    'on sauvegarde les valeurs de l'arc et du cercle associé
                    Dim Cercle As Cercle 'le cercle associé à un arc de cercle, en fait un circle complet
                    ' MontageRapide gives the circle set up relative to Matrice; its Points(1) and
                    ' its Matrice are used below to express the arc's start angle in the drawing
                    ' plane.
                    Cercle = Cercle1.MontageRapide(Matrice)
                    'le cercle associé à l'arc de cercle
                    'Il est construit à partir du montage rapide,
                    'de façon à définir l'angle à l'origine
                    'pour la suite des calculs
                    Dim Arc As New Cercle(0, 2 * PI) 'l'arc associé au cercle d'origine
                    ' The temporary Arc takes only the mounted circle's Vecteur and Rayon; its
                    ' initial 0 to 2π range is overwritten on the next two lines.
                    Arc.Vecteur = Cercle.Vecteur
                    Arc.Rayon = Cercle.Rayon
                    ' Calling Arc with a point returns that point's angle on the arc, which
                    ' becomes the start angle shown as "Or".
                    Arc.Alpha0 = Arc(Cercle.Points(1)) 'angle du point pour l'arc
                    ' The sweep keeps its size but takes the sign of the mounted circle's
                    ' Matrice(2,2), so a circle seen from the other side runs backwards: Alpha0 =
                    ' π/2 with a sweep of π/2 gives Ex = π when the sign is +1 and Ex = 0 when it
                    ' is −1; if Matrice(2,2) is exactly 0, Math.Sign gives 0 and Ex equals Or.
                    Arc.Alpha1 = Arc.Alpha0 + (Cercle.Alpha1 - Cercle.Alpha0) * Sign(Cercle.Matrice(2, 2))
                    ' Radians are converted to degrees with up to two decimals, so π/2 prints as
                    ' "90°".
                    Texte += "Or = " & Format(Arc.Alpha0 * 180 / PI, "0.##°") & vbCr
                    Texte += "Ex = " & Format(Arc.Alpha1 * 180 / PI, "0.##°") & vbCr & vbCr
                End If
                ZoneTexte.Text = Texte
                ' The shared Cercle1 is left holding an empty full circle, not the inspected one.
                Cercle1 = New Cercle(0, 2 * PI) 'cercle vide
            Case "Vallevo.ModuleGéométrie+Bézier"
                Bézier1 = CType(Objet, Bézier)
                Texte = "COURBE DE BEZIER" & vbCr
                ' Réseau and Lieu are indexed from 1 to Count, so an empty collection just prints
                ' the header with 0 poles and no entries.
                Texte += "RESEAU : " & Bézier1.Réseau.Count & " pôles" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Réseau.Count 'les points sont des Coordonnées
                    Texte += "Pôle N° " & i & vbCr
                    HV = Déplace(CType(Bézier1.Réseau(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                Next i
                ' Lieu holds the computed points of the curve itself, as opposed to the control
                ' poles listed above.
                Texte += Bézier1.Lieu.Count & " points de la courbe" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "point N° " & i & vbCr
                    HV = Déplace(CType(Bézier1.Lieu(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                Next i
                Texte += "Longueur développée = " & Format(Bézier1.Longueur / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Bézier1 = New Bézier
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                CourbeLT1 = CType(Objet, CourbeLT)
                Texte = "COURBE " & CourbeLT1.Lieu.Count & " points" & vbCr & vbCr
                For i As Integer = 1 To CourbeLT1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "Point N° " & i & vbCr
                    HV = Déplace(CType(CourbeLT1.Lieu(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                Next i
                'les tangentes sont des Coordonnées
                Texte += "TANGENTES" & vbCr
                ' The loop runs to Tangentes0.Count and reads Tangentes1 with the same index, so
                ' both collections must have at least that many entries.
                For i As Integer = 1 To CourbeLT1.Tangentes0.Count
                    Texte += "Segment N° " & i & vbCr
                    Texte += "Tangente à l'origine " & vbCr
                    ' The tangents go through the same Déplace transform as positions and are
                    ' divided by Unité like lengths.
                    HV = Déplace(CType(CourbeLT1.Tangentes0(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Tangente à l'extrémité " & vbCr
                    HV = Déplace(CType(CourbeLT1.Tangentes1(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "V = " & Format(HV.Y / Unité, Présentation) & vbCr & vbCr
                Next i
                ' The developed length comes from the curve's own Longueur and is only converted
                ' to the display unit here.
                Texte += "Longueur développée = " & Format(CourbeLT1.Longueur / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                CourbeLT1 = New CourbeLT
            ' Dimensions, texts, zones and symbols hide the form's main menu because the 3D, paper
            ' and figure views have no case for them.
            Case "Vallevo.ModuleGéométrie+Cote"
                'cote: si c'est un point nommé, il faut aussi afficher la position du texte
                MainMenuStrip.Visible = False
                Cote1 = CType(Objet, Cote)
                ' Each branch shows the displayed value, then for length dimensions the value
                ' recomputed from the geometry and the unit; angular branches show only the
                ' displayed value.
                Select Case Cote1.Type
                ' For these three types the computed value is the straight distance between PointA
                ' and PointB.
                Case IdCote.absolue, IdCote.Abscisse, IdCote.ordonnée 'cote entre deux points: PointA-PointB
                    Texte = vbCr & "COTE: DISTANCE ENTRE DEUX POINTS" & vbCr
                    ' Text overrides the value; when it contains "absolu" only the part before
                    ' that word is shown, e.g. "25 absolu" gives InStr = 4 and Left keeps "25 ".
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        ' With no override text, the stored Valeur is converted with Unité and
                        ' formatted with the dimension's own Format.
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur / Unité, Cote1.Format)
                    End If

                    'valeur calculée
                    Texte += vbCr & "Valeur calculée:    " & Format(DistPP(Cote1.PointA.Coor, Cote1.PointB.Coor) / Unité, Cote1.Format & "####")
                    ' Appending "####" to the dimension's format lets the computed value show four
                    ' more decimals when the format ends with decimals, e.g. "0.##" becomes
                    ' "0.######", so rounding in the displayed value becomes visible.
                    Texte += vbCr & "(Unité de mesure : " & UnitéMesure & ")"
                ' For this type the computed value is the distance from PointA to the line
                ' DroiteA.
                Case IdCote.Rayon 'cote entre un point et une droite: PointA-DroiteB
                    Texte = vbCr & "COTE ENTRE UN POINT ET UNE DROITE" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur / Unité, Cote1.Format)
                    End If
                    'valeur calculée
                    Texte += vbCr & "Valeur calculée:    " & Format(DistPD(Cote1.PointA.Coor, Cote1.DroiteA) / Unité, Cote1.Format & "####")
                    Texte += vbCr & "(Unité de mesure : " & UnitéMesure & ")"
                ' The gap between the two parallel lines is measured as the distance from
                ' DroiteB's origin to DroiteA.
                Case TypeCote.CoteParallèle 'cote entre 2 droites parallèles
                    Texte = vbCr & "COTE ENTRE DEUX DROITES PARALLELES" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur / Unité, Cote1.Format)
                    End If
                    'valeur calculée
                    Texte += vbCr & "Valeur calculée:    " & Format(DistPD(Cote1.DroiteB.Origine.Coor, Cote1.DroiteA) / Unité, Cote1.Format & "####")
                    Texte += vbCr & "(Unité de mesure : " & UnitéMesure & ")"
                ' Angular dimensions format Valeur without dividing by Unité and show neither a
                ' computed value nor the unit line.
                Case TypeCote.CoteIntersection 'cote angulaire entre 2 droites
                    Texte = vbCr & "COTE ANGULAIRE ENTRE DEUX DROITES" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur, Cote1.Format)
                    End If
                Case 33 'cote de l'angle complémentaire
                    Texte = vbCr & "COTE DE L'ANGLE COMPLEMENTAIRE" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur, Cote1.Format)
                    End If
                ' The diameter is recomputed as twice the radius of the dimensioned circle.
                Case TypeCote.CoteRayonD 'cote de diamètre d'un cercle
                    Texte = vbCr & "COTE: DIAMETRE D'UN CERCLE" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur / Unité, Cote1.Format)
                    End If
                    'valeur calculée
                    Texte += vbCr & "Valeur calculée:    " & Format(Cote1.Cercle.Rayon * 2 / Unité, Cote1.Format & "####")
                    Texte += vbCr & "(Unité de mesure : " & UnitéMesure & ")"
                ' Here the computed value is the radius itself, with no doubling.
                Case TypeCote.CoteRayonA 'cote de rayon d'un cercle
                    Texte = vbCr & "COTE: RAYON D'UN ARC DE CERCLE" & vbCr
                    If Cote1.Text <> "" Then
                        'il y a une valeur particulière affichée
                        If InStr(Cote1.Text, "absolu") > 0 Then
                            'aucun affichage au format
                            Texte += vbCr & "Valeur absolue:    " & Strings.Left(Cote1.Text, InStr(Cote1.Text, "absolu") - 1)
                        Else 'valeur calculée et affichée selon le format entré
                            Texte += vbCr & "Texte affiché:    " & Cote1.Text
                        End If
                    Else 'valeur affichée selon le format de la cote
                        Texte += vbCr & "Valeur affichée:    " & Format(Cote1.Valeur / Unité, Cote1.Format)
                    End If
                    'valeur calculée
                    Texte += vbCr & "Valeur calculée:    " & Format(Cote1.Cercle.Rayon / Unité, Cote1.Format & "####")
                    Texte += vbCr & "(Unité de mesure : " & UnitéMesure & ")"
                End Select
                'Couleur
                Dim D As New Couleur(CType(Objet.Couleur, Color))
                Texte += vbCr & vbCr & " COULEUR : " & D.Nom & "    (" & Objet.Couleur.ToArgb & ")"
                Texte += vbCr & "Rouge = " & Objet.Couleur.R 'rouge
                Texte += "    Vert = " & Objet.Couleur.G 'vert
                Texte += "    Bleu = " & Objet.Couleur.B 'bleu
                'paramètres de la cote
                Texte = Texte & vbCr & vbCr & "Flèches : " & Cote1.TailleDesFlèches & " mm"
                Texte = Texte & vbCr & vbCr & "Police de caractères : " & Cote1.Police.Name.ToString
                Texte = Texte & vbCr & "Taille des caractères : " & Cote1.Police.Size
                'affichage des cotes sur le dessin-----
                Texte = Texte & vbCr & vbCr & "Position d'affichage : H = " & CStr(Math.Round(Cote1.PointTexte.Coor.X * Echelle)) _
                & " mm    V = " & CStr(Math.Round(Cote1.PointTexte.Coor.Y * Echelle)) & " mm"
                ' The text position is multiplied by Echelle and rounded to whole millimetres on
                ' paper; Math.Round rounds halves to even, so 12.5 becomes 12.
                ZoneTexte.Text = Texte
                ' Cote1 is reset to a fresh Cote once its sheet is built.
                Cote1 = New Cote
            Case "Vallevo.ModuleGéométrie+Texte"
                MainMenuStrip.Visible = False
                Texte1 = CType(Objet, Texte)
                ' Unlike the other cases this one appends to Texte instead of resetting it first.
                Texte += vbCr & "TEXTE" & vbCr
                Texte += vbCr & "Chaine de caractères : " & vbCr & Texte1.Chaine & vbCr
                ' The position is converted to paper millimetres with Echelle and rounded, like
                ' the dimension's text point.
                Texte += vbCr & "Position : H= " & CStr(Math.Round(Texte1.Position.X * Echelle)) & " mm" _
                & "   V= " & CStr(Math.Round(Texte1.Position.Y * Echelle)) & " mm"
                Dim D As New Couleur(CType(Objet.Couleur, Color))
                Texte += vbCr & vbCr & " COULEUR : " & D.Nom & "    (" & Objet.Couleur.ToArgb & ")"
                Texte += vbCr & "Rouge = " & Objet.Couleur.R 'rouge
                Texte += "    Vert = " & Objet.Couleur.G 'vert
                Texte += "    Bleu = " & Objet.Couleur.B 'bleu
                Texte += vbCr & vbCr & "Police de caractères : " & Texte1.Police.Name.ToString
                Texte += vbCr & "Taille des caractères : " & Texte1.Police.Size
                ' Alignment codes: 1 left, 0 centred, 2 right; any other value adds no alignment
                ' line.
                Select Case Texte1.Alignement
                    Case 1
                        Texte += vbCr & "Aligné à gauche"
                    Case 0
                        Texte += vbCr & "Alignement: Centré"
                    Case 2
                        Texte += vbCr & "Aligné à droite"
                End Select
                ZoneTexte.Text = Texte
                Texte1 = New Texte
            Case "Vallevo.ModuleGéométrie+Zone"
                MainMenuStrip.Visible = False
                Zone1 = CType(Objet, Zone)
                Texte = vbCr & "ZONE COLORIEE" & vbCr
                ' Only a Transparence of exactly 255 counts as opaque; every lower value,
                ' including 254, is reported as transparent.
                If Zone1.Transparence = 255 Then Texte += vbCr & "Opaque" _
                Else Texte += vbCr & "Transparente"
                Dim D As New Couleur(CType(Objet.Couleur, Color))
                Texte += vbCr & vbCr & " COULEUR : " & D.Nom & "    (" & Objet.Couleur.ToArgb & ")"
                Texte += vbCr & "Rouge = " & Objet.Couleur.R 'rouge
                Texte += "    Vert = " & Objet.Couleur.G 'vert
                Texte += "    Bleu = " & Objet.Couleur.B 'bleu
                ZoneTexte.Text = Texte
                Zone1 = New Zone

            ' The lines printed depend on the symbol's Nom, and the Ecritures collection is
            ' indexed from 1.
            Case "Vallevo.ModuleGéométrie+Symbole"
                MainMenuStrip.Visible = False
                Symbole1 = CType(Objet, Symbole)
                Texte = vbCr & "SYMBOLE" & vbCr
                Texte += vbCr & Symbole1.Nom & vbCr & vbCr
                ' A reference symbol shows its letter only when the first entry exists and is not
                ' empty.
                If Symbole1.Nom = "Référence" Then
                    If Symbole1.Ecritures.Count > 0 Then
                        If Symbole1.Ecritures(1).chaine <> "" Then Texte += vbCr & "Lettre " & Symbole1.Ecritures(1).Chaine & vbCr
                    End If
                ElseIf Symbole1.Nom = "Etat de surface" Or Symbole1.Nom = "Surface usinée" Or Symbole1.Nom = "Surface brute" Then
                    ' For the three surface symbols, entries 1 to 3 are read as function,
                    ' roughness and process, and empty entries are skipped.
                    If Symbole1.Ecritures(1).chaine <> "" Then Texte += "Fonction: " & Symbole1.Ecritures(1).Chaine & vbCr
                    If Symbole1.Ecritures(2).chaine <> "" Then Texte += "Rugosité: " & Symbole1.Ecritures(2).Chaine & vbCr
                    If Symbole1.Ecritures(3).chaine <> "" Then Texte += "Procédé: " & Symbole1.Ecritures(3).Chaine & vbCr
                Else
                    ' Other symbols read entry 1 as tolerance and entry 2 as reference, each only
                    ' if the collection has that many entries.
                    If Symbole1.Ecritures.Count > 0 Then Texte += vbCr & "Tolérence= " & Symbole1.Ecritures(1).Chaine & vbCr
                    If Symbole1.Ecritures.Count > 1 Then Texte += "Référence= " & Symbole1.Ecritures(2).Chaine & vbCr

                End If
                ' The position is scaled by Echelle and rounded like the other paper positions,
                ' but printed without a unit.
                Texte += vbCr & "Position:  H= " & CStr(Math.Round(Symbole1.Position.X * Echelle)) & "    V= " & CStr(Math.Round(Symbole1.Position.Y * Echelle)) & vbCr

                ZoneTexte.Text = Texte
                Symbole1 = New Symbole
        End Select

    End Sub

    ''' <summary>
    ''' Shows raw global X, Y and Z, divided by Unité, with no projection through Matrice, except
    ''' for the circle's direction cosines.
    ''' </summary>
    Private Sub Menu3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Menu3D.Click

        Menu2D.Enabled = True
        Menu3D.Enabled = False
        MenuPapier.Enabled = True
        MenuCouleur.Enabled = True
        MenuFigure.Enabled = True

        ' Only points, lines, circles, Bézier and LT curves have a 3D case; any other type leaves
        ' the text box unchanged.
        Select Case Objet.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D"
                Point1 = CType(Objet, Point3D)
                Texte = "POINT" & vbCr & vbCr
                Texte += "Coordonnées" & vbCr
                ' Example: with Unité = 1000 a point at X = 2500 prints "X = 2.5 m ".
                Texte += "X = " & Format(Point1.X / Unité, Présentation) & vbCr
                Texte += "Y = " & Format(Point1.Y / Unité, Présentation) & vbCr
                Texte += "Z = " & Format(Point1.Z / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Point1 = New Point3D(0, 0, 0)
            Case "Vallevo.ModuleGéométrie+Droite"
                Droite1 = CType(Objet, Droite)
                Texte = "DROITE" & vbCr & vbCr
                Texte += "Origine" & vbCr
                Texte += "X = " & Format(Droite1.Origine.X / Unité, Présentation) & vbCr
                Texte += "Y = " & Format(Droite1.Origine.Y / Unité, Présentation) & vbCr
                Texte += "Z = " & Format(Droite1.Origine.Z / Unité, Présentation) & vbCr & vbCr
                Texte += "Extrémité" & vbCr
                Texte += "X = " & Format(Droite1.Extrémité.X / Unité, Présentation) & vbCr
                Texte += "Y = " & Format(Droite1.Extrémité.Y / Unité, Présentation) & vbCr
                Texte += "Z = " & Format(Droite1.Extrémité.Z / Unité, Présentation) & vbCr & vbCr
                Texte += "Longueur = " & Format(DistPP(Droite1.Origine.Coor, Droite1.Extrémité.Coor) / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Droite1 = New Droite(0, 1)
            Case "Vallevo.ModuleGéométrie+Cercle"
                Cercle1 = CType(Objet, Cercle)
                Texte = "ELEMENT CIRCULAIRE" & vbCr & vbCr
                ' The circle's centre, origin and end below are all printed in global coordinates.
                HV = Déplace(Cercle1.Centre.Coor, Matrice) 'coordonnées locales
                Texte += "Centre" & vbCr
                Texte += "X = " & Format(Cercle1.Centre.X / Unité, Présentation) & vbCr
                Texte += "Y = " & Format(Cercle1.Centre.Y / Unité, Présentation) & vbCr
                Texte += "Z = " & Format(Cercle1.Centre.Z / Unité, Présentation) & vbCr & vbCr
                Texte += "Rayon = " & Format(Cercle1.Rayon / Unité, Présentation) & vbCr & vbCr
                ' The closed and arc test is the same full-turn rule as in the plane view.
                If Math.Abs(Cercle1.Alpha1 - Cercle1.Alpha0) >= 2 * Math.PI Then 'cercle entier
                    Texte += "Cercle fermé" & vbCr
                Else
                    Texte += "Arc de cercle" & vbCr
                    ' Here the arc ends are printed straight from PointAlpha, without the Déplace
                    ' step used in the plane view.
                    HV = Cercle1.PointAlpha(Cercle1.Alpha0) 'coordonnées absolues
                    Texte += "Origine" & vbCr
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr
                    HV = Cercle1.PointAlpha(Cercle1.Alpha1) 'coordonnées absolues
                    Texte += "Extrémité" & vbCr
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr

                    ' The angle is the absolute sweep in degrees, so the direction of travel is
                    ' lost: Alpha0 = 1, Alpha1 = −0.5707963 gives "90°".
                    Texte += "Angle = " & Format(Math.Abs(Cercle1.Alpha1 - Cercle1.Alpha0) * 180 / PI, "0.##°") & vbCr & vbCr
                End If
                ' The direction cosines are the third column of Matrice, printed with up to six
                ' decimals and no unit conversion.
                Texte += "Cosinus directeurs" & vbCr
                Texte += " X = " & Format(Matrice(0, 2), "0.######") & vbCr
                Texte += " Y = " & Format(Matrice(1, 2), "0.######") & vbCr
                Texte += " Z = " & Format(Matrice(2, 2), "0.######") & vbCr

                ZoneTexte.Text = Texte
                Cercle1 = New Cercle(0, 2 * PI) 'cercle vide
            Case "Vallevo.ModuleGéométrie+Bézier"
                Bézier1 = CType(Objet, Bézier)
                Texte = "COURBE DE BEZIER" & vbCr
                Texte += "RESEAU : " & Bézier1.Réseau.Count & " pôles" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Réseau.Count 'les points sont des Coordonnées
                    Texte += "Pôle N° " & i & vbCr
                    ' Poles and curve points are cast to Coordonnées and printed as stored, with
                    ' all three axes.
                    HV = CType(Bézier1.Réseau(i), Coordonnées)
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr
                Next i
                Texte += Bézier1.Lieu.Count & " points de la courbe" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "point N° " & i & vbCr
                    HV = CType(Bézier1.Lieu(i), Coordonnées)
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr
                Next i
                Texte += "Longueur développée = " & Format(Bézier1.Longueur / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                Bézier1 = New Bézier
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                CourbeLT1 = CType(Objet, CourbeLT)
                Texte = "COURBE " & CourbeLT1.Lieu.Count & " points" & vbCr & vbCr
                For i As Integer = 1 To CourbeLT1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "Point N° " & i & vbCr
                    HV = CType(CourbeLT1.Lieu(i), Coordonnées)
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr
                Next i
                'les tangentes sont des Coordonnées
                Texte += "TANGENTES" & vbCr
                ' As in the plane view, Tangentes1 is read with the indices of Tangentes0.
                For i As Integer = 1 To CourbeLT1.Tangentes0.Count
                    Texte += "Segment N° " & i & vbCr
                    Texte += "Tangente à l'origine " & vbCr
                    HV = CType(CourbeLT1.Tangentes0(i), Coordonnées)
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr
                    Texte += "Tangente à l'extrémité " & vbCr
                    HV = CType(CourbeLT1.Tangentes1(i), Coordonnées)
                    Texte += "X = " & Format(HV.X / Unité, Présentation) & vbCr
                    Texte += "Y = " & Format(HV.Y / Unité, Présentation) & vbCr
                    Texte += "Z = " & Format(HV.Z / Unité, Présentation) & vbCr & vbCr
                Next i
                Texte += "Longueur développée = " & Format(CourbeLT1.Longueur / Unité, Présentation) & vbCr & vbCr
                ZoneTexte.Text = Texte
                CourbeLT1 = New CourbeLT
        End Select

    End Sub

    ''' <summary>
    ''' Gives sizes as measured on the printed sheet: plane coordinates and lengths are multiplied
    ''' by Echelle and always shown in millimetres, regardless of Unité.
    ''' </summary>
    Private Sub MenuPapier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuPapier.Click

        Menu2D.Enabled = True
        Menu3D.Enabled = True
        MenuPapier.Enabled = False
        MenuCouleur.Enabled = True
        MenuFigure.Enabled = True
        Dim TexteEchelle As String
        ' Scales of 1 or less print as a ratio, e.g. Echelle = 0.02 gives 1/0.02 = 50 and "1/50";
        ' larger scales print as a number such as "2.5".
        If Echelle <= 1 Then
            TexteEchelle = "1/" & CStr(Math.Round(1 / Echelle))
        Else
            TexteEchelle = Format(Echelle, "0.###")
        End If
        ' This header is assigned first and every case below appends to it.
        Texte = " Impression sur papier à l'échelle : " & TexteEchelle & vbCr
        Select Case Objet.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D"
                Point1 = CType(Objet, Point3D)
                Texte += "POINT" & vbCr & vbCr
                HV = Déplace(Point1.Coor, Matrice) 'coordonnées locales
                Texte += "Coordonnées" & vbCr
                ' Example: a plane H of 1500 with Echelle = 0.02 prints "H = 30 mm ".
                Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                ZoneTexte.Text = Texte
                Point1 = New Point3D(0, 0, 0)
            Case "Vallevo.ModuleGéométrie+Droite"
                Droite1 = CType(Objet, Droite)
                Texte += "DROITE" & vbCr & vbCr
                HV = Déplace(Droite1.Origine.Coor, Matrice) 'coordonnées locales du point origine
                Texte += "Origine" & vbCr
                Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                HV = Déplace(Droite1.Extrémité.Coor, Matrice) 'coordonnées locales du point extrémité
                Texte += "Extrémité" & vbCr
                Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                ' The length uses the global end points, like the plane view, but is scaled to
                ' paper millimetres.
                Texte += "Longueur = " & Format(DistPP(Droite1.Origine.Coor, Droite1.Extrémité.Coor) * Echelle, "0.## mm ") & vbCr & vbCr

                ' With no dash style the width decides: 1 is fine and EpaisseurTraitFort is thick;
                ' any other width prints no line-type text.
                If Droite1.Style Is Nothing Then
                    If Droite1.Largeur = 1 Then Texte += "Trait fin" & vbCr
                    If Droite1.Largeur = EpaisseurTraitFort Then Texte += "Trait fort" & vbCr
                Else
                    ' The dash array's size sets the type: four entries (UBound 3) mean dash-dot
                    ' and two (UBound 1) mean dotted; other sizes print nothing.
                    If UBound(Droite1.Style) = 3 Then 'trait mixte
                        Texte += "Trait mixte" & vbCr
                    ElseIf UBound(Droite1.Style) = 1 Then 'pointillé
                        Texte += "Pointillé" & vbCr
                    End If
                End If

                ZoneTexte.Text = Texte
                Droite1 = New Droite(0, 1) 'droite vide
            Case "Vallevo.ModuleGéométrie+Cercle"
                Cercle1 = CType(Objet, Cercle)
                Texte += "ELEMENT CIRCULAIRE" & vbCr & vbCr
                HV = Déplace(Cercle1.Centre.Coor, Matrice) 'coordonnées locales du centre
                Texte += "Centre" & vbCr
                Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                ' Radius and positions follow the same Echelle scaling; the closed and arc test
                ' repeats the full-turn rule.
                Texte += "Rayon = " & Format(Cercle1.Rayon * Echelle, "0.## mm ") & vbCr & vbCr
                If Math.Abs(Cercle1.Alpha1 - Cercle1.Alpha0) >= 2 * Math.PI Then 'cercle entier
                    Texte += "Cercle fermé" & vbCr
                Else
                    Texte += "Arc de cercle" & vbCr
                    HV = Déplace(Cercle1.PointAlpha(Cercle1.Alpha0), Matrice) 'coordonnées locales du point origine
                    Texte += "Origine" & vbCr
                    Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                    Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                    HV = Déplace(Cercle1.PointAlpha(Cercle1.Alpha1), Matrice) 'coordonnées locales du point extrémité
                    Texte += "Extrémité" & vbCr
                    Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                    Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                End If
                ' The line-type rule is the same as for straight lines.
                If Cercle1.Style Is Nothing Then
                    If Cercle1.Largeur = 1 Then Texte += "Trait fin" & vbCr
                    If Cercle1.Largeur = EpaisseurTraitFort Then Texte += "Trait fort" & vbCr
                Else
                    If UBound(Cercle1.Style) = 3 Then 'trait mixte
                        Texte += "Trait mixte" & vbCr
                    ElseIf UBound(Cercle1.Style) = 1 Then 'pointillé
                        Texte += "Pointillé" & vbCr
                    End If
                End If
                ZoneTexte.Text = Texte
                Cercle1 = New Cercle(0, 2 * PI) 'cercle vide
            Case "Vallevo.ModuleGéométrie+Bézier"
                Bézier1 = CType(Objet, Bézier)
                Texte += "COURBE DE BEZIER" & vbCr
                Texte += "RESEAU : " & Bézier1.Réseau.Count & " pôles" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Réseau.Count 'les points sont des Coordonnées
                    Texte += "Pôle N° " & i & vbCr
                    HV = Déplace(CType(Bézier1.Réseau(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                    Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                Next i
                Texte += Bézier1.Lieu.Count & " points de la courbe" & vbCr & vbCr
                For i As Integer = 1 To Bézier1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "point N° " & i & vbCr
                    HV = Déplace(CType(Bézier1.Lieu(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                    Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                Next i
                Texte += "Longueur développée = " & Format(Bézier1.Longueur * Echelle, "0.## mm ") & vbCr & vbCr
                If Bézier1.Style Is Nothing Then
                    If Bézier1.Largeur = 1 Then Texte += "Trait fin" & vbCr
                    If Bézier1.Largeur = EpaisseurTraitFort Then Texte += "Trait fort" & vbCr
                Else
                    If UBound(Bézier1.Style) = 3 Then 'trait mixte
                        Texte += "Trait mixte" & vbCr
                    ElseIf UBound(Bézier1.Style) = 1 Then 'pointillé
                        Texte += "Pointillé" & vbCr
                    End If
                End If
                ZoneTexte.Text = Texte
                Bézier1 = New Bézier
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                CourbeLT1 = CType(Objet, CourbeLT)
                ' The paper view of LT curves lists the points and length but no tangents.
                Texte += "COURBE " & CourbeLT1.Lieu.Count & " points" & vbCr & vbCr
                For i As Integer = 1 To CourbeLT1.Lieu.Count 'les points sont des Coordonnées
                    Texte += "Point N° " & i & vbCr
                    HV = Déplace(CType(CourbeLT1.Lieu(i), Coordonnées), Matrice)
                    Texte += "H = " & Format(HV.X * Echelle, "0.## mm ") & vbCr
                    Texte += "V = " & Format(HV.Y * Echelle, "0.## mm ") & vbCr & vbCr
                Next i
                ' The developed length is scaled by Echelle into paper millimetres.
                Texte += "Longueur développée = " & Format(CourbeLT1.Longueur * Echelle, "0.## mm ") & vbCr & vbCr
                If CourbeLT1.Style Is Nothing Then
                    If CourbeLT1.Largeur = 1 Then Texte += "Trait fin" & vbCr
                    If CourbeLT1.Largeur = EpaisseurTraitFort Then Texte += "Trait fort" & vbCr
                Else
                    If UBound(CourbeLT1.Style) = 3 Then 'trait mixte
                        Texte += "Trait mixte" & vbCr
                    ElseIf UBound(CourbeLT1.Style) = 1 Then 'pointillé
                        Texte += "Pointillé" & vbCr
                    End If
                End If
                ZoneTexte.Text = Texte
                CourbeLT1 = New CourbeLT
        End Select


    End Sub

    ''' <summary>
    ''' Works for any object type, because it reads only the late-bound Couleur of Objet and never
    ''' looks at the type name.
    ''' </summary>
    Private Sub MenuCouleur_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCouleur.Click

        ' The local Couleur wraps the object's Color to supply a readable name; the components
        ' below are read from Objet itself.
        Dim Couleur As New Couleur(CType(Objet.Couleur, Color))
        Menu2D.Enabled = True
        Menu3D.Enabled = True
        MenuPapier.Enabled = True
        MenuCouleur.Enabled = False
        MenuFigure.Enabled = True

        Texte = " COULEUR : " & Couleur.Nom
        Texte += vbCr & vbCr & "R = " & Objet.Couleur.R & vbCr
        Texte += "G = " & Objet.Couleur.G & vbCr
        Texte += "B = " & Objet.Couleur.B & vbCr & vbCr
        ' ToArgb packs alpha, red, green and blue into one signed integer, so opaque colours print
        ' as negative numbers.
        Texte += "Code : " & Objet.Couleur.ToArgb
        ZoneTexte.Text = Texte

    End Sub

    ''' <summary>
    ''' The texts break their lines with vbCr, which Mono's RichTextBox shows on one line.
    ''' </summary>
    Private Sub ZoneTexte_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoneTexte.TextChanged
        ' Setting Text raises this event again; the Contains test makes that second pass do
        ' nothing, since all vbCr are already gone.
        If ZoneTexte.Text.Contains(vbCr) Then ZoneTexte.Text = ZoneTexte.Text.Replace(vbCr, vbLf)
    End Sub

    ''' <summary>
    ''' Reports which figure the object belongs to, based on its Lien field.
    ''' </summary>
    Private Sub MenuFigure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFigure.Click

        Menu2D.Enabled = True
        Menu3D.Enabled = True
        MenuPapier.Enabled = True
        MenuCouleur.Enabled = True
        MenuFigure.Enabled = False

        Select Case Objet.GetType.ToString
            Case "Vallevo.ModuleGéométrie+Point3D"
                Point1 = CType(Objet, Point3D)
                ' A Lien of 0 means the object belongs to no figure; any other value is printed as
                ' the figure number.
                If Point1.Lien = 0 Then _
                    ZoneTexte.Text = " Ce point n'appartient à aucune figure" _
                Else ZoneTexte.Text = " Ce point appartient à la figure N° " & Point1.Lien & vbCr
                Point1 = New Point3D(0, 0, 0)
            Case "Vallevo.ModuleGéométrie+Droite"
                Droite1 = CType(Objet, Droite)
                If Droite1.Lien = 0 Then _
                    ZoneTexte.Text = " Cette droite n'appartient à aucune figure" _
                Else ZoneTexte.Text = " Cette droite appartient à la figure N° " & Droite1.Lien & vbCr
                Droite1 = New Droite(0, 1) 'Droite vide
            Case "Vallevo.ModuleGéométrie+Cercle"
                Cercle1 = CType(Objet, Cercle)
                If Cercle1.Lien = 0 Then _
                    ZoneTexte.Text = " Ce cercle n'appartient à aucune figure" _
                Else ZoneTexte.Text = " Ce cercle appartient à la figure N° " & Cercle1.Lien & vbCr

                ' Unlike the other views this resets Cercle1 with the parameterless constructor
                ' rather than the explicit 0 to 2π range.
                Cercle1 = New Cercle
            Case "Vallevo.ModuleGéométrie+Bézier"
                Bézier1 = CType(Objet, Bézier)
                If Bézier1.Lien = 0 Then
                    ZoneTexte.Text = " Cette courbe de Bézier n'appartient à aucune figure"
                Else
                    ZoneTexte.Text = " Cette courbe de Bézier appartient à la figure N° " & Bézier1.Lien & vbCr
                End If
                Bézier1 = New Bézier
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                CourbeLT1 = CType(Objet, CourbeLT)
                If CourbeLT1.Lien = 0 Then
                    ZoneTexte.Text = " Cette courbe n'appartient à aucune figure"
                Else
                    ZoneTexte.Text = " Cette courbe appartient à la figure N° " & CourbeLT1.Lien & vbCr
                End If
                CourbeLT1 = New CourbeLT
        End Select

    End Sub

End Class
