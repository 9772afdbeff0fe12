' Copies, pastes and collects outlines of geometric elements on a drawing sheet, working through
' shared state in ModuleGlobal. Copier and Contourer both pick one element with Repère. They then
' take either every element that shares its nonzero figure link, or that element alone, calling
' Voir on each and adding its index to Sauf. Copier puts the ElémentsCopiés container on the
' clipboard under the format "CopieAcoller". The paste handler reads that container back, refuses
' it when its Créateur equals the current Racine, and rebuilds each element on the sheet plane at
' Dessin1.Profondeur with its figure link shifted past FigureMax. Planche_Load must run first so
' that ElémentsCopiés exists, and elements are recognised by their full runtime type name, so any
' other type is skipped.
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ModuleGlobal.ElémentsCopiés from the picked element and, at the end, stores that
    ''' container on the clipboard as "CopieAcoller"; when nothing is picked the method leaves
    ''' before the clipboard is touched.
    ''' </summary>
    Private Sub Copier()
        Dim Géo As Object
        'Champ de sélection
        Dim Sélection As String = Entités
        ' Repère receives the allowed entity names in Sélection together with Sauf, so indices
        ' added to Sauf further down are handed to later picks.
        Rep = Repère(Sélection, Où, Près, Sauf, Dans)

        ' The result is tested on Sélection after Repère has been called; "Rien" ends the copy
        ' with no element taken and no clipboard write.
        If Sélection = "Rien" Then Exit Sub 'Néant

        Géo = ModuleGlobal.Géométrie(Rep)
        ' A positive link means the picked element belongs to a figure, and the whole figure is
        ' then copied; zero or below copies the single element.
        ModuleGlobal.FigureCourante = LienFigure(Géo)

        If ModuleGlobal.FigureCourante > 0 Then
            ' Scans the entire Géométrie collection, including the picked element, so the picked
            ' element is copied through the loop like the others.
            For i As Integer = 1 To ModuleGlobal.Géométrie.Count
                'Copier la figure courante
                Dim Élément As Object = ModuleGlobal.Géométrie(i)
                Dim [Type] As String

                ' Types are compared as full names in the form Namespace.Module+Type; renaming a
                ' geometry class or its namespace makes that element fall through the Select
                ' unnoticed.
                [Type] = Élément.GetType().ToString
                Select Case [Type]
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        ' Point1, Droite1, Cercle1, Bézier1 and CourbeLT1 are shared module fields
                        ' used only as scratch here, and each is reset to Nothing after its test.
                        ModuleGlobal.Point1 = CType(Élément, Point3D)
                        If ModuleGlobal.Point1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ' Each matching element is handed to the container's Sélectionné
                            ' property, one at a time.
                            ModuleGlobal.ElémentsCopiés.Sélectionné = Élément
                            ' Recording the index in Sauf keeps the same element out of the
                            ' Sauf-aware picks that follow.
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Point1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Droite"
                        ModuleGlobal.Droite1 = CType(ModuleGlobal.Géométrie(i), Droite)
                        If ModuleGlobal.Droite1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.ElémentsCopiés.Sélectionné = Élément
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Droite1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        ModuleGlobal.Cercle1 = CType(ModuleGlobal.Géométrie(i), Cercle)
                        If ModuleGlobal.Cercle1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.ElémentsCopiés.Sélectionné = Élément
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Cercle1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        ModuleGlobal.Bézier1 = CType(ModuleGlobal.Géométrie(i), Bézier)
                        If ModuleGlobal.Bézier1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.ElémentsCopiés.Sélectionné = Élément
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Bézier1 = Nothing
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        ModuleGlobal.CourbeLT1 = CType(ModuleGlobal.Géométrie(i), CourbeLT)
                        If (ModuleGlobal.CourbeLT1).Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.ElémentsCopiés.Sélectionné = Élément
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.CourbeLT1 = Nothing
                End Select
            Next i
        Else 'Elément unique, y compris point hors figure
            ' A point with no figure, or any element with link 0, is copied alone, using the index
            ' that Repère returned.
            Voir(ModuleGlobal.Géométrie(Rep))
            ModuleGlobal.ElémentsCopiés.Sélectionné = ModuleGlobal.Géométrie(Rep)
            Sauf.Add(Rep)
        End If

        'Sauvegarde les éléments copiés
        My.Computer.Clipboard.SetData("CopieAcoller", ModuleGlobal.ElémentsCopiés)
    End Sub

    ''' <summary>
    ''' Adds a copy of every clipboard element to Géométrie, placed on the sheet's plane, with its
    ''' figure numbers moved above those already in use.
    ''' </summary>
    Private Sub MnuColler_Click(sender As Object, e As EventArgs) Handles MnuColler.Click
        Dim Copie As New CopieAcoller
        ' Example: if FigureMax returns 5, a copied figure with link 2 is pasted as figure 7, so
        ' it cannot merge with existing figure 2.
        Dim NumFig As Integer = FigureMax()
        ' A link of 0 (no figure) stays 0, so a free element stays free once pasted.
        Dim LienCollé As Func(Of Long, Long) = Function(Lien) If(Lien = 0, 0, Lien + NumFig)
        HelpProvider1.SetHelpKeyword(Me, "Coller")
        Me.ContextMenu = Nothing

        ' With no "CopieAcoller" data on the clipboard, the user gets a message and the sheet is
        ' still refreshed at the end.
        If My.Computer.Clipboard.ContainsData("CopieAcoller") Then
            'Récupérer les éléments copiés
            Copie = CType(My.Computer.Clipboard.GetData("CopieAcoller"), CopieAcoller)
            ' Data whose Créateur equals the current project's Racine is refused as a whole, and
            ' no element is added.
            If Copie.Créateur = ModuleGlobal.Fmère.Racine Then
                MsgBox("Les éléments géométriques copiés ne peuvent être collés dans ce projet" & Chr(13) & _
                "car le nom du projet source est identique au nom du projet cible ", vbInformation, "Collage refusé")
            Else
                For i = 1 To Copie.Taille
                    Dim Élément As Object
                    Élément = Copie(i)
                    ' Same full-type-name matching as Copier; any clipboard element of another
                    ' type is dropped silently.
                    Dim [Type] As String = Élément.GetType().ToString

                    'Coller un élément selon son type
                    Select Case [Type]
                        Case "Vallevo.ModuleGéométrie+Point3D"
                            Dim P As Coordonnées
                            Dim NouvFigure As Long
                            ModuleGlobal.Point1 = CType(Élément, Point3D)
                            NouvFigure = LienCollé(ModuleGlobal.Point1.Lien)
                            ' Déplace brings the point into the sheet's frame, where Z is compared
                            ' with the sheet depth.
                            P = Déplace(ModuleGlobal.Point1.Coor, Dessin1.Matrice, Nothing)
                            ' Example: with Profondeur 10 and P.Z 9.5, the gap of 0.5 is at least
                            ' 1e-7, so Z is set to 10 and a new Point3D is built from Replace,
                            ' which maps the point back through the same matrix; a point already
                            ' within 1e-7 is added as it came from the clipboard.
                            If Math.Abs(P.Z - Dessin1.Profondeur) >= 0.0000001 Then
                                P.Z = Dessin1.Profondeur
                                ModuleGlobal.Point1 = New Point3D(Replace(P, Dessin1.Matrice, Nothing))
                            End If
                            ' The link is assigned after any rebuild, because a new Point3D would
                            ' otherwise lose it.
                            ModuleGlobal.Point1.Lien = NouvFigure
                            ModuleGlobal.Géométrie.Add(ModuleGlobal.Point1)
                            ModuleGlobal.Point1 = Nothing

                        Case "Vallevo.ModuleGéométrie+Droite"
                            Dim D As Droite
                            Dim NouvFigure As Long
                            ModuleGlobal.Droite1 = CType(Élément, Droite)
                            NouvFigure = LienCollé(ModuleGlobal.Droite1.Lien)
                            D = CType(Monter(ModuleGlobal.Droite1, Dessin1.Matrice, Nothing), Droite)
                            ' Either endpoint off the plane puts both endpoints at Profondeur
                            ' before Démonter maps the line back.
                            If Math.Abs(D.Pt0.Z - Dessin1.Profondeur) >= 0.0000001 Or Math.Abs(D.Pt1.Z - Dessin1.Profondeur) >= 0.0000001 Then
                                D.Pt0.Z = Dessin1.Profondeur
                                D.Pt1.Z = Dessin1.Profondeur
                                ModuleGlobal.Droite1 = CType(Démonter(D, Dessin1.Matrice, Nothing), Droite)
                                ModuleGlobal.Droite1.Visible = True
                            End If
                            ModuleGlobal.Droite1.Lien = NouvFigure
                            ModuleGlobal.Géométrie.Add(ModuleGlobal.Droite1)
                            ModuleGlobal.Droite1 = Nothing

                        Case "Vallevo.ModuleGéométrie+Cercle"
                            Dim C As Cercle
                            Dim P As Coordonnées
                            Dim NouvFigure As Long
                            ModuleGlobal.Cercle1 = CType(Élément, Cercle)
                            NouvFigure = LienCollé(ModuleGlobal.Cercle1.Lien)
                            C = CType(Monter(ModuleGlobal.Cercle1, Dessin1.Matrice, Nothing), Cercle)
                            ' A circle keeps its Cercle type only when |Matrice(2,2)| is within
                            ' 1e-7 of 1, for example 0.99999995; a value such as 0.7 sends it to
                            ' the Else branch, where it becomes a CourbeLT.
                            If 1 - (Math.Abs(C.Matrice(2, 2))) <= 0.0000001 Then
                                If Math.Abs(C.Vecteur.Z - Dessin1.Profondeur) >= 0.0000001 Then
                                    C.Vecteur.Z = Dessin1.Profondeur
                                    ModuleGlobal.Cercle1 = CType(Démonter(C, Dessin1.Matrice, Nothing), Cercle)
                                End If
                                ModuleGlobal.Cercle1.Lien = NouvFigure
                                ModuleGlobal.Géométrie.Add(ModuleGlobal.Cercle1)
                                ' The scratch field is left holding a full 0 to 2π circle, not
                                ' Nothing.
                                ModuleGlobal.Cercle1 = New Cercle(0, Math.PI * 2)
                            Else 'Cercle transformé en courbe de Bézier
                                ModuleGlobal.CourbeLT1 = New CourbeLT(New Collection)
                                ' Each point from C.Points is put at depth Profondeur in the sheet
                                ' frame and mapped back with Replace before it is added to the new
                                ' curve's Lieu.
                                For Each Coor In C.Points
                                    P = CType(Coor, Coordonnées)
                                    P.Z = Dessin1.Profondeur
                                    P = Replace(P, Dessin1.Matrice, Nothing)
                                    ModuleGlobal.CourbeLT1.Lieu.Add(P)
                                Next

                                ' The curve holds only Lieu points at this stage; Tangenter is
                                ' called on them before Valider.
                                ModuleGlobal.CourbeLT1.Tangenter(Nothing)
                                ModuleGlobal.CourbeLT1.Valider()
                                ModuleGlobal.CourbeLT1.Visible = True
                                ModuleGlobal.CourbeLT1.Lien = NouvFigure
                                ModuleGlobal.Géométrie.Add(ModuleGlobal.CourbeLT1)
                                ModuleGlobal.CourbeLT1 = New CourbeLT(New Collection)
                            End If

                        Case "Vallevo.ModuleGéométrie+CourbeLT"
                            Dim CLT, L As CourbeLT
                            Dim P As Coordonnées
                            Dim NouvFigure As Long
                            CLT = CType(Élément, CourbeLT)
                            NouvFigure = LienCollé(CLT.Lien)
                            ' Monter gives the curve in the sheet frame, and its Lieu and tangents
                            ' are copied from there into a fresh CourbeLT rather than edited in
                            ' place.
                            L = CType(Monter(CLT, Dessin1.Matrice, Nothing), CourbeLT)

                            ModuleGlobal.CourbeLT1 = New CourbeLT(New Collection)

                            'Lieu en 3D : on agit comme pour toute courbe de Bézier,
                            'les nouvelles coordonnées à Profondeur de la Planche
                            'mais le 2D est contraint par la fonction Monter()
                            P = Nothing
                            For j As Integer = 1 To L.Lieu.Count
                                P = CType(L.Lieu(j), Coordonnées)
                                P.Z = Dessin1.Profondeur
                                ModuleGlobal.CourbeLT1.Lieu.Add(P)
                            Next

                            ' Tangents get Z = 0 while Lieu points get Profondeur, so the tangents
                            ' are given no component along the depth axis.
                            For j As Integer = 1 To L.Tangentes0.Count
                                P = CType(L.Tangentes0(j), Coordonnées)
                                P.Z = 0
                                ModuleGlobal.CourbeLT1.Tangentes0.Add(P)
                            Next

                            For j As Integer = 1 To L.Tangentes1.Count
                                P = CType(L.Tangentes1(j), Coordonnées)
                                P.Z = 0
                                ModuleGlobal.CourbeLT1.Tangentes1.Add(P)
                            Next

                            ' The rebuilt curve is mapped back through Démonter before it is
                            ' validated and added.
                            ModuleGlobal.CourbeLT1 = CType(Démonter(ModuleGlobal.CourbeLT1, Dessin1.Matrice, Nothing), CourbeLT)
                            ModuleGlobal.CourbeLT1.Valider()
                            ModuleGlobal.CourbeLT1.Visible = True
                            ' Colour is read late-bound from the original clipboard element, since
                            ' the rebuilt curve starts without it.
                            ModuleGlobal.CourbeLT1.Couleur = CType(Élément.Couleur, Drawing.Color) 'Décodage commun
                            ModuleGlobal.CourbeLT1.Lien = NouvFigure
                            ModuleGlobal.Géométrie.Add(ModuleGlobal.CourbeLT1)
                            ModuleGlobal.CourbeLT1 = New CourbeLT(New Collection)

                        Case "Vallevo.ModuleGéométrie+Bézier"
                            Dim B, C As Bézier
                            Dim P As Coordonnées
                            Dim NouvFigure As Long
                            B = CType(Élément, Bézier)
                            NouvFigure = LienCollé(B.Lien)
                            C = CType(Monter(B, Dessin1.Matrice, Nothing), Bézier)
                            ModuleGlobal.Bézier1 = New Bézier(New Collection)
                            P = Nothing
                            ' Every control point of the Réseau is flattened to Profondeur; the
                            ' rest follows the same steps as the CourbeLT case.
                            For j As Integer = 1 To C.Réseau.Count
                                P = CType(C.Réseau(j), Coordonnées)
                                P.Z = Dessin1.Profondeur
                                ModuleGlobal.Bézier1.Réseau.Add(P)
                            Next

                            ModuleGlobal.Bézier1 = CType(Démonter(ModuleGlobal.Bézier1, Dessin1.Matrice, Nothing), Bézier)
                            ModuleGlobal.Bézier1.Valider()
                            ModuleGlobal.Bézier1.Visible = True
                            ModuleGlobal.Bézier1.Couleur = CType(Élément.Couleur, Drawing.Color) 'Décodage commun
                            ModuleGlobal.Bézier1.Lien = NouvFigure
                            ModuleGlobal.Géométrie.Add(ModuleGlobal.Bézier1)
                            ModuleGlobal.Bézier1 = New Bézier(New Collection)

                    End Select
                Next i
                ' Runs only after a paste that was not refused, followed by PetitPoucet.
                Refresh()
                PetitPoucet()
            End If
        Else
            MsgBox("Il n'y a pas d'élément géométrique copié", vbInformation, "Coller")
        End If
        ' Runs in every case, including a refused paste and an empty clipboard.
        Refresh()
    End Sub

    Private Sub Planche_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Replaces the shared container each time a Planche loads, so Copier always has a
        ' container to fill and earlier selections held in memory are dropped.
        ModuleGlobal.ElémentsCopiés = New CopieAcoller
        ' The help file is looked up in ChmPath, and topics are opened by keyword through the
        ' index.
        HelpProvider1.HelpNamespace = ModuleGlobal.ChmPath + "\Micosysteme.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
    End Sub

    Private Sub MnuHachures_Click(sender As Object, e As EventArgs) Handles MnuHachures.Click
        ModuleGlobal.Mode = "Hachures"
        HelpProvider1.SetHelpKeyword(Me, "Hachures")
        AfficheInfoBulle("Création de hachures:" & Chr(13) & _
                        "Sélectionner les éléments" & Chr(13) & _
                        "du contour à hachurer")
        ' This space-padded list of names becomes the Sélection that Contourer hands to Repère;
        ' points are not in it.
        Entités = " Droite Cercle Courbe de Bézier Courbe MiCô "
    End Sub

    ''' <summary>
    ''' Same picking as Copier, but the chosen elements go into ModuleGlobal.Contour and nothing is
    ''' written to the clipboard.
    ''' </summary>
    Private Sub Contourer()
        Dim Géo As Object
        'Champ de sélection
        Dim Sélection As String = Entités
        Rep = Repère(Sélection, Où, Près, Sauf, Dans)

        If Sélection = "Rien" Then Exit Sub 'Néant

        Géo = ModuleGlobal.Géométrie(Rep)
        ModuleGlobal.FigureCourante = LienFigure(Géo)

        ' For a figure, every line, circle, Bézier and CourbeLT with the same link is added; any
        ' Point3D in the figure is left out of the contour.
        If ModuleGlobal.FigureCourante > 0 Then
            For i As Integer = 1 To ModuleGlobal.Géométrie.Count
                'Contour de la figure courante
                Dim Élément As Object = ModuleGlobal.Géométrie(i)
                Dim [Type] As String
                [Type] = Élément.GetType().ToString
                Select Case [Type]
                    Case "Vallevo.ModuleGéométrie+Droite"
                        ModuleGlobal.Droite1 = CType(ModuleGlobal.Géométrie(i), Droite)
                        If ModuleGlobal.Droite1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.Contour.Add(Élément)
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Droite1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        ModuleGlobal.Cercle1 = CType(ModuleGlobal.Géométrie(i), Cercle)
                        If (ModuleGlobal.Cercle1).Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.Contour.Add(Élément)
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Cercle1 = Nothing
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        ModuleGlobal.Bézier1 = CType(ModuleGlobal.Géométrie(i), Bézier)
                        If ModuleGlobal.Bézier1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.Contour.Add(Élément)
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.Bézier1 = Nothing
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        ModuleGlobal.CourbeLT1 = CType(ModuleGlobal.Géométrie(i), CourbeLT)
                        If ModuleGlobal.CourbeLT1.Lien = ModuleGlobal.FigureCourante Then
                            Voir(Élément)
                            ModuleGlobal.Contour.Add(Élément)
                            Sauf.Add(i)
                        End If
                        ModuleGlobal.CourbeLT1 = Nothing
                End Select
            Next i
        Else
            ' An element with no figure is added to Contour alone and excluded from later picks
            ' through Sauf.
            Voir(ModuleGlobal.Géométrie(Rep))
            ModuleGlobal.Contour.Add(ModuleGlobal.Géométrie(Rep))
            Sauf.Add(Rep)
        End If
    End Sub

End Class
