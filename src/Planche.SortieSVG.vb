' Sets the menu modes for inspecting curves, and writes the drawing's contours to an SVG file. The
' menu handlers only set state: the Mode text, a tooltip, a help keyword and the Entités list of
' accepted entity kinds. InterfaceSVG calls OrganiseContour again and again. Each call turns the
' shared Contour collection into CourbeLT curves, pulls out one chain of pieces whose ends meet,
' and fills OpenContour with page-space Bézier points for one SVG path. Géochronologique
' separately rebuilds Géométrie from one snapshot held in Traçabilité.
Imports System.Math

Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each menu handler below only records the pending action in Mode and the accepted entity
    ''' kinds in Entités, and shows guidance through the tooltip and help keyword.
    ''' </summary>
    Private Sub MnuCourbeVoirRéseau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCourbeVoirRéseau.Click
        Mode = "Voir Réseau de Bézier"
        AfficheInfoBulle("Sélectionner une courbe de Bézier")
        HelpProvider1.SetHelpKeyword(Me, "Réseau de Bézier")
        Entités = "Courbe de Bézier"
    End Sub

    Private Sub MnuCourbeVoirLieu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCourbeVoirLieu.Click
        Mode = "Voir Lieu de MiCô"
        AfficheInfoBulle("Sélectionner une courbe MiCôSystème")
        HelpProvider1.SetHelpKeyword(Me, "Points de construction")
        Entités = " Courbe MiCô "
    End Sub
    Private Sub MnuCourbeVoirTangentes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuCourbeVoirTangentes.Click
        Mode = "Tangentes (MiCô)"
        AfficheInfoBulle("Sélectionner une courbe MiCôSystème")
        HelpProvider1.SetHelpKeyword(Me, "Tangentes (MiCô)")
        Entités = " Courbe MiCô "
    End Sub
    Private Sub MnuPointsSurCourbe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPointsSurCourbe.Click
        Mode = "Point: Points sur courbe"
        AfficheInfoBulle("Sélectionner une courbe ou un cercle")
        HelpProvider1.SetHelpKeyword(Me, "Points sur courbe")
        Entités = "Cercle Courbe de Bézier Courbe MiCô "
    End Sub
 
    Private Sub Géochronologique(ByVal NroGéo As Integer)
        Dim Réminiscence As Collection
        ' Clamps the index to 1..Count, so with 10 snapshots a request for 12 gives 10 and a
        ' request for 0 gives 1. Traçabilité must hold at least one snapshot, or Item(1) fails.
        If NroGéo > Traçabilité.Count Then NroGéo = Traçabilité.Count
        If NroGéo < 1 Then NroGéo = 1
        Réminiscence = Traçabilité.Item(NroGéo)
        ' Fills a fresh collection, so adding or removing entries in Géométrie later leaves the
        ' snapshot's own list unchanged.
        Géométrie = New Collection
        Dim NroFin As Integer = Réminiscence.Count
        For cpt As Integer = 1 To NroFin
            Géométrie.Add(Réminiscence.Item(cpt))
        Next
    End Sub
    Private Sub MnuConvertirEnMiCô_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuConvertirEnMiCô.Click
        Mode = "Conversion en courbe MiCô"
        AfficheInfoBulle("Sélectionner un élément géométrique à convertir" + Chr(13) + "Doite, cercle, courbe De Bézier")
        HelpProvider1.SetHelpKeyword(Me, "Convertir en courbe de MiCô")
        Entités = "Droite Cercle Courbe de Bézier"

    End Sub

    Private Sub OrganiseContour()
        Dim TmpContour As New Collection
        Dim PA, PH, PSC As Coordonnées
        Dim Tmp, B0, B1 As CourbeLT
        Dim Trv As Boolean
        ' With no contour pieces it returns at once and leaves OpenContour as it was.
        If Contour.Count = 0 Then Exit Sub
        OpenContour = New Collection
        For Each Obj In Contour

            ' Matches exact runtime type names, so only these four kinds get into the new list;
            ' anything else is dropped. Each kind is turned into a CourbeLT through its MiCô
            ' member.
            Select Case Obj.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = Obj
                    Tmp = Droite1.MiCô
                    TmpContour.Add(Tmp)
                    ' Resets the shared working field after use, so it no longer refers to the
                    ' contour's object.
                    Droite1 = New Droite(0, 1)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = Obj
                    Tmp = Cercle1.MiCô
                    TmpContour.Add(Tmp)
                    Cercle1 = New Cercle
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = Obj
                    Tmp = Bézier1.MiCô
                    TmpContour.Add(Tmp)
                    Bézier1 = New Bézier
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    TmpContour.Add(Obj)
            End Select
        Next
        Contour = TmpContour
        TmpContour = New Collection
        ' Seeds the chain with the first piece. The loop then grows the chain at either end,
        ' removing each piece it uses from Contour.
        TmpContour.Add(Contour.Item(1))
        Contour.Remove(1)
        Do
            B0 = TmpContour.Item(1)
            B1 = TmpContour.Item(TmpContour.Count)
            Trv = False
            For cpt1 As Integer = 1 To Contour.Count
                Tmp = Contour.Item(cpt1)
                PA = B0.Lieu.Item(1)
                PH = B1.Lieu.Item(B1.Lieu.Count)
                ' A piece joins when one of its ends lies within 0.1 of the chain's start PA or
                ' end PH. It is prepended or appended, and reversed first if its ends face the
                ' wrong way. The first match ends the pass and the scan starts again.
                If DistPP(Tmp.Lieu.Item(1), PH) < 0.1 Then
                    TmpContour.Add(Tmp)
                    Contour.Remove(cpt1)
                    Trv = True
                    Exit For
                ElseIf DistPP(Tmp.Lieu.Item(Tmp.Lieu.Count), PA) < 0.1 Then
                    TmpContour.Add(Tmp, , 1)
                    Contour.Remove(cpt1)
                    Trv = True
                    Exit For
                ElseIf DistPP(Tmp.Lieu.Item(1), PA) < 0.1 Then
                    Tmp.SensInverse()
                    TmpContour.Add(Tmp, , 1)
                    Contour.Remove(cpt1)
                    Trv = True
                    Exit For
                ElseIf DistPP(Tmp.Lieu.Item(Tmp.Lieu.Count), PH) < 0.1 Then
                    Tmp.SensInverse()
                    TmpContour.Add(Tmp)
                    Contour.Remove(cpt1)
                    Trv = True
                    Exit For
                End If
            Next
        Loop Until (Contour.Count = 0) Or (Trv = False)

        ' The loop above stops once a pass finds no joining piece, so leftover pieces stay in
        ' Contour for the next call. Here each span's Hermite tangents become cubic Bézier
        ' controls: start plus Tangentes0/3, then next point minus Tangentes1/3. With P=(0,0),
        ' T0=(3,0), the first control is (1,0).
        For cpt1 As Integer = 1 To TmpContour.Count
            Dim Bezier As CourbeLT = TmpContour.Item(cpt1)
            For cpt2 As Integer = 1 To Bezier.Tangentes0.Count
                Dim PPC As Coordonnées = Bezier.Lieu.Item(cpt2)
                Dim PCT As Coordonnées = Bezier.Tangentes0.Item(cpt2)
                PCT.X = PPC.X + PCT.X / 3
                PCT.Y = PPC.Y + PCT.Y / 3
                PCT.Z = PPC.Z + PCT.Z / 3
                ' Lieu needs one more point than Tangentes0 has entries, because each span reads
                ' point cpt2+1.
                PSC = Bezier.Lieu.Item(cpt2 + 1)
                Dim PCS As Coordonnées = Bezier.Tangentes1.Item(cpt2)
                PCS.X = PSC.X - PCS.X / 3
                PCS.Y = PSC.Y - PCS.Y / 3
                PCS.Z = PSC.Z - PCS.Z / 3
                ' Transforms by the drawing matrix, then scales and centres onto the page. Y is
                ' subtracted so that up in the model is up on the page.
                PPC = Déplace(PPC, Dessin1.Matrice, Nothing)
                PPC.X = Dessin1.CentrageH + PPC.X * Dessin1.EchDessin
                PPC.Y = Dessin1.CentrageV - PPC.Y * Dessin1.EchDessin
                ' Adds three points per span (start, control 1, control 2), which gives the M
                ' point followed by SVG C triples.
                OpenContour.Add(PPC)
                PCT = Déplace(PCT, Dessin1.Matrice, Nothing)
                PCT.X = Dessin1.CentrageH + PCT.X * Dessin1.EchDessin
                PCT.Y = Dessin1.CentrageV - PCT.Y * Dessin1.EchDessin
                OpenContour.Add(PCT)
                PCS = Déplace(PCS, Dessin1.Matrice, Nothing)
                PCS.X = Dessin1.CentrageH + PCS.X * Dessin1.EchDessin
                PCS.Y = Dessin1.CentrageV - PCS.Y * Dessin1.EchDessin
                OpenContour.Add(PCS)
            Next
        Next
        ' PSC still holds the last span's end point, which closes the final C triple.
        PSC = Déplace(PSC, Dessin1.Matrice, Nothing)
        PSC.X = Dessin1.CentrageH + PSC.X * Dessin1.EchDessin
        PSC.Y = Dessin1.CentrageV - PSC.Y * Dessin1.EchDessin
        OpenContour.Add(PSC)
    End Sub

    Private Sub InterfaceSVG(ByVal Fichier As String)
        Dim Msg As String = ""
        Dim X, Y As Double
        Dim ObjCnt As Integer = 1
        Msg = Msg + "<?xml version=" + Chr(34) + "1.0" + Chr(34) + " encoding=" + Chr(34) + "UTF-8" + Chr(34) + "?>"
        Msg = Msg + "<!DOCTYPE svg PUBLIC " + Chr(34) + "-//W3C//DTD SVG 1.1//EN" + Chr(34) + " " + Chr(34) + "http://www.w3.org/Graphics/SVG/1.1/DTD/svg11.dtd" + Chr(34) + ">"
        Msg = Msg + "<svg version=" + Chr(34) + "1.2" + Chr(34) + " width=" + Chr(34)
        ' Str writes numbers with a period as the decimal separator, whatever the culture.
        Msg = Msg & Str(Dessin1.LargeurPapier).Trim & "mm" & Chr(34) & " height=" & Chr(34)
        Msg = Msg & Str(Dessin1.HauteurPapier).Trim & "mm" & Chr(34) & " viewBox=" & Chr(34)
        ' The viewBox counts hundredths of a millimetre, so 210 mm wide gives 21000 units. Path
        ' coordinates are multiplied by 100 to match.
        Msg = Msg & "0 0 " & Str(Dessin1.LargeurPapier * 100).Trim & " " & Str(Dessin1.HauteurPapier * 100).Trim & Chr(34)
        ' A stroke-width of 28.222 units is about 0.28 mm on paper.
        Msg = Msg + " preserveAspectRatio = " + Chr(34) + "xMidYMid" + Chr(34) + " fill-rule=" + Chr(34) + "evenodd" + Chr(34) + " stroke-width=" + Chr(34) + "28.222" + Chr(34) + " stroke-linejoin=" + Chr(34) + "round" + Chr(34) + " xmlns=" + Chr(34) + "http://www.w3.org/2000/svg" + Chr(34) + " xmlns:ooo=" + Chr(34) + "http://xml.openoffice.org/svg/export" + Chr(34) + " xmlns:xlink=" + Chr(34) + "http://www.w3.org/1999/xlink" + Chr(34) + " xmlns:presentation=" + Chr(34) + "http://sun.com/xmlns/staroffice/presentation" + Chr(34) + " xmlns:smil=" + Chr(34) + "http://www.w3.org/2001/SMIL20/" + Chr(34) + " xmlns:anim=" + Chr(34) + "urn:oasis:names:tc:opendocument:xmlns:animation:1.0" + Chr(34) + " xml:space=" + Chr(34) + "preserve" + Chr(34) + " >"
        Msg = Msg + "<g class=" + Chr(34) + "SlideGroup" + Chr(34) + "><g>"                                         'Open groups 1 et 2
        Msg = Msg + "<g id=" + Chr(34) + "id1" + Chr(34) + " class=" + Chr(34) + "Slide" + Chr(34) + ">" 'open groupe 3

        Msg = Msg + "<g class=" + Chr(34) + "Page" + Chr(34) + ">"
        ' Each pass takes one connected chain out of Contour and writes it as its own path. The
        ' loop repeats until every piece has been used.
        Do
            OrganiseContour()
            Msg = Msg + "<g class=" + Chr(34) + "com.sun.star.drawing.OpenBezierShape" + Chr(34) + ">"
            ObjCnt += 1
            ' Object ids start at id2, because id1 is already used by the Slide group.
            Msg = Msg & "<g id=" & Chr(34) & "id" & ObjCnt & Chr(34) & ">"
            Msg = Msg + "<path fill=" + Chr(34) + "none" + Chr(34) + " stroke=" + Chr(34) + "rgb(0,0,0)" + Chr(34) + " d=" + Chr(34) + "M "
            ' Int floors each scaled coordinate to a whole unit, so no decimal separator can
            ' appear in the path data.
            Msg = Msg & Int(OpenContour.Item(1).X * 100) & "," & Int(OpenContour.Item(1).Y * 100) & " C "
            For cpt As Integer = 2 To OpenContour.Count
                X = Int(OpenContour.Item(cpt).X * 100)
                Y = Int(OpenContour.Item(cpt).Y * 100)
                Msg = Msg & X & "," & Y & " "
            Next
            Msg = Msg & Chr(34) & "/></g></g>"
        Loop While Not Contour.Count = 0
        ' Closes the Page, Slide, inner and SlideGroup groups, then the svg root.
        Msg = Msg + "</g></g></g></g></svg>"
        ' Passing False overwrites any existing file instead of appending to it.
        My.Computer.FileSystem.WriteAllText(Fichier, Msg, False)
    End Sub
End Class
