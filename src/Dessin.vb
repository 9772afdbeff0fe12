Partial Public Class Dessin
    Inherits System.Windows.Forms.UserControl

    Public Matrice(2, 2) As Double 'Matrice de réplacement
    Public Profondeur As Double ' Valeur de la profondeur du référentiel utilisé

    Private Bouger As Boolean 'Indicateur de déplacement
    Private Hdown, Vdown As Double 'Coordonnées H et V à l'instant du clic

    Public ModeCapture As Boolean = False 'Indicateur de changement de zoom
    Private Capturer As Boolean = False 'Indicateur de choix de point capturé
    Private x, y, dx, dy As Integer 'Coordonnées d'un rectangle graphique

    Public EchDessin As Double = 1 'Echelle du dessin
    Public EchEcran As Double = 1 'Echelle a l'écran
    Public FacteurEcran As Double = 1 'Facteur correctif pour l'affichage des dessins
    Public Zoom As Double = 1 'Echelle du zoom
    Public LargeurPapier As Double = 297
    Public HauteurPapier As Double = 210
    Public RapportGlobal As Double = 1 'Rapport entre dessin et  écran

    Public CentrageH, CentrageV As Double 'Coordonnées H et V du centre du dessin lorqu'il est en zoom 1
    Public H0, V0, dH, dV As Double 'Coordonnées réelles du centre du dessin et de son décentrage éventuel
    Public Bordure As New Collection 'Points de la bordure
    Public Titre As String 'Nom du dessin affiché dans le Tag
    Public VoirBordure As Boolean = True 'Si la bordure est affichée par défaut, non, si elle n'est pas là... Oui !
    Dim Grille As New Collection
    Public EcartementDeGrille As Double

    Public CadrillageActif As Boolean
    Public Dans As New Collection 'Icosystèmes inclus
    Public Hors As New Collection 'Icosystèmes exclus

    Public Event Cliqué As CliquéEventHandler 'A partir des coordonnées du panel
    Public Event Bougée As BougéeEventHandler
    Public Event Stopée As StopéeEventHandler
    Public Event Zoomée As ZooméeEventHandler

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(150, 150)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Dessin
        '
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "Dessin"
        Me.ResumeLayout(False)

    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim NbCar, NbLignes As Single
        Dim Pen As New Pen(ModuleGlobal.CouleurRéférentiels)
        Dim Brosse As New SolidBrush(Color.White)
        Dim BrosseTexte As New SolidBrush(ModuleGlobal.CouleurRéférentiels)
        Dim Xc, Yc, H, V As Single
        Dim Rapp As SizeF = New SizeF
        Dim Police As New Font("Arial", 8)
        Dim Rep As ModuleGéométrie.Droite

        If CadrillageActif = True Then
            ' The grid is built only while the collection is empty, then reused on every paint.
            If Grille.Count = 0 Then
                Me.Grillager()
            End If
            Using PenGrille As New Pen(ModuleGlobal.CouleurLigneRappel)
                For Each Rep In Grille
                    Me.DessineSegment(Rep, e.Graphics, PenGrille)
                Next
            End Using
        End If

        ' The axis origin is the drawing centre shifted by the pan.
        Xc = H0 + dH
        Yc = V0 - dV
        H = Xc + ModuleGéométrie.AxeX.X
        V = Yc
        Rapp = e.Graphics.MeasureString("H", Police, New SizeF(500, 500), StringFormat.GenericDefault, NbCar, NbLignes)
        e.Graphics.DrawLine(Pen, Xc, Yc, H, V)
        ' A white box behind each label keeps it readable over the grid and the axis.
        e.Graphics.FillRectangle(Brosse, H - Rapp.Width / 2, V - Rapp.Height / 2, Rapp.Width, Rapp.Height)
        e.Graphics.DrawString("H", Police, BrosseTexte, H - Rapp.Width / 2, V - Rapp.Height / 2)

        H = Xc
        ' Subtracted so the V axis is drawn upwards on screen.
        V = Yc - ModuleGéométrie.AxeY.Y
        Rapp = e.Graphics.MeasureString("V", Police, New SizeF(500, 500), StringFormat.GenericDefault, NbCar, NbLignes)
        e.Graphics.DrawLine(Pen, Xc, Yc, H, V)
        e.Graphics.FillRectangle(Brosse, H - Rapp.Width / 2, V - Rapp.Height / 2, Rapp.Width, Rapp.Height)
        e.Graphics.DrawString("V", Police, BrosseTexte, H - Rapp.Width / 2, V - Rapp.Height / 2)

        Me.DessineTout(e.Graphics)

        For Each S As Object In ModuleGlobal.EntitésSélectionnées
            ' Types are matched by their full name string, nested types with "+". Renaming a type
            ' or the namespace makes it fall to Case Else silently.
            If S.GetType.ToString = "Vallevo.ModuleGéométrie+Rappel" Then
                ' Drawing stops at the first Rappel, so later selected entries are not drawn.
                Exit For
            End If
            S.Visible = True
            Select Case S.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Me.DessinePoint(S, e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Droite"
                    Me.DessineDroite(S, e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Me.DessineCercle3(S, e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Me.DessineCourbeBézier(S, e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    Me.dessineCourbeLT(S, e.Graphics, True)
                Case "Vallevo.ModuleGéométrie+Cote"
                    Dim Co As ModuleGéométrie.Cote = S
                    ' The colour is set on the selected object itself, not only for this paint.
                    Co.Couleur = Color.Red
                    ' Dimensions, texts and zones are drawn only when their Tag matches the
                    ' parent's Tag.
                    If Co.Tag = Me.Parent.Tag Then
                        Me.DessineCote(Co, e.Graphics)
                    End If
                Case "Vallevo.ModuleGéométrie+Texte"
                    Dim Te As ModuleGéométrie.Texte = S
                    Te.Couleur = Color.Red
                    If Te.Tag = Me.Parent.Tag Then
                        Me.DessineTexte(Te.Chaine, "", Te.Position, Te.Police, e.Graphics, Te.Couleur, Te.Alignement, False, False)
                    End If
                Case "Vallevo.ModuleGéométrie+Zone"
                    Dim Zo As ModuleGéométrie.Zone = S
                    If Zo.Tag = Me.Parent.Tag Then
                        Me.DessineZone2D(Zo, e.Graphics, ModuleGlobal.IZoneCliquée, True)
                    End If
                Case "Vallevo.ModuleGéométrie+Symbole"
                    Me.DessineSymbole(S, e.Graphics, True)
                Case Else
            End Select
        Next

        Pen.Dispose()
        Brosse.Dispose()
        BrosseTexte.Dispose()
        Police.Dispose()
    End Sub

    ''' <summary>
    ''' Refreshing the control repaints only the PictureBox.
    ''' </summary>
    Public Overrides Sub Refresh()
        Me.PictureBox1.Refresh()
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        'Stocke les coordonnées de la souris lorsqu'elle est cliquée

        Dim H As Double

        Dim V As Double

        ' Converts pixels to drawing units, with the origin at the panned centre. For example, H0
        ' 100, dH 0, RapportGlobal 2 and e.X 150 give H 25. V is inverted because screen Y grows
        ' downwards.
        H = (e.X - (H0 + dH)) / RapportGlobal
        V = (V0 - (e.Y + dV)) / RapportGlobal
        ModuleGlobal.LigneClick = e.Y
        ModuleGlobal.ColonneClick = e.X
        ModuleGéométrie.EchClick = EchDessin

        If Me.CadrillageActif = True Then
            ' Snaps to the nearest grid node. With a spacing of 5, 12.6 becomes 15. Math.Round
            ' rounds halves to even, so 12.5 becomes 10.
            H = EcartementDeGrille * Math.Round(H / EcartementDeGrille)
            V = EcartementDeGrille * Math.Round(V / EcartementDeGrille)
        End If

        ' Builds a pick line through the clicked H, V spanning depth -1000000 to +1000000, with
        ' both ends moved by Matrice. It is rebuilt on every button, before the button test.
        ModuleGlobal.DClick = New ModuleGéométrie.Droite(0, 1)
        ModuleGlobal.DClick.Pt0 = New ModuleGéométrie.Coordonnées(H, V, -1000000)
        ModuleGlobal.DClick.Pt0 = ModuleGéométrie.Replace(ModuleGlobal.DClick.Pt0, Matrice, New ModuleGéométrie.Vecteur())
        ModuleGlobal.DClick.Pt1 = New ModuleGéométrie.Coordonnées(H, V, +1000000)
        ModuleGlobal.DClick.Pt1 = ModuleGéométrie.Replace(ModuleGlobal.DClick.Pt1, Matrice, New ModuleGéométrie.Vecteur())

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' In capture mode a left click only anchors the zoom rectangle and raises no Cliqué.
            If ModeCapture = True Then
                Capturer = True
            Else
                ModuleGlobal.Pclick = New ModuleGéométrie.Coordonnées(H, V, Profondeur)
                Dim rep As ModuleGéométrie.Coordonnées
                rep = ModuleGéométrie.Replace(ModuleGlobal.Pclick, Matrice, New ModuleGéométrie.Vecteur())
                ' The event carries both the point moved into 3D and the plane coordinates H, V.
                RaiseEvent Cliqué(rep.X, rep.Y, rep.Z, H, V)
            End If
        End If

        ' Stored in pixels. They are the anchor for both panning and the capture rectangle.
        Hdown = e.X
        Vdown = e.Y
        ' Only the middle button pans. Any other button stops panning.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            Bouger = True
        Else
            Bouger = False
        End If
        ' A modal dialog opened by the click leaves the focus elsewhere under Mono.
        PictureBox1.Focus()

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        'Si en mode capture, tracage le rectangle
        'Sinon lit les coordonnées de la souris, les rapporte au dessin et les envois dans le panel principal

        Dim H As Double
        Dim V As Double
        Dim PClick As ModuleGéométrie.Coordonnées
        If Bouger = True Then
            ' The anchor moves with the mouse, so each move adds only the step since the last
            ' event.
            dH += e.X - Hdown
            Hdown = e.X
            ' Subtracted because V points up while screen Y points down.
            dV -= e.Y - Vdown
            Vdown = e.Y
            Me.Refresh()
        Else
            If ModeCapture = True And Capturer = True Then
                Dim PenRectangle As New Pen(Color.Blue)
                Dim GraphRectangle = PictureBox1.CreateGraphics

                ' Normalises the drag so the rectangle's width and height are never negative,
                ' whatever the drag direction.
                If (e.X > Hdown) Then
                    x = Hdown
                    dx = e.X - Hdown
                Else
                    x = e.X
                    dx = Hdown - e.X
                End If
                If (e.Y > Vdown) Then
                    y = Vdown
                    dy = e.Y - Vdown
                Else
                    y = e.Y
                    dy = Vdown - e.Y
                End If

                Dim Rect As New Rectangle(x, y, dx, dy)
                ' The repaint erases the previous rectangle. The new one is drawn outside Paint,
                ' so the next repaint erases it too.
                PictureBox1.Refresh()

                GraphRectangle.DrawRectangle(PenRectangle, Rect)
                GraphRectangle.Dispose()
                PenRectangle.Dispose()
            Else
                H = (e.X - (H0 + dH)) / RapportGlobal
                V = (V0 - (e.Y + dV)) / RapportGlobal
                If CadrillageActif = True Then
                    H = EcartementDeGrille * Math.Round(H / EcartementDeGrille)
                    V = EcartementDeGrille * Math.Round(V / EcartementDeGrille)
                End If
                PClick = New ModuleGéométrie.Coordonnées(H, V, Profondeur)
                PClick = ModuleGéométrie.Replace(PClick, Matrice, New ModuleGéométrie.Vecteur())
                RaiseEvent Bougée(PClick.X, PClick.Y, PClick.Z, H, V)
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        'Gestion des opérations de zoom par la molette de la souris.
        'met à jour les variables Zoom, RapportGlobal et l'affichage
        Dim ValPourCent As Double
        ' Each wheel notch scales by (1000 + Delta) / 1000, so Delta 120 gives 1.12 and -120 gives
        ' 0.88. H0 and V0 are scaled about the centre of the picture, so the view zooms around
        ' that point.
        ValPourCent = (1000 + e.Delta) / 1000
        dH *= ValPourCent
        dV *= ValPourCent
        H0 = PictureBox1.Width / 2 + (H0 - PictureBox1.Width / 2) * ValPourCent
        V0 = PictureBox1.Height / 2 + (V0 - PictureBox1.Height / 2) * ValPourCent
        Zoom *= ValPourCent

        ' Zooming out past 1 resets the view to the centred drawing and drops any panning.
        If Zoom < 1 Then
            Zoom = 1
            dH = 0
            dV = 0
            H0 = CentrageH * EchEcran
            V0 = CentrageV * EchEcran
        End If

        ' This is recomputed after the clamp, so RapportGlobal always matches the final Zoom.
        RapportGlobal = EchDessin * EchEcran * Zoom
        RaiseEvent Zoomée(RapportGlobal)
        Me.Refresh()
    End Sub

End Class
