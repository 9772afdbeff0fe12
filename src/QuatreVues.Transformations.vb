' Builds geometric transformations from the user's clicks in the four-view form, edits the current
' line, sets the perspective view and prepares point replacement on a MiCôSurf curve. The
' transformation routines share form state. Repère turns a click into Rep, Où and a narrowed Que.
' Picked points go into Point1 to Point3, or into Plan1 and Droite1, and Sauf lists the points
' already used. Each finished transformation becomes Déplacement1 and is appended to Déplacements
' with a name numbered from the collection's count. Mode then switches to "Déplacer" so the next
' click chooses what to move, while the editing handlers mostly set Mode and leave the actual pick
' to a later click.
Option Explicit On

Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

#Region "Déplacement"

    ''' <summary>
    ''' Called once per click, and the first of Point1, Point2, Point3 that is not yet visible
    ''' decides the step. The first three points build Plan1, the next three build a second plane P,
    ''' and the transformation is made from Plan1 and P.
    ''' </summary>
    Private Sub DéplacementBalancement()

        'Que veut on ? où est-ce ?
        Dim Que As String = "Point Origine Extrémité Centre"
        ' On entry Que lists the accepted kinds; after Repère it holds the single kind found,
        ' which the tests below compare against.
        Rep = Repère(Que, Où, Près, Sauf, Dans)

        '1 Point pour définir le pivot
        If Point1.Visible = False Then
            If Que = "Point" Then
                Point1 = Géométrie(Rep)
                ' A point from Géométrie goes into Sauf, which is passed back to Repère on later
                ' clicks. Origin, extremity and centre picks are copied into a new Point3D at Où
                ' and are not recorded.
                Sauf.Add(Rep) 'Bon Point 
                Point1.Visible = True
            End If

            If Que = "Origine" Or Que = "Extrémité" Or Que = "Centre" Then
                Point1 = New Point3D(Où)
                Point1.Visible = True
            End If

            If Point1.Visible Then Voir(Point1)

            'Les 2 points suivants pour définir un plan mobile
        ElseIf Point2.Visible = False Then
            If Que = "Point" Then
                Point2 = Géométrie(Rep)
                Sauf.Add(Rep) 'Bon Point
                Point2.Visible = True
            End If

            If Que = "Origine" Or Que = "Extrémité" Or Que = "Centre" Then
                Point2 = New Point3D(Où)
                Point2.Visible = True
            End If

            If Point2.Visible Then Voir(Point2)

            'le 3° point: l'un définit le premier point, les 2 autres le plan mobile
        ElseIf Point3.Visible = False Then
            If Que = "Point" Then
                Point3 = Géométrie(Rep)
                Sauf.Add(Rep) 'Bon Point
                Point3.Visible = True
            End If

            If Que = "Origine" Or Que = "Extrémité" Or Que = "Centre" Then
                Point3 = New Point3D(Où)
                Point3.Visible = True
            End If

            If Point3.Visible Then Voir(Point3)

            ' If Plan1 is not yet visible, these three points are the first plane; otherwise they
            ' form the target plane.
            If Plan1.Visible = False Then
                'construction du plan
                Plan1 = New Plan(Point1.Coor, Point2.Coor, Point3.Coor)
                ' Both Plan1 here and P below take their first picked point as Décalage, so the
                ' anchor of each plane is the first click of its triple.
                Plan1.Décalage = New Vecteur(Point1.X, Point1.Y, Point1.Z)
                ' A Plan built from three aligned points stays not visible. The whole cycle is
                ' then reset, Sauf included, and the routine leaves before Plan1 is kept.
                If Plan1.Visible = False Then
                    MsgBox("Les points sont alignés", MsgBoxStyle.Information, "ATTENTION")
                    Point1 = Nothing
                    Point2 = Nothing
                    Point3 = Nothing
                    Sauf = New Microsoft.VisualBasic.Collection
                    Me.Refresh()
                    Exit Sub
                End If
                ' Plan1 is kept for the next three clicks, while Sauf is emptied so the same
                ' points can be picked again for the second plane.
                Sauf = New Microsoft.VisualBasic.Collection
            Else
                Dim P As New Plan(Point1.Coor, Point2.Coor, Point3.Coor)
                If P.Visible = False Then
                    MsgBox("Les points sont alignés", MsgBoxStyle.Information, "ATTENTION")
                    Point1 = Nothing
                    Point2 = Nothing
                    Point3 = Nothing
                    Sauf = New Microsoft.VisualBasic.Collection
                    Me.Refresh()
                    Exit Sub
                End If
                P.Décalage = New Vecteur(Point1.X, Point1.Y, Point1.Z)

                'C'est bon, il y a tout pour calculer
                Déplacement1 = New Déplacement(Plan1, P)
                Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Balancement)"
                Déplacement1.Typ = "Balancement"
                Déplacements.Add(Déplacement1)
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)

                Plan1 = Nothing
                Sauf = New Microsoft.VisualBasic.Collection
                Mode = "Déplacer"
                Me.Refresh()
            End If
            ' Point1 to Point3 are cleared after either plane, so the next click starts a new
            ' triple.
            Point1 = Nothing
            Point2 = Nothing
            Point3 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' With Vue Nothing the pick is skipped and Point1 must already hold the centre; otherwise the
    ''' click is resolved through Repère. The Static r keeps the last ratio entered, starting at 1,
    ''' and offers it as the dialog's default.
    ''' </summary>
    Private Sub DéplacementHomothétie(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)

        'Définir un point
        'Le rapport

        Static Dim r As Double = 1
        'Que veut on ? où est-ce ?
        Dim Que As String = ""

        If Vue Is Nothing Then
            Que = "Point"
        Else
            Que = "Point Origine Extrémité Centre"
            Rep = Repère(Que, Où, Près, Sauf, Dans)
            If Que = "Origine" Or Que = "Extrémité" Or Que = "Centre" Then
                Point1 = New Point3D(Où)
            ElseIf Que = "Point" Then
                Point1 = Géométrie(Rep)
                Point1.Visible = True
                Sauf.Add(Rep) 'Bon Point 
            ElseIf Que = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then Que = "Point"
            End If
        End If

        If Que = "Point" Or Que = "Origine" Or Que = "Extrémité" Or Que = "Centre" Then
            EntitésSélectionnées = New Collection
            Voir(Point1)
            Dim Ech As New EditeurValeur
            Ech.Text = "RAPPORT"
            Ech.Nombre = r
            ' Cancel builds nothing and only clears the selection; both paths clear Point1 and
            ' dispose the dialog.
            If Ech.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                r = Ech.Nombre
                Déplacement1 = New Déplacement(r, Point1.Coor)
                Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Homothétie)"
                Déplacement1.Typ = "Homothétie"
                Déplacements.Add(Déplacement1)
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Mode = "Déplacer"
                Point1 = Nothing
            Else
                Point1 = Nothing
                EntitésSélectionnées = New Collection
                Me.Refresh()
            End If
            Ech.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The ratio is taken relative to a plane, a picked line or one of the three axes. The Static r
    ''' keeps the last ratio, starting at -1. No exclusion list is passed to Repère here.
    ''' </summary>
    Private Sub DéplacementAffinité()

        Static Dim r As Double = -1
        'Que veut on ? où est-ce ?
        Dim Que As String = "Plan AxeX AxeY AxeZ Droite"
        Rep = Repère(Que, Où, Près, Nothing, Dans)
        If Que = "Plan" Then
            Plan1 = Géométrie(Rep) 'bon plan
            EntitésSélectionnées = New Collection
            Voir(Plan1)
        ElseIf Que = "AxeX" Then
            ' Each axis is built as a line from the origin to the unit point on that axis, with
            ' parameters 0 and 1.
            Droite1 = New Droite(0, 1)
            Droite1.Pt0 = New Coordonnées(0, 0, 0)
            Droite1.Pt1 = New Coordonnées(1, 0, 0)
        ElseIf Que = "AxeY" Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0 = New Coordonnées(0, 0, 0)
            Droite1.Pt1 = New Coordonnées(0, 1, 0)
        ElseIf Que = "AxeZ" Then
            Droite1 = New Droite(0, 1)
            Droite1.Pt0 = New Coordonnées(0, 0, 0)
            Droite1.Pt1 = New Coordonnées(0, 0, 1)
        ElseIf Que = "Droite" Then
            Droite1 = Géométrie(Rep) 'bonne droite
            EntitésSélectionnées = New Collection
            Voir(Droite1)
        End If

        If Que = "Plan" Then
            Dim Ech As New EditeurValeur
            Ech.Text = "RAPPORT"
            Ech.Nombre = r
            If Ech.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                r = Ech.Nombre
                Déplacement1 = New Déplacement(r, Plan1)
                Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Affinité)"
                Déplacement1.Typ = "Affinité"
                Déplacements.Add(Déplacement1)
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Mode = "Déplacer"
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
            End If
            Plan1 = Nothing
            Ech.Dispose()
        ElseIf Que = "Droite" Or Que = "AxeX" Or Que = "AxeY" Or Que = "AxeZ" Then
            Dim Ech As New EditeurValeur
            Ech.Text = "RAPPORT"
            Ech.Nombre = r
            If Ech.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                r = Ech.Nombre
                Déplacement1 = New Déplacement(r, Droite1)
                Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Affinité)"
                Déplacement1.Typ = "Affinité"
                Déplacements.Add(Déplacement1)
                AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Mode = "Déplacer"
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
            End If
            Plan1 = Nothing
            Ech.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' The Static Rang remembers the index chosen last time and preselects it. The dialog result is
    ''' not checked: whichever entry is selected when the dialog closes becomes Déplacement1.
    ''' </summary>
    Private Sub DéplacementDéfini()
        Static Dim Rang As Integer = 0
        Dim ChoixDéplacements As New ListeDéplacements

        For Each Dépl As Déplacement In Déplacements
            ChoixDéplacements.ComboBox1.Items.Add(Dépl.Nom)
        Next Dépl
        ChoixDéplacements.ComboBox1.SelectedIndex = Rang
        ChoixDéplacements.ShowDialog()

        Rang = ChoixDéplacements.ComboBox1.SelectedIndex
        ' ComboBox indices start at 0 and the VB Collection starts at 1, hence Rang + 1. The list
        ' was filled in collection order, so the two line up.
        Déplacement1 = Déplacements.Item(Rang + 1)
        AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
        Mode = "Déplacer"
        ChoixDéplacements.Dispose()

    End Sub

    ''' <summary>
    ''' Only lists the stored transformation names in a dialog; nothing is read back from it.
    ''' </summary>
    Private Sub DéplacementSuite()
        Dim SuiteDéplace As New SuiteDéplacements
        For Each Dépl As Déplacement In Déplacements
            SuiteDéplace.ListBox1.Items.Add(Dépl.Nom)
        Next Dépl
        SuiteDéplace.ShowDialog()
        SuiteDéplace.Dispose()

    End Sub

    ''' <summary>
    ''' Replaces Déplacement1 with its inverse and stores the inverse as a new entry, keeping the
    ''' original type and adding " Inverse" to the name. For Symétrie it shows a message and stores
    ''' nothing.
    ''' </summary>
    Private Sub DéplacementInverse()
        ' Typ is saved first because Déplacement1 is replaced before the name is built.
        Dim Typ As String = Déplacement1.Typ
        Dim u As Coordonnées
        Dim Vec As Vecteur
        If Déplacement1.Typ = "Homothétie" Then
            ' The homothety ratio is read from the matrix diagonal, and the vector is treated as
            ' (1 - r) times the centre; the inverse needs (1 - 1/r) times the centre. Example: r =
            ' 2, centre (1,0,0) and vector (-1,0,0) give (1 - 0.5) * -1 / (1 - 2) = 0.5, so the
            ' new vector is (0.5,0,0) with ratio 0.5.
            Dim r = Déplacement1.Matrice(0, 0)
            Vec = Déplacement1.Vecteur
            ' The test avoids dividing by zero when r is 1; the vector is then kept as it is.
            If r <> 1 Then
                Vec.X = (1 - 1 / r) * Vec.X / (1 - r)
                Vec.Y = (1 - 1 / r) * Vec.Y / (1 - r)
                Vec.Z = (1 - 1 / r) * Vec.Z / (1 - r)
            End If
            Déplacement1 = New Déplacement(1 / r, New Coordonnées(0, 0, 0))
            Déplacement1.Vecteur = Vec
        ElseIf Déplacement1.Typ = "Symétrie" Then
            MsgBox("Pas d'inverse possible", _
                   MsgBoxStyle.Information, "Déplacement")
            Exit Sub
        Else
            ' In the general case, a matrix M and vector v invert to Inv of M and the vector
            ' -Inv·v. That vector comes from passing v through Déplace with Inv and a zero vector.
            Dim Inv(2, 2) As Double
            Inverse(Déplacement1.Matrice, Inv)
            u = New Coordonnées(Déplacement1.Vecteur.X, Déplacement1.Vecteur.Y, Déplacement1.Vecteur.Z)
            u = Déplace(u, Inv, New Vecteur(0, 0, 0))
            ' The constructor only gives a starting object; its matrix and vector are overwritten
            ' just below.
            Déplacement1 = New Déplacement(1, New Coordonnées(0, 0, 0))
            Déplacement1.Matrice = Inv
            Déplacement1.Vecteur = New Vecteur(-u.X, -u.Y, -u.Z)
        End If

        Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (" & Typ & " Inverse)"
        Déplacement1.Typ = Typ
        Déplacements.Add(Déplacement1)
        AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Removes each Rappel entity from the selection, matched by its full type name, where the +
    ''' marks a type nested in ModuleGéométrie. i follows the 1-based position in the collection and
    ''' steps back after a removal so it stays aligned with the remaining items.
    ''' </summary>
    Private Sub EffaceRappel()
        Dim i As Integer = 0
        For Each Objet In EntitésSélectionnées
            i = i + 1
            If Objet.GetType.ToString = "Vallevo.ModuleGéométrie+Rappel" Then
                EntitésSélectionnées.Remove(i)
                i = i - 1
            End If
        Next
    End Sub

#End Region

#Region "Editer"


    ''' <summary>
    ''' This handler and the next only set Mode, the tooltip and the help keyword; the point picked
    ''' on a later click is handled under that Mode.
    ''' </summary>
    Private Sub MnuModifDroiteOrigine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifDroiteOrigine.Click
        Mode = "Editer Origine Droite"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme Origine de la droite")
        Me.HelpProvider1.SetHelpKeyword(Me, "Modifier l' origine d' une droite")
    End Sub

    Private Sub MnuModifDroiteExtrémité_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifDroiteExtrémité.Click
        Mode = "Editer Extrémité Droite"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "comme Extrémité de la droite")
        Me.HelpProvider1.SetHelpKeyword(Me, "Modifier l' extrémité d' une droite")
    End Sub

    ''' <summary>
    ''' Swaps Pt0 and Pt1 of Droite1 to reverse its direction, then redraws it as the only
    ''' selection.
    ''' </summary>
    Private Sub MnuModifDroiteSens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifDroiteSens.Click
        Dim A As Coordonnées = Droite1.Pt0
        Droite1.Pt0 = Droite1.Pt1
        Droite1.Pt1 = A
        EntitésSélectionnées = New Collection
        Voir(Droite1)
        AfficheInfoBulle("Inversion du sens")
        Me.HelpProvider1.SetHelpKeyword(Me, "Inverser le sens d' une droite")
        Mode = "Editer Droite"
    End Sub

    Private Sub MnuModifDroiteLongueur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifDroiteLongueur.Click
        Dim L As Double
        Dim Lon As New EditeurLongueur
        Lon.Text = "LONGUEUR"
        ' The dialog reopens, preset to the current length, until a positive value is entered;
        ' Cancel leaves without changing the line.
        Do
            Lon.Nombre = Droite1.Longueur
            If Lon.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                L = Lon.Nombre
            Else
                L = 1
                Me.Refresh()
                Lon.Dispose()
                Exit Sub
            End If
        Loop Until L > 0
        ' Pt0 and Pt1 are first reset to the line's origin and extremity with parameters 0 and 1,
        ' so the length measured next is that of the segment itself.
        Droite1.Pt0 = Droite1.Origine.Coor
        Droite1.u0 = 0
        Droite1.Pt1 = Droite1.Extrémité.Coor
        Droite1.u1 = 1
        Dim lg As Double = Droite1.Longueur
        If lg > 0 Then
            ' Pt1 slides along the Pt0-to-Pt1 direction to the new length. Example: Pt0 (0,0,0),
            ' Pt1 (3,4,0), lg 5 and L 10 give Pt1 (6,8,0). The lg > 0 test skips a zero-length
            ' segment, which has no direction.
            Droite1.Pt1.X = Droite1.Pt0.X + L * (Droite1.Pt1.X - Droite1.Pt0.X) / lg
            Droite1.Pt1.Y = Droite1.Pt0.Y + L * (Droite1.Pt1.Y - Droite1.Pt0.Y) / lg
            Droite1.Pt1.Z = Droite1.Pt0.Z + L * (Droite1.Pt1.Z - Droite1.Pt0.Z) / lg
        End If
        EntitésSélectionnées = New Collection
        Voir(Droite1)
        AfficheInfoBulle("Longueur de la droite")
        Me.HelpProvider1.SetHelpKeyword(Me, "Modifier la longueur d' un segment de droite")
        Mode = "Editer Droite"
        Lon.Dispose()
    End Sub


#End Region

#Region "Perspective"

    ''' <summary>
    ''' Loads the perspective view from a plane. The view's matrix is the transpose of the plane's,
    ''' with element i,j taking the plane's j,i, and the plane's D becomes the depth.
    ''' </summary>
    Private Sub Perspective(ByVal Plan As Plan)
        Dim i, j As Byte
        For i = 0 To 2
            For j = 0 To 2
                Me.VueP.Matrice(i, j) = Plan.Matrice(j, i)
            Next
        Next
        Me.VueP.Profondeur = Plan.D
        Me.Refresh()
    End Sub

#End Region

#Region "Courbe MiCôSurf"

    ''' <summary>
    ''' After RepèreDansCourbeLt runs on CourbeLT1, a TypEdit of 2 shows the replace item labelled
    ''' with IdEdit; any other value hides it.
    ''' </summary>
    Private Sub MenuModifCourbeMiCôSurf_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuModifCourbeMiCôSurf.Popup
        RepèreDansCourbeLt(CourbeLT1)
        If TypEdit = 2 Then
            Me.MnuModifCourbeMiCôSurfPoint.Visible = True
            Me.MnuModifCourbeMiCôSurfPoint.Text = "Remplacer le point N°" & IdEdit
        Else
            Me.MnuModifCourbeMiCôSurfPoint.Visible = False
        End If
        AfficheInfoBulle("Modifier la courbe MiCôSurf")
        Me.HelpProvider1.SetHelpKeyword(Me, "Editer courbe MiCôsurf")
    End Sub

    ''' <summary>
    ''' Uses the IdEdit left by the popup handler, which runs before this item can be clicked. The
    ''' replacement itself happens on the next pick under this Mode.
    ''' </summary>
    Private Sub MnuModifCourbeMiCôSurfPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuModifCourbeMiCôSurfPoint.Click
        Mode = "Remplacer Point Courbe MiCôSurf"
        AfficheInfoBulle("Sélectionner un point" & vbCr & "Pour remplacer le point N°" & IdEdit)
        Me.HelpProvider1.SetHelpKeyword(Me, "Modifier point courbe MiCôSurf")
    End Sub

#End Region

End Class
