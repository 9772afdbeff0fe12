' Turns key presses on the QuatreVues form into modelling actions through the single KeyDown
' handler, which branches on the key and, for Enter, on the current Mode string. Escape abandons
' the construction in progress and, when nothing is selected, steps Géométrie back to the previous
' snapshot kept in Traçabilité. Enter validates the pending construction, edit, hide, recall,
' delete or move, then calls PetitPoucet. The zoom, arrow and X/Y/Z keys change Echelle or Focal
' and re-centre or re-orient every Vue. After any key the handler clears the ValidX/ValidY/ValidZ
' flags, saves the Shift state and rebuilds the Dans and Effacés index lists from Géométrie.
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.ControlChars
Imports VB = Microsoft.VisualBasic
Imports Transformation = System.Drawing.Drawing2D.Matrix
Imports System.Math
Imports System.Object
Imports System.Security.Permissions
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.HelpProvider
Imports System.Drawing.Color
Imports System.Drawing

Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every key on the form; the shared tail after the Select always runs, so even
    ''' unhandled keys reset the axis flags and refresh Dans and Effacés.
    ''' </summary>
    Private Sub QuatreVues_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Me.KeyDown
        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.Escape '##############
                ' Escape also points the help keyword back at the general topic, whatever mode was
                ' active.
                HelpProvider1.SetHelpKeyword(Me, "MiCôSurf Modeleur 3D")
                'annulation de la dernière construction
                If Traçabilité.Count > 1 And EntitésSélectionnées.Count = 0 Then
                    ' Undo: with three snapshots, the third is dropped and the second becomes the
                    ' model. The Count > 1 test always leaves at least one snapshot to restore
                    ' from.
                    Traçabilité.Remove(Traçabilité.Count)
                    ' Géométrie gets a fresh collection filled item by item, so adding to or
                    ' removing from it later does not change the membership of the snapshot
                    ' collection it was copied from.
                    Géométrie = New Microsoft.VisualBasic.Collection()
                    Dim modèle As Microsoft.VisualBasic.Collection = Traçabilité(Traçabilité.Count)
                    Dim límite As Integer = modèle.Count
                    For i As Integer = 1 To límite
                        Géométrie.Add(modèle(i))
                    Next
                End If
                ' Every construction builder goes back to an empty state, so the next click starts
                ' a new construction instead of extending the abandoned one.
                Point1 = Nothing
                Point2 = Nothing
                Point3 = Nothing
                ' Droite1 and Cercle1 are rebuilt with the same arguments used after their edit
                ' modes commit, (0, 1) and (0, 2π).
                Droite1 = New Droite(0, 1)
                Cercle1 = New Cercle(0, 2 * PI)
                Bézier1 = New Bézier(0, 1)
                SurfaceBézier1 = New SurfaceBézier(New Collection)
                Surface1 = New Surface(New Collection)
                CourbeLT1 = New CourbeLT(New Collection)
                Plan1 = Nothing
                ' Sauf and the selection are emptied before the refresh, so the redraw shows no
                ' highlighted entities.
                Sauf = New Microsoft.VisualBasic.Collection
                EntitésSélectionnées = New Microsoft.VisualBasic.Collection
                Me.Refresh()
                ' The axis flags are cleared here and again in the shared tail. Clearing them
                ' before the mode test keeps this branch self-contained.
                ValidX = False
                validY = False
                validZ = False
                ' Any edit sub-mode and either point-replacement mode fall back to plain "Editer"
                ' with no context menu. Construction modes keep their Mode and only lose their
                ' partial input.
                If InStr(Mode, "Editer") > 0 Or Mode = "Remplacer Point Courbe MiCôSurf" Or Mode = "Remplacer Point Courbe Bézier" Then
                    Mode = "Editer"
                    Me.ContextMenu = Nothing
                End If

            Case System.Windows.Forms.Keys.Enter '##############
                ' The wait cursor covers all the Enter work and is put back to the default after
                ' the final Refresh.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                HelpProvider1.SetHelpKeyword(Me, "MiCôSurf Modeleur 3D")
                Select Case Mode
                    ' Each construction handler is called with Nothing and zero coordinates rather
                    ' than a picked point, letting it complete from the state it has already
                    ' collected.
                    Case "Point pointage" : PointPointage(Nothing, 0, 0, 0)
                    Case "Droite 2 points" : Droite2Points(Nothing, 0, 0, 0)
                    Case "Droite parallèle" : DroiteParallèle(Nothing, 0, 0, 0)
                    Case "Droite perpendiculaire" : DroitePerpendiculaire(Nothing, 0, 0, 0)
                    Case "Cercle Axe+Point" : CercleAxePoint(Nothing, 0, 0, 0)
                    Case "Cercle 3 Points" : Cercle3Points(Nothing, 0, 0, 0)
                    Case "Plan 3 points" : Plan3Points(Nothing, 0, 0, 0)
                    Case "Plan parallèle" : PlanParallèle(Nothing, 0, 0, 0)
                    Case "Plan (Point & droite)" : PlanPointDroite(Nothing, 0, 0, 0)
                    Case "Editer Origine Droite" : EditerOrigineDroite(Nothing, 0, 0, 0)
                    Case "Editer Extrémité Droite" : EditerExtrémitéDroite(Nothing, 0, 0, 0)
                    Case "Editer centre" : EditerCentre(Nothing, 0, 0, 0)
                    Case "Remplacer Point Courbe MiCôSurf" : RemplacerPointCourbeMiCo(Nothing, 0, 0, 0)
                    Case "Remplacer Point Courbe Bézier" : RemplacerPointCourbeBézier(Nothing, 0, 0, 0)
                    Case "Courbe hélice" : CourbeHélice(Nothing, 0, 0, 0)
                    Case "Déplacement Translation" : DéplacementTranslation(Nothing, 0, 0, 0)
                    Case "Déplacement Homothétie" : DéplacementHomothétie(Nothing, 0, 0, 0)
                    Case "Courbe de Bézier"
                        ' Enter finishes the Bézier curve only when no axis value is pending;
                        ' otherwise it is passed to CourbeBézier to consume that value.
                        If Not ValidX And Not ValidY And Not ValidZ Then
                            ' If Valider fails the builder is kept, so the user can add more
                            ' points and press Enter again.
                            If Bézier1.Valider Then
                                Bézier1.Visible = True
                                Géométrie.Add(Bézier1)
                                PetitPoucet()
                                ' A committed curve is handed to Géométrie and a new empty builder
                                ' replaces it, so later edits cannot alter the stored curve
                                ' through Bézier1.
                                Bézier1 = New Bézier(New Collection)
                            Else
                                MsgBox("Le réseau d'une courbe de Bezier doit avoir plusieurs points", MsgBoxStyle.Information, "ATTENTION")
                            End If
                        Else : CourbeBézier(Nothing, 0, 0, 0)
                        End If
                    Case "Carreau de Bézier"
                        ' The patch is checked with Valider(-1, -1). On success the construction
                        ' aids are cleared before PetitPoucet runs.
                        If SurfaceBézier1.Valider(-1, -1) Then
                            SurfaceBézier1.Visible = True
                            Géométrie.Add(SurfaceBézier1)
                            EffacerConstruction()
                            PetitPoucet()
                            SurfaceBézier1 = New SurfaceBézier(New Collection)
                        Else
                            MsgBox("Un carreau de Bézier doit avoir plusieurs directrices", MsgBoxStyle.Information, "ATTENTION")
                        End If
                    Case "Surface MiCô"
                        ' Same sequence as the Bézier patch: validate, show, store, clear the
                        ' construction, call PetitPoucet, then start a new empty builder.
                        If Surface1.Valider Then
                            Surface1.Visible = True
                            Géométrie.Add(Surface1)
                            EffacerConstruction()
                            PetitPoucet()
                            Surface1 = New Surface(New Collection)
                        Else : MsgBox("Erreur lors de la création de surface", MsgBoxStyle.Information, "ATTENTION")
                        End If
                    Case "Courbe MiCô"
                        ' Same rule as the Bézier curve: any pending ValidX, ValidY or ValidZ
                        ' sends Enter to CourbeDalrator instead of finishing the curve.
                        If Not ValidX And Not ValidY And Not ValidZ Then
                            ' Tangenter must succeed before Valider is called. A failed check
                            ' keeps the pending curve so its points can be corrected.
                            If CourbeLT1.Tangenter(Nothing) Then
                                CourbeLT1.Valider()
                                CourbeLT1.Visible = True
                                Géométrie.Add(CourbeLT1)
                                PetitPoucet()
                                CourbeLT1 = New CourbeLT(New Collection)
                            Else
                                MsgBox("Le lieu des points de passage n'est pas valide", MsgBoxStyle.Information, "ATTENTION")
                            End If
                        Else : CourbeDalrator(Nothing, 0, 0, 0)
                        End If
                    Case "Editer Courbe MiCô"
                        ' The edited curve replaces the original in place: the item at Iédit is
                        ' removed and the builder is inserted before what now occupies that index,
                        ' so other entities keep their positions.
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Mode = "Editer"
                        Me.ContextMenu = Nothing
                        AfficheInfoBulle("Sélectionner un élément géométrique à modifier" & Chr(13) & "Droite Cercle Courbe")
                        PetitPoucet()
                        CourbeLT1 = New CourbeLT(New Collection)
                    Case "Editer Courbe Bézier"
                        ' Same in-place replacement as the edited MiCô curve. The builder is reset
                        ' with (0, 1), unlike the New Collection form used after a new Bézier
                        ' curve.
                        Bézier1.Visible = True
                        Bézier1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Bézier1, , Iédit)
                        Mode = "Editer"
                        Me.ContextMenu = Nothing
                        AfficheInfoBulle("Sélectionner un élément géométrique à modifier" & Chr(13) & "Droite Cercle Courbe")
                        PetitPoucet()
                        Bézier1 = New Bézier(0, 1)
                    Case "Editer Droite"
                        ' The edited line goes back at index Iédit, then the editor returns to
                        ' plain "Editer" and prompts for the next entity.
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Droite1, , Iédit)
                        Mode = "Editer"
                        Me.ContextMenu = Nothing
                        AfficheInfoBulle("Sélectionner un élément géométrique à modifier" & Chr(13) & "Droite Cercle Courbe")
                        PetitPoucet()
                        Droite1 = New Droite(0, 1)
                    Case "Editer Cercle"
                        ' Same in-place replacement for a circle, with Cercle1 reset to the (0,
                        ' 2π) form afterwards.
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(Cercle1, , Iédit)
                        Mode = "Editer"
                        Me.ContextMenu = Nothing
                        AfficheInfoBulle("Sélectionner un élément géométrique à modifier" & Chr(13) & "Droite Cercle Courbe")
                        PetitPoucet()
                        Cercle1 = New Cercle(0, 2 * PI)
                    Case "Effacer"
                        ' Hide pass: the loop walks the collection by index, and each entity whose
                        ' French label appears in Entités is hidden without changing the item
                        ' count.
                        Dim límite = Géométrie.Count
                        Dim Type As String
                        For i = 1 To límite
                            Dim objet = Géométrie(i)
                            ' The runtime type name has the nested form
                            ' "Vallevo.ModuleGéométrie+Droite"; it is mapped to the label used in
                            ' Entités. An unmapped type keeps its full name and so normally
                            ' matches nothing.
                            Type = objet.GetType.ToString
                            If Type = "Vallevo.ModuleGéométrie+Point3D" Then Type = "Point"
                            If Type = "Vallevo.ModuleGéométrie+Droite" Then Type = "Droite"
                            If Type = "Vallevo.ModuleGéométrie+Cercle" Then Type = "Cercle"
                            If Type = "Vallevo.ModuleGéométrie+Bézier" Then Type = "Courbe de Bézier"
                            If Type = "Vallevo.ModuleGéométrie+CourbeLT" Then Type = "Courbe MiCô"
                            If Type = "Vallevo.ModuleGéométrie+SurfaceBézier" Then Type = "Surface Bézier"
                            If Type = "Vallevo.ModuleGéométrie+Surface" Then Type = "Surface MiCô"
                            If Type = "Vallevo.ModuleGéométrie+Plan" Then Type = "Plan"
                            ' The test is a substring search, so a label matches wherever it
                            ' appears inside Entités, whatever the separator.
                            If InStr(Entités, Type) > 0 Then
                                objet.Visible = False
                                ' Removing item i and inserting before the item that moved into
                                ' slot i stores the object back at index i. When i was the last
                                ' item, the insert index would be past the end, so Add appends
                                ' instead.
                                Géométrie.Remove(i)
                                If i > Géométrie.Count Then
                                    Géométrie.Add(objet)
                                Else
                                    Géométrie.Add(objet, , i)
                                End If
                            End If
                        Next i
                        PetitPoucet()
                    Case "Rappeler"
                        ' Recall pass: identical to the hide pass except that matching entities
                        ' are made visible again.
                        Dim límite = Géométrie.Count
                        Dim Type As String
                        For i = 1 To límite
                            Dim objet = Géométrie(i)
                            Type = objet.GetType.ToString
                            If Type = "Vallevo.ModuleGéométrie+Point3D" Then Type = "Point"
                            If Type = "Vallevo.ModuleGéométrie+Droite" Then Type = "Droite"
                            If Type = "Vallevo.ModuleGéométrie+Cercle" Then Type = "Cercle"
                            If Type = "Vallevo.ModuleGéométrie+Bézier" Then Type = "Courbe de Bézier"
                            If Type = "Vallevo.ModuleGéométrie+CourbeLT" Then Type = "Courbe MiCô"
                            If Type = "Vallevo.ModuleGéométrie+SurfaceBézier" Then Type = "Surface Bézier"
                            If Type = "Vallevo.ModuleGéométrie+Surface" Then Type = "Surface MiCô"
                            If Type = "Vallevo.ModuleGéométrie+Plan" Then Type = "Plan"
                            If InStr(Entités, Type) > 0 Then
                                objet.Visible = True
                                Géométrie.Remove(i)
                                If i > Géométrie.Count Then
                                    Géométrie.Add(objet)
                                Else
                                    Géométrie.Add(objet, , i)
                                End If
                            End If
                        Next i
                        PetitPoucet()
                    Case "Supprimer"
                        ' Delete pass: a new collection keeps every visible entity and every
                        ' entity whose type is not listed, so only hidden entities of a listed
                        ' type disappear. Example: a hidden Cercle with "Cercle" in Entités is
                        ' dropped; a visible one stays.
                        Dim temp As New Collection
                        For Each objet In Géométrie
                            Dim Type As String = objet.GetType.ToString
                            If Type = "Vallevo.ModuleGéométrie+Point3D" Then Type = "Point"
                            If Type = "Vallevo.ModuleGéométrie+Droite" Then Type = "Droite"
                            If Type = "Vallevo.ModuleGéométrie+Cercle" Then Type = "Cercle"
                            If Type = "Vallevo.ModuleGéométrie+Bézier" Then Type = "Courbe de Bézier"
                            If Type = "Vallevo.ModuleGéométrie+CourbeLT" Then Type = "Courbe MiCô"
                            If Type = "Vallevo.ModuleGéométrie+SurfaceBézier" Then Type = "Surface Bézier"
                            If Type = "Vallevo.ModuleGéométrie+Surface" Then Type = "Surface MiCô"
                            If Type = "Vallevo.ModuleGéométrie+Plan" Then Type = "Plan"
                            If objet.Visible Or InStr(Entités, Type) = 0 Then temp.Add(objet)
                        Next
                        Géométrie = temp
                        PetitPoucet()
                    Case "Déplacer"
                        ' Move pass: entities of a listed type are passed to Transformer with
                        ' Déplacement1, and every entity is then kept, in the original order, in a
                        ' new collection.
                        Dim temp As New Collection
                        For Each objet In Géométrie
                            Dim Type As String = objet.GetType.ToString
                            If Type = "Vallevo.ModuleGéométrie+Point3D" Then Type = "Point"
                            If Type = "Vallevo.ModuleGéométrie+Droite" Then Type = "Droite"
                            If Type = "Vallevo.ModuleGéométrie+Cercle" Then Type = "Cercle"
                            If Type = "Vallevo.ModuleGéométrie+Bézier" Then Type = "Courbe de Bézier"
                            If Type = "Vallevo.ModuleGéométrie+CourbeLT" Then Type = "Courbe MiCô"
                            If Type = "Vallevo.ModuleGéométrie+SurfaceBézier" Then Type = "Surface Bézier"
                            If Type = "Vallevo.ModuleGéométrie+Surface" Then Type = "Surface MiCô"
                            If Type = "Vallevo.ModuleGéométrie+Plan" Then Type = "Plan"
                            If InStr(Entités, Type) > 0 Then
                                ' When ModuleGlobal.Copie is true, a listed entity is added to
                                ' temp before Transformer runs as well as after it.
                                If ModuleGlobal.Copie Then temp.Add(objet)
                                Transformer(objet, Déplacement1)
                            End If
                            temp.Add(objet)
                        Next
                        ' Géométrie is replaced rather than edited in place, so the For Each never
                        ' changes the collection it is walking.
                        Géométrie = temp
                        PetitPoucet()
                End Select
                Me.Refresh()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Case Keys.Oemplus
                ' Uses the Shift field saved by the previous KeyDown, not e.Shift. Holding Shift
                ' raises its own KeyDown first, so Shift plus the plus/equals key zooms in by 10%.
                If Shift Then
                    Echelle *= 1.1
                    'repositionner le focal à l'écran
                    For Each ctrl As Control In Me.Controls
                        If TypeOf ctrl Is Vue Then
                            Dim Vue As Vue = ctrl
                            Dim PointEnCours As Coordonnées = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                            Vue.H0 = Vue.Width / 2 - (PointEnCours.X) * Echelle
                            Vue.V0 = Vue.Height / 2 - (PointEnCours.Y) * Echelle
                        End If
                    Next
                    ' The picking tolerance is divided by the scale so it stays constant on
                    ' screen. Example: PréciRep 5 at Echelle 10 gives Près 0.5 model units.
                    Près = PréciRep / Echelle
                    Me.Refresh()
                End If
            Case Keys.Add
                ' Numeric-keypad plus: the same 10% zoom-in as the shifted key, with no Shift
                ' condition.
                Echelle *= 1.1
                'repositionner le focal à l'écran
                For Each ctrl As Control In Me.Controls
                    If TypeOf ctrl Is Vue Then
                        Dim Vue As Vue = ctrl
                        Dim PointEnCours As Coordonnées = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                        Vue.H0 = Vue.Width / 2 - (PointEnCours.X) * Echelle
                        Vue.V0 = Vue.Height / 2 - (PointEnCours.Y) * Echelle
                    End If
                Next
                Près = PréciRep / Echelle
                Me.Refresh()
            Case Keys.D6
                ' The unshifted 6 key, which carries the minus sign on AZERTY keyboards, divides
                ' the scale by 1.1 and re-centres each view in the same way.
                If Not Shift Then
                    Echelle /= 1.1
                    'repositionner le focal à l'écran
                    For Each ctrl As Control In Me.Controls
                        If TypeOf ctrl Is Vue Then
                            Dim Vue As Vue = ctrl
                            Dim PointEnCours As Coordonnées = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                            Vue.H0 = Vue.Width / 2 - (PointEnCours.X) * Echelle
                            Vue.V0 = Vue.Height / 2 - (PointEnCours.Y) * Echelle
                        End If
                    Next
                    Près = PréciRep / Echelle
                    Me.Refresh()
                End If
            Case Keys.Subtract
                ' Numeric-keypad minus: the same 10% zoom-out, with no Shift condition.
                Echelle /= 1.1
                'repositionner le focal à l'écran
                For Each ctrl As Control In Me.Controls
                    If TypeOf ctrl Is Vue Then
                        Dim Vue As Vue = ctrl
                        Dim PointEnCours As Coordonnées = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                        Vue.H0 = Vue.Width / 2 - (PointEnCours.X) * Echelle
                        Vue.V0 = Vue.Height / 2 - (PointEnCours.Y) * Echelle
                    End If
                Next
                Près = PréciRep / Echelle
                Me.Refresh()
            Case Keys.Up
                If e.Shift Then
                    ' With Shift the model is rotated by 0.1 about the axis whose Pt1 has X = 1
                    ' instead of panning. Focal is carried along by Monter, and VuePivotée turns
                    ' each view.
                    Dim RotationX As New Droite(0, 1)
                    RotationX.Pt1.X = 1 ' pour que ce soit un vecteur
                    Dim Angle As Double = 0.1
                    Dim DéplacementRotation As New Déplacement(RotationX, Angle)
                    Focal = Monter(Focal, DéplacementRotation.Matrice, DéplacementRotation.Vecteur)
                    VuePivotée(DéplacementRotation) ' mettre à jour la matrice de chaque vue
                Else
                    ' Without Shift the focal point pans by 10 screen units. The step is divided
                    ' by Echelle, so at Echelle 20 it is 0.5 model units, and it is mapped through
                    ' VueF.Matrice into model axes.
                    Dim horizon As New Coordonnées(0, -10 / Echelle, 0)
                    horizon = Replace(horizon, VueF.Matrice, Nothing)
                    ' Focal is rebuilt as a new Point3D from the shifted coordinates, and
                    ' VueFocalisée is then called on it.
                    ModuleGlobal.Focal = New Point3D(Focal.X + horizon.X, Focal.Y + horizon.Y, Focal.Z + horizon.Z)
                    VueFocalisée()
                End If
            Case Keys.Down
                If e.Shift Then
                    ' Down mirrors Up: the rotation angle is −0.1 and the pan step is +10/Echelle
                    ' along the view's vertical axis.
                    Dim RotationX As New Droite(0, 1)
                    RotationX.Pt1.X = 1 ' pour que ce soit un vecteur
                    Dim Angle As Double = -0.1
                    Dim DéplacementRotation As New Déplacement(RotationX, Angle)
                    Focal = Monter(Focal, DéplacementRotation.Matrice, DéplacementRotation.Vecteur)
                    VuePivotée(DéplacementRotation) ' mettre à jour la matrice de chaque vue
                Else
                    Dim horizon As New Coordonnées(0, 10 / Echelle, 0)
                    horizon = Replace(horizon, VueF.Matrice, Nothing)
                    ModuleGlobal.Focal = New Point3D(Focal.X + horizon.X, Focal.Y + horizon.Y, Focal.Z + horizon.Z)
                    VueFocalisée()
                End If
            Case Keys.Right
                If e.Shift Then
                    ' Horizontal rotation uses the axis whose Pt1 has Z = 1. Right turns by +0.1
                    ' and Left by −0.1.
                    Dim RotationZ As New Droite(0, 1)
                    RotationZ.Pt1.Z = 1 ' pour que ce soit un vecteur
                    Dim Angle As Double = 0.1
                    Dim DéplacementRotation As New Déplacement(RotationZ, Angle)
                    Focal = Monter(Focal, DéplacementRotation.Matrice, DéplacementRotation.Vecteur)
                    VuePivotée(DéplacementRotation) ' mettre à jour la matrice de chaque vue
                Else
                    ' Right pans by −10/Echelle along the view's horizontal axis and Left by
                    ' +10/Echelle, both mapped through VueF.Matrice.
                    Dim horizon As New Coordonnées(-10 / Echelle, 0, 0)
                    horizon = Replace(horizon, VueF.Matrice, Nothing)
                    ModuleGlobal.Focal = New Point3D(Focal.X + horizon.X, Focal.Y + horizon.Y, Focal.Z + horizon.Z)
                    VueFocalisée()
                End If
            Case Keys.Left
                If e.Shift Then
                    Dim RotationZ As New Droite(0, 1)
                    RotationZ.Pt1.Z = 1 ' pour que ce soit un vecteur
                    Dim Angle As Double = -0.1
                    Dim DéplacementRotation As New Déplacement(RotationZ, Angle)
                    Focal = Monter(Focal, DéplacementRotation.Matrice, DéplacementRotation.Vecteur)
                    VuePivotée(DéplacementRotation) ' mettre à jour la matrice de chaque vue
                Else
                    Dim horizon As New Coordonnées(10 / Echelle, 0, 0)
                    horizon = Replace(horizon, VueF.Matrice, Nothing)
                    ModuleGlobal.Focal = New Point3D(Focal.X + horizon.X, Focal.Y + horizon.Y, Focal.Z + horizon.Z)
                    VueFocalisée()
                End If
            Case Keys.X
                ' X, Y and Z move Focal along the model axes rather than the view axes: Shift
                ' steps +10/Echelle and the plain key steps −10/Echelle.
                If e.Shift Then
                    ModuleGlobal.Focal = New Point3D(Focal.X + 10 / Echelle, Focal.Y, Focal.Z)
                Else
                    ModuleGlobal.Focal = New Point3D(Focal.X - 10 / Echelle, Focal.Y, Focal.Z)
                End If
                VueFocalisée()
            Case Keys.Y
                If e.Shift Then
                    ModuleGlobal.Focal = New Point3D(Focal.X, Focal.Y + 10 / Echelle, Focal.Z)
                Else
                    ModuleGlobal.Focal = New Point3D(Focal.X, Focal.Y - 10 / Echelle, Focal.Z)
                End If
                VueFocalisée()
            Case Keys.Z
                If e.Shift Then
                    ModuleGlobal.Focal = New Point3D(Focal.X, Focal.Y, Focal.Z + 10 / Echelle)
                Else
                    ModuleGlobal.Focal = New Point3D(Focal.X, Focal.Y, Focal.Z - 10 / Echelle)
                End If
                VueFocalisée()
            Case Keys.F2 ' passage en mode clavier pour saisie de commande textuelle
                ' Switching to the textual "Commande" mode needs the saved Shift state plus a
                ' matching entry typed in the input box. Any other entry leaves Mode unchanged.
                If Shift Then
                    If InputBox("Mot de passe") = "modepas" Then Mode = "Commande"
                End If
        End Select
        ' The axis flags last only until the next key. Any key, handled or not, cancels a pending
        ' X, Y or Z entry.
        ValidX = False
        validY = False
        validZ = False
        ' Shift is saved here and read by the next KeyDown; the zoom and F2 branches rely on it.
        Shift = e.Shift
        Dim nombre As Integer = Géométrie.Count
        ' Dans and Effacés are rebuilt from scratch because Géométrie may have been replaced or
        ' reordered above. Each 1-based index goes into exactly one list, according to the
        ' entity's Visible flag.
        Dans = New Microsoft.VisualBasic.Collection
        Effacés = New Microsoft.VisualBasic.Collection
        For i As Integer = 1 To nombre
            If Géométrie(i).Visible Then
                Dans.Add(i)
            Else
                Effacés.Add(i)
            End If
        Next i
    End Sub

End Class
