' Groups the drawing's points, lines, circles, Bézier curves and CourbeLT entities into numbered
' figures. A figure is simply every entity whose Lien field holds the same positive number, and 0
' means the entity belongs to no figure. The menu handlers only set Mode and a help keyword, while
' the picking routines locate an entity with Repère, read its figure number through LienFigure and
' show it with VoirFigure. Edits change Lien on an entity and write it back at the same index of
' Géométrie or GéométrieNouvelle, so both collections must stay aligned by position. Point1,
' Droite1, Cercle1, Bézier1 and CourbeLT1 act as shared scratch fields, and FigureCourante carries
' the selected figure between calls.
Option Strict On
Option Explicit On

Partial Public Class Planche
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Arms the modify-figure mode by storing the mode text, showing the prompt tooltip and
    ''' pointing F1 help at the matching topic; the click itself does no picking.
    ''' </summary>
    Private Sub MnuModifierFigure_Click(sender As Object, e As EventArgs) Handles MnuModifierFigure.Click
        Mode = "Figure à Modifier"
        AfficheInfoBulle("Sélectionner la figure à modifier")
        HelpProvider1.SetHelpKeyword(Me, "Modifier une figure")
        Refresh()

    End Sub

    ''' <summary>
    ''' Dissolves figure Courante by resetting Lien to 0 on each entity of Géométrie that carries
    ''' it, while entities of other figures keep their number. Types are matched by exact full type
    ''' name, so an object of any other type, including a subclass, is skipped.
    ''' </summary>
    Private Sub EclaterFigure(Courante As Long)
        Dim I As Integer

        For I = 1 To Géométrie.Count

            Select Case Géométrie.Item(I).GetType.ToString
                Case GetType(Point3D).ToString
                    Point1 = CType(Géométrie.Item(I), Point3D)
                    If Point1.Lien = Courante Then Point1.Lien = 0I
                    Géométrie.Remove(I)
                    Géométrie.Add(Item:=Point1, Key:=Nothing, Before:=I)
                    Point1 = Nothing
                Case GetType(Droite).ToString
                    Droite1 = CType(Géométrie.Item(I), Droite)
                    If Droite1.Lien = Courante Then Droite1.Lien = 0I
                    Géométrie.Remove(I)
                    Géométrie.Add(Item:=Droite1, Key:=Nothing, Before:=I)
                    Droite1 = Nothing
                Case GetType(Cercle).ToString
                    Cercle1 = CType(Géométrie.Item(I), Cercle)
                    If Cercle1.Lien = Courante Then Cercle1.Lien = 0I
                    Géométrie.Remove(I)
                    Géométrie.Add(Item:=Cercle1, Key:=Nothing, Before:=I)
                    Cercle1 = Nothing
                Case GetType(Bézier).ToString
                    Bézier1 = CType(Géométrie.Item(I), Bézier)
                    If Bézier1.Lien = Courante Then Bézier1.Lien = 0I
                    Géométrie.Remove(I)
                    Géométrie.Add(Item:=Bézier1, Key:=Nothing, Before:=I)
                    Bézier1 = Nothing
                Case GetType(CourbeLT).ToString
                    CourbeLT1 = CType(Géométrie.Item(I), CourbeLT)
                    If CourbeLT1.Lien = Courante Then CourbeLT1.Lien = 0I
                    Géométrie.Remove(I)
                    Géométrie.Add(Item:=CourbeLT1, Key:=Nothing, Before:=I)
                    CourbeLT1 = Nothing

            End Select
        Next
        ' Once renumbering is done, PetitPoucet runs and the drawing surface is repainted so the
        ' dissolved figure no longer shows as one.
        PetitPoucet()
        Dessin1.Refresh()
    End Sub

    ''' <summary>
    ''' Toggles membership of the picked entity in FigureCourante. A member is released to Lien 0,
    ''' and a free entity joins. An entity owned by another figure is left as is after a message
    ''' naming that figure. For example, with FigureCourante 3, Lien 3 becomes 0 and Lien 0 becomes
    ''' 3, while Lien 5 stays 5 and the box title reads "FIGURE 5".
    ''' </summary>
    Private Sub AjouterSupprimerFigure()
        Dim Clé, Objet As String
        Clé = Entités
        Rep = Repère(Clé, Où, Près, Sauf, Dans)
        ' A key of "Rien" after Repère means no entity was found near the click, so the method
        ' leaves without changing anything.
        If Clé = "Rien" Then Exit Sub
        Objet = Géométrie.Item(Rep).GetType.ToString
        Select Case Objet
            Case GetType(Point3D).ToString
                Point1 = CType(Géométrie.Item(Rep), Point3D)
                If Point1.Lien = FigureCourante Then
                    Point1.Lien = 0I
                ElseIf Point1.Lien = 0I Then
                    Point1.Lien = FigureCourante
                Else
                    MsgBox("Cet élément appartient à une autre figure", MsgBoxStyle.Information, "FIGURE " & CStr(Point1.Lien))
                End If
                ' The entity is read from Géométrie but stored into GéométrieNouvelle at the same
                ' index Rep, so this relies on both collections holding matching entities in the
                ' same order. The write happens even when ownership was refused.
                GéométrieNouvelle.Remove(Rep)
                GéométrieNouvelle.Add(Item:=Point1, Key:=Nothing, Before:=Rep)
                ' Selection is reset before VoirFigure redraws the current figure from the edited
                ' GéométrieNouvelle.
                EntitésSélectionnées = New Collection
                VoirFigure(FigureCourante, GéométrieNouvelle)
                Refresh()
                Point1 = Nothing
            Case GetType(Droite).ToString
                Droite1 = CType(Géométrie.Item(Rep), Droite)
                If Droite1.Lien = FigureCourante Then
                    Droite1.Lien = 0I
                ElseIf Droite1.Lien = 0I Then
                    Droite1.Lien = FigureCourante
                Else
                    MsgBox("Cet élément appartient à une autre figure", MsgBoxStyle.Information, "FIGURE " & CStr(Droite1.Lien))
                End If
                GéométrieNouvelle.Remove(Rep)
                GéométrieNouvelle.Add(Item:=Droite1, Key:=Nothing, Before:=Rep)
                EntitésSélectionnées = New Collection
                VoirFigure(FigureCourante, GéométrieNouvelle)
                Refresh()
                Droite1 = Nothing
            Case GetType(Cercle).ToString
                Cercle1 = CType(Géométrie.Item(Rep), Cercle)
                If Cercle1.Lien = FigureCourante Then
                    Cercle1.Lien = 0I
                ElseIf Cercle1.Lien = 0I Then
                    Cercle1.Lien = FigureCourante
                Else
                    MsgBox("Cet élément appartient à une autre figure", MsgBoxStyle.Information, "FIGURE " & CStr(Cercle1.Lien))
                End If
                GéométrieNouvelle.Remove(Rep)
                GéométrieNouvelle.Add(Item:=Cercle1, Key:=Nothing, Before:=Rep)
                EntitésSélectionnées = New Collection
                VoirFigure(FigureCourante, GéométrieNouvelle)
                Refresh()
                Cercle1 = Nothing
            Case GetType(Bézier).ToString
                Bézier1 = CType(Géométrie.Item(Rep), Bézier)
                If Bézier1.Lien = FigureCourante Then
                    Bézier1.Lien = 0I
                ElseIf Bézier1.Lien = 0I Then
                    Bézier1.Lien = FigureCourante
                Else
                    MsgBox("Cet élément appartient à une autre figure", MsgBoxStyle.Information, "FIGURE " & CStr(Bézier1.Lien))
                End If
                GéométrieNouvelle.Remove(Rep)
                GéométrieNouvelle.Add(Item:=Bézier1, Key:=Nothing, Before:=Rep)
                EntitésSélectionnées = New Collection
                VoirFigure(FigureCourante, GéométrieNouvelle)
                Refresh()
                Bézier1 = Nothing
            Case GetType(CourbeLT).ToString
                CourbeLT1 = CType(Géométrie.Item(Rep), CourbeLT)
                If CourbeLT1.Lien = FigureCourante Then
                    CourbeLT1.Lien = 0I
                ElseIf CourbeLT1.Lien = 0I Then
                    CourbeLT1.Lien = FigureCourante
                Else
                    MsgBox("Cet élément appartient à une autre figure", MsgBoxStyle.Information, "FIGURE " & CStr(CourbeLT1.Lien))
                End If
                GéométrieNouvelle.Remove(Rep)
                GéométrieNouvelle.Add(Item:=CourbeLT1, Key:=Nothing, Before:=Rep)
                EntitésSélectionnées = New Collection
                VoirFigure(FigureCourante, GéométrieNouvelle)
                Refresh()
                CourbeLT1 = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Like the modify handler, this only sets Mode, the prompt and the help keyword, here for
    ''' merging figures.
    ''' </summary>
    Private Sub MnuFusionnerFigures_Click(sender As Object, e As EventArgs) Handles MnuFusionnerFigures.Click
        Mode = "Figure à fusionner"
        AfficheInfoBulle("Sélectionner une figure à fusionner")
        HelpProvider1.SetHelpKeyword(Me, "Fusionner figures")
        Refresh()
    End Sub
    ''' <summary>
    ''' Picks the entity under the cursor and makes its figure current. It returns True only when
    ''' the entity carries a positive Lien; when nothing is found, the function ends with its
    ''' default False.
    ''' </summary>
    Private Function SélectionnerFigure() As Boolean
        Dim Clé As String
        Clé = Entités
        Rep = Repère(Clé, Où, Près, Sauf, Dans)
        If Clé = "Rien" Then
            Exit Function
        End If
        ' FigureCourante is overwritten before the test, so a pick on an entity that belongs to no
        ' figure leaves it at 0.
        FigureCourante = LienFigure(Géométrie.Item(Rep))
        If FigureCourante > 0I Then
            VoirFigure(FigureCourante, Géométrie)
            Return True
        Else
            MsgBox("Cet élémént géométrique n'est pas une figure", MsgBoxStyle.Information, "MODIFIER UNE FIGURE")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Merges the figure of the picked entity into FigureCourante by renumbering, in
    ''' GéométrieNouvelle, every entity whose Lien equals the picked one. For example, with
    ''' FigureCourante 2 and a picked entity in figure 5, all entities with Lien 5 get Lien 2, and
    ''' entities of other figures are untouched.
    ''' </summary>
    Private Sub FusionnerFigures()
        Dim Clé, Objet As String
        Dim LienOriginal As Long
        Clé = Entités
        Rep = Repère(Clé, Où, Près, Sauf, Dans)
        If Clé = "Rien" Then
            Exit Sub
        End If
        LienOriginal = LienFigure(Géométrie.Item(Rep))
        If LienOriginal > 0 Then
            ' The picked figure is highlighted from Géométrie before the renumbering pass.
            VoirFigure(LienOriginal, Géométrie)

            ' The loop bound comes from Géométrie while the items come from GéométrieNouvelle, so
            ' both collections need the same count.
            For I = 1 To Géométrie.Count
                Objet = GéométrieNouvelle.Item(I).GetType.ToString
                Select Case Objet
                    Case GetType(Point3D).ToString
                        Point1 = CType(GéométrieNouvelle.Item(I), Point3D)
                        If Point1.Lien = LienOriginal Then
                            Point1.Lien = FigureCourante
                        End If
                        GéométrieNouvelle.Remove(I)
                        GéométrieNouvelle.Add(Item:=Point1, Key:=Nothing, Before:=I)
                        Point1 = Nothing
                    Case GetType(Droite).ToString
                        Droite1 = CType(GéométrieNouvelle.Item(I), Droite)
                        If Droite1.Lien = LienOriginal Then
                            Droite1.Lien = FigureCourante
                        End If
                        GéométrieNouvelle.Remove(I)
                        GéométrieNouvelle.Add(Item:=Droite1, Key:=Nothing, Before:=I)
                        Droite1 = Nothing
                    Case GetType(Cercle).ToString
                        Cercle1 = CType(GéométrieNouvelle.Item(I), Cercle)
                        If Cercle1.Lien = LienOriginal Then
                            Cercle1.Lien = FigureCourante
                        End If
                        GéométrieNouvelle.Remove(I)
                        GéométrieNouvelle.Add(Item:=Cercle1, Key:=Nothing, Before:=I)
                        Cercle1 = Nothing
                    Case GetType(Bézier).ToString
                        Bézier1 = CType(GéométrieNouvelle.Item(I), Bézier)
                        If Bézier1.Lien = LienOriginal Then
                            Bézier1.Lien = FigureCourante
                        End If
                        GéométrieNouvelle.Remove(I)
                        GéométrieNouvelle.Add(Item:=Bézier1, Key:=Nothing, Before:=I)
                        Bézier1 = Nothing
                    Case GetType(CourbeLT).ToString
                        CourbeLT1 = CType(GéométrieNouvelle.Item(I), CourbeLT)
                        If CourbeLT1.Lien = LienOriginal Then
                            CourbeLT1.Lien = FigureCourante
                        End If
                        GéométrieNouvelle.Remove(I)
                        GéométrieNouvelle.Add(Item:=CourbeLT1, Key:=Nothing, Before:=I)
                        CourbeLT1 = Nothing
                End Select
            Next
        Else
            MsgBox("Cet élémént géométrique n'est pas une figure", MsgBoxStyle.Information, "MODIFIER UNE FIGURE")
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' Returns the smallest positive figure number that no entity in Eléments uses. Each pass tests
    ''' one candidate against every element and moves on to the next number on a clash. For Lien
    ''' values 0, 1, 2 and 4 it rejects 1 and 2, finds 3 free and returns 3. An empty collection, or
    ''' one with no figures, yields 1, and entities of unrecognized types never block a number.
    ''' </summary>
    Private Function NouvelleFigure(Eléments As Collection) As Long
        Dim Lien As Long = 0I
        Dim Libre As Boolean
        Do
            Lien += 1I
            Libre = True
            For Each Elément As Object In Eléments
                Select Case Elément.GetType.ToString
                    Case GetType(Point3D).ToString
                        Point1 = CType(Elément, Point3D)
                        ' A match only marks the candidate as taken; the scan still visits the
                        ' remaining elements before the Do loop tries the next number.
                        If Point1.Lien = Lien Then
                            Libre = False
                        End If
                        Point1 = Nothing
                    Case GetType(Droite).ToString
                        Droite1 = CType(Elément, Droite)
                        If Droite1.Lien = Lien Then
                            Libre = False
                        End If
                        Droite1 = Nothing
                    Case GetType(Cercle).ToString
                        Cercle1 = CType(Elément, Cercle)
                        If Cercle1.Lien = Lien Then
                            Libre = False
                        End If
                        Cercle1 = Nothing
                    Case GetType(Bézier).ToString
                        Bézier1 = CType(Elément, Bézier)
                        If Bézier1.Lien = Lien Then
                            Libre = False
                        End If
                        Bézier1 = Nothing
                    Case GetType(CourbeLT).ToString
                        CourbeLT1 = CType(Elément, CourbeLT)
                        If CourbeLT1.Lien = Lien Then
                            Libre = False
                        End If
                        CourbeLT1 = Nothing
                End Select
            Next
        Loop Until Libre
        Return Lien
    End Function
    ''' <summary>
    ''' Returns the Lien of a recognized entity, or 0 for any other type, which callers treat as not
    ''' belonging to a figure.
    ''' </summary>
    Private Function LienFigure(Entité As Object) As Long
        LienFigure = 0I
        Select Case Entité.GetType.ToString
            Case GetType(Point3D).ToString
                Point1 = CType(Entité, Point3D)
                LienFigure = Point1.Lien
                Point1 = Nothing
            Case GetType(Droite).ToString
                Droite1 = CType(Entité, Droite)
                LienFigure = Droite1.Lien
                ' Unlike the other branches, this one leaves Droite1 holding a new Droite rather
                ' than Nothing.
                Droite1 = New Droite(0R, 1R)
            Case GetType(Cercle).ToString
                Cercle1 = CType(Entité, Cercle)
                LienFigure = Cercle1.Lien
                Cercle1 = Nothing
            Case GetType(Bézier).ToString
                Bézier1 = CType(Entité, Bézier)
                LienFigure = Bézier1.Lien
                Bézier1 = Nothing
            Case GetType(CourbeLT).ToString
                CourbeLT1 = CType(Entité, CourbeLT)
                LienFigure = CourbeLT1.Lien
                CourbeLT1 = Nothing
        End Select
    End Function

End Class
