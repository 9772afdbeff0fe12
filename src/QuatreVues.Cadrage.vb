' Builds a four-panel 3D workspace on a maximised form: front, left, top and perspective views,
' each a Vue control with its own 3x3 projection matrix. Load sets a provisional quarter-screen
' layout and the matrices, then calls Cadrage, which runs again on Shown. Cadrage sizes the panels
' from the extents of the scene's bounding box Espace, picks the common scale Echelle, and sets
' each view's H0/V0 origin so that the focal point Focal sits at the panel centre. Click, move,
' focus and zoom events from every view go to shared handlers. With Shift held, a focus drag
' rotates around Focal instead of panning it.
Option Strict Off
Option Explicit On
Partial Public Class QuatreVues
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' The quarter layout stays only if Cadrage exits early. With Option Strict Off, Me.Width / 2
    ''' is a Double that is rounded into an Integer property, so a width of 1001 gives 500.5, which
    ''' rounds to 500.
    ''' </summary>
    Private Sub QuatreVues_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        VueF.Top = 0
        VueF.Left = 0
        VueF.Width = Me.Width / 2
        VueF.Height = Me.Height / 2

        VueG.Top = 0
        VueG.Left = Me.Width / 2
        VueG.Width = Me.Width / 2
        VueG.Height = Me.Height / 2

        VueD.Top = Me.Height / 2
        VueD.Left = 0
        VueD.Width = Me.Width / 2
        VueD.Height = Me.Height / 2

        VueP.Top = Me.Height / 2
        VueP.Left = Me.Width / 2
        VueP.Width = Me.Width / 2
        VueP.Height = Me.Height / 2

        ' The matrices must be filled before Cadrage, because it projects the box corners through
        ' them. The third column of each matrix is read later as the view's axis; for VueF it is
        ' (0,-1,0).
        VueF.Matrice(0, 0) = 1
        VueF.Matrice(0, 1) = 0
        VueF.Matrice(0, 2) = 0
        VueF.Matrice(1, 0) = 0
        VueF.Matrice(1, 1) = 0
        VueF.Matrice(1, 2) = -1
        VueF.Matrice(2, 0) = 0
        VueF.Matrice(2, 1) = 1
        VueF.Matrice(2, 2) = 0

        ' Third column (-1,0,0) is the axis used for Shift rotations in the left view.
        VueG.Matrice(0, 0) = 0
        VueG.Matrice(0, 1) = 0
        VueG.Matrice(0, 2) = -1
        VueG.Matrice(1, 0) = -1
        VueG.Matrice(1, 1) = 0
        VueG.Matrice(1, 2) = 0
        VueG.Matrice(2, 0) = 0
        VueG.Matrice(2, 1) = 1
        VueG.Matrice(2, 2) = 0

        ' Identity matrix, so the top view's third-column axis is (0,0,1).
        VueD.Matrice(0, 0) = 1
        VueD.Matrice(0, 1) = 0
        VueD.Matrice(0, 2) = 0
        VueD.Matrice(1, 0) = 0
        VueD.Matrice(1, 1) = 1
        VueD.Matrice(1, 2) = 0
        VueD.Matrice(2, 0) = 0
        VueD.Matrice(2, 1) = 0
        VueD.Matrice(2, 2) = 1


        ' The rows are orthonormal. For example, row 0 has squared length 1/2+1/4+1/4=1, and row 0
        ' dotted with row 1 gives -1/2+1/4+1/4=0, so the perspective neither stretches nor shears.
        ' Its axis is (1/2,1/2,√2/2).
        VueP.Matrice(0, 0) = -Math.Sqrt(2) / 2
        VueP.Matrice(0, 1) = -1 / 2
        VueP.Matrice(0, 2) = 1 / 2
        VueP.Matrice(1, 0) = Math.Sqrt(2) / 2
        VueP.Matrice(1, 1) = -1 / 2
        VueP.Matrice(1, 2) = 1 / 2
        VueP.Matrice(2, 0) = 0
        VueP.Matrice(2, 1) = Math.Sqrt(2) / 2
        VueP.Matrice(2, 2) = Math.Sqrt(2) / 2

        Cadrage()

        ToolTip1.SetToolTip(VueF.PictureBox1, "Vue de face")
        ToolTip1.SetToolTip(VueG.PictureBox1, "Vue de gauche")
        ToolTip1.SetToolTip(VueD.PictureBox1, "Vue de dessus")
        ToolTip1.SetToolTip(VueP.PictureBox1, "Perspective")

        ' Five points trace a closed 60-unit square in the z=0 plane; the last point repeats the
        ' first to close the outline.
        Picto = New Collection
        Picto.Add(New Coordonnées(-30, 30, 0))
        Picto.Add(New Coordonnées(30, 30, 0))
        Picto.Add(New Coordonnées(30, -30, 0))
        Picto.Add(New Coordonnées(-30, -30, 0))
        Picto.Add(New Coordonnées(-30, 30, 0))

        ' Help opens the keyword index of the compiled help file found under ChmPath, with an
        ' empty keyword.
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
        HelpProvider1.SetHelpKeyword(Me, "")
        Me.Text = "Espace 3D"

        ElémentsCopiés = New CopieAcoller()

    End Sub
    ''' <summary>
    ''' Fits the bounding box into the client area. [Long] puts the X range (front view) beside the
    ''' Y range (left view), and Larg stacks the Z range (front row) over the Y range (top row). For
    ''' X 0..100, Y 0..50, Z 0..20 in a 1500x700 area: Long=150, Larg=70, and EchX=EchY=10.
    ''' </summary>
    Public Sub Cadrage() Handles Me.Shown
		Dim [Long] As Double
		Dim Larg As Double
		Dim EchX As Double
		Dim EchY As Double
		Dim Haut As Integer
		Dim Larg1 As Integer
		Dim Centre As Coordonnées
		Dim PointC As Coordonnées
		Dim Coor As Coordonnées
		Dim S As Collection
		
		S = New Collection
		' The window is maximised before ClientSize is read. Over a maximised sheet Mono applies that
		' only after Load, so Cadrage also handles Shown to lay out again for the maximised window.
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		' Haut excludes the toolbar, because the panels start below it.
		Haut = Me.ClientSize.Height - BarreOutils.Height
		Larg1 = Me.ClientSize.Width

		With Espace
			[Long] = (.Xmaxi + .Ymaxi) - (.Xmini + .Ymini)
			Larg = (.Zmaxi + .Ymaxi) - (.Zmini + .Ymini)
			' On a zero total extent, nothing is laid out or refreshed, and the earlier layout
			' remains.
			If [Long] = 0 Or Larg = 0 Then Exit Sub
			EchX = Larg1 / [Long]
			EchY = Haut / Larg
			' The smaller ratio wins, so the drawing fits both across and down.
			If EchX > EchY Then
				Echelle = EchY
			Else
				Echelle = EchX
			End If
			' Près shrinks as Echelle grows.
			Près = PréciRep / Echelle
			
			VueF.Top = BarreOutils.Height
			' The panels fill the whole area in proportion to their axis ranges. In the example,
			' VueF is 1000x200, VueG is 500 wide, and VueD is 500 high. VueF and VueD keep Left=0
			' from Load.
			VueF.Width = Larg1 * (.Xmaxi - .Xmini) / [Long]
			VueF.Height = Haut * (.Zmaxi - .Zmini) / Larg
			
			VueG.Top = BarreOutils.Height
			VueG.Left = VueF.Width
			VueG.Width = Larg1 * (.Ymaxi - .Ymini) / [Long]
			VueG.Height = VueF.Height
			
			VueD.Top = VueF.Height + VueF.Top
			VueD.Width = VueF.Width
			VueD.Height = Haut * (.Ymaxi - .Ymini) / Larg
			
			VueP.Top = VueD.Top
			VueP.Left = VueG.Left
			VueP.Width = VueG.Width
			VueP.Height = VueD.Height
			
            
            'S regroupe les points de référence utilisés pour le cadrage
			Coor = New Coordonnées(.Xmini, .Ymini, .Zmini)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmini, .Ymini, .Zmaxi)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmini, .Ymaxi, .Zmini)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmini, .Ymaxi, .Zmaxi)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmaxi, .Ymini, .Zmini)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmaxi, .Ymini, .Zmaxi)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmaxi, .Ymaxi, .Zmini)
			S.Add(Coor)
			Coor = New Coordonnées(.Xmaxi, .Ymaxi, .Zmaxi)
			S.Add(Coor)
			
			' Focal is reset to the box centre, which discards any earlier pan or rotation.
			Focal.X = (.Xmaxi + .Xmini) / 2
			Focal.Y = (.Ymaxi + .Ymini) / 2
			Focal.Z = (.Zmaxi + .Zmini) / 2
		End With
		
        Dim cont As Control
		Dim Xma As Double
		Dim Xmi As Double

		Dim Yma As Double
		Dim Ymi As Double
		Dim P1 As Coordonnées

		' Only direct child controls of type Vue are framed.
		For Each cont In Me.Controls
			If TypeOf cont Is Vue Then
				With CType(cont, Vue)
					' These sentinels assume projected coordinates stay within ±1,000,000.
					Xma = -1000000
					Xmi = 1000000
					Yma = -1000000
					Ymi = 1000000
					For Each PointC In S
						P1 = Déplace(PointC, .Matrice)
						If P1.X > Xma Then Xma = P1.X
						If P1.X < Xmi Then Xmi = P1.X
						If P1.Y > Yma Then Yma = P1.Y
						If P1.Y < Ymi Then Ymi = P1.Y
					Next PointC
                    'si les valeurs ne sont pas aberrantes, initialiser le cadrage
                    If Xmi - Xma <> 0 And Ymi - Yma <> 0 Then
                        Centre = Déplace(Focal.Coor, .Matrice)
                        ' Example: a panel 1000 wide, a projected centre X of 50 and Echelle 10
                        ' give H0 = 500-500 = 0.
                        .H0 = .Width / 2 - Centre.X * Echelle
                        .V0 = .Height / 2 - Centre.Y * Echelle
                    End If
                    ' Each view is redrawn even when its origin was not recomputed.
                    .Refresh()
				End With
			End If
		Next cont
	End Sub

    ''' <summary>
    ''' Each view's click is passed to the shared handler, together with the source view.
    ''' </summary>
    Private Sub VueF_Cliquée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueF.Cliquée
        VueCliquée(VueF, X, Y, Z)
    End Sub


    Private Sub VueG_Cliquée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueG.Cliquée
        VueCliquée(VueG, X, Y, Z)
    End Sub


    Private Sub VueD_Cliquée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueD.Cliquée
        VueCliquée(VueD, X, Y, Z)
    End Sub


    Private Sub VueP_Cliquée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueP.Cliquée
        VueCliquée(VueP, X, Y, Z)
    End Sub


    ''' <summary>
    ''' Pointer moves are forwarded the same way, with the view that raised them.
    ''' </summary>
    Private Sub VueF_Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueF.Bougée
        VueBougée(VueF, X, Y, Z)
    End Sub


    Private Sub VueD_Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueD.Bougée
        VueBougée(VueD, X, Y, Z)
    End Sub


    Private Sub VueG_Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueG.Bougée
        VueBougée(VueG, X, Y, Z)
    End Sub


    Private Sub VueP_Bougée(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) Handles VueP.Bougée
        VueBougée(VueP, X, Y, Z)
    End Sub


    ''' <summary>
    ''' Shift turns the drag into a rotation about Focal; otherwise Focal is panned.
    ''' </summary>
    Private Sub VueF_Focalisée(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) Handles VueF.Focalisée
        If Shift Then
            Dim VecO As Vecteur = New Vecteur(dX, dY, dZ)
            Dim DirO As Droite
            Dim Dist As Double
            Dim Déplace As Déplacement

            Dim VecF As New Vecteur(VueF.Matrice(0, 2), VueF.Matrice(1, 2), VueF.Matrice(2, 2))
            'rotation autour de l'axe Horizontal de la vue de Face 
            'VecO est dans le plan perpendiculaire à l'axe sur lequel a été déplacé le pointeur de la souris
            Dim VecP As Vecteur = ProdVect(VecO, VecF)
            ' A drag that is too short, or nearly parallel to the axis, gives a vector under 0.1
            ' and is ignored.
            If VecP.Longueur < 0.1 Then Exit Sub

            DirO = New Droite(0, 1)
            DirO.Pt0 = Focal.Coor
            DirO.Pt1.X = Focal.X + VecP.X
            DirO.Pt1.Y = Focal.Y + VecP.Y
            DirO.Pt1.Z = Focal.Z + VecP.Z

            ' The rotation amount grows with drag length and with Echelle, and its sign is
            ' negated.
            Dist = -Echelle * VecP.Longueur / 100
            Déplace = New Déplacement(DirO, Dist)

            'Déplacement de centre de focalisation
            Focal = Monter(Focal, Déplace.Matrice, Déplace.Vecteur)
            VuePivotée(Déplace)
        Else
            ' The pan subtracts the drag, so the focal point moves opposite to the pointer.
            Focal.X = Focal.X - dX
            Focal.Y = Focal.Y - dY
            Focal.Z = Focal.Z - dZ
            VueFocalisée()
        End If
    End Sub


    Private Sub VueD_Focalisée(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) Handles VueD.Focalisée
        If Shift Then
            Dim VecO As Vecteur = New Vecteur(dX, dY, dZ)
            Dim DirO As Droite
            Dim Dist As Double
            Dim Déplace As Déplacement

            ' Same rotation as the front view, but about the top view's axis (0,0,1).
            Dim VecF As New Vecteur(VueD.Matrice(0, 2), VueD.Matrice(1, 2), VueD.Matrice(2, 2))
            'rotation autour de l'axe Horizontal de la vue de Dessus 
            'VecO est dans le plan perpendiculaire à l'axe sur lequel a été déplacé le pointeur de la souris
            Dim VecP As Vecteur = ProdVect(VecO, VecF)
            If VecP.Longueur < 0.1 Then Exit Sub

            DirO = New Droite(0, 1)
            DirO.Pt0 = Focal.Coor
            DirO.Pt1.X = Focal.X + VecP.X
            DirO.Pt1.Y = Focal.Y + VecP.Y
            DirO.Pt1.Z = Focal.Z + VecP.Z

            Dist = -Echelle * VecP.Longueur / 100
            Déplace = New Déplacement(DirO, Dist)

            'Déplacement de centre de focalisation
            Focal = Monter(Focal, Déplace.Matrice, Déplace.Vecteur)

            VuePivotée(Déplace)
        Else
            Focal.X = Focal.X - dX
            Focal.Y = Focal.Y - dY
            Focal.Z = Focal.Z - dZ
            VueFocalisée()
        End If
    End Sub


    Private Sub VueG_Focalisée(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) Handles VueG.Focalisée
        If Shift Then
            Dim VecO As Vecteur = New Vecteur(dX, dY, dZ)
            Dim DirO As Droite
            Dim Dist As Double
            Dim Déplace As Déplacement

            ' Uses the left view's axis (-1,0,0).
            Dim VecF As New Vecteur(VueG.Matrice(0, 2), VueG.Matrice(1, 2), VueG.Matrice(2, 2))
            'rotation autour de l'axe Horizontal de la vue de Gauche 
            'VecO est dans le plan perpendiculaire à l'axe sur lequel a été déplacé le pointeur de la souris
            Dim VecP As Vecteur = ProdVect(VecO, VecF)
            If VecP.Longueur < 0.1 Then Exit Sub

            DirO = New Droite(0, 1)
            DirO.Pt0 = Focal.Coor
            DirO.Pt1.X = Focal.X + VecP.X
            DirO.Pt1.Y = Focal.Y + VecP.Y
            DirO.Pt1.Z = Focal.Z + VecP.Z

            Dist = -Echelle * VecP.Longueur / 100
            Déplace = New Déplacement(DirO, Dist)

            'Déplacement de centre de focalisation
            Focal = Monter(Focal, Déplace.Matrice, Déplace.Vecteur)

            VuePivotée(Déplace)
        Else
            Focal.X = Focal.X - dX
            Focal.Y = Focal.Y - dY
            Focal.Z = Focal.Z - dZ
            VueFocalisée()
        End If
    End Sub


    Private Sub VueP_Focalisée(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double) Handles VueP.Focalisée
        If Shift Then
            Dim VecO As Vecteur = New Vecteur(dX, dY, dZ)
            Dim DirO As Droite
            Dim Dist As Double
            Dim Déplace As Déplacement

            'VecO est dans le plan perpendiculaire à l'axe sur lequel a été déplacé le pointeur de la souris
            Dim VecF As New Vecteur(VueP.Matrice(0, 2), VueP.Matrice(1, 2), VueP.Matrice(2, 2))
            Dim VecP As Vecteur = ProdVect(VecO, VecF)
            If VecP.Longueur < 0.1 Then Exit Sub

            DirO = New Droite(0, 1)
            DirO.Pt0 = Focal.Coor
            DirO.Pt1.X = Focal.X + VecP.X
            DirO.Pt1.Y = Focal.Y + VecP.Y
            DirO.Pt1.Z = Focal.Z + VecP.Z

            Dist = -Echelle * VecP.Longueur / 100
            Déplace = New Déplacement(DirO, Dist)

            'Déplacement de centre de focalisation
            Focal = Monter(Focal, Déplace.Matrice, Déplace.Vecteur)

            VuePivotée(Déplace)
        Else
            Focal.X = Focal.X - dX
            Focal.Y = Focal.Y - dY
            Focal.Z = Focal.Z - dZ
            VueFocalisée()
        End If
    End Sub


    ''' <summary>
    ''' Zoom takes no view argument; every view's zoom goes to the same routine.
    ''' </summary>
    Private Sub VueF_Zoomée() Handles VueF.Zoomée
        vueZoomée()
    End Sub


    Private Sub VueD_Zoomée() Handles VueD.Zoomée
        vueZoomée()
    End Sub


    Private Sub VueG_Zoomée() Handles VueG.Zoomée
        vueZoomée()
    End Sub


    Private Sub VueP_Zoomée() Handles VueP.Zoomée
        vueZoomée()
    End Sub

End Class
