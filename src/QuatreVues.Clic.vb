' Handles a click in one of the views by running whichever construction or edit routine the
' current Mode string selects. Around that call it sorts every index of Géométrie into Dans
' (visible items) or Effacés (hidden items). It does this once before the routine runs and again
' afterwards, so these shared lists always describe the geometry as it stands. Routines that
' depend on where the click landed receive the view and the X, Y, Z values. The others get no
' arguments and work from the form's shared state. A wait cursor is shown for the whole operation.
Option Strict Off
Option Explicit On
Partial Public Class QuatreVues
	 Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Entry point for a click in a view: Vue is the view that was clicked and X, Y, Z are the
    ''' coordinates passed with it, which are forwarded unchanged to the position-based routines.
    ''' </summary>
    Private Sub VueCliquée(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
                         
        Dim s As Integer
            ' The wait cursor stays up through the partition, the dispatch and the second
            ' partition, and is put back to the default only at the end.
            Cursor.Current = Cursors.WaitCursor
            ' Fresh collections replace the old ones, so no index from an earlier click survives.
            ' Géométrie is walked from 1 to Count, and each index goes into exactly one of the two
            ' lists. For example, three items with item 2 hidden give Dans {1, 3} and Effacés {2}.
            ' If Géométrie is empty, the loop does not run and both lists stay empty.
            Dans = New Microsoft.VisualBasic.Collection
        Effacés = New Microsoft.VisualBasic.Collection
        For s = 1 To Géométrie.Count
            If Géométrie.Item(s).Visible Then
                Dans.Add(s)
            Else
                Effacés.Add(s)
            End If
        Next s
        ' Mode is matched against fixed labels. If it matches none, no routine runs and the click
        ' only refreshes the two lists. Cases without Vue, X, Y, Z take no arguments, so anything
        ' they need must come from the form's fields, such as Dans and Effacés built just above.
        Select Case Mode
            '################ Points ##################
            Case "Point pointage"
                PointPointage(Vue, X, Y, Z)
            Case "Point Milieu"
                PointMilieu()
            Case "Point Centre"
                PointCentre()
            Case "Point Extrémité"
                PointExtrémité()
            Case "Point projeté"
                ProjectionElément()
            Case "Point Intersection"
                PointIntersection()
            Case "Point/Plan"
                PointSurPlan()
            Case "Point/Elément"
                SurElément()
                '################ Droites ##################
            Case "Droite 2 points"
                Droite2Points(Vue, X, Y, Z)
            Case "Droite parallèle"
                DroiteParallèle(Vue, X, Y, Z)
            Case "Droite perpendiculaire"
                DroitePerpendiculaire(Vue, X, Y, Z)
            Case "Droite Tangente"
                DroiteTangente()
            Case "Droite intersection"
                DroiteIntersection()
                '################ Cercle & arc ##################
            Case "Cercle Axe+Point"
                CercleAxePoint(Vue, X, Y, Z)
            Case "Cercle 3 Points"
                Cercle3Points(Vue, X, Y, Z)
            Case "Cercle concentrique"
                CercleConcentrique()
                '################ Courbes ##################
            Case "Courbe de Bézier"
                CourbeBézier(Vue, X, Y, Z)
            Case "Courbe MiCô"
                CourbeDalrator(Vue, X, Y, Z)
            Case "Courbe intersection"
                CourbesIntersection()
            Case "Courbe hélice"
                CourbeHélice(Vue, X, Y, Z)
            Case "Iso U"
                CourbeIsoU()
            Case "Iso V"
                CourbeIsoV()
                '################ Surfaces ##################
            Case "contour surface"
                ContourSurface()
            Case "génératrices surface"
                Génératrices()
            Case "Carreau de Bézier"
                SurfaceBézier()
            Case "Surface MiCô"
                SurfaceDalrator()
            Case "Tuyau"
                Tuyau()
            Case "Révolution"
                Révolution()
            Case "Moulure"
                Moulure()
                '################## Plans ####################
            Case "Plan (Point & droite)"
                PlanPointDroite(Vue, X, Y, Z)
            Case "Plan 3 points"
                Plan3Points(Vue, X, Y, Z)
            Case "Plan de cercle"
                PlanCercle()
            Case "Plan parallèle"
                PlanParallèle(Vue, X, Y, Z)
            Case "Plan perpendiculaire"
                PlanPerpendiculaire()
            Case "MiCôPlan"
                PlancheDessin(Vue, X, Y, Z)
                '################## Edit ####################
            Case "Effacer"
                Effacer()
            Case "Rappeler"
                Rappeler()
            Case "Supprimer"
                Supprimer()
            Case "Recadrer"
                SélectionnerCadre()
            Case "Déplacer"
                Déplacer()
            Case "Déplacement Translation"
                DéplacementTranslation(Vue, X, Y, Z)
            Case "Déplacement Rotation"
                DéplacementRotation()
            Case "Déplacement Symétrie"
                DéplacementSymétrie()
            Case "Déplacement Balancement"
                DéplacementBalancement()
            Case "Déplacement Homothétie"
                DéplacementHomothétie(Vue, X, Y, Z)
            Case "Déplacement Affinité"
                DéplacementAffinité()
            Case "Editer"
                Editer()
            Case "Editer Courbe MiCô"
                EditerCourbeCôme()
            Case "Remplacer Point Courbe MiCôSurf"
                RemplacerPointCourbeMiCo(Vue, X, Y, Z)
            Case "Editer Courbe Bézier"
                EditerCourbeBézier()
            Case "Remplacer Point Courbe Bézier"
                RemplacerPointCourbeBézier(Vue, X, Y, Z)
            Case "Editer Cercle"
                EditerCercle()
            Case "Editer centre"
                EditerCentre(Vue, X, Y, Z)
            Case "Editer Origine Cercle"
                EditerOrigineCercle()
            Case "Editer Extrémité Cercle"
                EditerExtrémitéCercle()
            Case "Editer Droite"
                EditerDroite()
            Case "Editer Origine Droite"
                EditerOrigineDroite(Vue, X, Y, Z)
            Case "Editer Extrémité Droite"
                EditerExtrémitéDroite(Vue, X, Y, Z)
            Case "Copier"
                Copier()
            Case "Commande"
                Commande()
        End Select
            ' The partition is rebuilt after the dispatch so that Dans and Effacés match Géométrie
            ' as it stands once the chosen routine has run, whatever that routine changed.
            Dans = New Microsoft.VisualBasic.Collection
            Effacés = New Microsoft.VisualBasic.Collection
            For s = 1 To Géométrie.Count
                If Géométrie.Item(s).Visible Then
                    Dans.Add(s)
                Else
                    Effacés.Add(s)
                End If
            Next s
        ' Restored here only after the second partition, so the wait cursor covers all of the work
        ' done for this click.
        Cursor.Current = Cursors.Default
        Exit Sub
    End Sub
End Class
