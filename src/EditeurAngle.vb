Public Class EditeurAngle
    ''' <summary>
    ''' Held in radians. The box only ever shows degrees, so every display step converts with 180 /
    ''' PI.
    ''' </summary>
    Dim Valeur As Double
    Dim FormatNombre As String = "0.##°"


    Private Sub CelluleValeur_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cellule.KeyDown
        'si l'on a appuyé sur [Entrée], on termine le dialogue comme OK
        If e.KeyCode = Keys.Enter Then
            ' Enter accepts the typed value as OK, just as the Valider button does.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        'si l'on a appuyé sur [Esc], on termine le dialogue comme Cancel
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    'ces sous annexes sont executées lorsque l'on a cliqué sur une des options de format dans l'interface de réglage des formats d'affichage
    Private Sub MnuEntier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEntier.Click
        FormatNombre = "0.°"
        ' Reformats from Valeur, not from the text, so switching precision loses no digits. For
        ' example 1 rad shows "57°", "57.3°" or "57.296°".
        Cellule.Text = Format(Valeur * 180 / Math.PI, FormatNombre)
        MnuEntier.Enabled = False
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = True
    End Sub

    Private Sub Mnu2décimales_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mnu2décimales.Click
        FormatNombre = "0.##°"
        Cellule.Text = Format(Valeur * 180 / Math.PI, FormatNombre)
        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = False
        Mnu3décimales.Enabled = True
    End Sub

    Private Sub Mnu3décimales_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Mnu3décimales.Click
        FormatNombre = "0.###°"
        Cellule.Text = Format(Valeur * 180 / Math.PI, FormatNombre)
        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = False
    End Sub

    Private Sub Cellule_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cellule.TextChanged
        ' Modified is true only when the user edited the box. Setting Text from code resets it, so
        ' the rounded display never overwrites the exact radian value.
        If Cellule.Modified Then
            Valeur = Numcara(Cellule.Text) * Math.PI / 180 ' Entrte en degrés et enregistre en radians
        End If
    End Sub

    'ces propriétés servent à récupérer et définir le nombre affiché par la fenêtre
    Public Property Nombre() As Double
        Get
            Return Valeur
        End Get
        Set(ByVal valeur_écrite As Double)
            ' The text is written before Valeur. Because Modified is then false, the TextChanged
            ' handler keeps the full value rather than the rounded text.
            Cellule.Text = Format(valeur_écrite * 180 / Math.PI, FormatNombre) ' Si l'on définit le nombre dans le programme, il est forcément en radians !
            Valeur = valeur_écrite
        End Set
    End Property

    Public Sub effacer()
        Cellule.Text = ""
    End Sub

    Private Sub EditeurValeur_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Cellule.Focus()
        ' Selecting everything lets new typing replace the old value.
        Cellule.SelectAll()
    End Sub

    Private Sub EditeurAngle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'il commence par charger l'aide
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
    End Sub

    'cette sous est appelée pour définir une rubrique d'aide donnée sur ce dialogue
    Public Sub Aide(ByVal Cléf As String)
        HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub
End Class
