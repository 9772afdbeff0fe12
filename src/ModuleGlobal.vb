''' <summary>
''' Holds the state that the whole drawing program shares: the entities being worked on, the current
''' picks, display options, colours, line styles, the Géométrie, Traçabilité and Symboles
''' collections, and the main window. Main is the entry point. It fills the dash arrays and the
''' Espace bounds, builds the standard symbol library with DéfinitionSymbolesStandards, and reads
''' the options and the recent-file list from the settings stored under the Appli key. It then
''' records a first snapshot through PetitPoucet and shows FeuilleMère modally until that window
''' closes. RécentsUpdate needs Fmère to exist, because it caps the list at the size of its
''' recent-files menu, and it writes the list back under the keys Main reads. Numcara and Caranum
''' convert between text and numbers, and CopieMenu copies menu states onto the copy of a menu that
''' is on screen.
''' </summary>
Module ModuleGlobal


    ''' <summary>
    ''' Used in Angle1, whose default is 2 * Pi, and as the arc end angles of the circles in the
    ''' standard symbols, which use Pi and 2 * Pi.
    ''' </summary>
    Public Const Pi As Double = 3.141592653589793R
    Public DateInstallation As Date

    Public Point1 As Point3D
    Public Point2 As Point3D
    Public Point3 As Point3D

    Public Droite1 As Droite
    Public Cercle1 As Cercle
    Public Bézier1 As Bézier
    Public SurfaceBézier1 As SurfaceBézier
    Public Surface1 As Surface
    Public CourbeLT1 As CourbeLT
    Public Plan1 As Plan
    Public Cote1 As Cote
    Public Texte1 As Texte
    ''' <summary>
    ''' Declared without a type, so both are Object: any entity can be stored in them, and their
    ''' members are resolved at run time.
    ''' </summary>
    Public Elément1, Elément2
    Public Zone1 As Zone
    Public Symbole1 As Symbole

    Public FigureCourante As Long
    Public DClick As Droite, Pclick As Coordonnées
    Public LigneClick As Integer, ColonneClick As Integer
    Public IZoneCliquée As Integer, ISymboleCliqué As Integer
    Public Rayon1 As Double
    ''' <summary>
    ''' Given a fresh Coordonnées in Main before the main window is created.
    ''' </summary>
    Public PointCopié As Coordonnées
    Public Etiquette As Rectangle
    Public Etiquettes As New Collection
    Public Focal As Point3D
    ''' <summary>
    ''' PetitPoucet replaces this with a new, empty collection each time it records a snapshot.
    ''' </summary>
    Public EntitésSélectionnées As New Collection
    Public OptionChargementInitialAutomatique As Boolean

    Public Mode As String
    ''' <summary>
    ''' The name of the running assembly. Every GetSetting and SaveSetting call in this module uses
    ''' it as the application key, so under another assembly name the program starts with default
    ''' options and an empty recent-file list.
    ''' </summary>
    Public Appli As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
    Public Surf As Double


    Public ValidX As Boolean = False
    Public ValidY As Boolean = False
    Public ValidZ As Boolean = False
    Public InfoBulle As Boolean = False
    Public TracerIsoU As Boolean = True
    Public TracerIsoV As Boolean = True
    Public TracerContour As Boolean = True
    Public VoirEffacés As Boolean = False
    Public Voir3D As Boolean = False
    Public Copie As Boolean = True
    Public Majuscule As Boolean = False
    ''' <summary>
    ''' Equals Pi / 4.
    ''' </summary>
    Public AngleHachures As Double = 0.7853981633974483R
    Public EcartementHachures As Short = 2
    Public Allu As Boolean = False
    ''' <summary>
    ''' Scratch list of Point3D used as a zone outline. DéfinitionSymbolesStandards assigns a new
    ''' collection here before each outline it builds, so when it returns this holds the outline of
    ''' the first standard symbol.
    ''' </summary>
    Public Contour As New Collection


    Public Unité As Double = 1.0R
    Public TailleDesPoints As Short = 3
    Public TailleDesFlèches As Byte = 4
    Public PréciRep As Double = 10.0R
    ''' <summary>
    ''' Main overwrites this with the saved "Marge" option and falls back to the text "7" when
    ''' nothing is stored.
    ''' </summary>
    Public Marge As Double = 7.0R


    ''' <summary>
    ''' Entities of the current drawing. PetitPoucet copies its membership into a snapshot in
    ''' Traçabilité.
    ''' </summary>
    Public Géométrie As New Collection
    ''' <summary>
    ''' Each item is a Collection holding the members of Géométrie at the time of one PetitPoucet
    ''' call. Items are appended in call order, so the last item is the latest snapshot.
    ''' </summary>
    Public Traçabilité As New Collection
    ''' <summary>
    ''' Library of predefined symbols. DéfinitionSymbolesStandards appends them in the order of its
    ''' definitions, so each symbol's position follows that order.
    ''' </summary>
    Public Symboles As New Collection
    Public NroDidact As Integer = 1

    Public Déplacements As New Collection
    Public CouleurRéférentiels As Color = Color.Blue
    Public CouleurLigneRappel As Color = Color.FromArgb(200, 200, 255)
    Public CouleurPoints As Color = Color.Gray
    Public CouleurDroites As Color = Color.FromArgb(0, 180, 0)
    Public CouleurPapier As Color = Color.White
    Public CouleurCourbeBézier As Color = Color.FromArgb(215, 128, 0)
    Public CouleurContourCarreau As Color = Color.FromArgb(215, 128, 0)
    Public CouleurIsoCarreau As Color = Color.FromArgb(255, 220, 185)
    Public CouleurCourbeLT As Color = Color.FromArgb(128, 128, 255)
    Public CouleurTangente As Color = Color.Red
    Public CouleurIsoSurfaceLT As Color = Color.FromArgb(204, 230, 255)
    Public CouleurContourLT As Color = Color.FromArgb(128, 128, 192)
    Public CouleurCercle As Color = Color.FromArgb(255, 0, 255)
    Public CouleurPlan As Color = Color.FromArgb(255, 215, 0)
    Public CouleurEffacé As Color = Color.FromArgb(200, 200, 200)
    Public CouleurParDéfaut As Color = Color.Black
    Public Police As New System.Drawing.Font("Arial", 12)

    ''' <summary>
    ''' Pattern of the kind Caranum passes to Format. With "0.##", 3.14159 becomes 3.14 and 2.5
    ''' stays 2.5, written with the decimal separator of the current culture.
    ''' </summary>
    Public FormatCote As String = "0.##"
    Public OrientationCote As Byte = IdCote.absolue

    ''' <summary>
    ''' Newest file first: RécentsUpdate inserts at position 1 and removes later duplicates. Main
    ''' fills the list from the saved entries and skips files that no longer exist.
    ''' </summary>
    Public FichiersRécents As New Collection
    Public TexteAbout As String = "CLUB"
    Public CompteArebours As String = "intégral"

    ''' <summary>
    ''' Folder of the running program. Main looks for Demo.cao here when no recent-file list has
    ''' been saved.
    ''' </summary>
    Public ChmPath As String = My.Application.Info.DirectoryPath
    Public MesDocuments As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Public MesPlans As String = MesDocuments & "\Mes Plans"
    Public ProgFile As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.ProductName

    ''' <summary>
    ''' Left as Nothing, unlike the two arrays below. Every line and circle in the standard symbols
    ''' gets this value as its Style.
    ''' </summary>
    Public StyleContinu() As Single = Nothing
    ''' <summary>
    ''' StylePointillé holds two entries and StyleMixte four. Main fills them with 2, 1 and with 6,
    ''' 2, 2, 2 before the symbol library or any form is built.
    ''' </summary>
    Public StylePointillé(1) As Single
    Public StyleMixte(3) As Single
    Public EpaisseurTraitFort As Single = 6
    Public EpaisseurTraitMoyen As Single = 3
    Public EpaisseurTraitFin As Single = 1

    Public Angle1 As Double = 2 * Pi
    Public Vues4 As New QuatreVues
    ''' <summary>
    ''' Assigned in Main just before the window is shown. RécentsUpdate reads its recent-files menu,
    ''' so that method must not run before this assignment.
    ''' </summary>
    Public Fmère As FeuilleMère


    Public FeuilleDessin As New Planche
    Public ElémentsCopiés As CopieAcoller
    Public NuméroPlanche As Short
    Public Déplacement1 As Déplacement

    Public LargeurImprimante As Integer
    Public HauteurImprimante As Integer

    ''' <summary>
    ''' Thin wrapper over the Visual Basic Format function. Présentation is a pattern such as
    ''' FormatCote, and the output follows the current culture, so Caranum(2.5, "0.##") gives "2,5"
    ''' under a French culture and "2.5" under an English one.
    ''' </summary>
    Public Function Caranum(ByVal Valeur As Double, ByVal Présentation As String) As String

        Caranum = Format(Valeur, Présentation)

    End Function
    ''' <summary>
    ''' Reads user text as a number and accepts either a dot or a comma as the decimal mark.
    ''' Parentheses are dropped, and so is everything from the first degree sign on. The input
    ''' "&amp;" and any runtime error give 0. Example: "(12.5)°" loses the degree sign and the
    ''' parentheses, becomes "12,5", and then takes the culture's separator, so both a French and an
    ''' English culture return 12.5.
    ''' </summary>
    Public Function Numcara(ByVal Chaine As String) As Double

        On Error GoTo ErrNumcara
        ' Exit Function leaves the result at the default Double, 0, before any parsing.
        If Chaine = "&" Then Exit Function

        Dim Ipos As Integer
        ' InStr is 1-based and returns 0 when the sign is absent. Left(Chaine, Ipos - 1) therefore
        ' keeps only the text before the degree sign, so "45°30" becomes "45".
        Ipos = InStr(Chaine, "°")
        If 0 < Ipos Then Chaine = Left(Chaine, Ipos - 1)
        ' Parentheses are removed wherever they appear, so "(-3)" parses as -3.
        Chaine = Chaine.Replace("(", "")
        Chaine = Chaine.Replace(")", "")

        ' The first attempt turns dots and commas into the current culture's decimal separator. If
        ' that text is not numeric in the current culture, the second attempt turns commas into dots.
        Chaine = Chaine.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If IsNumeric(Chaine) Then
            Numcara = CDbl(Chaine)
        Else
            Chaine = Chaine.Replace(",", ".")
            If IsNumeric(Chaine) Then
                Numcara = CDbl(Chaine)
            Else
                ' Val reads the leading number with a dot as the decimal mark and ignores the
                ' rest. "3.5mm" fails both IsNumeric tests and ends here as 3.5; text with no
                ' leading digits gives 0.
                Numcara = Val(Chaine)
            End If
        End If
        Exit Function

' Reached on any runtime error in the steps above; the result is then 0.
ErrNumcara:
        Numcara = 0
    End Function
    ''' <summary>
    ''' Appends to Traçabilité a new Collection listing the current members of Géométrie, then
    ''' clears the selection by assigning a new EntitésSélectionnées. The snapshot is a Collection
    ''' of its own, so later Add or Remove calls on Géométrie do not change its membership. Main
    ''' calls this once before the main window opens, so Traçabilité starts with one snapshot of the
    ''' drawing as it stands then.
    ''' </summary>
    Public Sub PetitPoucet()

        Dim X As Object

        Dim Sauvegarde As New Collection

        For Each X In Géométrie
            Sauvegarde.Add(X)
        Next
        Traçabilité.Add(Sauvegarde)
        EntitésSélectionnées = New Collection

    End Sub
    ''' <summary>
    ''' Under Mono a maximized child window shows a copy of the menus, made once when it opens, so
    ''' the states a Select handler has just set on its own items are copied, index by index, to
    ''' the items of the menu shown (Montré, the handler's sender).
    ''' </summary>
    Public Sub CopieMenu(ByVal Original As MenuItem, ByVal Montré As Object)
        ' Nothing needs copying when the handler's sender is the original menu. This test also
        ' stops the recursion from copying items onto themselves.
        If Montré Is Original Then Exit Sub
        For Each item As MenuItem In Original.MenuItems
            ' Items are matched by Index. If the shown menu has fewer items, copying stops at the
            ' first index it lacks, and the later items of Original are skipped as well.
            If item.Index >= Montré.MenuItems.Count Then Exit For
            With Montré.MenuItems(item.Index)
                .Enabled = item.Enabled : .Checked = item.Checked : .Text = item.Text : .Visible = item.Visible
            End With
            ' Recursion gives sub-menus the same treatment. Montré is Object, so its MenuItems are
            ' reached through late binding.
            CopieMenu(item, Montré.MenuItems(item.Index))
        Next
    End Sub
    ''' <summary>
    ''' Puts Fichier at the top of the recent-file list, removes any other copy of it, trims the
    ''' list to the number of entries in the main window's recent-files menu, and saves the count
    ''' and the entries under the "Récents" section. Example: with a, b, c stored and b opened, the
    ''' list becomes b, a, b, c. The loop drops the second b, leaving b, a, c, and Liste is saved as
    ''' 3.
    ''' </summary>
    Public Sub RécentsUpdate(ByVal Fichier As String)
        Dim I As Short
        ' Add with Before = 1 inserts at the head, so the newest file is item 1.
        FichiersRécents.Add(Fichier, , 1)
        If FichiersRécents.Count > 1 Then
            I = 2
            Do While I <= FichiersRécents.Count
                If FichiersRécents(I) = FichiersRécents(1) Then
                    FichiersRécents.Remove(I)
                Else : I = I + 1
                End If
            Loop
        End If

        ' Drops a single entry. That is enough when the list fitted the menu before this call,
        ' because one call adds at most one entry. Fmère must already exist here.
        If FichiersRécents.Count > Fmère.MnuFichierRécents.MenuItems.Count Then FichiersRécents.Remove(FichiersRécents.Count)
        ' The count is written first. Main reads exactly that many Fichier keys, so
        ' higher-numbered keys left over from a longer earlier list are not read back.
        SaveSetting(Appli, "Récents", "Liste", CStr(FichiersRécents.Count))
        Dim J As Integer
        For J = 1 To FichiersRécents.Count
            ' Keys are numbered from 1 in list order, so Fichier1 is the newest file.
            SaveSetting(Appli, "Récents", "Fichier" & CStr(J), CStr(FichiersRécents(J)))
        Next
    End Sub
    ''' <summary>
    ''' Builds the standard symbol library and appends 27 symbols to Symboles: tolerance frames,
    ''' three surface marks and an arrow. It first prepares two frame backgrounds, SFond and SFond1.
    ''' Each frame symbol starts with the items of one of these backgrounds and then adds its own
    ''' sign. Coordinates are local to the symbol, and Xmin to Ymax give its extent. Symbole1
    ''' receives a new Symbole after each definition.
    ''' </summary>
    Public Sub DéfinitionSymbolesStandards()

        ' The loop variables Dtro and Fond are Object, so a background can hold both Zone and
        ' Droite items.
        Dim Dtro As Object
        ' D and C are scratch shapes reused for every line and circle below. Each block sets only
        ' the fields it needs and inherits the rest from the blocks before it, such as colour,
        ' width, style and the circle's end angle.
        Dim D As New Droite(0, 1)
        Dim C As New Cercle(0, 2 * Pi)
        Dim Fond As Object, Ecriture As Texte
        Ecriture = New Texte
        D.Visible = True
        D.Couleur = Color.Black
        D.Largeur = 6.1
        D.Style = StyleContinu
        C.Visible = True
        C.Couleur = Color.Black
        C.Largeur = 6.1
        C.Style = StyleContinu
        ' SFond is a 36 by 8 frame from (-18,-4) to (18,4). It holds a white Zone first, then its
        ' four border lines and dividers at x = -10 and x = 10, giving three cells centred at x =
        ' -14, 0 and 14.
        Dim SFond As New Collection
        ' A new Collection is assigned rather than the old one cleared, so the outline given to an
        ' earlier Zone is not altered here. The fifth point repeats the first, which brings the
        ' outline back to (-18,-4).
        Contour = New Collection
        Contour.Add(New Point3D(-18, -4, 0))
        Contour.Add(New Point3D(-18, 4, 0))
        Contour.Add(New Point3D(18, 4, 0))
        Contour.Add(New Point3D(18, -4, 0))
        Contour.Add(New Point3D(-18, -4, 0))
        ' The fill is added before the border lines, so it is item 1 of the background.
        SFond.Add(New Zone(Contour, Color.White, True, 255, ""))
        D.Pt0 = New Coordonnées(-18, -4, 0)
        D.Pt1 = New Coordonnées(-18, 4, 0)
        SFond.Add(D)
        ' Copying Pt1 into Pt0 makes each border line start where the previous one ended.
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(18, 4, 0)
        SFond.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(18, -4, 0)
        SFond.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(-18, -4, 0)
        SFond.Add(D)
        D.Pt0 = New Coordonnées(-10, -4, 0)
        D.Pt1 = New Coordonnées(-10, 4, 0)
        SFond.Add(D)
        D.Pt0 = New Coordonnées(10, -4, 0)
        D.Pt1 = New Coordonnées(10, 4, 0)
        SFond.Add(D)
        ' SFond1 is a 28 by 8 frame from (-14,-4) to (14,4) with one divider at x = -6. Its first
        ' cell is centred at x = -10 and its second at x = 4, so the symbols built on it anchor at
        ' (-10,0) and write the tolerance at (4,0).
        Dim SFond1 As New Collection
        Contour = New Collection
        Contour.Add(New Point3D(-14, -4, 0))
        Contour.Add(New Point3D(-14, 4, 0))
        Contour.Add(New Point3D(14, 4, 0))
        Contour.Add(New Point3D(14, -4, 0))
        Contour.Add(New Point3D(-14, -4, 0))
        SFond1.Add(New Zone(Contour, Color.White, True, 255, ""))
        D.Pt0 = New Coordonnées(-14, -4, 0)
        D.Pt1 = New Coordonnées(-14, 4, 0)
        SFond1.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(14, 4, 0)
        SFond1.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(14, -4, 0)
        SFond1.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(-14, -4, 0)
        SFond1.Add(D)
        D.Pt0 = New Coordonnées(-6, -4, 0)
        D.Pt1 = New Coordonnées(-6, 4, 0)
        SFond1.Add(D)

        ' Référence is an 8 by 8 square centred on the origin. Its border lines go into Géométrie
        ' while the same corners are gathered in Contour for its fill.
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        Contour = New Collection
        D.Couleur = Color.Black
        D.Pt0 = New Coordonnées(-4, -4, 0)
        D.Pt1 = New Coordonnées(-4, 4, 0)
        Symbole1.Géométrie.Add(D)
        Contour.Add(New Point3D(-4, -4, 0))
        Contour.Add(New Point3D(-4, 4, 0))
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(4, 4, 0)
        Symbole1.Géométrie.Add(D)
        Contour.Add(New Point3D(4, 4, 0))
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(4, -4, 0)
        Symbole1.Géométrie.Add(D)
        Contour.Add(New Point3D(4, -4, 0))
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(-4, -4, 0)
        Symbole1.Géométrie.Add(D)
        Contour.Add(New Point3D(-4, -4, 0))
        ' Add with Before = 1 puts the white Zone ahead of the four lines already added, the same
        ' order as in SFond and SFond1.
        Symbole1.Géométrie.Add(New Zone(Contour, Color.White, True, 255, ""), , 1)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        ' In every symbol, LienPrincipal and LienRéférent start with a flag; when the flag is
        ' True, a Coordonnées follows. Référence has no main link and a referent link at its own
        ' origin.
        Symbole1.LienPrincipal.Add(False)
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(0, 0, 0))
        Symbole1.Nom = "Référence"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        ' The letter sits at the origin, which is the centre of the square.
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -4
        Symbole1.Xmax = 4
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        ' Gives the next definition a new instance. Every later block ends the same way.
        Symbole1 = New Symbole

        'Profil de ligne
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        ' The symbol gets its own Collection holding the items of SFond1, so adding its sign below
        ' does not extend SFond1.
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        ' Sets the end angle of C to Pi. The centre (-10,-1) lies 1 below the first-cell centre of
        ' SFond1, and the radius is 2.5.
        C.Alpha1 = Pi
        C.Couleur = Color.Blue
        C.Vecteur = New Vecteur(-10, -1.0R, 0)
        C.Rayon = 2.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        ' The main link is at (-10,0), the centre of the first SFond1 cell, where the sign is
        ' drawn.
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Profil de ligne"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        ' The tolerance text starts as "0,000" and sits at (4,0), the centre of the second SFond1
        ' cell.
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole


        'Profil de surface
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        C.Couleur = Color.Blue
        C.Style = StyleContinu
        C.Vecteur = New Vecteur(-10, -1.0R, 0)
        C.Rayon = 2.5
        Symbole1.Géométrie.Add(C)
        D.Couleur = Color.Blue
        ' The chord joins the two end points of the arc. PointAlpha gives them at Alpha0 and
        ' Alpha1 while Alpha1 is still Pi.
        D.Pt0 = C.PointAlpha(C.Alpha0)
        D.Pt1 = C.PointAlpha(C.Alpha1)
        Symbole1.Géométrie.Add(D)
        ' Puts the end angle back to 2 * Pi. Every later circle depends on this, because no later
        ' block sets Alpha0 or Alpha1.
        C.Alpha1 = 2 * Pi
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Profil de surface"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Rectitude
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' A 6-long horizontal line centred on (-10,0).
        D.Pt0 = New Coordonnées(-13, 0, 0)
        D.Pt1 = New Coordonnées(-7, 0, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Rectitude"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Circularité
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        C.Couleur = Color.Blue
        ' A circle of radius 2.5 centred exactly on the cell centre (-10,0); the profile arcs
        ' above were centred 1 lower.
        C.Vecteur = New Vecteur(-10, 0, 0)
        C.Rayon = 2.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Circularité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Planéité
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' Four lines form a parallelogram: a top edge from x = -11 to -7 at y = 2, a bottom edge
        ' from -13 to -9 at y = -2, and two slanted sides joining them.
        D.Pt0 = New Coordonnées(-11, 2, 0)
        D.Pt1 = New Coordonnées(-7, 2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13, -2, 0)
        D.Pt1 = New Coordonnées(-9, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-11, 2, 0)
        D.Pt1 = New Coordonnées(-13, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-7, 2, 0)
        D.Pt1 = New Coordonnées(-9, -2, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Planéité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Cylindricité
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' Two parallel slanted lines, each 2 across and 6 high, flank a circle of radius 2 at
        ' (-10,0).
        D.Pt0 = New Coordonnées(-11, 3, 0)
        D.Pt1 = New Coordonnées(-13, -3, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-7, 3, 0)
        D.Pt1 = New Coordonnées(-9, -3, 0)
        Symbole1.Géométrie.Add(D)
        C.Couleur = Color.Blue
        C.Vecteur = New Vecteur(-10, 0, 0)
        C.Rayon = 2.0R
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Cylindricité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Inclinaison profil 2D

        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        ' This is the first frame built on SFond, with three cells from x = -18 to 18. The symbol
        ' therefore has Xmin -18 and Xmax 18, anchors at (-14,0), the first-cell centre, and
        ' carries two texts: the tolerance at (0,0) and the reference letter at (14,0).
        For Each Dtro In SFond
            Symbole1.Géométrie.Add(Dtro)
        Next

        D.Couleur = Color.Blue
        ' A base line from (-17,-2) to (-11,-2) and a slanted line rising from the same start
        ' point to (-12,2).
        D.Pt0 = New Coordonnées(-17, -2, 0)
        D.Pt1 = New Coordonnées(-11, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-17, -2, 0)
        D.Pt1 = New Coordonnées(-12, 2, 0)
        Symbole1.Géométrie.Add(D)

        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Inclinaison"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0.0R, 0.0R, 0.0R), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Inclinaison profil 3D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        ' Same sign as the block above, shifted 4 to the right into the first SFond1 cell, so -17
        ' becomes -13. A referent link at (-10,0) replaces the reference cell.
        For Each Dtro In SFond1
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        D.Pt0 = New Coordonnées(-13, -2, 0)
        D.Pt1 = New Coordonnées(-7, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13, -2, 0)
        D.Pt1 = New Coordonnées(-8, 2, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Inclinaison"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Parallélisme profil 2D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Dtro In SFond
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        ' Two parallel slanted lines, each rising 5 over 2 and spaced 3 apart, centred on the
        ' first SFond cell at x = -14.
        D.Pt0 = New Coordonnées(-16.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-14.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-11.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Parallélisme"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Parallélisme profil 3D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Dtro In SFond1
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        ' The SFond1 version shifts the same lines by 4: -16.5 becomes -12.5 and -11.5 becomes
        ' -7.5.
        D.Pt0 = New Coordonnées(-12.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-10.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-9.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-7.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Parallélisme"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Perpendicularité profil 2D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Dtro In SFond
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        ' A 6-long base at y = -2 with a 5-high upright from its midpoint x = -14.
        D.Pt0 = New Coordonnées(-17, -2, 0)
        D.Pt1 = New Coordonnées(-11, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-14, -2, 0)
        D.Pt1 = New Coordonnées(-14, 3, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Perpendicularité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Perpendicularité profil 3D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Dtro In SFond1
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        ' Same base and upright shifted 4 to the right, with the upright at x = -10.
        D.Pt0 = New Coordonnées(-13, -2, 0)
        D.Pt1 = New Coordonnées(-7, -2, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-10, -2, 0)
        D.Pt1 = New Coordonnées(-10, 3, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Perpendicularité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Localisation profil 2D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Dtro In SFond
            Symbole1.Géométrie.Add(Dtro)
        Next
        D.Couleur = Color.Blue
        ' A cross of two 7-long lines centred on (-14,0), with a circle of radius 2.5 on the same
        ' centre.
        D.Pt0 = New Coordonnées(-17.5, 0, 0)
        D.Pt1 = New Coordonnées(-10.5, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-14, -3.5, 0)
        D.Pt1 = New Coordonnées(-14, 3.5, 0)
        Symbole1.Géométrie.Add(D)
        C.Couleur = Color.Blue
        C.Style = StyleContinu
        C.Vecteur = New Vecteur(-14, 0, 0)
        C.Rayon = 2.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Localisation"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0.0R, 0.0R, 0.0R), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Localisation profil 3D
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' The SFond1 version of the same cross and circle, centred on (-10,0).
        D.Pt0 = New Coordonnées(-13.5, 0, 0)
        D.Pt1 = New Coordonnées(-6.5, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-10, -3.5, 0)
        D.Pt1 = New Coordonnées(-10, 3.5, 0)
        Symbole1.Géométrie.Add(D)
        C.Couleur = Color.Blue
        C.Style = StyleContinu
        C.Vecteur = New Vecteur(-10, 0, 0)
        C.Rayon = 2.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Localisation"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Concentricité
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond
            Symbole1.Géométrie.Add(Fond)
        Next
        C.Couleur = Color.Blue
        C.Style = StyleContinu
        C.Vecteur = New Vecteur(-14, 0.0R, 0)
        ' Two concentric circles of radius 3 and 1.5 share the centre (-14,0). C is added, its
        ' Rayon is changed, and C is added again.
        C.Rayon = 3
        Symbole1.Géométrie.Add(C)
        C.Rayon = 1.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Concentricité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0.0R, 0.0R, 0.0R), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Concentricité
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        C.Couleur = Color.Blue
        C.Style = StyleContinu
        ' The SFond1 version: the same two radii centred on (-10,0).
        C.Vecteur = New Vecteur(-10, 0.0R, 0)
        C.Rayon = 3.0R
        Symbole1.Géométrie.Add(C)
        C.Rayon = 1.5
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Concentricité"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Battement simple
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' An arrow: a slanted shaft from (-17,-3) to (-11,3), with two short strokes from (-13,-1)
        ' and (-15,1) meeting at its tip.
        D.Pt0 = New Coordonnées(-17, -3, 0)
        D.Pt1 = New Coordonnées(-11, 3, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13, -1, 0)
        D.Pt1 = New Coordonnées(-11, 3, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-15, 1, 0)
        D.Pt1 = New Coordonnées(-11, 3, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Battement simple"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0.0R, 0.0R, 0.0R), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Battement simple
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' The same arrow shifted 4 to the right, with its tip at (-7,3).
        D.Pt0 = New Coordonnées(-13, -3, 0)
        D.Pt1 = New Coordonnées(-7, 3, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-9, -1, 0)
        D.Pt1 = New Coordonnées(-7, 3, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-11, 1, 0)
        D.Pt1 = New Coordonnées(-7, 3, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Battement simple"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Double battement
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' Two parallel shafts end at (-14.5,2.5) and (-11.5,2.5). Each shaft gets a vertical
        ' stroke and a slanted stroke meeting at its tip.
        D.Pt0 = New Coordonnées(-16.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-14.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-11.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-14.5, 0.5, 0)
        D.Pt1 = New Coordonnées(-14.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-16, 1, 0)
        D.Pt1 = New Coordonnées(-14.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-11.5, 0.5, 0)
        D.Pt1 = New Coordonnées(-11.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-13, 1, 0)
        D.Pt1 = New Coordonnées(-11.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Double battement"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0.0R, 0.0R, 0.0R), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole
        'Double battement
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' The same two arrows shifted 4 to the right, with tips at (-10.5,2.5) and (-7.5,2.5).
        D.Pt0 = New Coordonnées(-12.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-10.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-9.5, -2.5, 0)
        D.Pt1 = New Coordonnées(-7.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-10.5, 0.5, 0)
        D.Pt1 = New Coordonnées(-10.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-12, 1, 0)
        D.Pt1 = New Coordonnées(-10.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-7.5, 0.5, 0)
        D.Pt1 = New Coordonnées(-7.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-9, 1, 0)
        D.Pt1 = New Coordonnées(-7.5, 2.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "Double battement"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Symétrie
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' A 7-long line through (-14,0) between two 4-long lines at y = -1.5 and y = 1.5.
        D.Pt0 = New Coordonnées(-17.5, 0, 0)
        D.Pt1 = New Coordonnées(-10.5, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-16, -1.5, 0)
        D.Pt1 = New Coordonnées(-12, -1.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-16, 1.5, 0)
        D.Pt1 = New Coordonnées(-12, 1.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-14, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Symétrie"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(0, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(14, 0, 0), "A", System.Drawing.Color.Blue, True, "Référence", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -18
        Symbole1.Xmax = 18
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'symétrie
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        For Each Fond In SFond1
            Symbole1.Géométrie.Add(Fond)
        Next
        D.Couleur = Color.Blue
        ' The same three lines centred on x = -10 for the SFond1 frame.
        D.Pt0 = New Coordonnées(-13.5, 0, 0)
        D.Pt1 = New Coordonnées(-6.5, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-12, -1.5, 0)
        D.Pt1 = New Coordonnées(-8, -1.5, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-12, 1.5, 0)
        D.Pt1 = New Coordonnées(-8, 1.5, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HV"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(True)
        Symbole1.LienPrincipal.Add(New Coordonnées(-10, 0, 0))
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(True)
        Symbole1.LienRéférent.Add(New Coordonnées(-10, 0, 0))
        Symbole1.Nom = "symétrie"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 0, 0), "0,000", System.Drawing.Color.Blue, True, "Tolérance", New Font("Arial", 14), 0))
        Symbole1.Visible = True
        Symbole1.Xmin = -14
        Symbole1.Xmax = 14
        Symbole1.Ymin = -4
        Symbole1.Ymax = 4
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Etat de surface
        Symbole1.Couleur = Color.Empty
        ' No background here. The sign is three connected lines: a short stroke from (-2,4) down
        ' to the origin, a longer one up to (4,8) and a horizontal one to (14,8). The point of the
        ' mark is therefore at (0,0), which is why Ymin is 0.
        Symbole1.Géométrie = New Collection
        D.Couleur = Color.Black
        D.Pt0 = New Coordonnées(-2, 4, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(4, 8, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(14, 8, 0)
        Symbole1.Géométrie.Add(D)
        ' The surface marks use "HVA", where the frames use "HV".
        Symbole1.HVA = "HVA"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(False)
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Etat de surface"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        ' Three labels named Fonction, Rugosité and Procédé. Only Rugosité starts with text, "Ra
        ' ". Its last argument is 2 and the others' is 1, and it and Procédé use an 8-point font
        ' against 12 for Fonction.
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 4, 0), "", System.Drawing.Color.Blue, True, "Fonction", New Font("Arial", 12), 1))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(1, 6.5, 0), "Ra ", System.Drawing.Color.Blue, True, "Rugosité", New Font("Arial", 8), 2))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(6, 10.5, 0), "", System.Drawing.Color.Blue, True, "Procédé", New Font("Arial", 8), 1))
        Symbole1.Visible = True
        Symbole1.Xmin = -4
        Symbole1.Xmax = 24
        Symbole1.Ymin = 0#
        Symbole1.Ymax = 8
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole


        'Surface usinée
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        D.Couleur = Color.Black
        D.Pt0 = New Coordonnées(-2, 4, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(4, 8, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(14, 8, 0)
        Symbole1.Géométrie.Add(D)
        ' A bar from (-2,4) to (2,4) closes a triangle with the first two strokes, since the
        ' second stroke passes through (2,4).
        D.Pt0 = New Coordonnées(-2, 4, 0)
        D.Pt1 = New Coordonnées(2, 4, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "HVA"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(False)
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Surface usinée"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 4, 0), "", System.Drawing.Color.Blue, True, "Fonction", New Font("Arial", 12), 1))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(1, 6.5, 0), "Ra ", System.Drawing.Color.Blue, True, "Rugosité", New Font("Arial", 8), 2))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(6, 10.5, 0), "", System.Drawing.Color.Blue, True, "Procédé", New Font("Arial", 8), 1))
        Symbole1.Visible = True
        Symbole1.Xmin = -4
        Symbole1.Xmax = 24
        Symbole1.Ymin = 0#
        Symbole1.Ymax = 8
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Surface brute
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        D.Couleur = Color.Black
        D.Pt0 = New Coordonnées(-2, 4, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(4, 8, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = D.Pt1
        D.Pt1 = New Coordonnées(14, 8, 0)
        Symbole1.Géométrie.Add(D)
        ' A circle of radius 1 at (0,3.4) sits inside the V of the first two strokes. Its centre
        ' is about 1.52 from each stroke, so it touches neither.
        C.Vecteur = New Vecteur(0, 3.4, 0)
        C.Rayon = 1
        Symbole1.Géométrie.Add(C)
        Symbole1.HVA = "HVA"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(False)
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Surface brute"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Ecritures = New Collection
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(4, 4, 0), "", System.Drawing.Color.Blue, True, "Fonction", New Font("Arial", 12), 1))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(1, 6.5, 0), "Ra ", System.Drawing.Color.Blue, True, "Rugosité", New Font("Arial", 8), 2))
        Symbole1.Ecritures.Add(New Texte(New Coordonnées(6, 10.5, 0), "", System.Drawing.Color.Blue, True, "Procédé", New Font("Arial", 8), 1))
        Symbole1.Visible = True
        Symbole1.Xmin = -4
        Symbole1.Xmax = 24
        Symbole1.Ymin = 0
        Symbole1.Ymax = 8
        Symboles.Add(Symbole1)
        Symbole1 = New Symbole

        'Flèche
        Symbole1.Couleur = Color.Empty
        Symbole1.Géométrie = New Collection
        D.Couleur = Color.Black
        ' A vertical shaft runs from (0,-10) to the tip at the origin, two head strokes come from
        ' (-1.5,-5) and (1.5,-5), and a 10-long bar crosses the tip. Flèche is the only symbol
        ' whose HVA is "A".
        D.Pt0 = New Coordonnées(0, -10, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-1.5, -5, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(1.5, -5, 0)
        D.Pt1 = New Coordonnées(0, 0, 0)
        Symbole1.Géométrie.Add(D)
        D.Pt0 = New Coordonnées(-5, 0, 0)
        D.Pt1 = New Coordonnées(5, 0, 0)
        Symbole1.Géométrie.Add(D)
        Symbole1.HVA = "A"
        Symbole1.LienPrincipal = New Collection
        Symbole1.LienPrincipal.Add(False)
        Symbole1.LienRéférent = New Collection
        Symbole1.LienRéférent.Add(False)
        Symbole1.Nom = "Flèche"
        Symbole1.Orientation = 0.0R
        Symbole1.Position = New Vecteur(0, 0, 0)
        Symbole1.Tag = ""
        Symbole1.Visible = True
        Symbole1.Xmin = -5
        Symbole1.Xmax = 5
        Symbole1.Ymin = -10
        Symbole1.Ymax = 0
        Symboles.Add(Symbole1)
        ' Leaves a fresh Symbole in Symbole1 after the last definition.
        Symbole1 = New Symbole


    End Sub
    ''' <summary>
    ''' Entry point of the program. It fills the dash arrays and the drawing space, builds the
    ''' symbol library, reads the saved options and the recent-file list, and records a first
    ''' snapshot. Only then does it create FeuilleMère and show it modally. Fmère is assigned before
    ''' the window is shown, which RécentsUpdate relies on, and Main returns when that window
    ''' closes.
    ''' </summary>
    Public Sub Main()

        PointCopié = New Coordonnées

        StylePointillé(0) = 2
        StylePointillé(1) = 1

        StyleMixte(0) = 6
        StyleMixte(1) = 2
        StyleMixte(2) = 2
        StyleMixte(3) = 2

        ' X runs from -20 to 277, and Y and Z from -20 to 170. The constructor keeps these as
        ' given because each maximum exceeds its minimum.
        Espace = New StructureEspace(-20, 277, -20, 170, -20, 170)

        ' Called once here; a second call would append a second copy of every standard symbol to
        ' Symboles.
        DéfinitionSymbolesStandards()

        ' The stored text "True" or "False" becomes a Boolean. When nothing is stored, the default
        ' "False" gives False.
        OptionChargementInitialAutomatique = CBool(GetSetting(Appli, "Option", "OCIA", "False"))
        ' Val of the stored text, or 7 when nothing is stored; stored text with no leading number
        ' gives 0.
        Marge = Val(GetSetting(Appli, "Option", "Marge", "7"))
        TexteAbout = "INTEGRAL & ILLIMITE"

        Dim Récent, NbRécent As String
        Dim I As Short
        ' The empty default makes Val return 0, which sends control to the demo-file branch.
        NbRécent = GetSetting(Appli, "Récents", "Liste", "")
        I = Val(NbRécent)
        If I > 0 Then
            ' Entries whose file no longer exists are dropped. The list can therefore be shorter
            ' than the saved count, and the saved numbering is not kept.
            For J As Integer = 1 To I
                Récent = GetSetting(Appli, "Récents", "Fichier" & CStr(J), "")
                If System.IO.File.Exists(Récent) Then
                    FichiersRécents.Add(Récent)
                End If
            Next
        Else
            ' Runs only when no positive count was saved. Demo.cao beside the program, if present,
            ' becomes the single recent file.
            If System.IO.File.Exists(ChmPath & "\Demo.cao") Then
                FichiersRécents.Add(ChmPath & "\Demo.cao")
            End If
        End If

        ' Records the first snapshot in Traçabilité, from Géométrie as it stands before the main
        ' window opens.
        PetitPoucet()

        Fmère = New FeuilleMère()
        ' The AideF1 filter is added to the thread's message loop before ShowDialog, so it is in
        ' place for the whole life of the main window.
        Application.AddMessageFilter(New AideF1)
        ' Blocks until the main window closes, after which Main ends.
        Fmère.ShowDialog()


    End Sub

    ''' <summary>
    ''' Axis-aligned box given by a minimum and a maximum on each of X, Y and Z.
    ''' </summary>
    Public Structure StructureEspace
        Public Xmini As Double
        Public Xmaxi As Double
        Public Ymini As Double
        Public Ymaxi As Double
        Public Zmini As Double
        Public Zmaxi As Double
        ''' <summary>
        ''' For each axis, a maximum greater than the minimum is kept as given. Otherwise both
        ''' bounds take the minimum argument and the range collapses to one value. Example: New(5,
        ''' 3, ...) gives Xmini = Xmaxi = 5, and New(4, 4, ...) gives both 4.
        ''' </summary>
        Public Sub New(ByVal Xmin As Double, ByVal Xmax As Double, ByVal Ymin As Double, ByVal Ymax As Double, ByVal Zmin As Double, ByVal Zmax As Double)
            If Xmax > Xmin Then
                Me.Xmaxi = Xmax
                Me.Xmini = Xmin
            Else
                Me.Xmaxi = Xmin
                Me.Xmini = Me.Xmaxi
            End If
            If Ymax > Ymin Then
                Me.Ymaxi = Ymax
                Me.Ymini = Ymin
            Else
                Me.Ymaxi = Ymin
                Me.Ymini = Me.Ymaxi
            End If
            If Zmax > Zmin Then
                Me.Zmaxi = Zmax
                Me.Zmini = Zmin
            Else
                Me.Zmaxi = Zmin
                Me.Zmini = Me.Zmaxi
            End If
        End Sub
    End Structure
    ''' <summary>
    ''' Set in Main before the symbol library is built.
    ''' </summary>
    Public Espace As StructureEspace
    Public Echelle As Double
End Module
