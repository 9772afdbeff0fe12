' Edit handlers for the four-view form. Editer finds the entity nearest the click through
' ModuleGéométrie.Repère and keeps its index in Iédit. It then holds the entity in CourbeLT1,
' Bézier1, Droite1 or Cercle1 and sets a Mode string and context menu. The curve and circle
' handlers below work on those objects, so Editer must run first. With Shift held they open a
' numeric dialog, clear Shift and apply the entered value; without it they only switch Mode to a
' "Down" variant. Curve edits are revalidated and put back into Géométrie at index Iédit.
Option Strict Off
Option Explicit On
Partial Public Class QuatreVues
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Entry point of editing: finds the entity under the pointer and sets up the matching edit
    ''' mode, or does nothing when no accepted kind is found.
    ''' </summary>
    Private Sub Editer()
        Dim T As String
        ' T goes in as the space-separated list of accepted kinds and is compared afterwards with
        ' single names, so Repère returns the kind it found through T.
        T = "Courbe MiCô Courbe de Bézier Droite Cercle"
        Iédit = ModuleGéométrie.Repère(T, Où, Près, Nothing, Dans)
        ' A zero index means Repère found nothing, so no mode or menu is changed.
        If Iédit = 0 Then Exit Sub
        Select Case T
            Case "Courbe MiCô"
                Voir(Géométrie(Iédit))
                ' The MiCô curve is rebuilt through the CourbeLT constructor; the edit handlers
                ' work on CourbeLT1 and write it back into Géométrie afterwards.
                CourbeLT1 = New CourbeLT(Géométrie(Iédit))
                Mode = "Editer Courbe MiCô"
                ' The right-click menu is swapped per kind, so the menu always matches the current
                ' edit mode.
                ContextMenu = MenuModifCourbeMiCôSurf
                AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & Chr(13) & "Shift = valeurs numériques" & Chr(13) & "Click droit = menu")
                HelpProvider1.SetHelpKeyword(Me, "Editer une courbe MiCôsurf (3D)")
            Case "Courbe de Bézier"
                Voir(Géométrie(Iédit))
                ' A Bézier working object is built only from the control net (Réseau) of the
                ' stored entity.
                Bézier1 = New Bézier(Géométrie(Iédit).Réseau)
                Mode = "Editer Courbe Bézier"
                ContextMenu = MenuModifCourbeBézier
                AfficheInfoBulle("Sélectionner un élément de la courbe à modifier" & Chr(13) & "Shift = valeurs numériques" & Chr(13) & "Click droit = menu")
                HelpProvider1.SetHelpKeyword(Me, "Editer une courbe de Bézier")
            Case "Droite"
                Voir(Géométrie(Iédit))
                ' Unlike the curves, the line and the circle are taken from Géométrie without a
                ' constructor call.
                Droite1 = Géométrie(Iédit)
                Mode = "Editer Droite"
                ContextMenu = MenuModifDroite
                AfficheInfoBulle("Sélectionner un élément de la droite à modifier" & Chr(13) & "Shift = valeurs numériques")
                HelpProvider1.SetHelpKeyword(Me, "Editer une droite (3D)")
            Case "Cercle"
                Voir(Géométrie(Iédit))
                Cercle1 = Géométrie(Iédit)
                Mode = "Editer Cercle"
                ContextMenu = MenuModifCercle
                AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & Chr(13) & "Shift = valeurs numériques")
                HelpProvider1.SetHelpKeyword(Me, "Editer un cercle (3D)")
        End Select
    End Sub

    ''' <summary>
    ''' Edits one part of CourbeLT1: a departure tangent, an arrival tangent or a point of Lieu, as
    ''' chosen by TypEdit and IdEdit.
    ''' </summary>
    Private Sub EditerCourbeCôme()
        Dim Pt0 As Coordonnées
        Dim Pt1 As Coordonnées
        Dim EdP As EditeurPoint
        Dim T As Double
        Dim T0 As Double
        Dim T1 As Double
        ' Fills TypEdit and IdEdit, which the Select below reads to know what to edit.
        RepèreDansCourbeLt(CourbeLT1)
        If Shift Then
            EdP = New EditeurPoint
            ' Shift is cleared at once, so the next click goes back to the non-dialog path unless
            ' Shift is set again.
            Shift = False
            Select Case TypEdit
                Case 0
                    EdP.Text = "Tangente --> N°" & CStr(IdEdit)
                    EdP.ValX = CourbeLT1.Tangentes0(IdEdit).X
                    EdP.valY = CourbeLT1.Tangentes0(IdEdit).Y
                    EdP.valZ = CourbeLT1.Tangentes0(IdEdit).Z
                    EdP.Aide("Modifier une tangente (courbe 3D)")
                    If EdP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' A VB Collection item cannot be assigned by index, so the entry is
                        ' removed and the new one inserted before index IdEdit, which is the slot
                        ' it came from.
                        CourbeLT1.Tangentes0.Remove(IdEdit)
                        CourbeLT1.Tangentes0.Add(New Coordonnées(EdP.ValX, EdP.valY, EdP.valZ), , IdEdit)
                        ' The first node has no preceding arrival tangent, so the adjustment runs
                        ' only from node 2 on.
                        If IdEdit - 1 > 0 Then
                            'Recalcul de la tangente d'arrivée
                            T = Math.Sqrt(CourbeLT1.Tangentes0(IdEdit).X ^ 2 + CourbeLT1.Tangentes0(IdEdit).y ^ 2 + CourbeLT1.Tangentes0(IdEdit).Z ^ 2)
                            ' The arrival tangent takes the direction of the edited tangent and
                            ' keeps its own length. Example: new tangent (3,4,0) has length 5 and
                            ' the old arrival tangent has length 10, giving (6,8,0). A zero entry
                            ' makes T zero, and the arrival tangent is then left as it is.
                            T1 = Math.Sqrt(CourbeLT1.Tangentes1(IdEdit - 1).X ^ 2 + CourbeLT1.Tangentes1(IdEdit - 1).y ^ 2 + CourbeLT1.Tangentes1(IdEdit - 1).Z ^ 2)
                            If T > 0 Then
                            Pt0.X = CourbeLT1.Tangentes0(IdEdit).X * T1 / T
                            Pt0.Y = CourbeLT1.Tangentes0(IdEdit).Y * T1 / T
                            Pt0.Z = CourbeLT1.Tangentes0(IdEdit).Z * T1 / T
                            CourbeLT1.Tangentes1.Remove(IdEdit - 1)
                            CourbeLT1.Tangentes1.Add(Pt0, , IdEdit - 1)
                            End If
                        End If
                        ' The curve is revalidated before it replaces entry Iédit in Géométrie.
                        ' Redrawing comes after that, so the new shape is what gets displayed.
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Refresh()
                        PetitPoucet()
                        Voir(CourbeLT1)
                    End If
                Case 1
                    EdP.Text = "Tangente <-- N°" & CStr(IdEdit)
                    EdP.ValX = CourbeLT1.Tangentes1(IdEdit).X
                    EdP.valY = CourbeLT1.Tangentes1(IdEdit).Y
                    EdP.valZ = CourbeLT1.Tangentes1(IdEdit).Z
                    EdP.Aide("Modifier une tangente (courbe 3D)")
                    If EdP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        CourbeLT1.Tangentes1.Remove(IdEdit)
                        CourbeLT1.Tangentes1.Add(New Coordonnées(EdP.ValX, EdP.valY, EdP.valZ), , IdEdit)
                        ' The last node has no following departure tangent, so the adjustment is
                        ' skipped for it.
                        If IdEdit + 1 <= CourbeLT1.Tangentes1.Count Then
                            T1 = Math.Sqrt(CourbeLT1.Tangentes1(IdEdit).X ^ 2 + CourbeLT1.Tangentes1(IdEdit).y ^ 2 + CourbeLT1.Tangentes1(IdEdit).Z ^ 2)
                            T0 = Math.Sqrt(CourbeLT1.Tangentes0(IdEdit + 1).X ^ 2 + CourbeLT1.Tangentes0(IdEdit + 1).y ^ 2 + CourbeLT1.Tangentes0(IdEdit + 1).Z ^ 2)
                            ' The next departure tangent takes the direction of the edited arrival
                            ' tangent and keeps its own length. For example, an edit to (0,0,2)
                            ' with an old next tangent of length 3 gives (0,0,3). A zero-length
                            ' entry leaves it unchanged.
                            If T1 > 0 Then
                            Pt1.X = CourbeLT1.Tangentes1(IdEdit).X * T0 / T1
                            Pt1.Y = CourbeLT1.Tangentes1(IdEdit).Y * T0 / T1
                            Pt1.Z = CourbeLT1.Tangentes1(IdEdit).Z * T0 / T1
                            CourbeLT1.Tangentes0.Remove(IdEdit + 1)
                            CourbeLT1.Tangentes0.Add(Pt1, , IdEdit + 1)
                            End If
                        End If
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Refresh()
                        PetitPoucet()
                        Voir(CourbeLT1)
                    End If
                Case 2
                    EdP.Text = "Point N°" & CStr(IdEdit)
                    EdP.ValX = CourbeLT1.Lieu(IdEdit).X
                    EdP.valY = CourbeLT1.Lieu(IdEdit).y
                    EdP.valZ = CourbeLT1.Lieu(IdEdit).Z
                    EdP.Aide("Modifier un point du lieu (courbe 3D)")
                    If EdP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' Only the position of the point changes; the tangents around it are kept
                        ' as they were.
                        CourbeLT1.Lieu.Remove(IdEdit)
                        CourbeLT1.Lieu.Add(New Coordonnées(EdP.ValX, EdP.valY, EdP.valZ), , IdEdit)
                        CourbeLT1.Valider()
                        Géométrie.Remove(Iédit)
                        Géométrie.Add(CourbeLT1, , Iédit)
                        Refresh()
                        PetitPoucet()
                        Voir(CourbeLT1)
                    End If
            End Select
            ' EdP is disposed after any TypEdit, including values with no matching case, where no
            ' dialog is shown.
            EdP.Dispose()
        Else
            ' Without Shift no dialog is used; the element found above is edited under this mode
            ' string.
            Mode = "Editer Courbe LT Down"
        End If
    End Sub
    Private Sub EditerCourbeBézier()
        Dim EdP As EditeurPoint
        ' A net with fewer than two control points is not edited.
        If Bézier1.Réseau.Count < 2 Then Exit Sub
        ModuleGéométrie.RepèreDansBézier(Bézier1)
        If Shift Then
            Shift = False
            EdP = New EditeurPoint
            EdP.Text = "Point N°" & CStr(IdEdit)
            EdP.ValX = Bézier1.Réseau(IdEdit).X
            EdP.valY = Bézier1.Réseau(IdEdit).Y
            EdP.valZ = Bézier1.Réseau(IdEdit).Z
            EdP.Aide("Modifier un point du réseau (3D)")
            If EdP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Same remove-and-insert-before replacement as for the MiCô curve, here on a
                ' control-net point.
                Bézier1.Réseau.Remove(IdEdit)
                Bézier1.Réseau.Add(New Coordonnées(EdP.ValX, EdP.valY, EdP.valZ), , IdEdit)
                Bézier1.Valider()
                Géométrie.Remove(Iédit)
                Géométrie.Add(Bézier1, , Iédit)
                Refresh()
                PetitPoucet()
                Voir(Bézier1)
            End If
            EdP.Dispose()
        Else
            Mode = "Editer Bézier Down"
        End If
    End Sub

    ''' <summary>
    ''' Edits Cercle1 numerically: TypEdit 0 is the centre, 1 the radius, 2 Alpha0 and 3 Alpha1.
    ''' </summary>
    Private Sub EditerCercle()
        ' Both dialogs are created up front, so every exit path, including a cancel, disposes
        ' them.
        Dim EdN As New EditeurLongueur
        Dim EdA As New EditeurAngle
        Dim EdP As EditeurPoint
        Dim R0 As Double
        RepèreDansCercle(Cercle1)
        If Shift Then
            Shift = False
            Select Case TypEdit
                Case 0
                    EdP = New EditeurPoint
                    EdP.Text = "Centre"
                    EdP.ValX = Cercle1.Vecteur.X
                    EdP.valY = Cercle1.Vecteur.Y
                    EdP.valZ = Cercle1.Vecteur.Z
                    EdP.Aide("Modifier le centre (cercle 3D)")
                    If EdP.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cercle1.Vecteur = New Vecteur(EdP.ValX, EdP.valY, EdP.valZ)
                        ' Each accepted change calls Valider(36) and clears EntitésSélectionnées
                        ' before the circle is shown again.
                        Cercle1.Valider(36)
                        EntitésSélectionnées = New Collection
                        Voir(Cercle1)
                    Else
                        EdP.Dispose()
                        EdN.Dispose()
                        EdA.Dispose()
                        Exit Sub
                    End If
                    EdP.Dispose()
                Case 1
                    EdN.Text = "RAYON"
                    EdN.Nombre = Cercle1.Rayon
                    If EdN.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        R0 = EdN.Nombre
                    Else
                        EdN.Dispose()
                        EdA.Dispose()
                        Exit Sub
                    End If
                    ' A zero or negative radius is dropped without any message, even when the
                    ' dialog returned OK.
                    If R0 > 0 Then
                        Cercle1.Rayon = R0
                        Cercle1.Valider(36)
                        EntitésSélectionnées = New Collection
                        Voir(Cercle1)
                    End If
                Case 2
                    EdA.Text = "ORIGINE"
                    EdA.Nombre = Cercle1.Alpha0
                    If EdA.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cercle1.Alpha0 = EdA.Nombre
                    Else
                        EdN.Dispose()
                        EdA.Dispose()
                        Exit Sub
                    End If
                    Cercle1.Valider(36)
                    EntitésSélectionnées = New Collection
                    Voir(Cercle1)
                Case 3
                    EdA.Text = "EXTREMITE"
                    EdA.Nombre = Cercle1.Alpha1
                    If EdA.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cercle1.Alpha1 = EdA.Nombre
                    Else
                        EdN.Dispose()
                        EdA.Dispose()
                        Exit Sub
                    End If
                    Cercle1.Valider(36)
                    EntitésSélectionnées = New Collection
                    Voir(Cercle1)
            End Select
        Else
            Mode = "Editer Cercle Down"
        End If
        EdN.Dispose()
        EdA.Dispose()
    End Sub
    ''' <summary>
    ''' Moves the centre of Cercle1 to a snapped point, or to a free click when PointageOK accepts
    ''' it.
    ''' </summary>
    Private Sub EditerCentre(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim T As String
        ' Accepted kinds: an existing point, or the origin, extremity or centre of another entity.
        T = "Point Origine Extrémité Centre"
        Rep = ModuleGéométrie.Repère(T, Où, Près, Nothing, Dans)
        If T = "Point" Then
            ' For a snapped point entity, Rep is its index in Géométrie.
            Point1 = Géométrie(Rep)
        ElseIf T = "Origine" Or T = "Extrémité" Or T = "Centre" Then
            ' For origin, extremity or centre, Repère returns the position in Où, which becomes a
            ' new Point3D.
            Point1 = New Point3D(Où)
        ElseIf T = "Rien" Then
            ' When nothing is near, the click counts only if PointageOK accepts it; T then becomes
            ' "Point" so the block below runs.
            If PointageOK(Vue, X, Y, Z) Then
                T = "Point"
            End If
        End If
        ' On any failure T keeps another value, so the circle and Mode stay as they were.
        If T = "Point" Or T = "Origine" Or T = "Extrémité" Or T = "Centre" Then
            Cercle1.Vecteur = New Vecteur(Point1.X, Point1.Y, Point1.Z)
            Cercle1.Valider(36)
            EntitésSélectionnées = New Collection
            Voir(Cercle1)
            ' Returns to plain circle editing, so the next click selects a circle element again.
            Mode = "Editer Cercle"
            AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & Chr(13) & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, "Editer cercle")
        End If
    End Sub

    ''' <summary>
    ''' Sets the start angle Alpha0 of Cercle1 from a snapped point or from the clicked position.
    ''' </summary>
    Private Sub EditerOrigineCercle()
        Dim T As String
        T = "Point Origine Extrémité Centre"
        Rep = ModuleGéométrie.Repère(T, Où, Près, Nothing, Dans)
        If T = "Point" Then
            Point1 = Géométrie(Rep)
        ElseIf T = "Origine" Or T = "Extrémité" Or T = "Centre" Then
            Point1 = New Point3D(Où)
        ElseIf T = "Rien" Then
            ' With nothing to snap to, the point comes from IntDrtPln applied to DClick and the
            ' circle's plane. This case always succeeds, unlike the same case in EditerCentre.
            Point1 = New Point3D(IntDrtPln(DClick, Cercle1.Plan))
            T = "Point"
        End If
        If T = "Point" Or T = "Origine" Or T = "Extrémité" Or T = "Centre" Then
            ' The default member of Cercle1, given the point's coordinates, produces the value
            ' stored as Alpha0.
            Cercle1.Alpha0 = Cercle1(Point1.Coor)
            Cercle1.Valider(36)
            EntitésSélectionnées = New Collection
            Voir(Cercle1)
            Mode = "Editer Cercle"
            AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & Chr(13) & "Shift = valeurs numériques")
            HelpProvider1.SetHelpKeyword(Me, "Editer cercle")
        End If
    End Sub
End Class
