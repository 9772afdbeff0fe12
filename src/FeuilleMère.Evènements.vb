' Handles the main MDI window's events: reopening recent projects, loading a project at startup,
' confirming on close, help and option menus, and pruning unused geometry. Every project-switching
' handler runs in the same order: offer to save if a sheet is open, stop on Cancel, discard all
' child sheets, reset the title, then pass the chosen path to Lecture. They share module state:
' Racine and DernierChemin build the save path, FichiersRécents is a 1-based Collection of recent
' paths, and Fichier holds the path being opened. Ménage checks the global Géométrie collection
' against each open Planche sheet and can replace it with only the items some sheet uses.
Imports System.IO
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the fourth entry of FichiersRécents; the handlers for entries 5 to 8 repeat this body
    ''' with only the index changed, so a change here must be copied to each of them.
    ''' </summary>
    Private Sub MnuFichierRécent4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent4.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the YesNoCancel style, which is why
            ' the answers tested below are Yes and Cancel; a No answer falls through and discards
            ' the sheets unsaved.
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Nouveau projet")
            If Rep = MsgBoxResult.Yes Then
                ' A project still named "Nouveau" has no file yet, so the Save menu handler is
                ' triggered to choose one; otherwise the project is rewritten at
                ' DernierChemin\Racine.cao, e.g. Plans\Pont.cao for Racine "Pont".
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            ' All child sheets are discarded before loading, so Lecture opens into an empty MDI
            ' area.
            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        ' FichiersRécents is a VB Collection, so its indexes start at 1; an index beyond its Count
        ' raises an error here.
        Fichier = FichiersRécents(4)
        Lecture(Fichier)
    End Sub

    ''' <summary>
    ''' Same sequence as the fourth entry, for the fifth recent file.
    ''' </summary>
    Private Sub MnuFichierRécent5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent5.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Nouveau projet")
            If Rep = MsgBoxResult.Yes Then
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        Fichier = FichiersRécents(5)
        Lecture(Fichier)
    End Sub

    ''' <summary>
    ''' Same sequence, for the sixth recent file.
    ''' </summary>
    Private Sub MnuFichierRécent6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent6.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Nouveau projet")
            If Rep = MsgBoxResult.Yes Then
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        Fichier = FichiersRécents(6)
        Lecture(Fichier)
    End Sub

    ''' <summary>
    ''' Same sequence, for the seventh recent file.
    ''' </summary>
    Private Sub MnuFichierRécent7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent7.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Nouveau projet")
            If Rep = MsgBoxResult.Yes Then
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        Fichier = FichiersRécents(7)
        Lecture(Fichier)
    End Sub

    ''' <summary>
    ''' Same sequence, for the eighth recent file.
    ''' </summary>
    Private Sub MnuFichierRécent8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécent8.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Nouveau projet")
            If Rep = MsgBoxResult.Yes Then
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        Fichier = FichiersRécents(8)
        Lecture(Fichier)
    End Sub

    Private Sub FeuilleMère_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window's F1 help opens the keyword index of the main help file, on the "Généralités"
        ' entry; other handlers switch the keyword as menus are used.
        HelpProvider1.HelpNamespace = ChmPath & "\Micosysteme.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        HelpProvider1.SetHelpKeyword(Me, "Généralités")
        ' Under Mono the MDI client area covers the window and takes the right-click itself.
        For Each c As Control In Controls
            If TypeOf c Is MdiClient Then c.ContextMenu = MenuContextuel
        Next
        ' The starting folder prefers MesPlans when it exists, else MesDocuments.
        DernierChemin = MesPlans
        If System.IO.Directory.Exists(MesPlans) Then
            DernierChemin = MesPlans
        Else
            DernierChemin = MesDocuments
        End If
        ' When the most recent file still exists, its folder becomes the starting folder, except
        ' when that folder is the program's own folder, where the MesPlans/MesDocuments choice is
        ' made again.
        If FichiersRécents.Count > 0 Then
            If System.IO.File.Exists(FichiersRécents(1)) Then
                DernierChemin = Path.GetDirectoryName(FichiersRécents(1))
                If DernierChemin = ProgFile Then
                    If System.IO.Directory.Exists(MesPlans) Then
                        DernierChemin = MesPlans
                    Else
                        DernierChemin = MesDocuments
                    End If
                End If
            End If
        End If
        ' A path given on the command line takes priority over the automatic reload of the last
        ' project.
        If Command() <> "" Then
            Fichier = Command()
            ' A quoted path has its first and last characters stripped: "C:\Plans\Mon pont.cao"
            ' with quotes becomes C:\Plans\Mon pont.cao.
            If InStr(Fichier, """") > 0 Then Fichier = Mid(Fichier, 2, Len(Fichier) - 2)
        Else
            If FichiersRécents.Count > 0 Then
                If System.IO.File.Exists(FichiersRécents(1)) Then
                    ' The last project is reloaded only when the option is on and the file still
                    ' exists on disk.
                    If OptionChargementInitialAutomatique Then
                        Fichier = FichiersRécents(1)
                    End If
                End If
            End If
        End If
        ' With neither a command-line path nor an automatic reload, the window opens with no
        ' project.
        If Fichier = "" Then Exit Sub
        ' Racine and DernierChemin are updated only when the file exists, so later saves go back
        ' to its own folder under its own name.
        If File.Exists(Fichier) Then
            Racine = Path.GetFileNameWithoutExtension(Fichier)
            DernierChemin = Path.GetDirectoryName(Fichier)
        End If
        Me.Text = Racine
        Lecture(Fichier)
    End Sub

    Private Sub MenuContextuel_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuContextuel.Popup
        ' The menu text always offers the opposite of the current setting, since clicking MnuOCIA
        ' simply inverts the flag.
        If OptionChargementInitialAutomatique Then
            MnuOCIA.Text = " Ne pas charger automatiquement le dernier fichier de projet lors du démarrage de MiCôSystème"
        Else
            MnuOCIA.Text = " Charger automatiquement le dernier fichier de projet lors du démarrage de MiCôSystème"
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Empties the in-memory list and stores a count of 0 under Récents/Liste.
        FichiersRécents = New Collection
        SaveSetting(Appli, "Récents", "Liste", 0)
    End Sub

    Private Sub MnuOCIA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOCIA.Click
        OptionChargementInitialAutomatique = Not OptionChargementInitialAutomatique
    End Sub

    Private Sub FeuilleMère_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The options are stored before any prompt, so they are saved even when the user cancels
        ' the close.
        SaveSetting(Appli, "Option", "OCIA", OptionChargementInitialAutomatique)
        SaveSetting(Appli, "Option", "Marge", Marge)
        ' With fewer than two entries in Traçabilité, the window closes without asking to save.
        If Traçabilité.Count < 2 Then Exit Sub
        If Me.ActiveMdiChild IsNot Nothing Then
            ' Same YesNoCancel value as in the recent-file handlers: Yes saves, No closes without
            ' saving, Cancel keeps the window open.
            Select Case MsgBox(Prompt:="Enregistrer le projet " & Racine & " ?",
                          Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question,
                          Title:="FERMETURE")
                Case MsgBoxResult.Yes
                    If Racine = "Nouveau" Then
                        MnuFichierEnregistrer.PerformClick()
                    Else
                        Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                    End If
                Case MsgBoxResult.No
                Case MsgBoxResult.Cancel
                    ' Setting Cancel stops the whole application window from closing.
                    e.Cancel = True
            End Select
        End If
    End Sub

    Private Sub FeuilleMère_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' The context menu is attached only while the main window has focus and removed when it
        ' loses it.
        Me.ContextMenu = MenuContextuel
    End Sub

    Private Sub FeuilleMère_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Me.ContextMenu = Nothing
    End Sub

    Private Sub MnuFichierRécents_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFichierRécents.Select
        ' Selecting the recent-files menu switches F1 help to the "Récents" keyword.
        HelpProvider1.SetHelpKeyword(Me, "Récents")
    End Sub

    Private Sub MnuGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuGuide.Click
        Help.ShowHelp(Me, ChmPath & "\Guide.chm")
    End Sub

    Private Sub MnuNorme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuNorme.Click
        Help.ShowHelp(Me, ChmPath & "\Normalisation.chm")
    End Sub

    Private Sub MnuOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOptions.Click
        HelpProvider1.SetHelpKeyword(Me, "Options")
        ' The options dialog is shown modally and disposed once it returns.
        Dim Déclaration As New FeuilleOptions
        Déclaration.ShowDialog()
        Déclaration.Dispose()
    End Sub

    ''' <summary>
    ''' Tolérance is the number of unused items allowed before the user is asked; any runtime error
    ''' in the scan jumps to L18 and leaves Géométrie unchanged, because it is only replaced after
    ''' the prompt.
    ''' </summary>
    Sub Ménage(ByVal Tolérance As Integer)
        ' Supprime les objets non affectés à une planche de dessin
        On Error GoTo L18
        Dim UtiliséDansUneFeuille As Boolean
        Dim Nouveau As New Collection
        ' Géométrie is 1-based; invisible items are never added to Nouveau, so they count as
        ' unused and are dropped if the user accepts.
        For i As Integer = 1 To Géométrie.Count
            If Géométrie(i).Visible Then
                UtiliséDansUneFeuille = False
                For Each f As Form In Me.MdiChildren 'Planche de dessin
                    ' Only Planche sheets are checked, matched by full type name; nested geometry
                    ' types are named with "+", e.g. Vallevo.ModuleGéométrie+Point3D.
                    If f.GetType.ToString.Equals("Vallevo.Planche") Then
                        Dim Dessin As Planche = CType(f, Planche)
                        Select Case Géométrie(i).GetType.ToString
                            Case "Vallevo.ModuleGéométrie+Point3D"
                                ' An item belongs to a sheet when, moved by the sheet's Matrice,
                                ' its Z equals the sheet's Profondeur within 1e-6: a point at Z
                                ' 4.9999995 on a sheet of depth 5 counts.
                                Dim Pt As ModuleGéométrie.Coordonnées = ModuleGéométrie.Déplace(CType(Géométrie(i), ModuleGéométrie.Point3D).Coor, Dessin.Dessin1.Matrice, Nothing)
                                If Math.Abs(Pt.Z - Dessin.Dessin1.Profondeur) < 0.000001 Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+Droite"
                                Dim Segment As ModuleGéométrie.Droite = CType(Géométrie(i), ModuleGéométrie.Droite)
                                Dim Pt0, Pt1 As ModuleGéométrie.Point3D
                                Pt0 = New ModuleGéométrie.Point3D(0, 0, 0)
                                Pt1 = New ModuleGéométrie.Point3D(0, 0, 0)
                                Pt0.Coor = ModuleGéométrie.Déplace(Segment.Pt0, Dessin.Dessin1.Matrice, Nothing)
                                Pt1.Coor = ModuleGéométrie.Déplace(Segment.Pt1, Dessin.Dessin1.Matrice, Nothing)
                                ' A line needs both of its end points on the sheet's plane.
                                If Math.Abs(Pt0.Z - Dessin.Dessin1.Profondeur) < 0.000001 And Math.Abs(Pt1.Z - Dessin.Dessin1.Profondeur) < 0.000001 Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+Cercle"
                                Dim Cercle As ModuleGéométrie.Cercle = CType(Géométrie(i), ModuleGéométrie.Cercle)
                                Dim Trace As ModuleGéométrie.Cercle = Cercle.MontageRapide(Dessin.Dessin1.Matrice, Nothing)
                                Dim Pt As ModuleGéométrie.Point3D = Trace.Centre
                                ' A circle needs its centre and the points at Points(1) and
                                ' Points(2) of its moved trace on the plane.
                                If Math.Abs(Pt.Z - Dessin.Dessin1.Profondeur) < 0.000001 _
                                And Math.Abs(Trace.Points(1).Z - Dessin.Dessin1.Profondeur) < 0.000001 _
                                And Math.Abs(Trace.Points(2).Z - Dessin.Dessin1.Profondeur) < 0.000001 Then UtiliséDansUneFeuille = True
                                ' A circle whose Alpha0 and Alpha1 differ by less than 1e-6 sets
                                ' the flag back to False, even if an earlier sheet had set it.
                                If Math.Abs(Cercle.Alpha1 - Cercle.Alpha0) < 0.000001 Then UtiliséDansUneFeuille = False
                            Case "Vallevo.ModuleGéométrie+Bézier"
                                Dim Courbe As ModuleGéométrie.Bézier = CType(Géométrie(i), ModuleGéométrie.Bézier)
                                Dim ProfondeurOK As Boolean = True
                                ' A Bézier curve counts only if every one of its points from 1 to
                                ' Taille lies on the plane.
                                For j As Integer = 1 To Courbe.Taille
                                    Dim Pt As ModuleGéométrie.Coordonnées = ModuleGéométrie.Déplace(Courbe(j), Dessin.Dessin1.Matrice, Nothing)
                                    If Math.Abs(Pt.Z - Dessin.Dessin1.Profondeur) > 0.000001 Then ProfondeurOK = False
                                Next
                                If ProfondeurOK Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+CourbeLT"
                                Dim Courbe As ModuleGéométrie.CourbeLT = CType(Géométrie(i), ModuleGéométrie.CourbeLT)
                                ' These Continue For statements skip to the next sheet, leaving
                                ' the flag as it was, when the curve lacks two Lieu entries, any
                                ' tangent, or two points.
                                If Courbe.Lieu.Count < 2 Then Continue For
                                If Courbe.Tangentes0.Count = 0 Then Continue For
                                If Courbe.Tangentes1.Count = 0 Then Continue For
                                If Courbe.Points.Count < 2 Then Continue For
                                Dim ProfondeurOK As Boolean = True
                                For j As Integer = 1 To Courbe.Points.Count
                                    Dim Pt As ModuleGéométrie.Coordonnées = ModuleGéométrie.Déplace(CType(Courbe.Points(j), ModuleGéométrie.Coordonnées), Dessin.Dessin1.Matrice, Nothing)
                                    If Math.Abs(Pt.Z - Dessin.Dessin1.Profondeur) > 0.000001 Then ProfondeurOK = False
                                Next
                                If ProfondeurOK Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+Cote"
                                Dim Cote As ModuleGéométrie.Cote = CType(Géométrie(i), ModuleGéométrie.Cote)
                                ' Dimensions, texts, zones and symbols are not tested by depth but
                                ' by a Tag equal to the sheet's Tag.
                                If Cote.Tag = Dessin.Tag Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+Texte"
                                Dim Texte As ModuleGéométrie.Texte = CType(Géométrie(i), ModuleGéométrie.Texte)
                                If Texte.Tag = Dessin.Tag Then UtiliséDansUneFeuille = True
                            Case "Vallevo.ModuleGéométrie+Symbole"
                                Dim Symbole As ModuleGéométrie.Symbole = CType(Géométrie(i), ModuleGéométrie.Symbole)
                                ' A symbol with an empty Tag never counts as used.
                                If Symbole.Tag = "" Then
                                Else
                                    If Symbole.Tag = Dessin.Tag Then UtiliséDansUneFeuille = True
                                End If
                            Case "Vallevo.ModuleGéométrie+Zone"
                                Dim Zone As ModuleGéométrie.Zone = CType(Géométrie(i), ModuleGéométrie.Zone)
                                If Zone.Tag = Dessin.Tag Then UtiliséDansUneFeuille = True
                        End Select
                    End If
                Next
                ' An item used by several sheets is still added only once, after all sheets are
                ' checked.
                If UtiliséDansUneFeuille Then Nouveau.Add(Géométrie(i))
            End If
        Next
        ' Example: 50 items, 47 used and Tolérance 2: 50 > 49, so the prompt reports 3 unused
        ' items.
        If Géométrie.Count > Nouveau.Count() + Tolérance Then
            If MsgBox(CStr(Géométrie.Count - Nouveau.Count) & " éléments graphiques ne sont utilisés par aucune planche de dessin (2D)" & vbLf & " VOULEZ VOUS SUPPRIMER LES ELEMENTS INUTILISES ?", MsgBoxStyle.YesNo, "SUPPRIMER LES ELEMENTS INUTILES") = MsgBoxResult.Yes Then
                ' The new collection holds only the used items in their original order;
                ' PetitPoucet is then called to renumber them.
                Géométrie = Nouveau ' Supprime les objets de Géométrie non affectés à une feuille de dessin
                ModuleGlobal.PetitPoucet() ' Remet à 0 l'index des éléments
            End If
        End If
L18:
    End Sub

    Private Sub MnuDidactique2D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuDidactique2D.Click
        ' Same save prompt and discard sequence as the recent-file handlers, with its own title.
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim Rep As MsgBoxResult = MsgBox(Prompt:="Enregistrer le projet en cours", Buttons:=MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, Title:="Ouvrir un projet didactique")
            If Rep = MsgBoxResult.Yes Then
                If Racine = "Nouveau" Then
                    MnuFichierEnregistrer.PerformClick()
                Else
                    Sauvegarde(DernierChemin & "\" & Racine & ".cao")
                End If
            End If
            If Rep = MsgBoxResult.Cancel Then Exit Sub

            For Each f As Form In Me.MdiChildren
                f.Dispose()
                f.Close()
            Next
            Text = Appli
        End If
        ' The tutorial loads only once no sheet remains, which the discard above ensures after any
        ' answer except Cancel.
        If MdiChildren.Length = 0 Then
            ' The tutorial project and its matching .ddt file are read from the help folder, in
            ' that order.
            Lecture(ChmPath & "\Didact2D.cao")
            LireTraçabilité(ChmPath & "\Didact2D.ddt")

            FeuilleDessin.ProcédureDidactique()
            ' After the tutorial, the most recent project is reopened. With no recent file, the
            ' sheets are closed and the main window is left empty.
            If FichiersRécents.Count = 0 Then
                For Each f As Form In Me.MdiChildren
                    f.Dispose()
                    f.Close()
                Next
                Text = Appli
                Exit Sub
            End If
            ' Once the tutorial has run, the most recent project is reopened.
            Fichier = FichiersRécents(1)
            Lecture(Fichier)
        End If
    End Sub

    Private Sub MnuAide_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAide.Select
    End Sub

End Class
