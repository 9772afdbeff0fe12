''' <summary>
''' A dialog for editing one line of text, with buttons that insert two special characters and three
''' options that reshape the text on confirmation. The load handler sets up keyword-index help and
''' the button captions. Validation rewrites TextBox1, then closes with DialogResult OK, while
''' Cancel closes with DialogResult Cancel.
''' </summary>
Public Class EditeurTexteCote

    Private Sub EditeurTexteCote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Initialisation du projet d'aide
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex)

        ' Captions use the same character codes the click handlers insert.
        BoutonPhi.Text = Chr(&HD8s)
        BoutonPLusMoins.Text = Chr(&HB1s)

    End Sub

    Private Sub BoutonPhi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonPhi.Click
        ' This character is prepended, while the other button appends its character.
        TextBox1.Text = Chr(&HD8s) + " " + TextBox1.Text
        TextBox1.Focus()
        TextBox1.SelectionStart = TextBox1.Text.Length()
    End Sub

    Private Sub BoutonPLusMoins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonPLusMoins.Click
        TextBox1.Text = TextBox1.Text + " " + Chr(&HB1s)
        TextBox1.Focus()
        TextBox1.SelectionStart = TextBox1.Text.Length()
    End Sub

    Private Sub BoutonAnnuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BoutonValider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonValider.Click

        ' Any typed parenthesis forces the bracketed form. Stripping all parentheses first leaves
        ' exactly one pair, so "(12)" becomes "( 12 )".
        If InStr(TextBox1.Text, "(") > 0 Or InStr(TextBox1.Text, ")") > 0 Then
            OptionPourInfo.Checked = True
        End If

        TextBox1.Text = TextBox1.Text.Replace("(", "")
        TextBox1.Text = TextBox1.Text.Replace(")", "")

        ' The order of these steps matters: with all three options checked, "5" becomes "= (
        ' 5absolu ) =".
        If OPtionAbsolue.Checked Then TextBox1.Text = TextBox1.Text + "absolu"
        If OptionPourInfo.Checked Then TextBox1.Text = "( " + TextBox1.Text + " )"
        If OptionSymétrique.Checked Then TextBox1.Text = "= " + TextBox1.Text + " ="

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub EditeurTexteCote_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter goes through the same handler as the button, so it applies the same rewriting.
        If e.KeyCode = Keys.Return Then BoutonValider.PerformClick()
    End Sub

End Class
