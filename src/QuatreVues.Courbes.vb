' Interactive construction handlers for curves and surfaces on the four-view form, each run once
' per user pick or click. Each handler passes Repère a string of acceptable entity kinds in t and
' reads back the single kind found, or "Rien" when nothing was hit. Picked points and partial
' constructions persist between calls in shared state (Point1, Point2, Point3, Bézier1, CourbeLT1,
' Surface1, SurfaceBézier1, Sauf, Construction), so a result appears only after enough picks.
' Finished entities go into Géométrie, followed by PetitPoucet and Refresh. Cancelling a dialog
' clears the selection instead.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports Vallevo.ModuleGlobal
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a circle through three picked or pointed positions, one position per call. When Vue
    ''' is Nothing, the current Point1 is taken as the new position without any picking.
    ''' </summary>
    Private Sub Cercle3Points(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim t As String
        'cueillette des points
        t = ""
        If Vue Is Nothing Then
            t = "Point"
        Else
            t = "Point Origine Extrémité Centre"
            ' Each later test compares t against a single kind, so Repère is expected to narrow
            ' the list to what it found. "Origine", "Extrémité" and "Centre" yield a new point at
            ' Où, while "Point" reuses the existing entity.
            Rep = Repère(t, Où, Près, Sauf, Dans)
            If (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
                Point1 = New Point3D(Où)
            ElseIf t = "Point" Then
                Point1 = Géométrie.Item(Rep)
                Point1.Visible = True
                ' The picked key goes into Sauf, which this routine passes to Repère on the next
                ' call.
                Sauf.Add(Rep)
            ElseIf t = "Rien" Then
                ' When nothing is picked, PointageOK decides from X, Y, Z whether the click still
                ' counts as a point.
                If PointageOK(Vue, X, Y, Z) Then t = "Point"
            End If
        End If
        'dessin des points
        If (t = "Point") Or (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
            EffaceRappel()
            Voir(Point1)
            Point1.Visible = True
            ' The Visible flags of Point2 and Point3 act as filled-slot markers. The first
            ' position fills Point2, the second fills Point3, and the third builds the circle from
            ' Point2, Point3 and Point1 in that order.
            If Not Point2.Visible Then
                Point2 = Point1
            ElseIf Not Point3.Visible Then
                Point3 = Point1
            Else 'Voila 3 points
                Cercle1 = New Cercle(Point2, Point3, Point1)
                ' Only a circle with positive radius is stored. The collected points are cleared
                ' below whether or not it was kept.
                If Cercle1.Rayon > 0 Then
                    Cercle1.Visible = True
                    Géométrie.Add(Cercle1)
                    Call PetitPoucet()
                End If
                Sauf = New Collection
                Point1 = Nothing : Point2 = Nothing : Point3 = Nothing
                EntitésSélectionnées = New Collection
                Call Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Offers a new radius for a picked circle and stores the circle again with that radius.
    ''' </summary>
    Private Sub CercleConcentrique()
        Dim Dialogue As EditeurLongueur
        Dim Rayon As Double
        Dim t As String
        t = "Cercle"

        Rep = Repère(t, Où, Près, Nothing, Dans)
        If t = "Cercle" Then
            Cercle1 = Géométrie.Item(Rep)
            Voir(Cercle1)
            Dialogue = New EditeurLongueur
            Dialogue.Text = "RAYON"
            Dialogue.Aide("Cercle concentrique (3D)")
            ' The dialog starts at the current radius each time. For a circle of radius 5,
            ' entering 5 or 0 reopens the dialog, and Cancel abandons the command.
            Do
                Dialogue.Nombre = Cercle1.Rayon
                If Dialogue.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Rayon = Dialogue.Nombre
                Else
                    Rayon = 1.0#
                    EntitésSélectionnées = New Collection
                    Cercle1 = Nothing
                    Me.Refresh()
                    Dialogue.Dispose()
                    Exit Sub
                End If
            Loop Until Rayon > 0 And Rayon <> Cercle1.Rayon
            Dialogue.Dispose()
            If Rayon > 0 And Rayon <> Cercle1.Rayon Then
                Cercle1.Rayon = Rayon
                ' The circle is revalidated after its radius changes and before it is shown and
                ' stored.
                Cercle1.Valider(36)
                Cercle1.Visible = True
                Géométrie.Add(Cercle1)
                Call PetitPoucet()
                Call Refresh()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one control point to Bézier1.Réseau per call. The same point-kind dispatch is used
    ''' as for the three-point circle.
    ''' </summary>
    Private Sub CourbeBézier(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim t As String
        'cueillette des points
        t = "Point Origine Extrémité Centre"
        If Vue Is Nothing Then
            t = "Point"
        Else
            Rep = Repère(t, Où, Près, Nothing, Dans)
            If (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
                Point1 = New Point3D(Où)
            ElseIf t = "Point" Then
                Point1 = Géométrie.Item(Rep)
                Point1.Visible = True
                Sauf.Add(Rep)
            ElseIf t = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then t = "Point"
            End If
        End If
        'dessin des points
        If (t = "Point") Or (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
            Bézier1.Réseau.Add(Point1.Coor)
            ' With three or more control points the curve is revalidated and redrawn on every
            ' addition. With fewer, only the new point is echoed.
            If Bézier1.Réseau.Count > 2 Then
                EntitésSélectionnées = New Collection
                Bézier1.Valider()
                Voir(Bézier1)
            Else
                EffaceRappel()
                Voir(Point1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each picked Bézier curve contributes its Réseau as one more row of SurfaceBézier1. Its key
    ''' is recorded in Construction.
    ''' </summary>
    Private Sub SurfaceBézier()
        Dim t As String
        t = "Courbe de Bézier"

        Rep = Repère(t, Où, Près, Nothing, Dans)
        If t = "Courbe de Bézier" Then
            Voir(Géométrie.Item(Rep))
            SurfaceBézier1.Réseaux.Add(Géométrie.Item(Rep).Réseau)
            Construction.Add(Rep)
        End If
    End Sub
    ''' <summary>
    ''' Appends one point per call to CourbeLT1.Lieu, the same way CourbeBézier fills a control net.
    ''' </summary>
    Private Sub CourbeDalrator(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim t As String
        'cueillette des points
        t = "Point Origine Extrémité Centre"
        If Vue Is Nothing Then
            t = "Point"
        Else
            Rep = Repère(t, Où, Près, Nothing, Dans)
            If (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
                Point1 = New Point3D(Où)
            ElseIf t = "Point" Then
                Point1 = Géométrie.Item(Rep)
                Point1.Visible = True
                Sauf.Add(Rep)
            ElseIf t = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then t = "Point"
            End If
        End If
        'dessin des points
        If (t = "Point") Or (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
            CourbeLT1.Lieu.Add(Point1.Coor)
            ' From the third point on, tangents are recomputed before Valider on every addition,
            ' so the whole curve is refitted each time.
            If CourbeLT1.Lieu.Count > 2 Then
                EntitésSélectionnées = New Collection
                CourbeLT1.Tangenter(Nothing)
                CourbeLT1.Valider()
                Voir(CourbeLT1)
            Else
                EffaceRappel()
                Voir(Point1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Extracts a constant-u curve from a picked surface. A MiCô surface yields a CourbeLT and a
    ''' Bézier surface yields a Bézier curve.
    ''' </summary>
    Private Sub CourbeIsoU()
        Dim Dialogue As EditeurValeur
        Dim u As Double
        Dim t As String
        t = "Surface MiCô Surface Bézier"

        Dialogue = New EditeurValeur

        Rep = Repère(t, Où, Près, Nothing, Dans)
        If t = "Surface MiCô" Then
            Surface1 = Géométrie.Item(Rep)
            Voir(Surface1)
            Dialogue.Text = "0 <= u <= 1"
            Dialogue.Nombre = 0.5
            If Dialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                u = Dialogue.Nombre
                ' u is clamped rather than re-asked: 1.3 becomes 1 and -0.2 becomes 0. The default
                ' offered is 0.5.
                If u < 0.0# Then u = 0.0#
                If u > 1.0# Then u = 1.0#
                CourbeLT1 = Surface1.IsoU(u)
                Géométrie.Add(CourbeLT1)
                Call PetitPoucet()
                Call Refresh()
            Else
                ' Cancel clears the selection and returns after disposing the dialog. The final
                ' Dispose is reached only when OK was chosen or no surface was picked.
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Dialogue.Dispose()
                Exit Sub
            End If
        End If

        If t = "Surface Bézier" Then
            SurfaceBézier1 = Géométrie.Item(Rep)
            Voir(SurfaceBézier1)
            Dialogue.Text = "0 <= u <= 1"
            Dialogue.Nombre = 0.5
            If Dialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                u = Dialogue.Nombre
                If u < 0.0# Then u = 0.0#
                If u > 1.0# Then u = 1.0#
                Bézier1 = SurfaceBézier1.IsoU(u)
                Géométrie.Add(Bézier1)
                Call PetitPoucet()
                Call Refresh()
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Dialogue.Dispose()
                Exit Sub
            End If
        End If
        Dialogue.Dispose()
    End Sub
    ''' <summary>
    ''' Same flow as CourbeIsoU, but along v.
    ''' </summary>
    Private Sub CourbeIsoV()
        Dim Dialogue As New EditeurValeur
        Dim v As Double
        Dim t As String
        Dim R As Object
        t = "Surface MiCô Surface Bézier"

        Rep = Repère(t, Où, Près, Nothing, Dans)
        If t = "Surface MiCô" Then
            Surface1 = Géométrie.Item(Rep)
            Voir(Surface1)
            Dialogue.Text = "0 <= v <= 1"
            Dialogue.Nombre = 0.5
            If Dialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                v = Dialogue.Nombre
                If v < 0.0# Then v = 0.0#
                If v > 1.0# Then v = 1.0#
                CourbeLT1 = Surface1.IsoV(v)
                Géométrie.Add(CourbeLT1)
                Call PetitPoucet()
                Call Refresh()
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Dialogue.Dispose()
                Exit Sub
            End If
        End If

        If t = "Surface Bézier" Then
            SurfaceBézier1 = Géométrie.Item(Rep)
            Voir(SurfaceBézier1)
            Dialogue.Text = "0 <= v <= 1"
            Dialogue.Nombre = 0.5
            If Dialogue.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                v = Dialogue.Nombre
                If v < 0.0# Then v = 0.0#
                If v > 1.0# Then v = 1.0#
                ' For a Bézier surface, IsoV may return either a Bézier or a CourbeLT, so R is
                ' dispatched on its runtime type name. Either result is stored only if it is
                ' Visible.
                R = SurfaceBézier1.IsoV(v)
                If R.GetType.ToString = "Vallevo.ModuleGéométrie+Bézier" Then
                    Bézier1 = R
                    If Bézier1.Visible Then Géométrie.Add(Bézier1)
                ElseIf R.GetType.ToString = "Vallevo.ModuleGéométrie+CourbeLT" Then
                    CourbeLT1 = R
                    If CourbeLT1.Visible Then Géométrie.Add(CourbeLT1)
                End If
                ' These run even if R matched neither type name, in which case nothing was added.
                Call PetitPoucet()
                Call Refresh()
            Else
                EntitésSélectionnées = New Collection
                Me.Refresh()
                Dialogue.Dispose()
                Exit Sub
            End If
        End If
        Dialogue.Dispose()
    End Sub
    ''' <summary>
    ''' Adds one picked generator to Surface1.Génératrices per call. A generator may be a MiCô
    ''' curve, a Bézier curve, a line or a circle. The method returns at once when nothing is
    ''' picked.
    ''' </summary>
    Private Sub SurfaceDalrator()
        Dim t As String
        t = "Courbe MiCô Courbe de Bézier Droite Cercle"

        Rep = Repère(t, Où, Près, Nothing, Dans)

        If t = "Rien" Then Exit Sub

        Voir(Géométrie.Item(Rep))
        Surface1.Génératrices.Add(Géométrie.Item(Rep))
        Construction.Add(Rep)
    End Sub

    ''' <summary>
    ''' Builds a helix around a picked line (Droite1) through a point (Point1). Either may be given
    ''' first, over successive calls, and the dialogs open once both are set.
    ''' </summary>
    Private Sub CourbeHélice(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        Dim CourbeHT As EditeurLongueur, SpireHT As EditeurValeur
        Dim Pas As Double, Spires As Double 'paramètres de l'hélice
        Dim t As String
        'cueillette des points
        t = ""
        If Vue Is Nothing Then
            t = "Point"
        Else
            ' t lists only the kinds still missing. For example, once a point is held, only
            ' "Droite" is searched for.
            If Not ModuleGlobal.Point1.Visible Then t = t + "Point Origine Extrémité Centre"
            If Not Droite1.Visible Then t = t + "Droite"
            Rep = Repère(t, Où, Près, Nothing, Dans)
            If (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
                Point1 = New Point3D(Où)
            ElseIf t = "Point" Then
                Point1 = Géométrie.Item(Rep)
                Point1.Visible = True
            ElseIf t = "Rien" Then
                If PointageOK(Vue, X, Y, Z) Then t = "Point"
            ElseIf t = "Droite" Then
                Droite1 = Géométrie.Item(Rep)
                Droite1.Visible = True
                Voir(Droite1)
            End If
        End If
        'dessin des points
        If (t = "Point") Or (t = "Origine") Or (t = "Extrémité") Or (t = "Centre") Then
            Voir(Point1)
            Point1.Visible = True
        End If
        'début du contenu
        If ModuleGlobal.Point1.Visible And Droite1.Visible Then
            ' A point closer than 1.0 to the axis line is rejected, and everything is reset
            ' through CIAO.
            If DistPD(Point1.Coor, Droite1) < 1.0# Then
                MsgBox(" Le point est sur la droite:" & vbCr & " Le diamètre d'enroulement est trop petit", MsgBoxStyle.Information, "ATTENTION")
                GoTo CIAO
            End If
            CourbeHT = New EditeurLongueur
            CourbeHT.Text = "PAS"
            CourbeHT.Aide("Hélice")
            Do
                ' The pitch offered is half the point-to-axis distance: a distance of 10 gives 5.
                ' Zero is refused because the pitch divides the line length below.
                CourbeHT.Nombre = DistPD(Point1.Coor, Droite1) / 2.0#
                If CourbeHT.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Pas = CourbeHT.Nombre
                Else
                    Pas = 1
                    GoTo CIAO
                End If
            Loop Until Pas <> 0.0#
            'entrée des spires
            SpireHT = New EditeurValeur
            SpireHT.Text = "SPIRES"
            SpireHT.Aide("Hélice")
            Do
                ' The spire count offered is |line length / pitch|, capped at 2.8. A line of
                ' length 20 with pitch 5 gives 4, which becomes 2.8.
                SpireHT.Nombre = System.Math.Abs(Droite1.Longueur / Pas)
                If SpireHT.Nombre > 2.8 Then SpireHT.Nombre = 2.8
                If SpireHT.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Spires = SpireHT.Nombre
                Else
                    Spires = 1
                    GoTo CIAO
                End If
            Loop Until Spires > 0
            CourbeLT1 = New CourbeLT(Droite1, Point1.Coor, Pas, Spires)
            CourbeLT1.Visible = True
            Géométrie.Add(CourbeLT1)
            Call PetitPoucet()
            ' Droite1 and CourbeLT1 are replaced by fresh objects rather than Nothing, because the
            ' next call reads Droite1.Visible before picking.
            Point1 = Nothing : Droite1 = New Droite(0.0#, 1.0#) : CourbeLT1 = New CourbeLT(New Collection)
            Call Refresh()
            SpireHT.Dispose() : CourbeHT.Dispose()
        End If
        Exit Sub
' Common exit for a rejected point or a cancelled dialog. It resets the same state as a successful
' build and also clears the selection.
CIAO:
        Point1 = Nothing : Droite1 = New Droite(0.0#, 1.0#) : CourbeLT1 = New CourbeLT(New Collection)
        EntitésSélectionnées = New Collection
        Call Refresh()
    End Sub

End Class
