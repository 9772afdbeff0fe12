' Saves the whole drawing session to a text file in a fixed order: a version marker, the space
' bounds and display settings, colours, font and line styles, every geometry object tagged with
' its runtime type name, the open MDI windows, object links, grid settings per sheet, and the
' active window. Every field goes out through the VB Write statement on a file number taken from
' FreeFile, so a loader must read the fields back in exactly this sequence. The recent-files list
' is updated before the file is opened. The form title and last folder are refreshed after the
' file is closed.
Option Strict Off
Option Explicit On
Partial Public Class FeuilleMère
	Inherits System.Windows.Forms.Form



    Private Sub Sauvegarde(ByVal Fichier As String)
        Dim FichierLibre As Integer
        Dim Fenetre As New System.Windows.Forms.Form
        ' Typed as Object so each element can be handed to the matching typed Ecrire routine, with
        ' the conversion resolved at run time under Option Strict Off.
        Dim item As Object

0:      FichierLibre = FreeFile() '- Récupérer le numéro du premier fichier LIBRE
1:      RécentsUpdate(Fichier) '- Mettre à jours les éléments récents de FichierRécents.ini
2:      FileOpen(FichierLibre, Fichier, OpenMode.Output)

4:      Write(FichierLibre, "MiCôSystème 1.5") ' Marque de version
5:      Write(FichierLibre, Espace.Xmini)
6:      Write(FichierLibre, Espace.Xmaxi)
7:      Write(FichierLibre, Espace.Ymini)
8:      Write(FichierLibre, Espace.Ymaxi)
9:      Write(FichierLibre, Espace.Zmini)
10:     Write(FichierLibre, Espace.Zmaxi)
11:     Write(FichierLibre, NuméroPlanche)
12:     Write(FichierLibre, Unité)

        ' Display sizes follow the plate number and unit; changing their order shifts every later
        ' field for the reader.
        Write(FichierLibre, TailleDesPoints)
        Write(FichierLibre, TailleDesFlèches)
        Write(FichierLibre, Marge)

13:     Write(FichierLibre, CouleurRéférentiels.ToArgb) : Write(FichierLibre, CouleurLigneRappel.ToArgb) : Write(FichierLibre, CouleurPoints.ToArgb) : Write(FichierLibre, CouleurDroites.ToArgb) : Write(FichierLibre, CouleurPapier.ToArgb)
        ' Colours are stored as ARGB integers, and their order here is the order the loader must
        ' use to rebuild them.
        Write(FichierLibre, CouleurCourbeBézier.ToArgb) : Write(FichierLibre, CouleurParDéfaut.ToArgb) : Write(FichierLibre, CouleurContourCarreau.ToArgb) : Write(FichierLibre, CouleurIsoCarreau.ToArgb) : Write(FichierLibre, CouleurCourbeLT.ToArgb)
        Write(FichierLibre, CouleurTangente.ToArgb) : Write(FichierLibre, CouleurIsoSurfaceLT.ToArgb)
        Write(FichierLibre, CouleurContourLT.ToArgb) : Write(FichierLibre, CouleurCercle.ToArgb) : Write(FichierLibre, CouleurPlan.ToArgb)
        Write(FichierLibre, CouleurEffacé.ToArgb)

        ' The font and the two dash styles are written through helpers, so their field layout
        ' lives in those routines.
        EcrirePolice(FichierLibre, Police)

        Write(FichierLibre, FormatCote) : Write(FichierLibre, OrientationCote)
        EcrireStyle(FichierLibre, StylePointillé)

14:     EcrireStyle(FichierLibre, StyleMixte)
        Write(FichierLibre, EpaisseurTraitFort) : Write(FichierLibre, EpaisseurTraitMoyen) : Write(FichierLibre, EpaisseurTraitFin)

        ' Enregistrement des données

15:     Write(FichierLibre, Géométrie.Count)
19:     For Each item In Géométrie
            ' The full type name precedes each record so a reader knows which parser to apply to
            ' the fields that follow.
            Write(FichierLibre, item.GetType.ToString) 'Qu'elle est l'objet
            Select Case item.GetType.ToString
                ' Matching uses the exact namespace-qualified name, with + marking a nested type;
                ' an element of any unlisted type gets only its name written, with no data after
                ' it.
                Case "Vallevo.ModuleGéométrie+Point3D"
                    EcrirePoint(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Droite"
                    EcrireDroite(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    EcrireCercle(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Bézier"
                    EcrireBézier(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    EcrireCourbeLT(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                    EcrireCarreau(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Surface"
                    EcrireSurface(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Plan"
                    EcrirePlan(FichierLibre, item)

                Case "Vallevo.ModuleGéométrie+Cote"
                    EcrireCote(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Texte"
                    EcrireTexte(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Zone"
                    EcrireZone(FichierLibre, item)
                Case "Vallevo.ModuleGéométrie+Symbole"
                    EcrireSymbole(FichierLibre, item)
            End Select
        Next

        ' Enregistrement des fenêtres ouvertes

        Write(FichierLibre, UBound(MdiChildren))
25:     For I As Integer = 0 To UBound(MdiChildren)
            ' The number written before this loop is the highest index, not the count, so three
            ' open windows store 2.
            Fenetre = MdiChildren(I)
            Write(FichierLibre, Fenetre.GetType.ToString)
            ' Only four-view and Planche windows get extra data; any other child is recorded by
            ' its type name alone.
            If Fenetre.GetType.ToString = "Vallevo.QuatreVues" Then
                EcrireQuatreVues3D(FichierLibre, Fenetre)
            ElseIf Fenetre.GetType.ToString = "Vallevo.Planche" Then 'Les planches 2D
                EcrirePlanche(FichierLibre, Fenetre)
            End If
        Next I

        ' Enregistrement des liens entre les objets
        EcrireLien(FichierLibre)

        ' A fixed marker string separates the grid section from the links written just before it.
        Write(FichierLibre, "Quadrillage spécifique")
        ' Grid values are written only when some child is active; each Planche then adds its
        ' spacing followed by its on/off flag, in MdiChildren order.
        If ActiveMdiChild IsNot Nothing Then
            For Each A2 As System.Windows.Forms.Form In MdiChildren
                If A2.GetType.ToString = "Vallevo.Planche" Then
                    Dim A3 As Planche = A2
                    Write(FichierLibre, A3.Dessin1.EcartementDeGrille)
                    Write(FichierLibre, A3.Dessin1.CadrillageActif)
                End If
            Next
        End If

        ' The last field is either a fixed marker or the active child's Tag, letting the loader
        ' restore which window had focus.
        If ActiveMdiChild Is Nothing Then
            Write(FichierLibre, "Pas de feuille active")
        Else
            Write(FichierLibre, ActiveMdiChild.Tag) 'Ecriture de la feuille active
        End If

        FileClose(FichierLibre)

28:     If IO.File.Exists(Fichier) Then
            ' Racine becomes the file name without extension and DernierChemin its folder, so
            ' Projets\Pièce.txt gives Pièce and Projets.
            Racine = IO.Path.GetFileNameWithoutExtension(Fichier)
            DernierChemin = IO.Path.GetDirectoryName(Fichier)
        End If
        ' If the existence check failed, the title shows the previous Racine value unchanged.
        Me.Text = Racine

    End Sub


End Class
