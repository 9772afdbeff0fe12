' Loads and saves drawing projects in the ".cao" format through the Visual Basic Input/Write file
' functions, and handles the File menu commands that open projects. Each Ecrire routine writes
' fields in a fixed order, and its Lire partner must read them back in exactly that order from the
' same file number FF. LireSymbole rebuilds a symbol field by field, dispatching each geometry
' entry on the type name stored just before it. The open, recent-file and last-file commands first
' offer to save, then close every MDI child, then hand the chosen path to Lecture. The File menu's
' Select handler keeps the recent-file submenu in step with the FichiersRécents collection and
' with the files still on disk.
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

#Region "Format binaire"
    ''' <summary>
    ''' Reads a symbol in the order its fields were stored: name, tag, geometry list, text list,
    ''' HVA, orientation, position, bounds, colour, visibility, then the two link lists. Each list
    ''' is preceded by its count, and each geometry entry by its full type name, so the case strings
    ''' must match the stored names exactly.
    ''' </summary>
    Private Function LireSymbole(ByVal FF As Integer) As Symbole
        Dim figure As String = ""
        Dim NbFigure As Integer
        Dim y As Double
        Dim x, z As Double
        Dim StyleInt As Integer
        LireSymbole.Nom = ""
        Input(FF, LireSymbole.Nom)
        LireSymbole.Tag = ""
        Input(FF, LireSymbole.Tag)
        LireSymbole.Géométrie = New Collection
        ' NbFigure is reused as the count for all four lists; a count of 0 leaves that collection
        ' empty and reads nothing more for it.
        Input(FF, NbFigure)
        For indice As Integer = 1 To NbFigure
            Input(FF, figure)
            Select Case figure
                Case "Vallevo.ModuleGéométrie+Droite"
                    LireSymbole.Géométrie.Add(LireDroite(FF))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    LireSymbole.Géométrie.Add(LireCercle(FF))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    LireSymbole.Géométrie.Add(LireBézier(FF))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    LireSymbole.Géométrie.Add(LireCourbeLT(FF))
                Case "Vallevo.ModuleGéométrie+Zone"
                    LireSymbole.Géométrie.Add(LireZone(FF))
            End Select
        Next indice
        LireSymbole.Ecritures = New Collection
        Input(FF, NbFigure)
        For indice As Integer = 1 To NbFigure
            LireSymbole.Ecritures.Add(LireTexte(FF))
        Next
        LireSymbole.HVA = ""
        Input(FF, LireSymbole.HVA)
        Input(FF, LireSymbole.Orientation)
        ' The coordinates are stored in x, z, y order and passed to Vecteur in that same order.
        Input(FF, x)
        Input(FF, z)
        Input(FF, y)
        LireSymbole.Position = New Vecteur(x, z, y)
        Input(FF, LireSymbole.Xmin)
        Input(FF, LireSymbole.Xmax)
        Input(FF, LireSymbole.Ymin)
        Input(FF, LireSymbole.Ymax)
        Input(FF, StyleInt)
        ' A stored 0 means no colour and becomes Color.Empty; any other integer is taken as a
        ' packed ARGB value by Color.FromArgb.
        If StyleInt = 0 Then
            LireSymbole.Couleur = Color.Empty
        Else : LireSymbole.Couleur = Color.FromArgb(StyleInt)
        End If
        Input(FF, LireSymbole.Visible)

        ' Link entries may also be a Boolean or a bare Coordonnées, besides the geometry types;
        ' the Coordonnées values are read inline in x, z, y order rather than through a helper.
        Dim objet As Boolean
        LireSymbole.LienPrincipal = New Collection
        Input(FF, NbFigure)
        For indice As Integer = 1 To NbFigure
            Input(FF, figure)
            Select Case figure
                Case "System.Boolean"
                    Input(FF, objet)
                    LireSymbole.LienPrincipal.Add(objet)
                Case "Vallevo.ModuleGéométrie+Coordonnées"
                    Input(FF, x)
                    Input(FF, z)
                    Input(FF, y)
                    LireSymbole.LienPrincipal.Add(New Coordonnées(x, z, y))
                Case "Vallevo.ModuleGéométrie+Point3D"
                    LireSymbole.LienPrincipal.Add(LirePoint(FF))
                Case "Vallevo.ModuleGéométrie+Droite"
                    LireSymbole.LienPrincipal.Add(LireDroite(FF))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    LireSymbole.LienPrincipal.Add(LireCercle(FF))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    LireSymbole.LienPrincipal.Add(LireBézier(FF))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    LireSymbole.LienPrincipal.Add(LireCourbeLT(FF))
                Case "Vallevo.ModuleGéométrie+Zone"
                    LireSymbole.LienPrincipal.Add(LireZone(FF))
            End Select
        Next indice

        ' Same layout and dispatch as LienPrincipal above; the two lists are stored one after the
        ' other.
        LireSymbole.LienRéférent = New Collection
        Input(FF, NbFigure)
        For indice As Integer = 1 To NbFigure
            Input(FF, figure)
            Select Case figure
                Case "System.Boolean"
                    Input(FF, objet)
                    LireSymbole.LienRéférent.Add(objet)
                Case "Vallevo.ModuleGéométrie+Coordonnées"
                    Input(FF, x)
                    Input(FF, z)
                    Input(FF, y)
                    LireSymbole.LienRéférent.Add(New Coordonnées(x, z, y))
                Case "Vallevo.ModuleGéométrie+Point3D"
                    LireSymbole.LienRéférent.Add(LirePoint(FF))
                Case "Vallevo.ModuleGéométrie+Droite"
                    LireSymbole.LienRéférent.Add(LireDroite(FF))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    LireSymbole.LienRéférent.Add(LireCercle(FF))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    LireSymbole.LienRéférent.Add(LireBézier(FF))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    LireSymbole.LienRéférent.Add(LireCourbeLT(FF))
                Case "Vallevo.ModuleGéométrie+Zone"
                    LireSymbole.LienRéférent.Add(LireZone(FF))
            End Select
        Next indice
    End Function
    'Ecriture Style et Police
    Private Sub EcrireStyle(ByVal FF As Integer, ByVal Style() As Single)
        ' The upper bound, not the element count, is written first: a four-element array writes 3
        ' followed by four values. A Nothing array writes only 0.
        Dim Valeur As Integer = 0
        If Style Is Nothing Then
            Write(FF, Valeur)
        Else : Write(FF, UBound(Style))
            For indice As Integer = 0 To UBound(Style)
                Write(FF, Style(indice))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads back the upper bound written by EcrireStyle and sizes the array to it, so a stored 3
    ''' gives Style(3) and four values are read. A stored 0 yields Nothing and reads no values.
    ''' </summary>
    Private Sub LireStyle(ByVal FF As Integer, ByRef Style() As Single)
        Dim Valeur As Integer
        Input(FF, Valeur)
        If Valeur = 0 Then
            Style = Nothing
        Else
            ReDim Style(Valeur)
            For indice As Integer = 0 To Valeur
                Input(FF, Style(indice))
            Next
        End If
    End Sub
    Private Sub EcrirePolice(ByVal FF As Integer, ByVal Pol As Font)
        ' When no font is given, the form's Police is written in its place, so the reader always
        ' finds four font fields.
        If Pol Is Nothing Then Pol = Police
        Write(FF, Pol.FontFamily.Name)
        Write(FF, Pol.Size)
        Write(FF, Pol.Style)
        Write(FF, Pol.Unit)
    End Sub
    ''' <summary>
    ''' Reads family name, size, style and unit in the order EcrirePolice wrote them, and builds a
    ''' new Font from them.
    ''' </summary>
    Private Function LirePolice(ByVal FF As Integer) As Font
        Dim Nom As String = ""
        Input(FF, Nom)
        Dim Taille As Single
        Input(FF, Taille)
        Dim Style As FontStyle
        Input(FF, Style)
        Dim Unité As GraphicsUnit
        Input(FF, Unité)
        Return New Font(Nom, Taille, Style, Unité)
    End Function

    'Ecriture matrice Quatre Vues Plache
    Private Sub EcrireMatrice(ByVal FF As Integer, ByVal Matrice(,) As Double)
        ' Writes a 3×3 matrix row by row, nine values in all, with z as the row and t as the
        ' column.
        Dim z As Integer                'Compteur de ligne
        Dim t As Integer                'Compteur de colonne
        ' With no matrix, nine zeros are still written so that LireMatrice always finds nine
        ' values to read.
        If Matrice Is Nothing Then
            z = 0
            Do
                t = 0
                Do
                    Write(FF, 0)
                    t += 1
                Loop Until t = 3
                z += 1
            Loop Until z = 3
        Else
            z = 0
            Do
                t = 0
                Do
                    Write(FF, Matrice(z, t))
                    t += 1
                Loop Until t = 3
                z += 1
            Loop Until z = 3
        End If
    End Sub
    Private Sub LireMatrice(ByVal FF As Integer, ByRef Matrice(,) As Double)
        Dim z As Integer                'Compteur de ligne
        Dim t As Integer                'Compteur de colonne
        ' Resizes to bounds 2,2, a 3×3 array, replacing whatever the caller's matrix held before
        ' the nine values are read row by row.
        ReDim Matrice(2, 2)
        z = 0
        Do
            t = 0
            Do
                Input(FF, Matrice(z, t))
                t += 1
            Loop Until t = 3
            z += 1
        Loop Until z = 3
    End Sub
    Private Sub EcrireQuatreVues3D(ByVal FF As Integer, ByVal Page3D As QuatreVues)
        ' The four views are stored as F, G, D, P, each as its matrix followed by its depth;
        ' LireQuatreVues3D relies on this order.
        EcrireMatrice(FF, Page3D.VueF.Matrice)
        Write(FF, Page3D.VueF.Profondeur)
        EcrireMatrice(FF, Page3D.VueG.Matrice)
        Write(FF, Page3D.VueG.Profondeur)
        EcrireMatrice(FF, Page3D.VueD.Matrice)
        Write(FF, Page3D.VueD.Profondeur)
        EcrireMatrice(FF, Page3D.VueP.Matrice)
        Write(FF, Page3D.VueP.Profondeur)
    End Sub

    ''' <summary>
    ''' The window is shown before its matrices are read, because its Load writes the default
    ''' views; Cadrage then centres the views read.
    ''' </summary>
    Private Function LireQuatreVues3D(ByVal FF As Integer) As QuatreVues
        LireQuatreVues3D = New QuatreVues
        ' Setting MdiParent before Show makes the window open as a child of this main form.
        LireQuatreVues3D.MdiParent = Me
        LireQuatreVues3D.Show()
        LireMatrice(FF, LireQuatreVues3D.VueF.Matrice)
        Input(FF, LireQuatreVues3D.VueF.Profondeur)
        LireMatrice(FF, LireQuatreVues3D.VueG.Matrice)
        Input(FF, LireQuatreVues3D.VueG.Profondeur)
        LireMatrice(FF, LireQuatreVues3D.VueD.Matrice)
        Input(FF, LireQuatreVues3D.VueD.Profondeur)
        LireMatrice(FF, LireQuatreVues3D.VueP.Matrice)
        Input(FF, LireQuatreVues3D.VueP.Profondeur)
        LireQuatreVues3D.Cadrage()
    End Function
    'Ecriture Planche
    Private Sub EcrirePlanche(ByVal FF As Integer, ByVal Planche As Planche)
        ' Writes the single drawing's matrix and depth, then its scale, paper size, centring,
        ' origin, title and border flag, then the sheet's Tag; LirePlanche reads these back in the
        ' same order.
        EcrireMatrice(FF, Planche.Dessin1.Matrice)
        Write(FF, Planche.Dessin1.Profondeur)
        Write(FF, Planche.Dessin1.EchDessin)
        Write(FF, Planche.Dessin1.LargeurPapier)
        Write(FF, Planche.Dessin1.HauteurPapier)
        Write(FF, Planche.Dessin1.CentrageH)
        Write(FF, Planche.Dessin1.CentrageV)
        Write(FF, Planche.Dessin1.H0)
        Write(FF, Planche.Dessin1.V0)
        Write(FF, Planche.Dessin1.Titre)
        Write(FF, Planche.Dessin1.VoirBordure)
        Write(FF, Planche.Tag)
    End Sub

    Private Function LirePlanche(ByVal FF As Integer) As Planche
        LirePlanche = New Planche
        LireMatrice(FF, LirePlanche.Dessin1.Matrice)
        Input(FF, LirePlanche.Dessin1.Profondeur)
        Input(FF, LirePlanche.Dessin1.EchDessin)
        Input(FF, LirePlanche.Dessin1.LargeurPapier)
        Input(FF, LirePlanche.Dessin1.HauteurPapier)
        Input(FF, LirePlanche.Dessin1.CentrageH)
        Input(FF, LirePlanche.Dessin1.CentrageV)
        Input(FF, LirePlanche.Dessin1.H0)
        Input(FF, LirePlanche.Dessin1.V0)
        Input(FF, LirePlanche.Dessin1.Titre)
        ' The title read from the file also becomes the window caption of the sheet.
        LirePlanche.Text = LirePlanche.Dessin1.Titre
        Input(FF, LirePlanche.Dessin1.VoirBordure)
        Input(FF, LirePlanche.Tag)
    End Function
