' Redraws the whole drawing onto a given Graphics surface, either the screen or a printed page,
' optionally framed by a border with a scale label and a title. Each geometry element is
' dispatched by its runtime type to the matching drawing routine. Dans, Hors and Etiquettes are
' rebuilt from scratch on every pass to record drawn indices, indices left outside, and labels.
' The print handler sets millimetre page units before calling DessineTout, and that unit is what
' leaves hidden annotations off paper while the screen shows them in the erased colour.
Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl
    Public Delegate Sub BougéeEventHandler(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
    Public Delegate Sub CliquéEventHandler(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal H As Double, ByVal V As Double)
    Public Delegate Sub StopéeEventHandler()
    Public Delegate Sub ZooméeEventHandler(ByVal Rapport As Double)
    Private Sub DessineTout(ByVal Graphique As Graphics)
        Dim Crayon As New Pen(Color.Black)
        Dim Pinceau As New SolidBrush(Color.White)
        Dim TailleTexte As New SizeF
        Dim q As Integer
        Dim TexteA As Texte
        Dim TexteB As Font
        Dim TexteC As Font

        ' Both factors default to 1 when zero; EchDessin divides the border text positions below,
        ' so a zero would give infinite coordinates.
        If FacteurEcran = 0 Then FacteurEcran = 1
        If EchDessin = 0 Then EchDessin = 1
        ' A failure in any drawing call skips only that statement, so later elements are still
        ' drawn, but the collections may end up partly filled.
        On Error Resume Next
        If VoirBordure Then
            ' Width is 0.1 × Zoom × EchEcran, e.g. Zoom 2 and EchEcran 5 give a pen width of 1.
            Crayon.Width = 0.1 * Zoom * EchEcran
            ' Bordure is built only when empty. Items 1 to 4 are always drawn as segments; items 5
            ' to 11 and the arcs 12 and 13 are drawn only when a title is set.
            If Bordure.Count = 0 Then Encadrement()
            For q = 1 To 4
                DessineSegment(Bordure.Item(q), Graphique, Crayon)
            Next q
            If Titre <> "" Then
                For q = 5 To 11
                    DessineSegment(Bordure(q), Graphique, Crayon)
                Next q
                DessineArc(Bordure(12), Graphique, Crayon)
                DessineArc(Bordure(13), Graphique, Crayon)
                TexteA = New Texte
                If EchDessin <= 1 Then
                    TexteA.Chaine = Format(EchDessin, "0.###")
                    ' The loop runs downward and overwrites on each match, so the smallest q that
                    ' makes EchDessin × q whole within 1e-10 wins. For 0.02, q = 10000, 5000 … all
                    ' match, the last being 50, giving "1/50". If nothing matches, the "0.###"
                    ' text set above remains.
                    For q = 10000 To 1 Step -1
                        If Math.Abs(EchDessin * q - CInt(EchDessin * q)) < 0.0000000001 Then
                            TexteA.Chaine = CStr(Math.Round(q * EchDessin)) & "/" & CStr(q)
                        End If
                    Next q
                Else
                    TexteA.Chaine = Format(EchDessin, "0.###")
                End If
                ' Positions come from the margin, paper size and centring offsets, then are
                ' divided by EchDessin; the scale label sits 23 inside the left margin, the title
                ' 5 inside the right.
                TexteA.Position.X = (Marge + 23 - CentrageH) / EchDessin
                TexteA.Position.Y = (Marge + 4 + CentrageV - HauteurPapier) / EchDessin
                ' Each font is created for a single use and disposed straight after.
                TexteB = New Font("Arial", 14)
                DessineTexte("ECHELLE ", TexteA.Chaine, TexteA.Position, TexteB, Graphique, Color.Black, 1, False, False)
                TexteB.Dispose()
                TexteA.Position.X = (LargeurPapier - (Marge + 5) - CentrageH) / EchDessin
                TexteA.Position.Y = (Marge + 5 + CentrageV - HauteurPapier) / EchDessin
                TexteC = New Font("Arial", 20)
                DessineTexte(Titre, "", TexteA.Position, TexteC, Graphique, Color.Black, 2, False, False)
                TexteC.Dispose()
            End If
        End If
        ' Dans receives indices of drawn elements, Hors indices of visible elements whose drawing
        ' routine returned False.
        Dans = New Collection : Hors = New Collection : Etiquettes = New Collection

        ' Etiquettes starts with one entry per geometry index, 1 to Count.
        For q = 1 To Géométrie.Count
            Etiquettes.Add(q)
        Next q

        IZoneCliquée = 0

        Dim oCote As Cote
        Dim oTexte As Texte
        Dim oZone As Zone
        Dim symb As Symbole


        For q = 1 To Géométrie.Count
            ' Hidden elements are still processed when VoirEffacés is set.
            If (Géométrie.Item(q).Visible) Or VoirEffacés Then
                ' Matching uses the full type name, including namespace and the '+' of a nested
                ' type, so renaming or moving a type sends its elements to Case Else, undrawn.
                Select Case Géométrie.Item(q).GetType.ToString
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        ' Only a visible element whose routine returns False goes into Hors, so
                        ' hidden elements shown through VoirEffacés are never listed there.
                        If DessinePoint(Géométrie.Item(q), Graphique, False) Then
                            Dans.Add(q)
                        Else
                            If Géométrie.Item(q).Visible Then Hors.Add(q)
                        End If

                    Case "Vallevo.ModuleGéométrie+Droite"
                        If DessineDroite(Géométrie.Item(q), Graphique, False) Then
                            Dans.Add(q)
                        Else
                            If Géométrie.Item(q).Visible Then Hors.Add(q)
                        End If

                    Case "Vallevo.ModuleGéométrie+Cercle"
                        If DessineCercle3(Géométrie.Item(q), Graphique, False) Then
                            Dans.Add(q)
                        Else
                            If Géométrie.Item(q).Visible Then Hors.Add(q)
                        End If

                    Case "Vallevo.ModuleGéométrie+Bézier"

                        If DessineCourbeBézier(Géométrie.Item(q), Graphique, False) Then
                            Dans.Add(q)
                        Else
                            If Géométrie.Item(q).Visible Then Hors.Add(q)
                        End If

                    Case "Vallevo.ModuleGéométrie+CourbeLT"

                        If dessineCourbeLT(Géométrie.Item(q), Graphique, False) Then
                            Dans.Add(q)
                        Else
                            If Géométrie.Item(q).Visible Then Hors.Add(q)
                        End If

                    Case "Vallevo.ModuleGéométrie+Cote"
                        ' Annotation types are drawn only when their Tag equals the parent
                        ' control's Tag.
                        oCote = Géométrie.Item(q)
                        If oCote.Tag = Me.Parent.Tag Then
                            If oCote.Visible Then
                                Dans.Add(q)
                                DessineCote(oCote, Graphique)
                                ' The third argument of Collection.Add is Before, so the current
                                ' Etiquette is inserted ahead of position q, shifting later
                                ' entries.
                                Etiquettes.Add(Etiquette, , q)
                            Else
                                ' On a millimetre page, as set by the print handler, hidden
                                ' annotations are skipped; on screen they are drawn in
                                ' CouleurEffacé.
                                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                                Else
                                    oCote.Couleur = CouleurEffacé
                                    DessineCote(oCote, Graphique)
                                    Etiquettes.Add(Etiquette, , q)
                                End If
                            End If
                        End If

                    Case "Vallevo.ModuleGéométrie+Texte"
                        oTexte = Géométrie.Item(q)
                        If oTexte.Tag = Me.Parent.Tag Then
                            If oTexte.Visible Then
                                Dans.Add(q)
                                DessineTexte(oTexte.Chaine, "", oTexte.Position, oTexte.Police, Graphique, oTexte.Couleur, oTexte.Alignement, False, False)
                                Etiquettes.Add(Etiquette, , q)
                            Else
                                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                                Else
                                    oTexte.Couleur = CouleurEffacé
                                    DessineTexte(oTexte.Chaine, "", oTexte.Position, oTexte.Police, Graphique, oTexte.Couleur, oTexte.Alignement, False, False)
                                    Etiquettes.Add(Etiquette, , q)
                                End If
                            End If
                        End If

                    Case "Vallevo.ModuleGéométrie+Zone"
                        oZone = Géométrie.Item(q)
                        If oZone.Tag = Me.Parent.Tag Then
                            If oZone.Visible Then
                                Dans.Add(q)
                                DessineZone2D(oZone, Graphique, q, False)
                            Else
                                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                                Else
                                    oZone.Couleur = CouleurEffacé
                                    DessineZone2D(oZone, Graphique, q, False)
                                End If
                            End If
                        End If

                    Case "Vallevo.ModuleGéométrie+Symbole"
                        symb = Géométrie.Item(q)
                        If symb.Tag = Me.Parent.Tag Then
                            If symb.Visible Then
                                Dans.Add(q)
                                DessineSymbole(symb, Graphique, False)
                            Else
                                If Graphique.PageUnit = GraphicsUnit.Millimeter Then
                                Else
                                    symb.Couleur = CouleurEffacé
                                    DessineSymbole(symb, Graphique, False)
                                End If
                            End If
                        End If

                    Case Else

                End Select
            End If

        Next q

        Crayon.Dispose()
        Pinceau.Dispose()
    End Sub
#Region "Impression"

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' DessineTout uses this unit as its cue to leave hidden annotations off the printed page.
        e.Graphics.PageUnit = GraphicsUnit.Millimeter

        DessineTout(e.Graphics)
    End Sub
#End Region
#Region "Initialisation"

    Private Sub Dessin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
#End Region

End Class
