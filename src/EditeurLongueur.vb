''' <summary>
''' Dialog for editing a length. Valeur holds the value, and the text box Cellule shows it divided
''' by Unité and formatted with FormatNombre. The Nombre property sets both. Typing in Cellule
''' converts the text back through Numcara and Unité, and the format menu items redraw the text from
''' Valeur. Enter closes the dialog with OK, Escape with Cancel.
''' </summary>
Public Class EditeurLongueur

    ''' <summary>
    ''' Unscaled value. The displayed text is this divided by Unité, so changing the format never
    ''' loses precision here.
    ''' </summary>
    Dim Valeur As Double
    ''' <summary>
    ''' "0.##" shows at most two decimals, e.g. 2.456 appears as 2.46.
    ''' </summary>
    Dim FormatNombre As String = "0.##"

    Private Sub CelluleValeur_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Cellule.KeyDown

        If e.KeyCode = Keys.Enter Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    Private Sub MnuEntier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuEntier.Click

        FormatNombre = "0."
        Cellule.Text = Format(Valeur / Unité, FormatNombre)
        ' The chosen format's item is disabled and the other two enabled, so the menu marks the
        ' current format.
        MnuEntier.Enabled = False
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = True

    End Sub

    Private Sub Mnu2décimales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu2décimales.Click

        FormatNombre = "0.##"
        Cellule.Text = Format(Valeur / Unité, FormatNombre)
        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = False
        Mnu3décimales.Enabled = True

    End Sub

    Private Sub Mnu3décimales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu3décimales.Click

        FormatNombre = "0.###"
        Cellule.Text = Format(Valeur / Unité, FormatNombre)
        MnuEntier.Enabled = True
        Mnu2décimales.Enabled = True
        Mnu3décimales.Enabled = False

    End Sub

    Private Sub Cellule_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cellule.TextChanged

        ' Text assigned in code resets Modified. Reformatting or setting Nombre therefore does not
        ' overwrite Valeur with the rounded text.
        If Cellule.Modified Then
            Valeur = Numcara(Cellule.Text) * Unité
        End If

    End Sub

    Public Property Nombre() As Double

        Get
            Nombre = Valeur
        End Get

        Set(ByVal value As Double)
            ' Text is set before Valeur. The programmatic change leaves Modified false, so the
            ' exact value is kept.
            Cellule.Text = Format(value / Unité, FormatNombre)
            Valeur = value
        End Set

    End Property

    Sub Effacer()
        ' Only the text is cleared; Valeur keeps its previous value.
        Cellule.Text = ""
    End Sub

    Private Sub EditeurValeur_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Cellule.Focus()
        ' Selecting everything on each activation lets the first keystroke replace the shown
        ' value.
        Cellule.SelectAll()

    End Sub

    Sub Aide(ByVal Cléf As String)

        HelpProvider1.SetHelpKeyword(Me, Cléf)

    End Sub

    Private Sub EditeurLongueur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)

    End Sub

End Class