#End Region
    'Menu Fichier-Ouvrir
    Private Sub MnuFichierOuvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierOuvrir.Click
        HelpProvider1.SetHelpKeyword(Me, "Ouvrir")
        Dim Dialogue As New OpenFileDialog            'Dialogue de ouverture
        ' With a project open, the user is asked whether to save it; Cancel leaves everything
        ' untouched, while Yes or No goes on to close every child window.
        If ActiveMdiChild IsNot Nothing Then      'Avant de rouvrie on ferme ce qui est ouvert
            Dim Résultat As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Ouvrir un projet")
            If Résultat = MsgBoxResult.Yes Then         'On enregistre
                ' An unnamed project ("Nouveau") is saved through the Save menu command, otherwise
                ' it is rewritten to DernierChemin\Racine.cao.
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else : Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Résultat = MsgBoxResult.Cancel Then Exit Sub   'else : on quitte
            For Each Fille As Form In MdiChildren   'On ferme toutes les filles
                Fille.Dispose()
                Fille.Close()
            Next
            ' The caption returns to Appli once no project is open.
            Text = Appli
        End If
        Dialogue.InitialDirectory = DernierChemin
        Dialogue.FileName = ""
        Dialogue.Title = "OUVRIR"
        Dialogue.Filter = "Dessin technique (*.cao)|*.cao"
        If Dialogue.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The extension is compared case-sensitively, so a name ending in ".CAO" is refused
            ' with the error message.
            If System.IO.Path.GetExtension(Dialogue.FileName) = ".cao" Then
                ' Fichier keeps the chosen path before Lecture loads the project.
                Fichier = Dialogue.FileName
                Lecture(Fichier)
            Else
                MsgBox("Type de fichier incorrect", MsgBoxStyle.Critical, "FICHIER")
            End If
        End If
        Dialogue.Dispose()
    End Sub

    'Menu Fichier
    Private Sub MnuFichier_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuFichier.Select
        Dim Fich As String
        ' With an empty recent list, both recent-file entries are disabled and the menu is copied
        ' before leaving early, so the per-item loop never runs.
        If FichiersRécents.Count = 0 Then     'Gestion de La liste des derniers fichiers ouverts
            MnuFichierRécents.Enabled = False
            MnuFichierDernier.Enabled = False
            CopieMenu(MnuFichier, sender)
            Exit Sub
        Else
            MnuFichierRécents.Enabled = True
            MnuFichierDernier.Enabled = True
        End If
        ' Menu item indexes start at 0 while FichiersRécents is indexed from 1, hence item.Index +
        ' 1; items beyond the list's count are hidden.
        For Each item As MenuItem In MnuFichierRécents.MenuItems
            If item.Index < FichiersRécents.Count Then
                Fich = CStr(FichiersRécents(item.Index + 1))
                ' Dir returns the bare file name if the file still exists and an empty string if
                ' it does not, so missing files are hidden from the menu.
                Fich = Dir(Fich)
                If Len(Fich) = 0 Then
                    MnuFichierRécents.MenuItems(item.Index).Visible = False
                Else : Fich = Microsoft.VisualBasic.Left(Fich, InStr(Fich, ".") - 1)
                    item.Text = Fich
                    item.Enabled = True
                    item.Visible = True
                End If
            Else : item.Visible = False
            End If
        Next
        ' With no project open, the most recent file can always be reopened.
        If ActiveMdiChild Is Nothing Then
            MnuFichierRécents.MenuItems(0).Enabled = True
            MnuFichierDernier.Enabled = True
        Else
            If Text <> "" And _
               MnuFichierRécents.MenuItems(0).Text <> "" Then
                ' If the caption contains the most recent file's name, that file is taken to be
                ' the open one, and both ways of reopening it are disabled.
                If InStr(Text, MnuFichierRécents.MenuItems(0).Text) > 0 Then
                    MnuFichierRécents.MenuItems(0).Enabled = False
                    MnuFichierDernier.Enabled = False
                End If
            End If
        End If
        ' The menu is copied on this path as well as on the empty-list path above.
        CopieMenu(MnuFichier, sender)
        HelpProvider1.SetHelpKeyword(Me, "Fichiers")
    End Sub

    'Menu fichier dernier  
    Private Sub MnuFichierDernier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierDernier.Click
        ' Loads the first entry of the recent list, the most recently used file.
        Fichier = CStr(FichiersRécents(1))
        Lecture(Fichier)
        HelpProvider1.SetHelpKeyword(Me, "Dernier")
    End Sub

    'menu fichier récents

    Private Sub MnuFichierRécent1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent1.Click
        ' Same save prompt and close sequence as the Open command, then the recent entry at
        ' position 1 is loaded.
        If ActiveMdiChild IsNot Nothing Then      'Avant de rouvrir on ferme ce qui est ouvert
            Dim Résultat As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Nouveau projet")
            If Résultat = MsgBoxResult.Yes Then         'on enregistre
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else : Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Résultat = MsgBoxResult.Cancel Then Exit Sub 'else : on quitte
            For Each Fille As Form In MdiChildren   'On ferme toutes les filles
                Fille.Dispose()
                Fille.Close()
            Next
            Text = Appli
        End If
        Fichier = CStr(FichiersRécents(1))
        Lecture(Fichier)
        Exit Sub
    End Sub

    Private Sub MnuFichierRécent2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent2.Click
        ' Same sequence as MnuFichierRécent1_Click, but loads the recent entry at position 2.
        If ActiveMdiChild IsNot Nothing Then      'Avant de rouvrir on ferme ce qui est ouvert
            Dim Résultat As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Nouveau projet")
            If Résultat = MsgBoxResult.Yes Then         'on enregistre
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else : Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Résultat = MsgBoxResult.Cancel Then Exit Sub 'else : on quitte
            For Each Fille As Form In MdiChildren   'On ferme toutes les filles
                Fille.Dispose()
                Fille.Close()
            Next
            Text = Appli
        End If
        Fichier = CStr(FichiersRécents(2))
        Lecture(Fichier)
        Exit Sub
    End Sub

    Private Sub MnuFichierRécent3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent3.Click
        ' Same sequence as MnuFichierRécent1_Click, but loads the recent entry at position 3.
        If ActiveMdiChild IsNot Nothing Then      'Avant de rouvrir on ferme ce qui est ouvert
            Dim Résultat As MsgBoxResult = MsgBox("Enregistrer le projet en cours", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, "Nouveau projet")
            If Résultat = MsgBoxResult.Yes Then         'on enregistre
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else : Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Résultat = MsgBoxResult.Cancel Then Exit Sub 'else : on quitte
            For Each Fille As Form In MdiChildren   'On ferme toutes les filles
                Fille.Dispose()
                Fille.Close()
            Next
            Text = Appli
        End If
        Fichier = CStr(FichiersRécents(3))
        Lecture(Fichier)
        Exit Sub
    End Sub
End Class
