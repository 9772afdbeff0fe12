' Runs the four-view form's surface commands. Each command narrows Entités to the accepted type
' names and calls ModuleGéométrie.Repère to pick an entity. It then branches on the single type
' name found in Entités and uses Rep as the index into the shared Géométrie collection. Derived
' curves are appended to Géométrie as new visible entries. A picked surface is hidden by removing
' it and re-adding it at index Rep, so indices held elsewhere stay valid. The file also hides
' construction entities, sets the visible Edit and Erase menu items from Entités, and calls
' Fmère.Ménage on closing.
Imports System.Math
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    Private Sub ContourSurface()
        Dim Génératrice As Object, col As Collection, Entités As String

        Entités = "Surface MiCô Surface Bézier"
        ' Both surface types are offered. Afterwards Entités is compared with one name, so Repère
        ' is expected to replace the list with the type that was picked; for any other value
        ' neither branch runs.
        Rep = ModuleGéométrie.Repère(Entités, Où, Près, , Dans)

        If Entités = "Surface MiCô" Then

            Surface1 = Géométrie.Item(Rep)
            ' Affichage des deux génératrices extrêmes
            Génératrice = Surface1.Génératrices(1)
            Génératrice.Visible = True
            Géométrie.Add(Génératrice)
            Génératrice = Surface1.Génératrices(Surface1.Génératrices.Count)
            Génératrice.Visible = True
            Géométrie.Add(Génératrice)

            ' Affichage du réseau 1 qui passe par les extrémités des génératrices
            col = New Collection
            ' This boundary curve passes through PointU(1) of every generatrix in order, so 7
            ' generatrices give a CourbeLT through 7 points. The second curve below uses
            ' PointU(0), the other end.
            For i = 1 To Surface1.Génératrices.Count
                col.Add(Surface1.Génératrices(i).PointU(1))
            Next i

            CourbeLT1 = New ModuleGéométrie.CourbeLT(col)
            CourbeLT1.Visible = True
            Géométrie.Add(CourbeLT1)

            col = New Collection
            For i = 1 To Surface1.Génératrices.Count
                col.Add(Surface1.Génératrices(i).PointU(0))
            Next i

            CourbeLT1 = New ModuleGéométrie.CourbeLT(col)
            CourbeLT1.Visible = True
            Géométrie.Add(CourbeLT1)

            Surface1.Visible = False
            ' Géométrie.Add's third argument is the position to insert before. With the surface at
            ' index 3 of 6, Remove shifts the old 4th item to 3, and inserting before 3 puts the
            ' surface back at 3.
            Géométrie.Remove(Rep)
            Géométrie.Add(Surface1, , Rep)

            PetitPoucet()
            Refresh()
        End If

        If Entités = "Surface Bézier" Then

            SurfaceBézier1 = Géométrie.Item(Rep)
            ' Affichage des deux réseaux extrêmes
            Génératrice = New ModuleGéométrie.Bézier(SurfaceBézier1.Réseaux(1))
            Génératrice.Visible = True
            Géométrie.Add(Génératrice)
            Génératrice = New ModuleGéométrie.Bézier(SurfaceBézier1.Réseaux(SurfaceBézier1.Réseaux.Count))
            Génératrice.Visible = True
            Géométrie.Add(Génératrice)
            ' Affichage du réseau 1 qui passe par les extrémités des réseaux extrêmes
            col = New Collection
            ' This curve passes through the first point of each net, and the next one through the
            ' last point. The last point is read per net through nb, so nets of different lengths
            ' are still handled.
            For i = 1 To SurfaceBézier1.Réseaux.Count
                col.Add(SurfaceBézier1.Réseaux(i).Item(1))
            Next i

            Bézier1 = New ModuleGéométrie.Bézier(col)
            Bézier1.Visible = True
            Géométrie.Add(Bézier1)

            col = New Collection
            For i = 1 To SurfaceBézier1.Réseaux.Count
                Dim nb As Integer = SurfaceBézier1.Réseaux(i).Count
                col.Add(SurfaceBézier1.Réseaux(i).Item(nb))
            Next i
            Bézier1 = New ModuleGéométrie.Bézier(col)
            Bézier1.Visible = True
            Géométrie.Add(Bézier1)

            SurfaceBézier1.Visible = False
            Géométrie.Remove(Rep)
            Géométrie.Add(SurfaceBézier1, , Rep)
            PetitPoucet()
            Refresh()
        End If

    End Sub
    ''' <summary>
    ''' Shows every generatrix of a MiCô surface, or one Bézier curve per net of a Bézier surface.
    ''' Unlike ContourSurface, it leaves the surface itself visible.
    ''' </summary>
    Private Sub Génératrices()
        ' Selon la demande on montre les génératrices des surfaces MiCô ou surfaces de Bézier
        Dim Génératrice
        Dim Entités As String
        Entités = "Surface MiCô Surface Bézier"
        Rep = ModuleGéométrie.Repère(Entités, Où, Près, , Dans)

        If Entités = "Surface MiCô" Then
            Surface1 = Géométrie.Item(Rep)
            For i = 1 To Surface1.Génératrices.Count
                Génératrice = Surface1.Génératrices(i)
                Génératrice.Visible = True
                Géométrie.Add(Génératrice)
            Next
            PetitPoucet()
            Refresh()
        End If

        If Entités = "Surface Bézier" Then
            SurfaceBézier1 = Géométrie.Item(Rep)
            For i = 1 To SurfaceBézier1.Réseaux.Count
                Génératrice = New ModuleGéométrie.Bézier(SurfaceBézier1.Réseaux(i))
                Génératrice.Visible = True
                Géométrie.Add(Génératrice)
            Next
            PetitPoucet()
            Refresh()
        End If
    End Sub
    Private Sub EffacerConstruction()
        Dim i As Integer, Géométrique
        ' Construction holds indices into Géométrie. Indices above Géométrie.Count are skipped.
        ' Each remaining entry is hidden through the same remove-and-reinsert at index i, which
        ' keeps its position.
        For Each i In Construction
            If i <= Géométrie.Count Then
                Géométrique = Géométrie.Item(i)
                Géométrique.Visible = False
                Géométrie.Remove(i)
                Géométrie.Add(Géométrique, , i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Accepts many entity types and shows the picked one through Voir. Only a Bézier surface,
    ''' recognised by its full runtime type name, gets the further sub-commands.
    ''' </summary>
    Private Sub Commande()
        ' Commande spécifique pour les surface de Bézier :  mode manipulation

        Dim invite As String
        Dim Entités As String
        Dim nU As Double, nV As Double
        Dim Valeur As Double
        Dim C As ModuleGéométrie.Bézier
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Surface Bézier Surface MiCô Cercle Plan"
        Rep = ModuleGéométrie.Repère(Entités, Où, Près, , Dans)
        ' "Rien" means nothing was picked, so the command ends before Géométrie.Item(Rep) is read.
        If Entités = "Rien" Then
            Exit Sub
        End If

        Voir(Géométrie.Item(Rep))

        If Géométrie.Item(Rep).GetType.ToString = "Vallevo.ModuleGéométrie+SurfaceBézier" Then
            SurfaceBézier1 = Géométrie.Item(Rep)
            invite = InputBox("Commande" & vbLf & "nU ou nV : modifie le nombre d'iso" & vbLf & "isoU ou isoV extrait une courbe", "Avancé")
            ' The current counts come from Trame's upper bounds, so the prompt offers them as
            ' defaults.
            nU = UBound(SurfaceBézier1.Trame, 1)
            nV = UBound(SurfaceBézier1.Trame, 2)

            If UCase(invite) = "NU" Then
                ' Val gives 0 for non-numeric input. Any value of 2 or less skips Valider, but the
                ' surface is still removed and re-added at Rep.
                nU = Val(InputBox("Nombre d'isoU", "Carreau de Bézier", nU))
                If nU > 2 Then SurfaceBézier1.Valider(nU, nV)
                Géométrie.Remove(Rep)
                Géométrie.Add(SurfaceBézier1, , Rep)
            End If

            If UCase(invite) = "NV" Then
                nV = Val(InputBox("Nombre d'isoV", "Carreau de Bézier", nV))
                If nV > 2 Then SurfaceBézier1.Valider(nU, nV)
                Géométrie.Remove(Rep)
                Géométrie.Add(SurfaceBézier1, , Rep)
            End If

            If UCase(invite) = "ISOU" Then
                Valeur = Numcara(InputBox("IsoU : Valeur de u", "Carreau de Bézier", 0.5))
                ' The iso parameter must lie in [0, 1], and anything else does nothing. The
                ' default 0.5 extracts the middle iso curve and hides the surface.
                If Valeur >= 0 And Valeur <= 1 Then
                    Bézier1 = SurfaceBézier1.IsoU(Valeur)
                    Géométrie.Add(Bézier1)
                    SurfaceBézier1.Visible = False
                    Géométrie.Remove(Rep)
                    Géométrie.Add(SurfaceBézier1, , Rep)
                End If
            End If

            If UCase(invite) = "ISOV" Then
                Valeur = Numcara(InputBox("IsoV : Valeur de v", "Carreau de Bézier", 0.5))
                If Valeur >= 0 And Valeur <= 1 Then
                    C = SurfaceBézier1.IsoV(Valeur)
                    Bézier1 = C
                    Géométrie.Add(Bézier1)
                    SurfaceBézier1.Visible = False
                    Géométrie.Remove(Rep)
                    Géométrie.Add(SurfaceBézier1, , Rep)
                End If
            End If

        End If
        ' Clears the selection whatever branch ran, including non-surface picks.
        EntitésSélectionnées = New Collection
        Refresh()
    End Sub
    Private Sub QuatreVues_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Passes 1 to Fmère.Ménage whenever this form closes.
        Fmère.Ménage(1)
    End Sub
    Private Sub MenuEdit_Select(sender As Object, e As System.EventArgs) Handles MenuEdit.Select
        MenuInitialise()

        ' This assigns the Entités used by the menus, not a local variable. It limits Edit to the
        ' types that can be copied and pasted.
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Cercle "
        AfficheInfoBulle("Copier / Coller")
        HelpProvider1.SetHelpKeyword(Me, "Editer (3D)")
        ContextMenu = Nothing
        ' Enabling coller
        If My.Computer.Clipboard.ContainsData("CopieAcoller") Then
            MnuColler.Enabled = True
        Else
            MnuColler.Enabled = False
        End If
        CopieMenu(MenuEdit, sender)
    End Sub
    Private Sub MenuEffacer_Popup(sender As Object, e As System.EventArgs) Handles MenuEffacer.Popup
        Dim ME_ As MenuItem
        ' Every item is hidden first, so only the items matched below end up visible. "Tous types"
        ' is always shown.
        For Each ME_ In MenuEffacer.MenuItems
            ME_.Visible = False
        Next

        MnuEffacerTousTypes.Visible = True

        ' InStr tests for substrings of Entités. Because of that, both curve types enable
        ' MnuEffacerCourbes and both surface types enable MnuEffacerSurfaces.
        If InStr(Entités, "Point") > 0 Then MnuEffacerPoints.Visible = True
        If InStr(Entités, "Droite") > 0 Then MnuEffacerDroites.Visible = True
        If InStr(Entités, "Cercle") > 0 Then MnuEffacerCercles.Visible = True
        If InStr(Entités, "Courbe de Bézier") > 0 Then MnuEffacerCourbes.Visible = True
        If InStr(Entités, "Courbe MiCô") > 0 Then MnuEffacerCourbes.Visible = True
        If InStr(Entités, "Surface Bézier") > 0 Then MnuEffacerSurfaces.Visible = True
        If InStr(Entités, "Surface MiCô") > 0 Then MnuEffacerSurfaces.Visible = True
        If InStr(Entités, "Plan") > 0 Then MnuEffacerPlans.Visible = True


        HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")

    End Sub
    Private Sub MnuDep_Click(sender As Object, e As System.EventArgs) Handles MnuDep.Click

    End Sub
End Class
