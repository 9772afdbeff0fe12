''' <summary>
''' Edits one Double in the text box Cellule. Enter closes the form with OK and Escape closes it
''' with Cancel. The three precision menu items only change how the number is shown. Valeur keeps
''' the exact number; it is updated from typed text through Numcara or set through Nombre. F1 help
''' opens the keyword index at the keyword given to Aide.
''' </summary>
Public Class EditeurValeur

    Dim Valeur, ValeurCopiée As Double
    Dim FormatNombre As String = "0.##"

    '------------------------------------------------

    Private Sub CelluleValeur_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cellule.KeyDown
        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub MnuEntier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEntier.Click
        Dim ValeurEncours As Double

        ValeurEncours = Valeur
        ' The "0." format rounds to a whole number, so 2.567 shows as "3". Valeur is restored
        ' afterwards, so only the display is rounded.
        FormatNombre = "0."
        Cellule.Text = Format(Valeur, FormatNombre)
        Valeur = ValeurEncours

        MnuEntier.Enabled = False
        ' The active precision item is disabled and the other two are enabled.
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = True

    End Sub

    Private Sub Mnu2décimales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu2décimales.Click
        Dim ValeurEncours As Double

        ValeurEncours = Valeur
        ' The "0.##" format shows at most two decimals, so 2.567 shows as "2.57" and 2.5 shows as
        ' "2.5".
        FormatNombre = "0.##"
        Cellule.Text = Format(Valeur, FormatNombre)
        Valeur = ValeurEncours

        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = False
        Mnu3décimales.Enabled = True

    End Sub

    Private Sub Mnu3décimales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu3décimales.Click
        Dim ValeurEncours As Double

        ValeurEncours = Valeur
        FormatNombre = "0.###"
        Cellule.Text = Format(Valeur, FormatNombre)
        Valeur = ValeurEncours

        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = False

    End Sub

    Private Sub Cellule_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cellule.TextChanged
        ' Modified is true only after user edits, so text set by the format handlers, by Nombre or
        ' by effacer leaves Valeur unchanged.
        If Cellule.Modified Then
            Valeur = Numcara(Cellule.Text) 'value modifié par l'utilisateur
        End If
    End Sub

    Property Nombre() As Double
        Get
            Return Valeur
        End Get
        Set(ByVal ValeurModifié As Double)
            ' The text follows the current precision, while Valeur keeps the unrounded value.
            Cellule.Text = Format(ValeurModifié, FormatNombre)
            Valeur = ValeurModifié
        End Set
    End Property

    Sub effacer()
        ' Only the text is cleared, and Valeur keeps its last number.
        Cellule.Text = ""
    End Sub

    Private Sub EditeurValeur_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Cellule.Focus()
        Cellule.SelectAll()
    End Sub

    Sub Aide(ByVal Cléf As String)
        HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub

    Private Sub EditeurLongueur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ChmPath is shared program state and must be set before this form loads.
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
    End Sub

End Class
