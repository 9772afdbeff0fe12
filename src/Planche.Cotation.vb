' Builds dimensions and text labels on the drawing form from successive clicks. Cotation is called
' once per click: while Cote1.Type is zero or negative, each call adds a picked point, line or
' circle to Cote1's slots and tries to infer the dimension type from which slots are filled. Once
' a type is set, later calls place the text point from the click and compute Cote1.Valeur, then
' switch Mode to "Ajuster une cote". The menu handlers change Cote1 and the shared form settings
' (OrientationCote, Police, FormatCote, TailleDesFlèches, Majuscule). Each then clears
' EntitésSélectionnées or trims it before redrawing with Voir. Ecriture and the text handlers do
' the same for Texte1, using the form-level Chaine as the raw string.
Option Explicit On

Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal

Partial Public Class Planche
    Inherits System.Windows.Forms.Form


#Region "Cotations"

    ' Note: Cote1.Type contient aussi toutes les informations sur la cote à créer

    Private Sub Cotation(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)

        ' Repère takes Chaine as the list of accepted kinds and leaves in it the kind actually
        ' picked, which the tests below dispatch on; Rep indexes Géométrie.
        Dim Chaine As String

        ' Selection phase: each call records one picked entity and returns before any placement
        ' code runs.
        If Cote1.Type <= 0 Then

            ' Sélection d'un objet de la géométrie existant
            ' ---------------------------------------------

            Chaine = "Point Origine Extrémité Droite Cercle Centre"

            ' Où receives the picked location, used below for Origine, Extrémité and Centre picks,
            ' which create a fresh point rather than referencing an existing one.
            Rep = Repère(Chaine, Où, Près, Sauf, Dans)

            ' Cas du Point, de l'Origine, de l'Extrémité, ou du Centre
            ' --------------------------------------------------------

            If Chaine = "Point" Or Chaine = "Origine" Or Chaine = "Extrémité" Or Chaine = "Centre" Then

                If Chaine = "Point" Then Point1 = CType(Géométrie(Rep), Point3D)
                If Chaine = "Origine" Or Chaine = "Extrémité" Or Chaine = "Centre" Then Point1 = New Point3D(Où)

                ' Points fill PointA first, then PointB, with the Visible flag marking a filled
                ' slot; the slot copy is moved through Dessin1.Matrice while Voir highlights the
                ' original.
                If Cote1.PointA.Visible = False Then
                    Cote1.PointA = New Point3D(Déplace(Point1.Coor, Dessin1.Matrice))
                    Cote1.PointA.Visible = True
                    Voir(Point1)

                ElseIf Cote1.PointB.Visible = False Then
                    Cote1.PointB = New Point3D(Déplace(Point1.Coor, Dessin1.Matrice))
                    Cote1.PointB.Visible = True
                    Voir(Point1)

                    ' The orientation choices are offered once two points exist; a third point
                    ' pick hides them again and stores nothing.
                    MnuCoteHorizontale.Visible = True
                    MnuCoteVerticale.Visible = True
                    MnuCoteOblique.Visible = True

                Else
                    MnuCoteHorizontale.Visible = False
                    MnuCoteVerticale.Visible = False
                    MnuCoteOblique.Visible = False

                End If

            End If

            ' Point1 is cleared so that a later Point pick does not reuse it.
            Point1 = Nothing

            ' Cas de la droite
            ' ----------------

            If Chaine = "Droite" Then

                ' Lines fill DroiteA then DroiteB; a third line pick is ignored.
                If Cote1.DroiteA.Visible = False Then
                    Cote1.DroiteA = CType(Monter(Géométrie(Rep), Dessin1.Matrice), Droite)
                    Cote1.DroiteA.Visible = True
                    Voir(Géométrie(Rep))

                ElseIf Cote1.DroiteB.Visible = False Then
                    Cote1.DroiteB = CType(Monter(Géométrie(Rep), Dessin1.Matrice), Droite)
                    Cote1.DroiteB.Visible = True
                    Voir(Géométrie(Rep))

                End If


            End If

            ' Cas du cercle
            ' -------------

            If Chaine = "Cercle" Then

                ' A circle always overwrites the single circle slot.
                Cote1.Cercle = CType(Monter(Géométrie(Rep), Dessin1.Matrice), Cercle)
                Cote1.Cercle.Visible = True
                Voir(Géométrie(Rep))

            End If

            ' DETECTION DU TYPE DE COTE
            ' -------------------------

            If Cote1.PointA.Visible = True And Cote1.PointB.Visible = True Then
                ' Cote horizontale ou verticale

                Cote1.Type = OrientationCote


            ElseIf Cote1.PointA.Visible = True And Cote1.DroiteA.Visible = True Then
                ' Cote entre un point et une droite

                Cote1.Type = IdCote.Rayon

            ElseIf Cote1.DroiteA.Visible = True And Cote1.DroiteB.Visible = True Then
                ' Cote entre deux droites (distance ou angle)

                Dim Vect1 As Vecteur = New Vecteur(Cote1.DroiteA.Pt0, Cote1.DroiteA.Pt1)
                Dim Vect2 As Vecteur = New Vecteur(Cote1.DroiteB.Pt0, Cote1.DroiteB.Pt1)

                ' A near-zero cross product means parallel directions. Example: lines along
                ' (1,0,0) and (2,0,0) give a zero vector, so a distance dimension; (1,0,0) and
                ' (0,1,0) give length 1, so an angle dimension.
                Dim Vect3 As Vecteur = ProdVect(Vect1, Vect2)

                If Vect3.Longueur < 0.000001 Then  ' cote de distance entre deux droites

                    Cote1.Type = TypeCote.CoteParallèle

                Else    ' cote d'angle

                    Cote1.Type = TypeCote.CoteIntersection

                End If

            ElseIf Cote1.Cercle.Visible Then


                ' A sweep between Alpha0 and Alpha1 at or above this threshold, just under 2π, is
                ' treated as a full circle and dimensioned by diameter; any smaller arc gets a
                ' radius.
                If Math.Abs(Cote1.Cercle.Alpha1 - Cote1.Cercle.Alpha0) >= 6.283185207179586 Then ' cote de diamètre d'un cercle

                    Cote1.Type = TypeCote.CoteRayonD

                Else    ' cote de rayon

                    Cote1.Type = TypeCote.CoteRayonA

                End If


            End If

            Exit Sub

        End If

        ' Définition du point texte de la cote
        ' ------------------------------------

        If Cote1.Type = IdCote.absolue Or Cote1.Type = IdCote.Abscisse Or Cote1.Type = IdCote.ordonnée Then  ' cote de distance entre deux points

            ' Placement phase: nothing changes unless Defpoint accepts the click given by H and V.
            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)

                ' PointCote.Visible marks that the first placement click has been handled; only
                ' that click snaps the text point, later clicks keep the raw H and V.
                If Cote1.PointCote.Visible = False Then

                    Cote1.PointCote.Visible = True

                    If Cote1.Type = IdCote.absolue Then    ' cote oblique

                        ' The sign of the Z component of AB × A→click tells which side of AB the
                        ' click lies on, and orients the perpendicular (-AB.Y, AB.X).
                        Dim Vecta As New Vecteur(Cote1.PointA, Cote1.PointB)
                        Dim Vectb As New Vecteur(Cote1.PointA, Cote1.PointTexte)
                        Dim Vectab As Vecteur = ProdVect(Vecta, Vectb)

                        Dim Vectbet As New Vecteur(0, 0, 0)

                        Vectbet.X = -Vecta.Y * Math.Sign(Vectab.Z)
                        Vectbet.Y = Vecta.X * Math.Sign(Vectab.Z)

                        Dim DD As New Droite(0, 1)

                        DD.Pt0 = Cote1.PointA.Coor
                        DD.Pt1 = Cote1.PointB.Coor

                        ' The offset length is the click's distance to line AB. Example: A(0,0),
                        ' B(10,0), click (3,4): cross Z is 40, perpendicular (0,10) scaled to 4
                        ' gives (0,4), so the text lands at midpoint (5,0) plus (0,4), that is
                        ' (5,4).
                        Vectbet.Longueur = DistPD(Cote1.PointTexte.Coor, DD)


                        Cote1.PointTexte.X = Vectbet.X + (DD.Pt0.X + DD.Pt1.X) / 2.0
                        Cote1.PointTexte.Y = Vectbet.Y + (DD.Pt0.Y + DD.Pt1.Y) / 2.0

                        Cote1.PointTexte.Z = Dessin1.Profondeur

                    ElseIf Cote1.Type = IdCote.Abscisse Then ' Cote horizontale

                        ' Horizontal: text X is centred between the points, Y keeps the clicked
                        ' height.
                        Cote1.PointTexte.X = (Cote1.PointA.X + Cote1.PointB.X) / 2


                    ElseIf Cote1.Type = IdCote.ordonnée Then ' Cote verticale

                        ' Vertical: text Y is centred, X keeps the clicked abscissa.
                        Cote1.PointTexte.Y = (Cote1.PointA.Y + Cote1.PointB.Y) / 2


                    End If

                End If


                ' A custom non-numeric text keeps its value frozen; an empty or numeric text lets
                ' the value follow the points.
                If Cote1.Text = "" Or IsNumeric(Cote1.Text) Then


                    If Cote1.Type = IdCote.absolue Then    ' cote oblique
                        Cote1.Valeur = DistPP(Cote1.PointA.Coor, Cote1.PointB.Coor)
                        Cote1.Format = FormatCote

                    ElseIf Cote1.Type = IdCote.Abscisse Then ' Cote horizontale

                        Cote1.Valeur = Math.Abs(Cote1.PointB.X - Cote1.PointA.X)
                        Cote1.Format = FormatCote


                    ElseIf Cote1.Type = IdCote.ordonnée Then ' Cote verticale

                        Cote1.Valeur = Math.Abs(Cote1.PointB.Y - Cote1.PointA.Y)
                        Cote1.Format = FormatCote


                    End If


                End If


            End If


        ElseIf Cote1.Type = IdCote.Rayon Then        ' cote entre un point et une droite
            ' Point to line: the value is the perpendicular distance from PointA to DroiteA,
            ' recomputed on each accepted click.
            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)

                Cote1.Valeur = DistPD(Cote1.PointA.Coor, Cote1.DroiteA)
                Cote1.Format = FormatCote

            End If

        ElseIf Cote1.Type = TypeCote.CoteParallèle Then        ' cote de distance entre deux droites
            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)

                ' The lines are parallel, so the distance from any one point of DroiteA, here Pt0,
                ' to DroiteB gives the gap.
                Cote1.Valeur = DistPD(Cote1.DroiteA.Pt0, Cote1.DroiteB)
                Cote1.Format = FormatCote


            End If

        ElseIf Cote1.Type = TypeCote.CoteIntersection Then        ' cote d'angle entre deux droites
            If Defpoint(X, Y, Z, H, V) = True Then

                ' The first click fixes PointCote, which selects the angle sector; later clicks
                ' only move the text.
                If Cote1.PointCote.Visible = False Then
                    Cote1.PointCote = New Point3D(H, V, Dessin1.Profondeur)
                    Cote1.PointCote.Visible = True

                    ' Drawing through the click a parallel to each line and meeting it with the
                    ' other line gives PA on DroiteB and PB on DroiteA. Po, PA, the click and PB
                    ' form a parallelogram, so Po→PA and Po→PB point into the sector containing
                    ' the click.
                    Dim Po As Coordonnées = IntersectionDroites2D(Cote1.DroiteA, Cote1.DroiteB)
                    Dim DroiteAP As Droite = DroitePara(Cote1.DroiteA, Cote1.PointCote)
                    Dim PA As Coordonnées = IntersectionDroites2D(DroiteAP, Cote1.DroiteB)
                    Dim DroiteBP As Droite = DroitePara(Cote1.DroiteB, Cote1.PointCote)
                    Dim PB As Coordonnées = IntersectionDroites2D(DroiteBP, Cote1.DroiteA)

                    Dim dirA As Vecteur = New Vecteur(Po, PA) : dirA.Longueur = 1.0
                    Dim dirB As Vecteur = New Vecteur(Po, PB) : dirB.Longueur = 1.0

                    ' The text is placed from Po along dirAB, at the same distance from Po as the
                    ' click.
                    Dim dirAB As Vecteur = New Vecteur(dirA, dirB) : dirAB.Longueur = DistPP(Po, Cote1.PointCote.Coor)

                    Cote1.PointTexte.X = Po.X + dirAB.X
                    Cote1.PointTexte.Y = Po.Y + dirAB.Y
                    Cote1.PointTexte.Z = Po.Z + dirAB.Z

                Else
                    Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)

                End If

                ' The angle is recomputed from PointCote on every accepted click with the same
                ' construction; Z is zeroed so only the drawing plane counts.
                Dim DroiteAP2 As Droite = DroitePara(Cote1.DroiteA, Cote1.PointCote)
                Dim PA2 As Coordonnées = IntersectionDroites2D(DroiteAP2, Cote1.DroiteB)
                Dim DroiteBP2 As Droite = DroitePara(Cote1.DroiteB, Cote1.PointCote)
                Dim PB2 As Coordonnées = IntersectionDroites2D(DroiteBP2, Cote1.DroiteA)
                Dim Po2 As Coordonnées = IntersectionDroites2D(Cote1.DroiteA, Cote1.DroiteB)

                Dim dirA2 As Vecteur = New Vecteur(New Point3D(Po2), New Point3D(PA2)) : dirA2.Z = 0.0
                Dim dirB2 As Vecteur = New Vecteur(New Point3D(Po2), New Point3D(PB2)) : dirB2.Z = 0.0

                ' Acos of the normalised dot product gives degrees from 0 to 180. Example: lines
                ' on the X and Y axes, click (2,3): PA = (0,3), PB = (2,0), dot product 0, so 90.
                Cote1.Valeur = 180.0 * Math.Acos(ProdScal(dirA2, dirB2) / (dirA2.Longueur * dirB2.Longueur)) / Math.PI
                Cote1.Format = FormatCote

            End If

        ElseIf Cote1.Type = 33 Then        ' cote d'angle complémentaire entre deux droites
            ' Type 33 only moves the text; its value was set to 360 minus the angle by
            ' MnuCoteComplément.
            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)

            End If

        ElseIf Cote1.Type = TypeCote.CoteRayonD Then        ' cote de diamètre d'un cercle

            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)
                ' A full circle is dimensioned by twice its radius.
                Cote1.Valeur = Cote1.Cercle.Rayon * 2.0 : Cote1.Format = FormatCote

            End If

        ElseIf Cote1.Type = TypeCote.CoteRayonA Then        ' cote de rayon d'un cercle

            If Defpoint(X, Y, Z, H, V) = True Then

                Cote1.PointTexte = New Point3D(H, V, Dessin1.Profondeur)
                Cote1.Valeur = Cote1.Cercle.Rayon : Cote1.Format = FormatCote

            End If


        End If

        If Cote1.Type > 0 Then

            ' The dimension picks up the current Tag, font and arrow size from the form before it
            ' is drawn.
            Cote1.Tag = Tag
            Cote1.Police = Police
            Cote1.TailleDesFlèches = TailleDesFlèches

            EntitésSélectionnées = New Collection()
            Voir(Cote1)
            ' The mode switch hands later clicks to the adjustment step.
            Mode = "Ajuster une cote"

        End If

    End Sub


    ''' <summary>
    ''' Changes the two-point dimension to vertical; OrientationCote is remembered for the next
    ''' two-point dimension. The text point is not recomputed here.
    ''' </summary>
    Private Sub MnuCoteVerticale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCoteVerticale.Click
        OrientationCote = IdCote.ordonnée
        Cote1.Type = IdCote.ordonnée
        Cote1.Valeur = Math.Abs(Cote1.PointB.Y - Cote1.PointA.Y)

        If EntitésSélectionnées.Count > 0 Then

            ' Collection is 1-based, so Item(Count) is the last entry; a trailing Cote entry is
            ' dropped before Voir redraws Cote1.
            If EntitésSélectionnées.Item(EntitésSélectionnées.Count).GetType.ToString = "Vallevo.ModuleGéométrie+Cote" Then
                EntitésSélectionnées.Remove(EntitésSélectionnées.Count)
            End If

        End If

        Voir(Cote1)

    End Sub

    ''' <summary>
    ''' Same as the vertical handler, measuring the X difference instead.
    ''' </summary>
    Private Sub MnuCoteHorizontale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCoteHorizontale.Click
        OrientationCote = IdCote.Abscisse
        Cote1.Type = IdCote.Abscisse
        Cote1.Valeur = Math.Abs(Cote1.PointB.X - Cote1.PointA.X)

        If EntitésSélectionnées.Count > 0 Then

            If EntitésSélectionnées.Item(EntitésSélectionnées.Count).GetType.ToString = "Vallevo.ModuleGéométrie+Cote" Then
                EntitésSélectionnées.Remove(EntitésSélectionnées.Count)
            End If

        End If

        Voir(Cote1)
    End Sub

    ''' <summary>
    ''' Same as the other orientation handlers, measuring the true distance from A to B.
    ''' </summary>
    Private Sub MnuCoteOblique_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCoteOblique.Click
        OrientationCote = IdCote.absolue
        Cote1.Type = IdCote.absolue
        Cote1.Valeur = DistPP(Cote1.PointA.Coor, Cote1.PointB.Coor)

        If EntitésSélectionnées.Count > 0 Then

            If EntitésSélectionnées.Item(EntitésSélectionnées.Count).GetType.ToString = "Vallevo.ModuleGéométrie+Cote" Then
                EntitésSélectionnées.Remove(EntitésSélectionnées.Count)
            End If

        End If

        Voir(Cote1)

    End Sub

    Private Sub MnuCotePolice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCotePolice.Click

        AfficheInfoBulle("Editer une cote: Police de caractères")
        HelpProvider1.SetHelpKeyword(Me, "Police de caractères (Editer une cote)")


        FontDialog1.Font = Police

        ' The font is read back whatever button closes the dialog.
        FontDialog1.ShowDialog()
        Police = FontDialog1.Font

        Cote1.Police = Police
        ' Clearing the selection lets Voir redraw Cote1 with the new font.
        EntitésSélectionnées = New Collection()
        Voir(Cote1)

    End Sub

    Private Sub MnuCoteDécimales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCoteDécimales.Click

        AfficheInfoBulle("Editer une cote: Nombre de décimales")
        HelpProvider1.SetHelpKeyword(Me, "Nombre de décimales (Editer une cote)")

        Dim D As Integer
        Dim EditeurDécimales As New EditeurNombre()

        ' FormatCote has the form "0." followed by one # per decimal, so its length minus 2 is the
        ' count: "0.###" gives 3.
        EditeurDécimales.Compteur.Value = FormatCote.Length - 2
        EditeurDécimales.Text = "COTATION"
        EditeurDécimales.Texte.Text = "Nombre de décimales par défaut"

        If EditeurDécimales.ShowDialog() = Windows.Forms.DialogResult.OK Then
            D = CInt(EditeurDécimales.Compteur.Value)

            ' Rebuilding the format: D = 2 gives "0.##", D = 0 gives "0.".
            FormatCote = "0."
            For I As Integer = 1 To D
                FormatCote = FormatCote & "#"
            Next I
            ' Clearing the text makes the dimension show its number in the new format.
            Cote1.Text = ""
            Cote1.Format = FormatCote
            EntitésSélectionnées = New Collection()
            Voir(Cote1)
        End If

        EditeurDécimales.Dispose()

    End Sub

    Private Sub MnuCoteFlèches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCoteFlèches.Click

        AfficheInfoBulle("Editer une cote: Taille des flèches")
        HelpProvider1.SetHelpKeyword(Me, "Taille des flèches")

        Dim EditeurTaille As New EditeurValeur()

        EditeurTaille.Nombre = TailleDesFlèches
        EditeurTaille.Text = "FLECHES"
        EditeurTaille.Cellule.Text = Format(TailleDesFlèches, "0")

        ' Only values between -0.5 and 255.5 are accepted, so the rounding by CByte stays within
        ' 0..255; 255.4 gives 255.
        If EditeurTaille.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso EditeurTaille.Nombre > -0.5 AndAlso EditeurTaille.Nombre < 255.5 Then
            TailleDesFlèches = CByte(EditeurTaille.Nombre)

            Cote1.TailleDesFlèches = TailleDesFlèches
            EntitésSélectionnées = New Collection()
            Voir(Cote1)
        End If

        EditeurTaille.Dispose()

    End Sub


    Private Sub MnuCoteTexte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCoteTexte.Click

        AfficheInfoBulle("Texte de la cote")

        ' The help keyword depends on whether a dimension is being created or edited.
        If Mode = "Cote" Then HelpProvider1.SetHelpKeyword(Me, "Texte de cote")
        If Mode = "Editer cote" Then HelpProvider1.SetHelpKeyword(Me, "Texte d' une cote (Modifier)")

        Dim EditeurTexte As New EditeurTexteCote()
        If Mode = "Cote" Then EditeurTexte.HelpProvider1.SetHelpKeyword(EditeurTexte, "Texte de cote")
        If Mode = "Editer cote" Then EditeurTexte.HelpProvider1.SetHelpKeyword(EditeurTexte, "Texte d' une cote (Modifier)")

        ' The edit box starts with the current value in the current format, whatever the existing
        ' text is.
        EditeurTexte.TextBox1.Text = Format(Cote1.Valeur, FormatCote)

        ' The style option is inferred from markers in the existing text: "absolu", then a "( … )"
        ' pair, then a "= … =" pair, otherwise normal.
        If InStr(Cote1.Text, "absolu", CompareMethod.Binary) > 0 Then
            EditeurTexte.OPtionAbsolue.Checked = True

        ElseIf InStr(Cote1.Text, "( ", CompareMethod.Binary) > 0 And InStr(Cote1.Text, " )", CompareMethod.Binary) > 0 Then
            EditeurTexte.OptionPourInfo.Checked = True

        ElseIf InStr(Cote1.Text, "= ", CompareMethod.Binary) > 0 And InStr(Cote1.Text, " =", CompareMethod.Binary) > 0 Then
            EditeurTexte.OptionSymétrique.Checked = True

        Else
            EditeurTexte.OptionNormale.Checked = True
        End If

        If EditeurTexte.ShowDialog() = DialogResult.OK Then
            ' Cote1.Text changes only when the dialog closes with OK.
            Cote1.Text = EditeurTexte.TextBox1.Text
        End If

        If Cote1.Text Is Nothing Then EditeurTexte.Dispose() : Exit Sub
        ' Double quotes become two single quotes, and dots become commas.
        Cote1.Text = Cote1.Text.Replace(Chr(34), "''")
        Cote1.Text = Cote1.Text.Replace(".", ",")

        ' Numeric input is taken as a new value scaled by Unité, and the text is cleared so the
        ' formatted number shows instead of a fixed string.
        If IsNumeric(Cote1.Text) Then
            Cote1.Valeur = Numcara(Cote1.Text) * Unité
            Cote1.Text = ""
        End If

        EntitésSélectionnées = New Collection()
        Voir(Cote1)

        EditeurTexte.Dispose()

    End Sub

    Private Sub MenuCotes_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCotes.Popup

        ' Only the two orientations other than the current one are enabled.
        Select Case OrientationCote
            Case IdCote.absolue
                MnuCoteOblique.Enabled = False
                MnuCoteHorizontale.Enabled = True
                MnuCoteVerticale.Enabled = True

            Case IdCote.Abscisse
                MnuCoteOblique.Enabled = True
                MnuCoteHorizontale.Enabled = False
                MnuCoteVerticale.Enabled = True
            Case IdCote.ordonnée
                MnuCoteOblique.Enabled = True
                MnuCoteHorizontale.Enabled = True
                MnuCoteVerticale.Enabled = False

        End Select

        ' The complement entry appears only for angle dimensions, in either state.
        If Cote1.Type = TypeCote.CoteIntersection Or Cote1.Type = 33 Then
            MnuCoteComplément.Visible = True
        Else
            MnuCoteComplément.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Toggles between the angle and type 33, which share geometry.
    ''' </summary>
    Private Sub MnuCoteComplément_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCoteComplément.Click

        If Cote1.Type = TypeCote.CoteIntersection Then
            Cote1.Type = 33
        ElseIf Cote1.Type = 33 Then
            Cote1.Type = TypeCote.CoteIntersection
        End If

        ' Each toggle maps the value to 360 minus itself: 60 becomes 300, and a second toggle
        ' restores 60.
        Cote1.Valeur = 360 - Cote1.Valeur

        EntitésSélectionnées = New Collection()
        Voir(Cote1)

    End Sub


#End Region


#Region "Ecriture de texte"

    ''' <summary>
    ''' Places Texte1 at the accepted click; the string is asked for only while it is empty, so
    ''' later clicks just move it.
    ''' </summary>
    Private Sub Ecriture(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)

        If Defpoint(X, Y, Z, H, V) = True Then

            If Texte1.Chaine = "" Then
                ' Chaine is the form-level field; the raw input is kept there so the case toggle
                ' can rebuild Texte1.Chaine from it later.
                Chaine = InputBox("Chaine de caractères à écrire", "TEXTE", Texte1.Chaine)
                If Majuscule Then
                    Texte1.Chaine = UCase(Chaine)
                Else
                    Texte1.Chaine = Chaine
                End If
                Texte1.Chaine = Texte1.Chaine.Replace(Chr(34), "''")
            End If

            ' An empty string after the prompt stops placement and leaves Mode unchanged.
            If Texte1.Chaine = "" Then Exit Sub

            Texte1.Position = New Coordonnées(H, V, Dessin1.Profondeur)

            Texte1.Tag = Tag
            Texte1.Police = Police
            ' Tag, font and alignment are copied from the current form settings at each placement.
            Texte1.Alignement = CByte(Alignement)

            EntitésSélectionnées = New Collection()
            Voir(Texte1)

            ' The mode switch hands later clicks to the text adjustment step.
            Mode = "Ajuster un texte"

        End If

    End Sub

    Private Sub MnuTextePolice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTextePolice.Click

        AfficheInfoBulle("Editer un texte: Police de caractères")
        HelpProvider1.SetHelpKeyword(Me, "Police de caractères (Editer un texte)")


        FontDialog1.Font = Police

        FontDialog1.ShowDialog()
        Police = FontDialog1.Font

        Texte1.Police = Police
        EntitésSélectionnées = New Collection()
        Voir(Texte1)

    End Sub

    ''' <summary>
    ''' The menu label names the action the click will perform, the opposite of the current state.
    ''' </summary>
    Private Sub MenuTexte_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTexte.Popup

        If Majuscule Then
            MnuTexteMajuscules.Text = "Accepter les minuscules"
        Else
            MnuTexteMajuscules.Text = "Imposer les MAJUSCULES"
        End If

    End Sub

    Private Sub MnuTexteMajuscules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuTexteMajuscules.Click
        AfficheInfoBulle("Editer un texte: Minuscule/Majuscule")
        HelpProvider1.SetHelpKeyword(Me, "Minuscules (Editer un texte)")


        ' Flipping the flag rebuilds the displayed string from the raw Chaine, so the original
        ' lowercase letters come back when uppercase is turned off.
        Majuscule = Not Majuscule

        If Majuscule Then
            Texte1.Chaine = UCase(Chaine)
        Else
            Texte1.Chaine = Chaine
        End If

        EntitésSélectionnées = New Collection()
        Voir(Texte1)

    End Sub

#End Region


End Class
