' Loads a saved drawing into this main window from a text file, read field by field with the
' Visual Basic file-number functions. The file holds, in a fixed order, the display settings,
' colors, styles, a typed list of geometric objects, the sheets, the links between objects and the
' active-window identifier. Lecture drives that order and hands each object, sheet and link record
' to a Lire… reader that consumes its own fields from the same file number. EcrireLien writes the
' link section that LireLien reads back: a count, then type-name, position and link-number
' triplets. Links name objects by their 1-based position in Géométrie, so that collection must be
' rebuilt before any link is read.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.Strings
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection

Partial Public Class FeuilleMère
    Inherits Form

    ''' <summary>
    ''' Path bookkeeping happens only when the file exists. The window title is set from Racine in
    ''' either case.
    ''' </summary>
    Private Sub Lecture(ByVal Fichier As String)
        Dim FF As Integer = FreeFile()
        Dim chaîne As String = ""       ' lecture phrase issue du fichier
        Dim Nature As String = ""
        Dim Planchette As String = ""
        If System.IO.File.Exists(Fichier) Then
            Racine = System.IO.Path.GetFileNameWithoutExtension(Fichier)
            DernierChemin = System.IO.Path.GetDirectoryName(Fichier)
            ' A file opened from the ChmPath folder is not added to the recent list. The next
            ' browsing folder becomes MesPlans when it exists, otherwise MesDocuments.
            If DernierChemin = ChmPath Then
                If System.IO.Directory.Exists(MesPlans) Then
                    DernierChemin = MesPlans
                Else
                    DernierChemin = MesDocuments
                End If
            Else
                RécentsUpdate(Fichier)
            End If
        End If
        Me.Text = Racine
        ' From here on, a failed open or read is skipped and execution goes on with the next
        ' statement. A short or malformed file leaves the remaining fields with whatever values
        ' they already held, and only the EOF checks below end the read early.
        On Error Resume Next
        FileOpen(FF, Fichier, OpenMode.Input)
        Input(FF, chaîne)                                      ' lit la 1ère ligne
        ' Only a first line containing this signature is read as the current format. Every
        ' following field must appear in exactly this order, one Input per value.
        If InStr(chaîne, "MiCôSystème") > 0 Then
            Input(FF, Espace.Xmini)
            Input(FF, Espace.Xmaxi)
            Input(FF, Espace.Ymini)
            Input(FF, Espace.Ymaxi)
            Input(FF, Espace.Zmini)
            Input(FF, Espace.Zmaxi)
            Input(FF, NuméroPlanche)
            Input(FF, Unité)
            Input(FF, TailleDesPoints)
            Input(FF, TailleDesFlèches)
            Input(FF, Marge)
            Dim N As Integer
            ' Each color is stored as a single integer and rebuilt with Color.FromArgb(Integer),
            ' so the alpha byte packed in the value is kept.
            Input(FF, N) : CouleurRéférentiels = Color.FromArgb(N)
            Input(FF, N) : CouleurLigneRappel = Color.FromArgb(N)
            Input(FF, N) : CouleurPoints = Color.FromArgb(N)
            Input(FF, N) : CouleurDroites = Color.FromArgb(N)
            Input(FF, N) : CouleurPapier = Color.FromArgb(N)
            Input(FF, N) : CouleurCourbeBézier = Color.FromArgb(N)
            Input(FF, N) : CouleurParDéfaut = Color.FromArgb(N)
            ' A default color equal to opaque RGB (0, 125, 0) is replaced by black; any other
            ' stored value is kept.
            If CouleurParDéfaut.Equals(Color.FromArgb(0, 125, 0)) Then CouleurParDéfaut = Color.Black
            Input(FF, N) : CouleurContourCarreau = Color.FromArgb(N)
            Input(FF, N) : CouleurIsoCarreau = Color.FromArgb(N)
            Input(FF, N) : CouleurCourbeLT = Color.FromArgb(N)
            Input(FF, N) : CouleurTangente = Color.FromArgb(N)
            Input(FF, N) : CouleurIsoSurfaceLT = Color.FromArgb(N)
            Input(FF, N) : CouleurContourLT = Color.FromArgb(N)
            Input(FF, N) : CouleurCercle = Color.FromArgb(N)
            Input(FF, N) : CouleurPlan = Color.FromArgb(N)
            Input(FF, N) : CouleurEffacé = Color.FromArgb(N)
            Police = LirePolice(FF)
            Input(FF, FormatCote)
            Input(FF, OrientationCote)
            LireStyle(FF, StylePointillé)
            LireStyle(FF, StyleMixte)
            Input(FF, EpaisseurTraitFort)
            Input(FF, EpaisseurTraitMoyen)
            Input(FF, EpaisseurTraitFin)
            Dim NombreDePoints As Integer
            Dim i As Integer
            Input(FF, NombreDePoints)
            ' Géométrie is replaced rather than appended to, so objects from a previously loaded
            ' drawing are dropped. Each record is a type-name field followed by the fields its
            ' reader consumes.
            Géométrie = New Collection
            For i = 1 To NombreDePoints
                ' Reaching end of file before or after the type name jumps straight to FinLecture.
                ' This skips the sheet, link and active-window sections as well as the Ménage
                ' call.
                If EOF(FF) Then GoTo FinLecture
                Input(FF, Nature)
                If EOF(FF) Then GoTo FinLecture
                ' The full type name selects the reader. A name matching none of these cases adds
                ' nothing to Géométrie, while the loop counter still advances.
                Select Case Nature
                    Case "Vallevo.ModuleGéométrie+Point3D"
                        Dim P3 As ModuleGéométrie.Point3D
                        P3 = LirePoint(FF)
                        Géométrie.Add(P3)
                    Case "Vallevo.ModuleGéométrie+Droite"
                        Dim D1 As ModuleGéométrie.Droite
                        D1 = LireDroite(FF)
                        Géométrie.Add(D1)
                    Case "Vallevo.ModuleGéométrie+Cercle"
                        Dim C1 As ModuleGéométrie.Cercle
                        C1 = LireCercle(FF)
                        Géométrie.Add(C1)
                    Case "Vallevo.ModuleGéométrie+Bézier"
                        Dim B1 As ModuleGéométrie.Bézier
                        B1 = LireBézier(FF)
                        Géométrie.Add(B1)
                    Case "Vallevo.ModuleGéométrie+CourbeLT"
                        Dim L1 As ModuleGéométrie.CourbeLT
                        L1 = LireCourbeLT(FF)
                        Géométrie.Add(L1)
                    Case "Vallevo.ModuleGéométrie+SurfaceBézier"
                        Dim SB As ModuleGéométrie.SurfaceBézier
                        SB = LireCarreau(FF)
                        Géométrie.Add(SB)
                    Case "Vallevo.ModuleGéométrie+Surface"
                        Dim S1 As ModuleGéométrie.Surface
                        S1 = LireSurface(FF)
                        Géométrie.Add(S1)
                    Case "Vallevo.ModuleGéométrie+Plan"
                        Dim P1 As ModuleGéométrie.Plan
                        P1 = LirePlan(FF)
                        Géométrie.Add(P1)
                    Case "Vallevo.ModuleGéométrie+Cote"
                        Dim Y1 As ModuleGéométrie.Cote
                        Y1 = LireCote(FF)
                        Géométrie.Add(Y1)
                    Case "Vallevo.ModuleGéométrie+Texte"
                        Dim T1 As ModuleGéométrie.Texte
                        T1 = LireTexte(FF)
                        Géométrie.Add(T1)
                    Case "Vallevo.ModuleGéométrie+Zone"
                        Dim Z1 As ModuleGéométrie.Zone
                        Z1 = LireZone(FF)
                        Géométrie.Add(Z1)
                    Case "Vallevo.ModuleGéométrie+Symbole"
                        Dim SG As ModuleGéométrie.Symbole
                        SG = LireSymbole(FF)
                        Géométrie.Add(SG)
                End Select
            Next
            ' Existing child windows are disposed and closed only when one of them is active. This
            ' happens before the saved sheets create new child windows.
            If ActiveMdiChild IsNot Nothing Then
                For Each fenF As Form In MdiChildren
                    fenF.Dispose()        ' fermeture des fenêtres DG, DP et FD
                    fenF.Close()          ' fermeture des fenêtres DG, DP et FD
                Next
            End If
            Dim NombreDePlanches As Integer
            ' LireLesPlanches
            Input(FF, NombreDePlanches)
            Dim Ordre As String
            ' The loop starts at 0, so it reads NombreDePlanches + 1 entries; for example, a
            ' stored count of 2 reads three entries. An entry whose kind name matches neither case
            ' consumes only that name.
            For e As Integer = 0 To NombreDePlanches
                Input(FF, Ordre)
                If Ordre = "Vallevo.QuatreVues" Then
                    Vues4 = LireQuatreVues3D(FF)      ' QuatreVuesChargeEntête aussi utilisée par Planche.LoadChargeEntête
                Else
                    If Ordre = "Vallevo.Planche" Then
                        ' Each sheet becomes a child of this window, and FeuilleDessin ends up
                        ' referring to the last sheet read. Setting Normal and then Maximized
                        ' makes the maximize take effect even when the window already reported
                        ' Maximized.
                        FeuilleDessin = LirePlanche(FF)
                        FeuilleDessin.MdiParent = Me
                        FeuilleDessin.Show()
                        FeuilleDessin.AdaptEcran()
                        FeuilleDessin.WindowState = FormWindowState.Normal
                        FeuilleDessin.WindowState = FormWindowState.Maximized
                    End If
                End If
            Next
            If EOF(FF) Then GoTo FinLecture
            Dim NombreDeLiens As Integer
            ' Links are read only after Géométrie is complete, because each link record finds its
            ' object by index in that collection.
            Input(FF, NombreDeLiens)    ' lecture du nombre de liens
            For i = 1 To NombreDeLiens
                LireLien(FF)
            Next
            ' Traçabilité starts empty, and PetitPoucet runs once, after every link has been
            ' applied.
            Traçabilité = New Collection
            PetitPoucet()
            ' QuadrillageDesCarreaux
            If EOF(FF) Then GoTo FinLecture
            Input(FF, Planchette)
            ' This grid block is optional. With this label, each Planche child reads two fields,
            ' its spacing and its active flag, in MdiChildren order, so the saved pairs must
            ' follow the same window order.
            If Planchette.Equals("Quadrillage spécifique") Then
                If ActiveMdiChild IsNot Nothing Then
                    For Each fenF As Form In MdiChildren
                        ' The window kind is recognized by comparing its full type name as a
                        ' string.
                        If fenF.GetType.ToString = "Vallevo.Planche" Then
                            With CType(fenF, Planche)
                                Input(FF, .Dessin1.EcartementDeGrille)
                                Input(FF, .Dessin1.CadrillageActif)
                            End With
                        End If
                    Next
                End If
            End If
            ' LireTitreOngletActif
            If EOF(FF) Then GoTo FinLecture
            Dim IdFichierActif As String = "" ' lecture de la planchette active
            Input(FF, IdFichierActif)
            For Each fenF As Form In MdiChildren
                ' The child whose Tag text equals the stored identifier is activated. If none
                ' matches, focus stays where sheet loading left it.
                If CStr(fenF.Tag) = IdFichierActif Then
                    fenF.Activate()
                End If
            Next
        Else
            ' The other recognized signature is announced with an information box and then handed
            ' to LireMiCôPlan3 on the same open file number.
            If InStr(chaîne, "micoplan3.1") > 0 Then               ' si c'est un fichier micoplan3
                MsgBox("Ce fichier a été réalisé par MiCôPlan 3", 64, "COMPATIBILITE")
                LireMiCôPlan3(FF)
            Else
                ' Any other first line is rejected. The message shows the major, minor and build
                ' numbers of the running assembly.
                MsgBox(Fichier & vbCr & "Ce fichier n' est pas compatible avec MiCôSystème " & Assembly.GetExecutingAssembly().GetName().Version.Major & "." & Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & Assembly.GetExecutingAssembly().GetName().Version.Build, MsgBoxStyle.Critical, "ERREUR")
            End If
        End If
        ' Ménage(100) runs after a complete read or a rejected file, but not when an early end of
        ' file jumped past it.
        Ménage(100)
