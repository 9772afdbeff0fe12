' Lets the user edit a working copy of the drawing space bounds, the length unit and the display
' colours, and applies them to the shared globals only when the validate button is clicked. On
' load, the copy is refreshed from Espace and Unité, the six boxes show each bound divided by the
' unit factor, and each colour square's BackColor takes the matching global colour. Typing in a
' box stores the parsed number times the factor. Changing the unit only changes the divisor and
' rewrites the boxes, so the stored bounds keep their values. The default-colour button is the one
' handler that also writes two globals directly.
Option Strict Off
Option Explicit On
Imports System

Public Class FeuilleOptions
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Working bounds are kept in the scale where the factor is 1 (the Millimètre choice). They are
    ''' seeded here at construction and seeded again in Load. Validate copies them into Espace.
    ''' </summary>
    Dim OptionXmini As Double = Espace.Xmini
    Dim OptionXmaxi As Double = Espace.Xmaxi
    Dim OptionYmini As Double = Espace.Ymini
    Dim OptionYmaxi As Double = Espace.Ymaxi
    Dim OptionZmini As Double = Espace.Zmini
    Dim OptionZmaxi As Double = Espace.Zmaxi
    ''' <summary>
    ''' Conversion factor between stored and displayed bounds. A box shows stored / factor, and
    ''' typed input is stored as input × factor. Example: stored Xmaxi 2500 with factor 1000
    ''' displays 2.5.
    ''' </summary>
    Dim OptionUnité As Double = Unité
    Private Sub BoutonValider_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BoutonValider.Click
        ' Espace and Unité must be assigned before the view is re-framed below, so that Cadrage
        ' works from the new bounds.
        Espace = New StructureEspace(OptionXmini, OptionXmaxi, OptionYmini, OptionYmaxi, OptionZmini, OptionZmaxi)
        Unité = OptionUnité
        ' Colours are only read from the squares here. Picking a colour in the dialog changes
        ' nothing globally until this point.
        CouleurCourbeBézier = CarréCouleurCourbeBézier.BackColor
        CouleurPapier = CarréCouleurFond.BackColor
        CouleurLigneRappel = CarréCouleurLignesRappel.BackColor
        CouleurPoints = CarréCouleurPoint.BackColor
        CouleurRéférentiels = CarréCouleurRéférentiel.BackColor
        CouleurContourCarreau = CarréCouleurContour.BackColor
        CouleurIsoCarreau = CarréCouleurSurface.BackColor
        CouleurCourbeLT = CarréCouleurCourbeLT.BackColor
        CouleurIsoSurfaceLT = CarréCouleurSurfaceLT.BackColor
        CouleurContourLT = CarréCouleurContourSurfaceLT.BackColor
        CouleurDroites = CarréCouleurDroite.BackColor
        CouleurCercle = CarréCouleurCercle.BackColor
        CouleurPlan = CarréCouleurPlan.BackColor
        CouleurEffacé = CarréCouleurEffacé.BackColor
        ' Only the checkbox state is carried over. Nothing else on the form reads it.
        OptionChargementInitialAutomatique = Automatique.Checked
        ' In a single-line If, both statements after Then are conditional. When no four-view
        ' window exists, neither Cadrage nor Refresh runs.
        If Vues4 IsNot Nothing Then Vues4.Cadrage() : Vues4.Refresh()
        Me.Close()
    End Sub
    Private Sub BoutonAnnuler_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BoutonAnnuler.Click
        ' Closing without copying anything discards the working bounds, the factor and every
        ' square colour picked in this session.
        Me.Close()
    End Sub
    ''' <summary>
    ''' All squares share ColorDialog1, so each handler first seeds it with its own square's colour.
    ''' Without this, the dialog would open on the last colour chosen for another square. The dialog
    ''' result is not checked. Because the dialog was seeded, cancelling it writes the same colour
    ''' back.
    ''' </summary>
    Private Sub CarréCouleurFond_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurFond.Click
        ColorDialog1.Color = CarréCouleurFond.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurFond.BackColor = ColorDialog1.Color
    End Sub
    ''' <summary>
    ''' Same seed, show and copy-back steps as the background square, applied to the referential
    ''' colour square.
    ''' </summary>
    Private Sub CarréCouleurRéférentiel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurRéférentiel.Click
        ColorDialog1.Color = CarréCouleurRéférentiel.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurRéférentiel.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurLignesRappel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurLignesRappel.Click
        ColorDialog1.Color = CarréCouleurLignesRappel.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurLignesRappel.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurPoint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurPoint.Click
        ColorDialog1.Color = CarréCouleurPoint.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurPoint.BackColor = ColorDialog1.Color
    End Sub
    ''' <summary>
    ''' Same pattern for the Bézier curve square. Validate later copies it to CouleurCourbeBézier.
    ''' </summary>
    Private Sub CarréCouleurCourbeBézier_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurCourbeBézier.Click
        ColorDialog1.Color = CarréCouleurCourbeBézier.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurCourbeBézier.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurSurface_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurSurface.Click
        ColorDialog1.Color = CarréCouleurSurface.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurSurface.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurContour_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurContour.Click
        ColorDialog1.Color = CarréCouleurContour.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurContour.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurCourbeLT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurCourbeLT.Click
        ColorDialog1.Color = CarréCouleurCourbeLT.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurCourbeLT.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurSurfaceLT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurSurfaceLT.Click
        ColorDialog1.Color = CarréCouleurSurfaceLT.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurSurfaceLT.BackColor = ColorDialog1.Color
    End Sub
    ''' <summary>
    ''' Same pattern. This square is the one validate copies to CouleurContourLT.
    ''' </summary>
    Private Sub CarréCouleurContourSurfaceLT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurContourSurfaceLT.Click
        ColorDialog1.Color = CarréCouleurContourSurfaceLT.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurContourSurfaceLT.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurDroite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurDroite.Click
        ColorDialog1.Color = CarréCouleurDroite.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurDroite.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurCercle_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurCercle.Click
        ColorDialog1.Color = CarréCouleurCercle.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurCercle.BackColor = ColorDialog1.Color
    End Sub
    Private Sub CarréCouleurPlan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurPlan.Click
        ColorDialog1.Color = CarréCouleurPlan.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurPlan.BackColor = ColorDialog1.Color
    End Sub
    ''' <summary>
    ''' Same pattern for the last square, copied to CouleurEffacé on validate.
    ''' </summary>
    Private Sub CarréCouleurEffacé_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CarréCouleurEffacé.Click
        ColorDialog1.Color = CarréCouleurEffacé.BackColor
        ColorDialog1.ShowDialog(Me)
        CarréCouleurEffacé.BackColor = ColorDialog1.Color
    End Sub
    Private Sub FeuilleOptions_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Points the form's F1 help at the keyword "Options" in the help file found under ChmPath.
        HelpProvider1.HelpNamespace = ChmPath & "\Micosysteme.chm" : HelpProvider1.SetHelpNavigator(Me, HelpNavigator.KeywordIndex) : HelpProvider1.SetHelpKeyword(Me, "Options")
        ' Reloads the working copy from the globals. Field initialisers ran at construction, and
        ' this brings the form to the current values when it is shown.
        OptionXmini = Espace.Xmini : OptionXmaxi = Espace.Xmaxi : OptionYmini = Espace.Ymini : OptionYmaxi = Espace.Ymaxi : OptionZmini = Espace.Zmini : OptionZmaxi = Espace.Zmaxi
        OptionUnité = Unité
        ' Each box shows a bound divided by the factor, formatted by Caranum with pattern 0.###.
        ' Example: Ymini −500 with factor 10 shows −50. Setting Text from code leaves Modified
        ' false, so the box handlers ignore these writes.
        TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
        ' Only factors 1, 10, 100 and 1000 tick a radio button here. Any other factor leaves these
        ' four as the designer set them. Ticking one raises its CheckedChanged handler, which
        ' rewrites the boxes with the same factor.
        If OptionUnité = 1 Then Millimètre.Checked = True
        If OptionUnité = 10 Then Centimètre.Checked = True
        If OptionUnité = 100 Then Décimètre.Checked = True
        If OptionUnité = 1000 Then Mètre.Checked = True
        CarréCouleurCourbeBézier.BackColor = CouleurCourbeBézier
        CarréCouleurFond.BackColor = CouleurPapier
        CarréCouleurLignesRappel.BackColor = CouleurLigneRappel
        CarréCouleurPoint.BackColor = CouleurPoints
        CarréCouleurRéférentiel.BackColor = CouleurRéférentiels
        CarréCouleurContour.BackColor = CouleurContourCarreau
        CarréCouleurSurface.BackColor = CouleurIsoCarreau
        CarréCouleurCourbeLT.BackColor = CouleurCourbeLT
        CarréCouleurSurfaceLT.BackColor = CouleurIsoSurfaceLT
        CarréCouleurContourSurfaceLT.BackColor = CouleurContourLT
        CarréCouleurDroite.BackColor = CouleurDroites
        CarréCouleurCercle.BackColor = CouleurCercle
        CarréCouleurPlan.BackColor = CouleurPlan
        CarréCouleurEffacé.BackColor = CouleurEffacé
        Automatique.Checked = OptionChargementInitialAutomatique
        ' With no MDI child open, the method returns before the tab check and TabPage4 stays.
        If Fmère.MdiChildren.Length = 0 Then Exit Sub
        ' The active child is identified by its full type name as a string. For any other child
        ' type, TabPage4 is removed from the tab control.
        If Fmère.ActiveMdiChild.GetType.ToString <> "Vallevo.QuatreVues" Then
            TabControl1.TabPages.Remove(TabPage4)
            Exit Sub
        End If
    End Sub
    Private Sub TextBox1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox1.TextChanged
        ' Modified is false when Text was set from code, for example by the unit handlers or Load.
        ' This stops those rewrites from feeding back into the stored bound.
        If TextBox1.Modified = False Then Exit Sub
        Dim LU As String = TextBox1.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        ' The first "." is turned into the current culture's decimal separator before IsNumeric and
        ' CType parse the text.
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        ' Text that does not parse, such as a lone minus sign typed on the way to a number, leaves
        ' the previous stored bound untouched. Example: "2.5" in a comma-decimal culture becomes
        ' "2,5", and with factor 10 it stores 25.
        If Not IsNumeric(LU) Then Exit Sub
        OptionXmini = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub TextBox2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox2.TextChanged
        ' Same parsing as TextBox1, storing into OptionXmaxi.
        If TextBox2.Modified = False Then Exit Sub
        Dim LU As String = TextBox2.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        If Not IsNumeric(LU) Then Exit Sub
        OptionXmaxi = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub TextBox3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox3.TextChanged
        ' Same parsing as TextBox1, storing into OptionYmini.
        If TextBox3.Modified = False Then Exit Sub
        Dim LU As String = TextBox3.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        If Not IsNumeric(LU) Then Exit Sub
        OptionYmini = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub TextBox4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox4.TextChanged
        ' Same parsing as TextBox1, storing into OptionYmaxi.
        If TextBox4.Modified = False Then Exit Sub
        Dim LU As String = TextBox4.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        If Not IsNumeric(LU) Then Exit Sub
        OptionYmaxi = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub TextBox5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox5.TextChanged
        ' Same parsing as TextBox1, storing into OptionZmini.
        If TextBox5.Modified = False Then Exit Sub
        Dim LU As String = TextBox5.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        If Not IsNumeric(LU) Then Exit Sub
        OptionZmini = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub TextBox6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextBox6.TextChanged
        ' Same parsing as TextBox1, storing into OptionZmaxi.
        If TextBox6.Modified = False Then Exit Sub
        Dim LU As String = TextBox6.Text()
        Dim PosOp As Integer = InStr(LU, ".") : If LU = "&" Then Exit Sub
        If PosOp > 0 Then LU = Microsoft.VisualBasic.Left(LU, PosOp - 1) & System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & Microsoft.VisualBasic.Right(LU, LU.Length - PosOp)
        If Not IsNumeric(LU) Then Exit Sub
        OptionZmaxi = CType(LU, Double) * OptionUnité
    End Sub
    Private Sub Mètre_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mètre.CheckedChanged
        ' This handler runs both when Mètre is ticked and when it is unticked. On untick, the
        ' factor is left alone and the boxes are simply rewritten. Stored bounds never change
        ' here. Example: stored 2500 is shown as 2.5 after ticking.
        If Mètre.Checked Then OptionUnité = 1000
        TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
    End Sub
    Private Sub Décimètre_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Décimètre.CheckedChanged
        ' Factor 100. Example: stored 2500 now shows 25. As with Mètre, the untick path only
        ' rewrites the boxes.
        If Décimètre.Checked Then OptionUnité = 100
        TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
    End Sub
    Private Sub Centimètre_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Centimètre.CheckedChanged
        ' Factor 10. Example: stored 2500 now shows 250.
        If Centimètre.Checked Then OptionUnité = 10
        TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
    End Sub
    Private Sub Millimètre_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Millimètre.CheckedChanged
        ' Factor 1, so the boxes show the stored values unchanged.
        If Millimètre.Checked Then OptionUnité = 1
        TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
    End Sub
    Private Sub UnitéAutre_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UnitéAutre.CheckedChanged
        ' In this single-line If…Else, every colon-separated statement after Then belongs to the
        ' ticked branch. The Else branch only disables mmUnité. A zero or unparsed factor from
        ' mmUnité keeps the current factor, which avoids dividing the bounds by zero.
        If UnitéAutre.Checked Then mmUnité.Enabled = True : OptionUnité = If(Numcara(mmUnité.Text) <> 0, Numcara(mmUnité.Text), OptionUnité) : TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###") Else mmUnité.Enabled = False
    End Sub
    Private Sub mmUnité_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mmUnité.TextChanged
        ' Ignores text written from code and any value that Numcara turns into 0. The factor
        ' therefore never becomes 0, and the divisions below stay finite.
        If mmUnité.Modified = False OrElse Numcara(mmUnité.Text) = 0 Then Exit Sub
        ' Only the divisor changes. The stored bounds stay as they were, so typing a new factor
        ' re-scales the display but not the space.
        OptionUnité = Numcara(mmUnité.Text) : TextBox1.Text = Caranum(OptionXmini / OptionUnité, "0.###") : TextBox2.Text = Caranum(OptionXmaxi / OptionUnité, "0.###") : TextBox3.Text = Caranum(OptionYmini / OptionUnité, "0.###") : TextBox4.Text = Caranum(OptionYmaxi / OptionUnité, "0.###") : TextBox5.Text = Caranum(OptionZmini / OptionUnité, "0.###") : TextBox6.Text = Caranum(OptionZmaxi / OptionUnité, "0.###")
    End Sub
    Private Sub BoutonCouleurDéfaut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BoutonCouleurDéfaut.Click
        ' The squares are only reset here and still need validate to reach the globals.
        ' CouleurTangente and CouleurParDéfaut, however, are assigned to the globals directly, so
        ' they stay changed even if the form is then cancelled.
        CarréCouleurRéférentiel.BackColor = Color.Blue : CarréCouleurLignesRappel.BackColor = Color.FromArgb(200, 200, 255) : CarréCouleurPoint.BackColor = Color.Gray : CarréCouleurDroite.BackColor = Color.FromArgb(0, 180, 0) : CarréCouleurFond.BackColor = Color.White : CarréCouleurCourbeBézier.BackColor = Color.FromArgb(215, 128, 0) : CarréCouleurContour.BackColor = Color.FromArgb(215, 128, 0) : CarréCouleurSurface.BackColor = Color.FromArgb(255, 220, 185) : CarréCouleurCourbeLT.BackColor = Color.FromArgb(128, 128, 255) : CouleurTangente = Color.Red : CarréCouleurSurfaceLT.BackColor = Color.FromArgb(204, 230, 255) : CarréCouleurContourSurfaceLT.BackColor = Color.FromArgb(128, 128, 192) : CarréCouleurCercle.BackColor = Color.FromArgb(255, 0, 255) : CarréCouleurPlan.BackColor = Color.FromArgb(255, 215, 0) : CarréCouleurEffacé.BackColor = Color.FromArgb(200, 200, 200) : CouleurParDéfaut = Color.Black : Me.Refresh()
    End Sub
End Class
