' Saves and restores the form's Traçabilité history to a text file using the Visual Basic
' file-number I/O functions. Traçabilité is a list of steps, and each step is a collection of
' geometry objects. The save handler writes a header, then the step count, then for each step its
' item count. For each item it writes the runtime type name and then the item's fields through the
' matching Ecrire helper. LireTraçabilité reads that same sequence back, picks the matching Lire
' helper from the type name, and appends each rebuilt step to Traçabilité. The two routines must
' keep identical field order, or every value after the first difference is read into the wrong
' place.
Imports System.IO
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

    Private Sub MnuEnregistrerTraçabilité_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuEnregistrerTraçabilité.Click


        Dim numFichier As Integer = FreeFile()
        ' The file is always ChmPath + "\Didact2D.ddt", opened for Output, so any earlier content
        ' is replaced.
        FileOpen(numFichier, ChmPath + "\Didact2D.ddt", OpenMode.Output)
        Write(numFichier, "MiCôSystème 2.4.5")
        ' The reader uses the step count as the bound of its outer loop, so it must come before
        ' any step data.
        Write(numFichier, Traçabilité.Count)

        For Each etape As Collection In Traçabilité
            Write(numFichier, etape.Count)
            For Each s As Object In etape
                ' The type name comes before the object's data because the reader selects on it,
                ' so it must match a Case string there exactly. An object of an unlisted type
                ' writes only its name, and the reader skips it without reading further, so the
                ' stream stays aligned but that object is not restored.
                Write(numFichier, s.GetType.ToString)
                Select Case s.GetType.ToString

                    Case "Vallevo.ModuleGéométrie+Point3D"
                        EcrirePoint(numFichier, s)
                        ' Lien is reached late-bound on an Object and written after the object's
                        ' own fields; the reader expects it in that position.
                        Write(numFichier, s.Lien)

                    Case "Vallevo.ModuleGéométrie+Droite"
                        EcrireDroite(numFichier, s)
                        Write(numFichier, s.Lien)

                    Case "Vallevo.ModuleGéométrie+Cercle"
                        EcrireCercle(numFichier, s)
                        Write(numFichier, s.Lien)

                    Case "Vallevo.ModuleGéométrie+Bézier"
                        EcrireBézier(numFichier, s)
                        Write(numFichier, s.Lien)

                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        EcrireCourbeLT(numFichier, s)
                        Write(numFichier, s.Lien)
                    ' Surfaces, planes, dimensions, texts, zones and symbols write no separate
                    ' Lien after their fields.
                    Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                        EcrireCarreau(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Surface"
                        EcrireSurface(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Plan"
                        EcrirePlan(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Cote"
                        EcrireCote(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Texte"
                        EcrireTexte(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Zone"
                        EcrireZone(numFichier, s)
                    Case "Vallevo.ModuleGéométrie+Symbole"
                        EcrireSymbole(numFichier, s)
                End Select

            Next
        Next

        FileClose(numFichier)

    End Sub
    ''' <summary>
    ''' Does nothing when the file is missing. Steps are appended to whatever Traçabilité already
    ''' holds, without clearing it first.
    ''' </summary>
    Private Sub LireTraçabilité(ByVal FichierDDT As String)
        Dim nbrA As Integer
        Dim nbrI As Integer
        Dim numFichier As Integer = FreeFile()
        Dim ligne As String = ""
        Dim s As String = ""
        If File.Exists(FichierDDT) Then
            FileOpen(numFichier, FichierDDT, OpenMode.Input)
            Try
            Input(numFichier, ligne)
            ' Only the presence of the name in the header is checked, so the version text after it
            ' does not matter.
            If InStr(ligne, "MiCôSystème") > 0 Then
                Input(numFichier, nbrA)
                For i As Integer = 1 To nbrA
                    Dim n As New Microsoft.VisualBasic.Collection
                    Input(numFichier, nbrI)
                    For y As Integer = 1 To nbrI
                        Input(numFichier, s)
                        Select Case s

                            Case "Vallevo.ModuleGéométrie+Point3D"
                                ' Point1 is a form field used as scratch. After the point is added
                                ' to the step, the field is reset to a fresh default point.
                                Point1 = LirePoint(numFichier)
                                Input(numFichier, Point1.Lien)
                                n.Add(Point1)
                                Point1 = New Point3D(0, 0, 0)

                            Case "Vallevo.ModuleGéométrie+Droite"
                                Droite1 = LireDroite(numFichier)
                                Input(numFichier, Droite1.Lien)
                                n.Add(Droite1)
                                Droite1 = New Droite(0, 1)

                            Case "Vallevo.ModuleGéométrie+Cercle"
                                Cercle1 = LireCercle(numFichier)
                                Input(numFichier, Cercle1.Lien)
                                n.Add(Cercle1)
                                Cercle1 = New Cercle(0, 2 * Math.PI)

                            Case "Vallevo.ModuleGéométrie+Bézier"
                                Bézier1 = LireBézier(numFichier)
                                Input(numFichier, Bézier1.Lien)
                                n.Add(Bézier1)
                                Bézier1 = New Bézier(0, 1)

                            Case "Vallevo.ModuleGéométrie+CourbeLT"
                                CourbeLT1 = LireCourbeLT(numFichier)
                                Input(numFichier, CourbeLT1.Lien)
                                n.Add(CourbeLT1)
                                ' Unlike the other curve kinds, CourbeLT1 is cleared to Nothing
                                ' rather than given a new default instance.
                                CourbeLT1 = Nothing
                            Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                                n.Add(LireCarreau(numFichier))
                            Case "Vallevo.ModuleGéométrie+Surface"
                                n.Add(LireSurface(numFichier))
                            Case "Vallevo.ModuleGéométrie+Plan"
                                n.Add(LirePlan(numFichier))
                            Case "Vallevo.ModuleGéométrie+Cote"
                                n.Add(LireCote(numFichier))
                            Case "Vallevo.ModuleGéométrie+Texte"
                                n.Add(LireTexte(numFichier))
                            Case "Vallevo.ModuleGéométrie+Zone"
                                n.Add(LireZone(numFichier))
                            Case "Vallevo.ModuleGéométrie+Symbole"
                                n.Add(LireSymbole(numFichier))
                        End Select

                    Next
                    ' A step is appended even when its item count was zero.
                    Traçabilité.Add(n)

                Next
            Else
                ' If the header does not match, nothing is loaded, and Finally still closes the
                ' file.
                MsgBox("Fichier didactique manquant", MsgBoxStyle.Information, "Erreur")
            End If
            Finally
                ' The file is closed even if Input fails on truncated or malformed data; with no
                ' Catch, that error still reaches the caller.
                FileClose(numFichier)
            End Try
        End If

    End Sub

End Class
