' Partial form class that handles view interaction and the creation menus of a four-view 3D
' modeller. VueBougée is called with a world position while a view is dragged and rewrites the
' matching point of the entity under edit. VueStopée then returns the "... Down" drag mode to its
' idle edit mode. The focus, rotation and zoom routines recompute each view's H0/V0 offsets from
' Focal. Menu popups clear all working state through MenuInitialise, and each menu item then sets
' Mode, the shared string that later mouse events dispatch on.
Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Type names for filtered selection, kept in one space-separated string and set by the
    ''' MnuEffacer handlers.
    ''' </summary>
    Private Entités$
    ''' <summary>
    ''' World-space distance derived in vueZoomée as PréciRep / Echelle, so it shrinks as the zoom
    ''' grows.
    ''' </summary>
    Private Près#

    ''' <summary>
    ''' Applies a drag to the entity chosen by Mode, with TypEdit choosing the part and IdEdit its
    ''' 1-based index. A world axis is written only when that axis's row of the view matrix has a
    ''' non-zero entry in column 0 or 1. Axes with zeros there keep their stored value.
    ''' </summary>
    Private Sub VueBougée(ByVal Vue As Vue, ByVal X#, ByVal Y#, ByVal Z#)
        Select Case Mode
            Case "Editer Courbe LT Down"
                Dim Tgt1 As New Coordonnées,
                    Tgt2 As New Coordonnées
                Dim Nrm1#, nrm2#
                ' TypEdit 0 edits the start tangent of segment IdEdit, and IdEdit - 1 is the
                ' previous segment, whose end tangent shares the joint. With Lieu(IdEdit).X = 1
                ' and pointer X = 3, Tgt1.X becomes 2 * (3 - 1) = 4.
                If TypEdit = 0 Then
                    ' Leaves without change when IdEdit is past the end of the collection.
                    If CourbeLT1.Tangentes0.Count < IdEdit Then Exit Sub
                    Tgt1 = CourbeLT1.Tangentes0(IdEdit)
                    If IdEdit - 1 > 0 Then Tgt2 = CourbeLT1.Tangentes1(IdEdit - 1)

                    If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Tgt1.X = 2 * (X - CourbeLT1.Lieu(IdEdit).X)
                    If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Tgt1.Y = 2 * (Y - CourbeLT1.Lieu(IdEdit).Y)
                    If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Tgt1.Z = 2 * (Z - CourbeLT1.Lieu(IdEdit).z)
                    Nrm1 = Math.Sqrt(Math.Pow(Tgt1.X, 2) + Math.Pow(Tgt1.Y, 2) + Math.Pow(Tgt1.Z, 2))
                    nrm2 = Math.Sqrt(Math.Pow(Tgt2.X, 2) + Math.Pow(Tgt2.Y, 2) + Math.Pow(Tgt2.Z, 2))
                    ' Gives the previous segment's end tangent Tgt1's direction but keeps its own
                    ' length. For example, Tgt1 = (4,0,0) and a length-2 Tgt2 give Tgt2 = (2,0,0).
                    ' It is skipped for the first segment or a zero-length Tgt1, which avoids a
                    ' division by zero.
                    If IdEdit - 1 > 0 And Nrm1 > 0 Then
                        Tgt2.X = Tgt1.X * nrm2 / Nrm1
                        Tgt2.Y = Tgt1.Y * nrm2 / Nrm1
                        Tgt2.Z = Tgt1.Z * nrm2 / Nrm1
                    End If
                    ' Collection items cannot be replaced in place, so the old item is removed and
                    ' the new one is inserted before the same index.
                    CourbeLT1.Tangentes0.Remove(IdEdit)
                    CourbeLT1.Tangentes0.Add(Tgt1, Nothing, IdEdit)
                    If IdEdit - 1 > 0 Then
                        CourbeLT1.Tangentes1.Remove(IdEdit - 1)
                        CourbeLT1.Tangentes1.Add(Tgt2, Nothing, IdEdit - 1)
                    End If
                ElseIf TypEdit = 1 Then
                    If CourbeLT1.Tangentes1.Count < IdEdit Then Exit Sub
                    Tgt2 = CourbeLT1.Tangentes1(IdEdit)
                    If IdEdit + 1 <= CourbeLT1.Tangentes0.Count Then Tgt1 = CourbeLT1.Tangentes0(IdEdit + 1)

                    If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Tgt2.X = -2 * (X - CourbeLT1.Lieu(IdEdit + 1).X)
                    If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Tgt2.Y = -2 * (Y - CourbeLT1.Lieu(IdEdit + 1).Y)
                    If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Tgt2.Z = -2 * (Z - CourbeLT1.Lieu(IdEdit + 1).z)
                    Nrm1 = Math.Sqrt(Math.Pow(Tgt1.X, 2) + Math.Pow(Tgt1.Y, 2) + Math.Pow(Tgt1.Z, 2))
                    nrm2 = Math.Sqrt(Math.Pow(Tgt2.X, 2) + Math.Pow(Tgt2.Y, 2) + Math.Pow(Tgt2.Z, 2))
                    ' The next segment's start tangent takes Tgt2's direction and keeps its own
                    ' length Nrm1. It is only written when that segment exists and Tgt2 is
                    ' non-zero.
                    If IdEdit + 1 <= CourbeLT1.Tangentes0.Count And nrm2 > 0 Then
                        Tgt1.X = Tgt2.X * Nrm1 / nrm2
                        Tgt1.Y = Tgt2.Y * Nrm1 / nrm2
                        Tgt1.Z = Tgt2.Z * Nrm1 / nrm2
                        CourbeLT1.Tangentes0.Remove(IdEdit + 1)
                        CourbeLT1.Tangentes0.Add(Tgt1, Nothing, IdEdit + 1)
                    End If
                    CourbeLT1.Tangentes1.Remove(IdEdit)
                    CourbeLT1.Tangentes1.Add(Tgt2, Nothing, IdEdit)
                Else
                    If CourbeLT1.Lieu.Count < IdEdit Then Exit Sub
                    Tgt1 = CourbeLT1.Lieu(IdEdit)
                    If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Tgt1.X = X
                    If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Tgt1.Y = Y
                    If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Tgt1.Z = Z
                    CourbeLT1.Lieu.Remove(IdEdit)
                    CourbeLT1.Lieu.Add(Tgt1, Nothing, IdEdit)
                End If
                ' The curve is rebuilt after every drag step, and the selection is then reset so
                ' that only the edited curve is highlighted by Voir.
                CourbeLT1.ValiderRapide()
                EntitésSélectionnées = New Collection
                Me.Voir(CourbeLT1)
                Me.Refresh()
            ' Moves the Bézier control point IdEdit of Réseau and revalidates the curve.
            Case "Editer Bézier Down"
                Dim Coor As New Coordonnées
                Coor = Bézier1.Réseau.Item(IdEdit)
                If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Coor.X = X
                If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Coor.Y = Y
                If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Coor.Z = Z
                Bézier1.Réseau.Remove(IdEdit)
                Bézier1.Réseau.Add(Coor, Nothing, IdEdit)
                Bézier1.Valider()
                EntitésSélectionnées = New Collection
                Me.Voir(Bézier1)
                Me.Refresh()
            Case "Editer Droite Down"
                ' TypEdit picks the origin, the end or, for any other value, the whole segment.
                Select Case TypEdit
                    Case Point_Origine_Droite
                        If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Droite1.Pt0.X = X
                        If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Droite1.Pt0.Y = Y
                        If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Droite1.Pt0.Z = Z
                        ' Moving an end resets its parameter bound, u0 to 0 or u1 to 1.
                        Droite1.u0 = 0
                    Case Point_Extrémité_Droite
                        If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Droite1.Pt1.X = X
                        If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Droite1.Pt1.Y = Y
                        If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Droite1.Pt1.Z = Z
                        Droite1.u1 = 1
                    Case Else
                        ' Translates the segment so that the pointer lies halfway between the
                        ' ends, half of Vec on each side. With Vec.X = 4 and X = 10, the ends land
                        ' at 8 and 12.
                        Dim Vec As New Vecteur(Droite1.Pt0, Droite1.Pt1)
                        If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Droite1.Pt0.X = X - Vec.X / 2
                        If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Droite1.Pt0.Y = Y - Vec.Y / 2
                        If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Droite1.Pt0.Z = Z - Vec.Z / 2
                        If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Droite1.Pt1.X = X + Vec.X / 2
                        If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Droite1.Pt1.Y = Y + Vec.Y / 2
                        If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Droite1.Pt1.Z = Z + Vec.Z / 2
                End Select
                EntitésSélectionnées = New Collection
                Me.Voir(Droite1)
                Me.Refresh()
            Case "Editer Cercle Down"
                Select Case TypEdit
                    ' Only TypEdit 0 changes the circle, by writing its Vecteur and revalidating
                    ' with 36. Other values just redisplay it.
                    Case 0
                        If Vue.Matrice(0, 0) <> 0 Or Vue.Matrice(0, 1) <> 0 Then Cercle1.Vecteur.X = X
                        If Vue.Matrice(1, 0) <> 0 Or Vue.Matrice(1, 1) <> 0 Then Cercle1.Vecteur.Y = Y
                        If Vue.Matrice(2, 0) <> 0 Or Vue.Matrice(2, 1) <> 0 Then Cercle1.Vecteur.Z = Z
                        Cercle1.Valider(36)

                    Case Else
                End Select
                EntitésSélectionnées = New Collection
                Me.Voir(Cercle1)
                Me.Refresh()
            ' Reframing is delegated to Recadrer on every drag step.
            Case "Editer cadrage"
                Recadrer()
        End Select
    End Sub

    ''' <summary>
    ''' Ends a drag by returning each "... Down" mode to the idle edit mode it came from, so the
    ''' next press can start a new drag. Other modes are left unchanged.
    ''' </summary>
    Private Sub VueStopée()
        If Mode = "Editer Courbe LT Down" Then Mode = "Editer Courbe MiCô"
        If Mode = "Editer Bézier Down" Then Mode = "Editer Courbe Bézier"
        If Mode = "Editer Droite Down" Then Mode = "Editer Droite"
        If Mode = "Editer Cercle Down" Then Mode = "Editer Cercle"
        If Mode = "Editer cadrage" Then Mode = "Recadrer"
    End Sub

    ''' <summary>
    ''' Re-centres every Vue control on the focal point. The point is mapped through the view matrix
    ''' by Déplace, and its scaled offset is subtracted from half the control size. With Width 400,
    ''' Coor.X 10 and Echelle 5, H0 = 200 - 50 = 150.
    ''' </summary>
    Private Sub VueFocalisée()
        Dim Ct As Control, Vue As Vue
        Dim Coor As Coordonnées
        For Each Ct In Me.Controls
            If TypeOf Ct Is Vue Then
                Vue = Ct
                Coor = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                Vue.H0 = Vue.Width / 2 - Coor.X * Echelle
                Vue.V0 = Vue.Height / 2 - Coor.Y * Echelle
            End If
        Next
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Composes Rotation.Matrice with each view's matrix through ProdMat into M and installs M as
    ''' the view matrix. It then re-centres that view on Focal with the same H0/V0 formula as
    ''' VueFocalisée.
    ''' </summary>
    Private Sub VuePivotée(ByVal Rotation As Déplacement)
        Dim Ct As Control, Vue As Vue
        Dim Coor As Coordonnées
        Dim M#(,)
        ReDim M(2, 2)
        For Each Ct In Me.Controls
            If TypeOf Ct Is Vue Then
                Vue = Ct
                ProdMat(M, Rotation.Matrice, Vue.Matrice)
                Vue.Matrice = M
                Coor = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                Vue.H0 = Vue.Width / 2 - Coor.X * Echelle
                Vue.V0 = Vue.Height / 2 - Coor.Y * Echelle
            End If
        Next
        ' Errors raised while repainting after the rotation are ignored.
        On Error Resume Next
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Re-centres all views after Echelle has changed, then rescales Près. With PréciRep 5 and
    ''' Echelle 2, Près is 2.5; doubling Echelle halves it.
    ''' </summary>
    Private Sub vueZoomée()
        Dim Ct As Control, Vue As Vue
        Dim Coor As Coordonnées
        For Each Ct In Me.Controls
            If TypeOf Ct Is Vue Then
                Vue = Ct
                Coor = Déplace(Focal.Coor, Vue.Matrice, Nothing)
                Vue.H0 = Vue.Width / 2 - Coor.X * Echelle
                Vue.V0 = Vue.Height / 2 - Coor.Y * Echelle
            End If
        Next
        Près = PréciRep / Echelle
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opening any of the six creation menus calls MenuInitialise, so a command begins with no
    ''' half-built entity left from the previous one.
    ''' </summary>
    Private Sub MenuPoint_Popup(sender As Object, e As EventArgs) Handles MenuPoint.Popup
        MenuInitialise()
    End Sub

    Private Sub MenuCourbe_Popup(sender As Object, e As EventArgs) Handles MenuCourbe.Popup
        MenuInitialise()
    End Sub

    Private Sub MenuSurface_Popup(sender As Object, e As EventArgs) Handles MenuSurface.Popup
        MenuInitialise()
    End Sub

    Private Sub MenuDroite_Popup(sender As Object, e As EventArgs) Handles MenuDroite.Popup
        MenuInitialise()
    End Sub

    Private Sub MenuCercle_Popup(sender As Object, e As EventArgs) Handles MenuCercle.Popup
        MenuInitialise()
    End Sub

    Private Sub MenuPlan_Popup(sender As Object, e As EventArgs) Handles MenuPlan.Popup
        MenuInitialise()
    End Sub

    ''' <summary>
    ''' Drops the current mode, tooltips, picked points and selection, and replaces every working
    ''' entity with an empty one: a line on 0 to 1, a full circle on 0 to 2π, and curves and
    ''' surfaces on empty collections. It also resets Sauf and the X/Y/Z validation flags and
    ''' restores the general help keyword.
    ''' </summary>
    Private Sub MenuInitialise()
        Mode = ""
        ToolTip1.RemoveAll()
        Point1 = Nothing
        Point2 = Nothing
        Point3 = Nothing
        Droite1 = New Droite(0, 1)
        Cercle1 = New Cercle(0, 2 * Math.PI)
        Bézier1 = New Bézier(0, 1)
        SurfaceBézier1 = New SurfaceBézier(New Collection)
        Surface1 = New Surface(New Collection)
        CourbeLT1 = New CourbeLT(New Collection)
        Plan1 = Nothing
        EntitésSélectionnées = New Collection
        ' The repaint happens before Sauf and the flags are reset, so it draws with their previous
        ' values.
        Me.Refresh()
        Sauf = New Collection
        ValidX = False
        ValidY = False
        ValidZ = False
        Me.HelpProvider1.SetHelpKeyword(Me, "MiCôSurf Modeleur 3D")
    End Sub

    ''' <summary>
    ''' Each menu item below only sets Mode and, for most, a tooltip and help keyword. The work is
    ''' done later by code that dispatches on the Mode string, so these strings must match that code
    ''' exactly.
    ''' </summary>
    Private Sub MnuPointPointage_Click(sender As Object, e As EventArgs) Handles MnuPointPointage.Click
        ' Point picking also clears the per-axis validation flags so the coordinates are entered
        ' again.
        Mode = "Point pointage"
        ValidX = False
        ValidY = False
        ValidZ = False
        Me.HelpProvider1.SetHelpKeyword(Me, "Point pointage (3D)")
    End Sub

    Private Sub MnuPointMilieu_Click(sender As Object, e As EventArgs) Handles MnuPointMilieu.Click
        Mode = "Point Milieu"
        AfficheInfoBulle("Point milieu d'un segment de droite")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point milieu d'un segment (3D)")
    End Sub

    Private Sub MnuPointCentre_Click(sender As Object, e As EventArgs) Handles MnuPointCentre.Click
        Mode = "Point Centre"
        AfficheInfoBulle("Centre d'un cercle:" & vbCr & "Sélectionner le cercle")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point centre d'un cercle (3D)")
    End Sub

    Private Sub MnuPointExtrémité_Click(sender As Object, e As EventArgs) Handles MnuPointExtrémité.Click
        Mode = "Point Extrémité"
        AfficheInfoBulle("Extrémité d'une droite, d'un arc de cercle" & vbCr & " ...ou d'une courbe")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point extrémité (3D)")
    End Sub

    Private Sub MnuPointProjection_Click(sender As Object, e As EventArgs) Handles MnuPointProjection.Click
        Mode = "Point projeté"
        AfficheInfoBulle("Projection d'un point")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point projection (3D)")
    End Sub

    Private Sub MnuPointIntersection_Click(sender As Object, e As EventArgs) Handles MnuPointIntersection.Click
        Mode = "Point Intersection"
        AfficheInfoBulle("Point d'intersection")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point intersection (3D)")

    End Sub

    Private Sub MnuPointDansPlan_Click(sender As Object, e As EventArgs) Handles MnuPointDansPlan.Click
        Mode = "Point/Plan"
        AfficheInfoBulle("Point dans un plan")
        Me.HelpProvider1.SetHelpKeyword(Me, "Point dans un plan (3D)")
    End Sub

    Private Sub MnuCréationDroite2Points_Click(sender As Object, e As EventArgs) Handles MnuCréationDroite2Points.Click
        Mode = "Droite 2 points"
        AfficheInfoBulle("Segment de droite défini par 2 points")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite 2 points (3D)")
    End Sub

    Private Sub MnuCréationDroiteParallèle_Click(sender As Object, e As EventArgs) Handles MnuCréationDroiteParallèle.Click
        Mode = "Droite parallèle"
        AfficheInfoBulle("Droite parallèle" & vbCr & "passant par un point")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite parallèle (3D)")

    End Sub

    Private Sub mnuCréationDroitePerpendiculaire_Click(sender As Object, e As EventArgs) Handles mnuCréationDroitePerpendiculaire.Click
        Mode = "Droite perpendiculaire"
        AfficheInfoBulle("Droite perpendiculaire" & vbCr & "passant par un point")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite perpendiculaire (3D)")
    End Sub

    Private Sub MnuCréationDroiteTangente_Click(sender As Object, e As EventArgs) Handles MnuCréationDroiteTangente.Click
        Mode = "Droite Tangente"
        AfficheInfoBulle("Droite tangente" & vbCr & "à une courbe")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite tangente (3D)")
    End Sub

    Private Sub MnuCréationDroiteIntersection_Click(sender As Object, e As EventArgs) Handles MnuCréationDroiteIntersection.Click
        Mode = "Droite intersection"
        AfficheInfoBulle("Droite intersection" & vbCr & "Sélectionner 2 plans" & vbCr & "ou le référentiel X,Y,Z")
        Me.HelpProvider1.SetHelpKeyword(Me, "Droite intersection")
    End Sub

    Private Sub MnuCourbeBézier_Click(sender As Object, e As EventArgs) Handles MnuCourbeBézier.Click
        Mode = "Courbe de Bézier"
        ' Control points are collected until Return or Enter confirms the curve.
        AfficheInfoBulle("Points du réseau définissant une courbe de Bézier" & vbCr & "<Return> ou <Entrée> pour valider")
        Me.HelpProvider1.SetHelpKeyword(Me, "Courbe de bézier (3D)")
    End Sub

    Private Sub MnuCourbeLieu_Click(sender As Object, e As EventArgs) Handles MnuCourbeLieu.Click
        Mode = "Courbe MiCô"
        AfficheInfoBulle("Lieu de points définissant une courbe")
        Me.HelpProvider1.SetHelpKeyword(Me, "Courbe SyveVik (3D)")
    End Sub

    ''' <summary>
    ''' The Iso U and Iso V items set no help keyword, so the previous one stays in effect.
    ''' </summary>
    Private Sub MnuCourbeIsoU_Click(sender As Object, e As EventArgs) Handles MnuCourbeIsoU.Click
        Mode = "Iso U"
        AfficheInfoBulle("Courbe Iso U")
    End Sub

    Private Sub MnuCourbeIsoV_Click(sender As Object, e As EventArgs) Handles MnuCourbeIsoV.Click
        Mode = "Iso V"
        AfficheInfoBulle("Courbe Iso V")

    End Sub

    Private Sub MnuCourbeIntersection_Click(sender As Object, e As EventArgs) Handles MnuCourbeIntersection.Click
        Mode = "Courbe intersection"
        AfficheInfoBulle("Courbe d'intersection")
        Me.HelpProvider1.SetHelpKeyword(Me, "Section plane")
    End Sub

    Private Sub MnuCourbeHélice_Click(sender As Object, e As EventArgs) Handles MnuCourbeHélice.Click
        Mode = "Courbe hélice"
        AfficheInfoBulle("Courbe en hélice")
        Me.HelpProvider1.SetHelpKeyword(Me, "Hélice")
    End Sub

    Private Sub MnuSurfaceBézier_Click(sender As Object, e As EventArgs) Handles MnuSurfaceBézier.Click
        Mode = "Carreau de Bézier"
        AfficheInfoBulle("Sélectionner les courbes de Bézier" & vbCr & "définissant un carreau")
        Me.HelpProvider1.SetHelpKeyword(Me, "Carreau de Bézier")
    End Sub

    Private Sub MnuSurfaceLieux_Click(sender As Object, e As EventArgs) Handles MnuSurfaceLieux.Click
        Mode = "Surface MiCô"
        AfficheInfoBulle("Sélectionner les courbes définissant une surface")
        Me.HelpProvider1.SetHelpKeyword(Me, "Surface MiCôsurf")
    End Sub

    Private Sub MnuSurfaceTuyau_Click(sender As Object, e As EventArgs) Handles MnuSurfaceTuyau.Click
        Mode = "Tuyau"
        AfficheInfoBulle("Tuyau" & vbCr & "Axe et diamètre")
        Me.HelpProvider1.SetHelpKeyword(Me, "Tuyau")

    End Sub

    Private Sub MnuSurfaceMoulure_Click(sender As Object, e As EventArgs) Handles MnuSurfaceMoulure.Click
        Mode = "Moulure"
        AfficheInfoBulle("Moulure" & vbCr & "Parcours et profil")
        Me.HelpProvider1.SetHelpKeyword(Me, "Moulure")
    End Sub

    Private Sub MnuSurfaceRévolution_Click(sender As Object, e As EventArgs) Handles MnuSurfaceRévolution.Click
        Mode = "Révolution"
        AfficheInfoBulle("Révolution" & vbCr & "Axe et génératrice")
        Me.HelpProvider1.SetHelpKeyword(Me, "Révolution")
    End Sub

    ''' <summary>
    ''' Adds the entity to the highlighted selection and repaints. Callers that want only one entity
    ''' shown reset EntitésSélectionnées first.
    ''' </summary>
    Public Sub Voir(ByVal EntitéGéométrique As Object)
        EntitésSélectionnées.Add(EntitéGéométrique)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' All four views end their drags through the same VueStopée.
    ''' </summary>
    Private Sub VueD_Stopée() Handles VueD.Stopée
        VueStopée()
    End Sub

    Private Sub VueF_Stopée() Handles VueF.Stopée
        VueStopée()
    End Sub

    Private Sub VueG_Stopée() Handles VueG.Stopée
        VueStopée()
    End Sub

    Private Sub VueP_Stopée() Handles VueP.Stopée
        VueStopée()
    End Sub

    ''' <summary>
    ''' Keeps the Shift state from key releases in the shared Shift field.
    ''' </summary>
    Private Sub Planche_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        Shift = e.Shift
    End Sub

    ''' <summary>
    ''' Sets the filter to every entity type. The tooltip repeats the current Mode, so it reads as
    ''' that action applied to all types.
    ''' </summary>
    Private Sub MnuEffacerTousTypes_Click(sender As Object, e As EventArgs) Handles MnuEffacerTousTypes.Click
        Entités = "Point Droite Courbe de Bézier Courbe MiCô Surface Bézier Surface MiCô Cercle Plan"
        AfficheInfoBulle(Mode & " tous types d' éléments")
        Me.HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub

    Private Sub MnuEffacerPoints_Click(sender As Object, e As EventArgs) Handles MnuEffacerPoints.Click
        Entités = "Point"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des points")
        Me.HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub

    Private Sub MnuEffacerDroites_Click(sender As Object, e As EventArgs) Handles MnuEffacerDroites.Click
        Entités = "Droite"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des droites")
        Me.HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub

    Private Sub MnuEffacerCercles_Click(sender As Object, e As EventArgs) Handles MnuEffacerCercles.Click
        Entités = "Cercle"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des cercles")
        Me.HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub

    Private Sub MnuEffacerCourbes_Click(sender As Object, e As EventArgs) Handles MnuEffacerCourbes.Click
        ' The curve filter lists both curve types in one string.
        Entités = "Courbe de Bézier Courbe MiCô"
        AfficheInfoBulle("Sélection par type :" & vbCr & Mode & " des courbes")
        Me.HelpProvider1.SetHelpKeyword(Me, "Menu de sélection filtrée")
    End Sub

End Class
