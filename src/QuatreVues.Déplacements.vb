' Builds and applies the form's moves (translation, rotation, mirror symmetry) and handles editing
' of a circle end and of a line's ends. Each Déplacement* routine runs on a pick, adds a named
' Déplacement to Déplacements, stores it in Déplacement1 and switches Mode to "Déplacer". After
' that, Déplacer applies Déplacement1 through Transformer to each picked entity. Picking goes
' through Repère, with Qui passed as the list of accepted kinds and then tested for a single kind
' or "Rien". Shared form fields (Point1, Point2, Droite1, Plan1, Sauf) carry state between clicks
' and are reset once a move is built.
Option Strict Off
Option Explicit On
Imports Vallevo.ModuleGéométrie
Partial Public Class QuatreVues
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Fraction of the line's parameter range that counts as an end. With U = 0.2 the click picks
	''' the origin, with U = 0.8 (1 - 0.8 = 0.2) the end point, and with U = 0.5 the segment.
	''' </summary>
	Private Const Ok3D As Double = 0.3
	Private Const Point_Origine_Droite As Byte = 0, Point_Extrémité_Droite As Byte = 1, Segment_Droite As Byte = 10
	
	Private Sub EditerExtrémitéCercle()
		Dim Qui As String
		Qui = "Point Origine Extrémité Centre"
		
		' When nothing is hit, the point comes from intersecting the double-click ray with the
		' circle's own plane, so it always lies in that plane.
		Rep = Repère(Qui, Où, Près, , Dans)
		If Qui = "Point" Then Point1 = Géométrie.Item(Rep)
		If Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then Point1 = New Point3D(Où)
		If Qui = "Rien" Then
			Point1 = New Point3D(IntDrtPln(DClick, Cercle1.Plan))
			Qui = "Point"
		End If
		
		If Qui = "Point" Or Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then
			' Alpha1 takes the circle's default member evaluated at the chosen point; Valider is
			' called after changing it.
			Cercle1.Alpha1 = Cercle1(Point1.Coor)
			Cercle1.Valider()
			EntitésSélectionnées = New Collection
			Voir(Cercle1)
			Mode = "Editer Cercle"
			AfficheInfoBulle("Sélectionner un élément du cercle à modifier" & vbCrLf & "Shift = valeurs numériques")
			HelpProvider1.SetHelpKeyword(Me, "Editer cercle")
		End If
	End Sub
	
	Private Sub EditerDroite()
		Dim distance, U As Double
		' DistDD fills Où with a point on the line, and Upoint turns it into the parameter U that
		' is tested against Ok3D.
		distance = DistDD(Droite1, DClick, True, Où)
		U = Droite1.Upoint(Où)
		If U < Ok3D Then
			TypEdit = Point_Origine_Droite
		ElseIf 1 - U < Ok3D Then 
			TypEdit = Point_Extrémité_Droite
		Else
			TypEdit = Segment_Droite
		End If
		If Shift Then
			Dim InpDlg As New EditeurPoint
			' Shift is cleared before the dialog opens so the next click is not read as numeric
			' entry again.
			Shift = False
			If TypEdit = Point_Origine_Droite Then
				InpDlg.Text = "Origine"
				InpDlg.ValX = Droite1.Pt0.X
				InpDlg.valY = Droite1.Pt0.Y
				InpDlg.valZ = Droite1.Pt0.Z
				InpDlg.Aide("Modifier origine (droite 3D)")
				If InpDlg.ShowDialog = Windows.Forms.DialogResult.OK Then Droite1.Pt0 = New Coordonnées(InpDlg.ValX, InpDlg.valY, InpDlg.valZ)
			ElseIf TypEdit = Point_Extrémité_Droite Then 
				InpDlg.Text = "Extrémité"
				InpDlg.ValX = Droite1.Pt1.X
				InpDlg.valY = Droite1.Pt1.Y
				InpDlg.valZ = Droite1.Pt1.Z
				InpDlg.Aide("Modifier extrémité (droite 3D)")
				If InpDlg.ShowDialog = Windows.Forms.DialogResult.OK Then Droite1.Pt1 = New Coordonnées(InpDlg.ValX, InpDlg.valY, InpDlg.valZ)
			Else
				' The middle part has no single point to type in, so the length command is run
				' instead.
				MnuModifDroiteLongueur.PerformClick()
			End If
			EntitésSélectionnées = New Collection
			Voir(Droite1)
			InpDlg.Dispose()
		Else
			' Without Shift, the next mouse events drag the chosen part.
			Mode = "Editer Droite Down"
		End If
	End Sub
	
	Private Sub EditerOrigineDroite(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
		Dim Qui As String
		' With no view, nothing is picked and Point1 is used as it stands, so the caller must have
		' set it.
		If Vue Is Nothing Then
			Qui = "Point"
		Else
			Qui = "Point Origine Extrémité Centre"
			Rep = Repère(Qui, Où, Près, , Dans)
			If Qui = "Point" Then Point1 = Géométrie.Item(Rep)
			If Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then Point1 = New Point3D(Où)
			If Qui = "Rien" Then
				If PointageOK(Vue, X, Y, Z) Then Qui = "Point"
			End If
		End If
		If Qui = "Point" Or Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then
			Droite1.Pt0 = Point1.Coor
			' The origin parameter is reset to 0 to match the new Pt0, as u1 is reset to 1 for
			' Pt1.
			Droite1.u0 = 0
			EntitésSélectionnées = New Collection
			Voir(Droite1)
			Mode = "Editer Droite"
			AfficheInfoBulle("Sélectionner un élément de la droite à modifier" & vbCr & "Shift = valeurs numériques")
			HelpProvider1.SetHelpKeyword(Me, "Editer droite")
		End If
	End Sub
	
	Private Sub EditerExtrémitéDroite(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
		Dim Qui As String
		If Vue Is Nothing Then
			Qui = "Point"
		Else
			Qui = "Point Origine Extrémité Centre"
			Rep = Repère(Qui, Où, Près, , Dans)
			If Qui = "Point" Then Point1 = Géométrie.Item(Rep)
			If Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then Point1 = New Point3D(Où)
			If Qui = "Rien" Then
				If PointageOK(Vue, X, Y, Z) Then Qui = "Point"
			End If
		End If
		If Qui = "Point" Or Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then
			Droite1.Pt1 = Point1.Coor
			Droite1.u1 = 1
			EntitésSélectionnées = New Collection
			Voir(Droite1)
			Mode = "Editer Droite"
			AfficheInfoBulle("Sélectionner un élément de la droite à modifier" & vbCr & "Shift = valeurs numériques")
			HelpProvider1.SetHelpKeyword(Me, "Editer droite")
		End If
	End Sub
	
	Private Sub Déplacer()
		Dim Entité As Object
		Dim Qui As String = Entités
		' Entités is the filter of movable kinds, so any of them can be picked.
		Rep = Repère(Qui, Où, Près, , Dans)
		If Qui = "Rien" Then Exit Sub
		Entité = Géométrie.Item(Rep)
		Transformer(Entité, Déplacement1)
		' With Copie the moved entity is appended. Otherwise it goes back at its old index: with 5
		' items and Rep = 5 the count drops to 4, so it is appended at 5; with Rep = 2 it is
		' inserted before the new item 2.
		If Copie Then
			Géométrie.Add(Entité)
		Else
			Géométrie.Remove(Rep)
			If Rep > Géométrie.Count Then
				Géométrie.Add(Entité)
			Else
				Géométrie.Add(Entité,  , Rep)
			End If
		End If
		PetitPoucet()
		Me.Refresh()
	End Sub
	
	''' <summary>
	''' Dispatch is by runtime type name. Entité is ByRef because some branches replace it with a
	''' different object.
	''' </summary>
	Private Sub Transformer(ByRef Entité As Object, ByVal Transformation As Déplacement)
		Dim TypeEntité As String = Entité.GetType.ToString
		Dim Coor As Coordonnées
		Dim Coordonnées As Coordonnées
		If TypeEntité = "Vallevo.ModuleGéométrie+Cercle" And Transformation.Typ = "Homothétie" Then
			' Matrice(0, 0) is used as the scale factor for the radius, and the moved centre is
			' stored in Vecteur.
			Entité.Rayon *= Transformation.Matrice(0, 0)
			Coor = Déplace(Entité.Centre.Coor, Transformation.Matrice, Transformation.Vecteur)
			Entité.Vecteur = New Vecteur(Coor.X, Coor.Y, Coor.Z)
			Entité.Valider()
		ElseIf TypeEntité = "Vallevo.ModuleGéométrie+Cercle" And Transformation.Typ = "Affinité" Then 
			' An affinity does not keep a circle round, so its sample points are mapped and a
			' CourbeLT through them replaces it, keeping colour, width and style.
			CourbeLT1 = New CourbeLT(New Collection)
			For Each Coordonnées In Entité.Points
				CourbeLT1.Lieu.Add(Déplace(Coordonnées, Transformation.Matrice, Transformation.Vecteur))
			Next Coordonnées
			CourbeLT1.Tangenter()
			CourbeLT1.Valider()
			CourbeLT1.Visible = True
			CourbeLT1.Couleur = Entité.Couleur
			CourbeLT1.Largeur = Entité.Largeur
			CourbeLT1.Style = Entité.Style
			Entité = CourbeLT1
			' A new empty curve goes into the field so the returned curve is not shared with later
			' work.
			CourbeLT1 = New CourbeLT(New Collection)
		Else
			Entité = Monter(Entité, Transformation.Matrice, Transformation.Vecteur)
		End If
	End Sub
	
	Private Sub DéplacementTranslation(ByVal Vue As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
		Dim Qui As String = ""
		' Two picks set the vector: the first point is held in Point2, and the second is added to
		' Sauf so it is skipped on the next pick.
		If Vue Is Nothing Then
			Qui = "Point"
		Else
			Qui = "Point Origine Extrémité Centre"
			Rep = Repère(Qui, Où, Près, Sauf, Dans)
			If Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then Point1 = New Point3D(Où)
			If Qui = "Point" Then
				Point1 = Géométrie.Item(Rep)
				Point1.Visible = True
				Sauf.Add(Rep)
			End If
			If Qui = "Rien" Then
				If PointageOK(Vue, X, Y, Z) Then Qui = "Point"
			End If
		End If
		If Qui = "Point" Or Qui = "Origine" Or Qui = "Extrémité" Or Qui = "Centre" Then
			EffaceRappel()
			Voir(Point1)
			If Not Point2.Visible Then
				Point2 = New Point3D(Point1.Coor)
			Else
				Droite1 = New Droite(0, 1)
				Droite1.Pt0 = Point2.Coor
				Droite1.Pt1 = Point1.Coor
				Voir(Droite1)
				
				Déplacement1 = New Déplacement(1, New Coordonnées(0, 0, 0))
				' Vector from the first to the second pick: Point2 (1,2,3) and Point1 (4,6,3) give
				' (3,4,0).
				Déplacement1.Vecteur.X = Point1.X - Point2.X
				Déplacement1.Vecteur.Y = Point1.Y - Point2.Y
				Déplacement1.Vecteur.Z = Point1.Z - Point2.Z
				
				Point1 = Nothing
				Point2 = Nothing
				Droite1 = New Droite(0, 1)
				Sauf = New Collection
				' Numbering follows the list size, so with two moves already stored this one is
				' N°3.
				Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Translation)"
				Déplacement1.Typ = "Translation"
				Déplacements.Add(Déplacement1)
				AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
				Sauf = New Collection
				Mode = "Déplacer"
			End If
		End If
	End Sub
	
	Private Sub DéplacementRotation()
		Dim EditeurAngle As New EditeurAngle
		Dim Qui As String
		
		Qui = "Droite AxeX AxeY AxeZ"
		Rep = Repère(Qui, Où, Près, , Dans)
		' A global axis is built as a segment from -1000 to 1000 along that axis.
		If Qui = "AxeX" Then
			Droite1 = New Droite(0, 1)
			Droite1.Pt0 = New Coordonnées(-1000, 0, 0)
			Droite1.Pt1 = New Coordonnées(1000, 0, 0)
		End If
		If Qui = "AxeY" Then
			Droite1 = New Droite(0, 1)
			Droite1.Pt0 = New Coordonnées(0, -1000, 0)
			Droite1.Pt1 = New Coordonnées(0, 1000, 0)
		End If
		If Qui = "AxeZ" Then
			Droite1 = New Droite(0, 1)
			Droite1.Pt0 = New Coordonnées(0, 0, -1000)
			Droite1.Pt1 = New Coordonnées(0, 0, 1000)
		End If
		If Qui = "Droite" Then
			Droite1 = Géométrie.Item(Rep)
		End If
		If Qui = "Droite" Or Qui = "AxeX" Or Qui = "AxeY" Or Qui = "AxeZ" Then
			Voir(Droite1)
			
			EditeurAngle.Text = "ANGLE"
			' The dialog starts from the last angle used. Cancelling clears the selection and
			' resets Droite1 without storing a move.
			EditeurAngle.Nombre = Angle1
			If EditeurAngle.ShowDialog = Windows.Forms.DialogResult.OK Then
				Angle1 = EditeurAngle.Nombre
			Else
				EntitésSélectionnées = New Collection
				Me.Refresh()
				Droite1 = New Droite(0, 1)
				EditeurAngle.Dispose()
				Exit Sub
			End If
			
			' The rotation is built from the axis line and the angle in Angle1.
			Déplacement1 = New Déplacement(Droite1, Angle1)
			
			Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Rotation)"
			Déplacement1.Typ = "Rotation"
			Déplacements.Add(Déplacement1)
			AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
			Me.Refresh()
			Mode = "Déplacer"
			Droite1 = New Droite(0, 1)
		End If
		EditeurAngle.Dispose()
	End Sub
	
	Private Sub DéplacementSymétrie()
		Dim Qui As String
		
		Qui = "Plan AxeX AxeY AxeZ"
		Rep = Repère(Qui, Où, Près, , Dans)
		If Qui = "Plan" Then
			Plan1 = Géométrie.Item(Rep)
			Voir(Plan1)
		ElseIf Qui = "AxeX" Then 
			' A coordinate-axis pick gives a plane through the origin built from that axis's unit
			' vector.
			Plan1 = New Plan(New Coordonnées(0, 0, 0), New Vecteur(1, 0, 0))
		ElseIf Qui = "AxeY" Then 
			Plan1 = New Plan(New Coordonnées(0, 0, 0), New Vecteur(0, 1, 0))
		ElseIf Qui = "AxeZ" Then 
			Plan1 = New Plan(New Coordonnées(0, 0, 0), New Vecteur(0, 0, 1))
		End If
		' Any hit other than "Rien" builds the symmetry from Plan1, which is then cleared.
		If Qui <> "Rien" Then
			Déplacement1 = New Déplacement(Plan1)
			Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Symétrie)"
			Déplacement1.Typ = "Symétrie"
			Déplacements.Add(Déplacement1)
			AfficheInfoBulle("Sélectionner l'élément à déplacer" & vbCr & Déplacement1.Nom)
			Voir(Plan1)
			Mode = "Déplacer"
			Plan1 = Nothing
		End If
	End Sub
	
End Class