FinLecture:
        ' Every path through the method ends here, so the file number is released whether the read
        ' finished or stopped early.
        FileClose(FF)
    End Sub

    ''' <summary>
    ''' Writes the link section that LireLien reads back. Only Point3D, Droite, Cercle, Bézier and
    ''' CourbeLT items are examined, and only those with Lien &gt; 0 are written.
    ''' </summary>
    Private Sub EcrireLien(ByVal FF As Integer)
        Dim NombreDeLiens As Integer = 0
        ' A first pass counts the linked items, because the reader needs the count before any
        ' triplet.
        For i As Integer = 1 To Géométrie.Count
            Select Case Géométrie.Item(i).GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Point1 = CType(Géométrie(i), ModuleGéométrie.Point3D)
                    If Point1.Lien > 0 Then NombreDeLiens += 1
                    ' Point1 and its sibling fields are form-level fields; each one is set back to
                    ' Nothing after its check.
                    Point1 = Nothing
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = CType(Géométrie(i), ModuleGéométrie.Droite)
                    If Droite1.Lien > 0 Then NombreDeLiens += 1
                    Droite1 = Nothing
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = CType(Géométrie(i), ModuleGéométrie.Cercle)
                    If Cercle1.Lien > 0 Then NombreDeLiens += 1
                    Cercle1 = Nothing
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = CType(Géométrie(i), ModuleGéométrie.Bézier)
                    If Bézier1.Lien > 0 Then NombreDeLiens += 1
                    Bézier1 = Nothing
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    CourbeLT1 = CType(Géométrie(i), ModuleGéométrie.CourbeLT)
                    If CourbeLT1.Lien > 0 Then NombreDeLiens += 1
                    CourbeLT1 = Nothing
            End Select
        Next
        Write(FF, NombreDeLiens)
        ' A second pass writes one triplet per linked item, in the same order and with the same
        ' test as the count, so the count always equals the number of triplets.
        For i As Integer = 1 To Géométrie.Count
            Select Case Géométrie.Item(i).GetType.ToString
                Case "Vallevo.ModuleGéométrie+Point3D"
                    Point1 = CType(Géométrie(i), ModuleGéométrie.Point3D)
                    If Point1.Lien > 0 Then
                        Write(FF, Géométrie(i).GetType.ToString)
                        ' i is the 1-based position LireLien uses to find the object again. For
                        ' example, a point with Lien 3 at position 2 next to a line with Lien 0
                        ' gives a count of 1, then the triplet point type name, 2, 3.
                        Write(FF, i)
                        Write(FF, Point1.Lien)
                    End If
                    Point1 = Nothing
                Case "Vallevo.ModuleGéométrie+Droite"
                    Droite1 = CType(Géométrie(i), ModuleGéométrie.Droite)
                    If Droite1.Lien > 0 Then
                        Write(FF, Géométrie(i).GetType.ToString)
                        Write(FF, i)
                        Write(FF, Droite1.Lien)
                    End If
                    Droite1 = Nothing
                Case "Vallevo.ModuleGéométrie+Cercle"
                    Cercle1 = CType(Géométrie(i), ModuleGéométrie.Cercle)
                    If Cercle1.Lien > 0 Then
                        Write(FF, Géométrie(i).GetType.ToString)
                        Write(FF, i)
                        Write(FF, Cercle1.Lien)
                    End If
                    Cercle1 = Nothing
                Case "Vallevo.ModuleGéométrie+Bézier"
                    Bézier1 = CType(Géométrie(i), ModuleGéométrie.Bézier)
                    If Bézier1.Lien > 0 Then
                        Write(FF, Géométrie(i).GetType.ToString)
                        Write(FF, i)
                        Write(FF, Bézier1.Lien)
                    End If
                    Bézier1 = Nothing
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    CourbeLT1 = CType(Géométrie(i), ModuleGéométrie.CourbeLT)
                    If CourbeLT1.Lien > 0 Then
                        Write(FF, Géométrie(i).GetType.ToString)
                        Write(FF, i)
                        Write(FF, CourbeLT1.Lien)
                    End If
                    CourbeLT1 = Nothing
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads one triplet written by EcrireLien and sets that link number on the object at the
    ''' stored position. Géométrie must hold the same objects, in the same order, as when the file
    ''' was written.
    ''' </summary>
    Private Sub LireLien(ByVal FF As Integer)
        Dim Nature As String = ""
        Dim Choix As Integer
        Dim LeNoDuLien As Integer
        Input(FF, Nature)
        Input(FF, Choix)
        Input(FF, LeNoDuLien)
        ' A type name matching none of these cases reads its three fields and changes nothing.
        Select Case Nature
            Case "Vallevo.ModuleGéométrie+Point3D"
                With Point1
                    Point1 = CType(Géométrie.Item(Choix), ModuleGéométrie.Point3D)
                    Point1.Lien = LeNoDuLien
                    ' Removing the item and adding it back with Before:=Choix stores the updated
                    ' element in its original slot. This keeps later positions unchanged, so the
                    ' indices in the following records stay valid.
                    Géométrie.Remove(Choix)
                    Géométrie.Add(Item:=Point1, Before:=Choix)
                    Point1 = Nothing
                End With
            Case "Vallevo.ModuleGéométrie+Droite"
                With Droite1
                    Droite1 = CType(Géométrie.Item(Choix), ModuleGéométrie.Droite)
                    Droite1.Lien = LeNoDuLien
                    Géométrie.Remove(Choix)
                    Géométrie.Add(Item:=Droite1, Before:=Choix)
                    Droite1 = Nothing
                End With
            Case "Vallevo.ModuleGéométrie+Cercle"
                With Cercle1
                    Cercle1 = CType(Géométrie.Item(Choix), ModuleGéométrie.Cercle)
                    Cercle1.Lien = LeNoDuLien
                    Géométrie.Remove(Choix)
                    Géométrie.Add(Item:=Cercle1, Before:=Choix)
                    Cercle1 = Nothing
                End With
            Case "Vallevo.ModuleGéométrie+Bézier"
                With Bézier1
                    Bézier1 = CType(Géométrie.Item(Choix), ModuleGéométrie.Bézier)
                    Bézier1.Lien = LeNoDuLien
                    Géométrie.Remove(Choix)
                    Géométrie.Add(Item:=Bézier1, Before:=Choix)
                    Bézier1 = Nothing
                End With
            Case "Vallevo.ModuleGéométrie+CourbeLT"
                With CourbeLT1
                    CourbeLT1 = CType(Géométrie.Item(Choix), ModuleGéométrie.CourbeLT)
                    CourbeLT1.Lien = LeNoDuLien
                    Géométrie.Remove(Choix)
                    Géométrie.Add(Item:=CourbeLT1, Before:=Choix)
                    CourbeLT1 = Nothing
                End With
        End Select
    End Sub

End Class
