''' <summary>
''' Form for choosing a scale factor, either from a fixed list of ratios in the combo box or by
''' typing a value or a fraction. The caller reads the result from Echelle. Initialisation stores
''' the starting value and shows the nearest listed ratio. Picking a combo entry maps its text back
''' to a number. The radio button switches which of the two inputs is active, and validating parses
''' the typed text.
''' </summary>
Public Class EditeurEchelle
    ''' <summary>
    ''' Scale value read by the caller; set by Initialisation, by a combo selection, or by a
    ''' validated typed value.
    ''' </summary>
    Public Echelle As Double
    Sub Initialisation(ByVal Valeur As Double)
        Echelle = Valeur
        ' Thresholds rise and each later match overwrites the text, so the box ends on the largest
        ' threshold not above Valeur: 0.03 passes 0.02 but not 0.05, giving "1 / 50". Below 0.0001
        ' the text is left as it was.
        If Valeur >= 0.0001 Then ComboBox1.Text = "1 / 10000"
        If Valeur >= 0.0002 Then ComboBox1.Text = "1 / 5000"
        If Valeur >= 0.0005 Then ComboBox1.Text = "1 / 2000"
        If Valeur >= 0.001 Then ComboBox1.Text = "1 / 1000"
        If Valeur >= 0.002 Then ComboBox1.Text = "1 / 500"
        If Valeur >= 0.005 Then ComboBox1.Text = "1 / 200"
        If Valeur >= 0.01 Then ComboBox1.Text = "1 / 100"
        If Valeur >= 0.02 Then ComboBox1.Text = "1 / 50"
        If Valeur >= 0.05 Then ComboBox1.Text = "1 / 20"
        If Valeur >= 0.1 Then ComboBox1.Text = "1 / 10"
        If Valeur >= 0.2 Then ComboBox1.Text = "1 / 5"
        If Valeur >= 0.5 Then ComboBox1.Text = "1 / 2"
        If Valeur >= 0.99 Then ComboBox1.Text = "1 / 1"
        If Valeur >= 2 Then ComboBox1.Text = "2"
        If Valeur >= 5 Then ComboBox1.Text = "5"
        If Valeur >= 10 Then ComboBox1.Text = "10"
    End Sub
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Only an exact match on one of these texts changes Echelle; any other text keeps the
        ' previous value.
        If ComboBox1.Text = "1 / 10000" Then Echelle = 0.0001
        If ComboBox1.Text = "1 / 5000" Then Echelle = 0.0002
        If ComboBox1.Text = "1 / 2000" Then Echelle = 0.0005
        If ComboBox1.Text = "1 / 1000" Then Echelle = 0.001
        If ComboBox1.Text = "1 / 500" Then Echelle = 0.002
        If ComboBox1.Text = "1 / 200" Then Echelle = 0.005
        If ComboBox1.Text = "1 / 100" Then Echelle = 0.01
        If ComboBox1.Text = "1 / 50" Then Echelle = 0.02
        If ComboBox1.Text = "1 / 20" Then Echelle = 0.05
        If ComboBox1.Text = "1 / 10" Then Echelle = 0.1
        If ComboBox1.Text = "1 / 5" Then Echelle = 0.2
        If ComboBox1.Text = "1 / 2" Then Echelle = 0.5
        If ComboBox1.Text = "1 / 1" Then Echelle = 1
        If ComboBox1.Text = "2" Then Echelle = 2
        If ComboBox1.Text = "5" Then Echelle = 5
        If ComboBox1.Text = "10" Then Echelle = 10
    End Sub

    Private Sub EditeurEchelle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up in the ChmPath folder and opened on its keyword index; Aide
        ' sets the keyword for this form.
        HelpProvider1.HelpNamespace() = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)
    End Sub
    Sub Aide(ByVal Cléf As String)
        HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' Only one input is enabled at a time, and focus moves to the one that is enabled.
        If RadioButton2.Checked Then
            TextBox1.Enabled = True
            TextBox1.Focus()
            ComboBox1.Enabled = False
        Else
            TextBox1.Enabled = False
            ComboBox1.Enabled = True
            ComboBox1.Focus()
        End If
    End Sub

    Private Sub BoutonValider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonValider.Click
        ' Typed text is used only in text mode; in list mode Echelle was already updated on
        ' selection.
        If TextBox1.Enabled = True Then
            If InStr(TextBox1.Text, "/") Then
                ' The text is split at the first "/": "1/250" gives 1 and 250, so Echelle becomes
                ' 0.004.
                Dim Dividende As Double = Numcara(Strings.Left(TextBox1.Text, InStr(TextBox1.Text, "/") - 1))
                Dim Diviseur As Double = Numcara(Strings.Right(TextBox1.Text, Len(TextBox1.Text) - InStr(TextBox1.Text, "/")))
                ' The product is tested as a Boolean, so a zero dividend or divisor leaves Echelle
                ' unchanged.
                If Dividende * Diviseur Then Echelle = Dividende / Diviseur
            Else
                ' A value that converts to zero is ignored.
                If Numcara(TextBox1.Text) Then Echelle = Numcara(TextBox1.Text)
            End If
        End If
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Enter validates the typed value just as the button does.
        If e.KeyCode = Keys.Enter Then BoutonValider.PerformClick()
    End Sub
End Class
