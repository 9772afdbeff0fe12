''' <summary>
''' A dialog that edits the horizontal and vertical coordinates of a point, plus a depth. Values are
''' stored in ValeurHrt and ValeurVrt, and the text boxes show them divided by Unité, formatted with
''' FormatHrtVrt. Typed text is parsed back with Numcara and multiplied by Unité. Copy and paste
''' share PointCopié with other code: copying passes the point and Matrice through Replace, and
''' pasting passes PointCopié and Matrice through Déplace.
''' </summary>
Public Class EditeurHV
    Inherits System.Windows.Forms.Form
    Public Echelle As Double
    Public Matrice(,) As Double
    Public Profondeur As Double


    Private ValeurHrt As Double
    Private ValeurVrt As Double
    ''' <summary>
    ''' Shows up to two decimals, so 12.5 stays 12.5 and 3.14159 becomes 3.14; MnuEntiers switches
    ''' it to whole numbers.
    ''' </summary>
    Private FormatHrtVrt As String = "0.##"

    Public Property PositionHorizontale() As Double
        Get
            PositionHorizontale = ValeurHrt
        End Get
        Set(ByVal HORT As Double)
            ValeurHrt = HORT
            Horizontale.Text = Format(ValeurHrt / Unité, FormatHrtVrt)
        End Set
    End Property

    Public Property PositionVerticale() As Double
        Get
            PositionVerticale = ValeurVrt
        End Get
        Set(ByVal VERT As Double)
            ValeurVrt = VERT
            Verticale.Text = Format(ValeurVrt / Unité, FormatHrtVrt)
        End Set
    End Property

    Private Sub MnuEditer_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEditer.Select
        ' A copied point at the origin counts as nothing copied, so the Paste item stays disabled.
        If (PointCopié.X = 0) And (PointCopié.Y = 0) And (PointCopié.Z = 0) Then
            MnuColler.Enabled = False
        Else
            MnuColler.Enabled = True
        End If
    End Sub

    Private Sub MnuCopier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCopier.Click
        Dim Coord As Coordonnées
        Coord = New Coordonnées(ValeurHrt, ValeurVrt, Profondeur)
        ' The point goes into the shared PointCopié, so another instance of this dialog can paste
        ' it.
        PointCopié = Replace(Coord, Matrice, Nothing)
    End Sub

    Private Sub MnuColler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuColler.Click
        Dim Coord As Coordonnées
        ' Déplace takes the same Matrice as the copy, and its Z replaces Profondeur as well as
        ' both fields.
        Coord = Déplace(PointCopié, Matrice, Nothing)
        ValeurHrt = Coord.X
        ValeurVrt = Coord.Y
        Profondeur = Coord.Z
        Horizontale.Text = Format(ValeurHrt / Unité, FormatHrtVrt)
        Verticale.Text = Format(ValeurVrt / Unité, FormatHrtVrt)
        ' Clearing the point lets each copy be pasted only once.
        PointCopié = Nothing
    End Sub

    Private Sub EditeurHV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Return Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End If
    End Sub

    Private Sub Horizontale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Horizontale.TextChanged
        ' Only edits with Modified set are parsed back, so with Unité 10, typing 2.5 stores 25.
        If Horizontale.Modified = True Then
            ValeurHrt = Numcara(Horizontale.Text) * Unité
        End If
    End Sub

    Private Sub Verticale_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Verticale.TextChanged
        If Verticale.Modified = True Then
            ValeurVrt = Numcara(Verticale.Text) * Unité
        End If
    End Sub

    Private Sub MnuEntiers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEntiers.Click
        ' Redisplaying both fields right away applies the new format to the values already shown.
        FormatHrtVrt = "0."
        MnuEntiers.Enabled = False
        MnuDécimales.Enabled = True
        Horizontale.Text = Format(ValeurHrt / Unité, FormatHrtVrt)
        Verticale.Text = Format(ValeurVrt / Unité, FormatHrtVrt)
    End Sub

    Private Sub MnuDécimales_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDécimales.Click
        FormatHrtVrt = "0.##"
        MnuEntiers.Enabled = True
        MnuDécimales.Enabled = False
        Horizontale.Text = Format(ValeurHrt / Unité, FormatHrtVrt)
        Verticale.Text = Format(ValeurVrt / Unité, FormatHrtVrt)
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ' The stored values are multiplied by Echelle and shown in mm. The title rounds the
        ' reciprocal, so an Echelle of 0.01 gives "1/100".
        MsgBox("H = " & Format(ValeurHrt * Echelle, FormatHrtVrt) & " mm" & Chr(13) & _
                "V = " & Format(ValeurVrt * Echelle, FormatHrtVrt) & " mm", _
                MsgBoxStyle.Information, "ECHELLE: 1/" & Math.Round(1 / Echelle))
    End Sub

    Private Sub EditeurHV_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Initialise l'aide
        HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
        ' Help opens on the keyword index, and Aide picks the keyword.
        HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
    End Sub

    Sub Aide(ByVal Cléf As String)
        HelpProvider1.SetHelpKeyword(Me, Cléf)
    End Sub

    Private Sub MnuAide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAide.Click
        System.Windows.Forms.Help.ShowHelp(Me, ChmPath & "\Torbelia.chm", HelpNavigator.KeywordIndex, "Coordonnées horizontale et verticale")
    End Sub
End Class
