Imports System.Linq
Imports System.Reflection

''' <summary>
''' What the 3D window tests share: the window opened from the main menu, a click sent to a view as
''' its picture box sends it, a key sent to the window's key handler, and answers to its dialogs.
''' </summary>
Friend Module Espace3DOutils
    Private Const Privé As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Empties the workspace and opens the 3D window through Fenêtres > Espace 3D.
    ''' </summary>
    Friend Function Ouvrir() As QuatreVues
        ToutFermer()
        Dim F As QuatreVues = Nothing
        Sur(Sub()
                Fmère.MnuFenêtreEspace3D.PerformClick()
                F = Fmère.MdiChildren.OfType(Of QuatreVues).First
            End Sub)
        Sur(Sub() Application.DoEvents())
        Return F
    End Function

    ''' <summary>
    ''' Presses a mouse button over the pixel where the view draws P, as the picture box does.
    ''' </summary>
    Friend Sub ClicVue(ByVal V As Vue, ByVal P As Coordonnées, Optional ByVal Bouton As MouseButtons = MouseButtons.Left)
        Dim C As Coordonnées = Déplace(P, V.Matrice)
        Dim E As New MouseEventArgs(Bouton, 1, CInt(V.H0 + C.X * Echelle), CInt(V.PictureBox1.Height - (V.V0 + C.Y * Echelle)), 0)
        GetType(Vue).GetMethod("PictureBox1_MouseDown", Privé).Invoke(V, New Object() {V.PictureBox1, E})
    End Sub

    Friend Sub ClicVue(ByVal V As Vue, ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        ClicVue(V, New Coordonnées(X, Y, Z))
    End Sub

    ''' <summary>
    ''' Clicks a toolbar button (0 POINT, 1 DROITE, 2 CERCLE, 3 COURBE, 4 SURFACE, 5 PLAN), which
    ''' clears the work in progress before its right-click menu is used.
    ''' </summary>
    Friend Sub Outil(ByVal F As QuatreVues, ByVal N As Integer)
        GetType(QuatreVues).GetMethod("BarreOutils_ButtonClick", Privé).Invoke(F, New Object() {F.BarreOutils, New ToolBarButtonClickEventArgs(F.BarreOutils.Buttons(N))})
    End Sub

    ''' <summary>
    ''' A corner of the square by which a plane is drawn, where a click picks it.
    ''' </summary>
    Friend Function Coin(ByVal Pl As Plan) As Coordonnées
        Return Déplace(New Coordonnées(30 / Echelle, 30 / Echelle, 0), Pl.Matrice, Pl.Décalage)
    End Function

    ''' <summary>
    ''' Sends a key to the window's key handler.
    ''' </summary>
    Friend Sub ToucheEspace(ByVal F As QuatreVues, ByVal K As Keys)
        GetType(QuatreVues).GetMethod("QuatreVues_KeyDown", Privé).Invoke(F, New Object() {F, New KeyEventArgs(K)})
    End Sub

    Friend Messages As New List(Of String)
    Private Minuterie As Timer

    ''' <summary>
    ''' Answers the next modal dialogs in turn, from a timer on the program's thread: each answer
    ''' fills one dialog, which is then closed with OK. Message boxes and dialogs beyond the answers
    ''' are closed too, and their texts kept in Messages. Call it on the program's thread.
    ''' </summary>
    Friend Sub Répondre(ByVal ParamArray Réponses() As Action(Of Form))
        Dim File As New Queue(Of Action(Of Form))(Réponses)
        Dim Dernier As Form = Nothing
        ' Forms already open are left alone, such as the message with which the program refuses
        ' the test runner's arguments as a file to open.
        Dim Avant As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Dim Fin As Date = Now.AddSeconds(20)
        If Minuterie IsNot Nothing Then Minuterie.Stop()
        Messages.Clear()
        Dim T As New Timer With {.Interval = 50}
        Minuterie = T
        AddHandler T.Tick, Sub()
                               If Now > Fin Then T.Stop()
                               ' The newest modal form is the one whose loop runs.
                               Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(g) g.Modal AndAlso g.Visible AndAlso Not Avant.Contains(g))
                               If f Is Nothing OrElse f Is Dernier Then Exit Sub
                               Dernier = f
                               If f.GetType.Name = "MessageBoxForm" Then
                                   Messages.Add(f.Text & ": " & String.Join(" ", f.GetType.GetFields(Privé).Where(Function(c) c.FieldType Is GetType(String)).Select(Function(c) c.GetValue(f))))
                               ElseIf File.Count = 0 Then
                                   Messages.Add("En trop: " & f.Text)
                               Else
                                   File.Dequeue()(f)
                               End If
                               f.DialogResult = DialogResult.OK
                           End Sub
        T.Start()
    End Sub

    ''' <summary>
    ''' Stops the answers, so that they do not reach the dialogs of the tests that follow.
    ''' </summary>
    Friend Sub FinRéponses()
        If Minuterie IsNot Nothing Then Sur(Sub() Minuterie.Stop())
    End Sub

    ''' <summary>
    ''' Answers a dialog as it stands.
    ''' </summary>
    Friend ReadOnly Tel As Action(Of Form) = Sub(f As Form)
                                             End Sub

    ''' <summary>
    ''' Types a value in an EditeurValeur or EditeurLongueur.
    ''' </summary>
    Friend Function Valeur(ByVal N As Double) As Action(Of Form)
        Return Sub(f As Form) CallByName(f, "Nombre", CallType.Let, N)
    End Function

    Friend Function Ligne(ByVal X0#, ByVal Y0#, ByVal Z0#, ByVal X1#, ByVal Y1#, ByVal Z1#) As Droite
        Dim D As New Droite(0, 1)
        D.Pt0 = New Coordonnées(X0, Y0, Z0) : D.Pt1 = New Coordonnées(X1, Y1, Z1) : D.Visible = True
        Return D
    End Function

    ''' <summary>
    ''' A visible MiCô curve through the given points, as the Courbe job makes it.
    ''' </summary>
    Friend Function Courbe(ByVal ParamArray P() As Coordonnées) As CourbeLT
        Dim Lieu As New Collection
        For Each C As Coordonnées In P
            Lieu.Add(C)
        Next
        Dim CLT As New CourbeLT(Lieu)
        CLT.Visible = True
        Return CLT
    End Function

    ''' <summary>
    ''' A visible MiCô surface through three curves of three points, from y = 0 to y = 40.
    ''' </summary>
    Friend Function Nappe() As Surface
        Dim S As New Surface(New Collection)
        For Y As Integer = 0 To 40 Step 20
            S.Génératrices.Add(Courbe(New Coordonnées(0, Y, 0), New Coordonnées(20, Y, 10), New Coordonnées(40, Y, 0)))
        Next
        S.Valider()
        S.Visible = True
        Return S
    End Function

    Friend Function Éléments(Of T)() As List(Of T)
        Return Géométrie.OfType(Of T).ToList
    End Function
End Module
