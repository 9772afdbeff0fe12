Imports System.Reflection

''' <summary>
''' Drives a 2D sheet as a user does: a sheet from Fenêtres > Nouveau dessin 2D, clicks sent
''' through Dessin's own mouse handlers at a point (H, V) of the sheet, keys through the sheet's
''' key handler, and the dialog a click opens answered from a timer.
''' </summary>
Friend Module PlancheOutils

    Public Function NouvellePlanche() As Planche
        Dim P As Planche = Nothing
        Sur(Sub()
                Fmère.MnuFenêtreNouveauDessin2D.PerformClick()
                P = Fmère.MdiChildren.OfType(Of Planche).Last
            End Sub)
        Return P
    End Function

    ''' <summary>
    ''' The copy of a child's menu in the menu bar the main window shows. Call it on the program's thread.
    ''' </summary>
    Public Function CopieMontrée(Original As MenuItem) As MenuItem
        Dim Barre As MainMenu = Fmère.GetType.GetProperty("ActiveMenu", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Fmère)
        Return Barre.MenuItems.Cast(Of MenuItem).Single(Function(m) m.Text = Original.Text)
    End Function

    Public Sub Privé(Objet As Object, Nom As String, ParamArray Arguments() As Object)
        Objet.GetType.GetMethod(Nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Objet, Arguments)
    End Sub

    ''' <summary>
    ''' A left click at (H, V), after a repaint so that Dessin knows what it shows. Réponse, if
    ''' given, fills each modal dialog the click opens, which is then closed with Résultat.
    ''' </summary>
    Public Sub Clic(P As Planche, H As Double, V As Double, Optional Réponse As Action(Of Form) = Nothing,
                    Optional Résultat As DialogResult = DialogResult.OK)
        Sur(Sub()
                P.Refresh()
                Dim D As Dessin = P.Dessin1
                Dim X As Integer = CInt(D.H0 + D.dH + H * D.RapportGlobal)
                Dim Y As Integer = CInt(D.V0 - D.dV - V * D.RapportGlobal)
                Dim Minuterie As Timer = Répondre(Réponse, Résultat)
                Privé(D, "PictureBox1_MouseDown", D, New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
                Privé(D, "PictureBox1_MouseUp", D, New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
                Minuterie.Dispose()
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs a menu item or toolbar button whose handler opens a modal dialog, answered as in Clic.
    ''' </summary>
    Public Sub Dialogue(Action As Action, Réponse As Action(Of Form), Optional Résultat As DialogResult = DialogResult.OK)
        Sur(Sub()
                Dim Minuterie As Timer = Répondre(Réponse, Résultat)
                Action()
                Minuterie.Dispose()
            End Sub)
    End Sub

    Private Function Répondre(Réponse As Action(Of Form), Résultat As DialogResult) As Timer
        ' Only dialogs that open after this call are answered, each one once.
        Dim Déjà As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim Minuterie As New Timer With {.Interval = 50}
        AddHandler Minuterie.Tick, Sub()
                                       For Each f As Form In Application.OpenForms
                                           If f.Modal AndAlso f.Visible AndAlso Not Déjà.Contains(f) Then
                                               Déjà.Add(f)
                                               If Réponse IsNot Nothing Then Réponse(f)
                                               f.DialogResult = Résultat
                                               Exit For
                                           End If
                                       Next
                                   End Sub
        Minuterie.Start()
        Return Minuterie
    End Function

    Public Sub Touche(P As Planche, Clé As Keys)
        Sur(Sub() Privé(P, "Planche_KeyDown", P, New KeyEventArgs(Clé)))
    End Sub

    Public Sub Bouton(P As Planche, B As ToolBarButton)
        Sur(Sub() Privé(P, "BarreOutils_ButtonClick", P.BarreOutils, New ToolBarButtonClickEventArgs(B)))
    End Sub

    ''' <summary>
    ''' Opens a menu (its Select or Popup event) and clicks one of its items.
    ''' </summary>
    Public Sub Menu(Ouvert As Menu, Article As MenuItem)
        Sur(Sub()
                If TypeOf Ouvert Is MenuItem Then
                    CType(Ouvert, MenuItem).PerformSelect()
                Else
                    Privé(Ouvert, "OnPopup", EventArgs.Empty)
                End If
                Article.PerformClick()
            End Sub)
    End Sub

    ''' <summary>
    ''' A line from (H0, V0) to (H1, V1), drawn with DROITE > 2 points.
    ''' </summary>
    Public Sub Droite(P As Planche, H0 As Double, V0 As Double, H1 As Double, V1 As Double)
        Bouton(P, P.BoutonDroite)
        Clic(P, H0, V0)
        Clic(P, H1, V1)
    End Sub

    ''' <summary>
    ''' A circle drawn with CERCLE > centre and point.
    ''' </summary>
    Public Sub Cercle(P As Planche, H As Double, V As Double, Rayon As Double)
        Bouton(P, P.BoutonCercle)
        Clic(P, H, V)
        Clic(P, H + Rayon, V)
    End Sub

    ''' <summary>
    ''' The sheet's (H, V, depth) of a point of space.
    ''' </summary>
    ''' <summary>
    ''' Equal within the pixel a click is rounded to.
    ''' </summary>
    Public Sub Proche(Attendu As Double, Valeur As Double)
        Assert.InRange(Valeur, Attendu - 0.5, Attendu + 0.5)
    End Sub

    Public Function SurPlanche(P As Planche, C As Coordonnées) As Coordonnées
        Return Déplace(C, P.Dessin1.Matrice, New Vecteur)
    End Function

End Module
