' Edits one 3D point in a dialog: X, Y and Z are held in internal units and shown in the three
' text boxes divided by Unité, while user typing is parsed back and multiplied by Unité. The ValX,
' valY and valZ properties let a caller load values before showing the form and read them after it
' closes with OK or Cancel. FormatXYZ sets how many decimals are displayed, copy and paste go
' through the shared PointCopié, and help comes from the help file under ChmPath.
Imports Vallevo.ModuleGéométrie
Imports Vallevo.ModuleGlobal
Public Class EditeurPoint
    Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'REMARQUE : L'appel de procédure suivant est requis par le Concepteur Windows Form
		'Ne pas enlever cet appel
		InitializeComponent()

		'Ajoutez le code d'initialisation dans InitializeComponent
	End Sub
	''' <summary>
	''' Display format only; the stored X, Y and Z keep full precision whatever it is.
	''' </summary>
	Private FormatXYZ As String = "0.##"
	Private X As Double
	Private Y As Double
	Private Z As Double

	''' <summary>
	''' Return accepts and Escape cancels, both closing the dialog so the caller can read
	''' DialogResult.
	''' </summary>
	Private Sub EditeurPoint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		If e.KeyCode = Keys.Enter Then
			Me.DialogResult = Windows.Forms.DialogResult.OK
			Me.Close()
		End If
		If e.KeyCode = Keys.Escape Then
			Me.DialogResult = Windows.Forms.DialogResult.Cancel
			Me.Close()
		End If
	End Sub
	''' <summary>
	''' When InfoBulle is off, every tooltip is removed instead of set.
	''' </summary>
	Public Sub AfficherInfobulle(ByVal Message As String)
		If InfoBulle Then
			ToolTip1.SetToolTip(Me.CaseX, Message)
			ToolTip1.SetToolTip(Me.CaseY, Message)
			ToolTip1.SetToolTip(Me.CaseZ, Message)
			ToolTip1.SetToolTip(Me.Label1, Message)
			ToolTip1.SetToolTip(Me.Label2, Message)
			ToolTip1.SetToolTip(Me.Label3, Message)
			ToolTip1.Active = True
		Else
			ToolTip1.RemoveAll()
		End If
	End Sub
	Private Sub EditeurPoint_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		AfficherInfobulle("touche RETURN = Valider" & Chr(13) & "touche ESCAPE = Fermer")
	End Sub
	Public Sub Aide(ByVal Cléf As String)
		HelpProvider1.SetHelpKeyword(Me, Cléf)
	End Sub
	Private Sub MnuEntier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEntier.Click
		FormatXYZ = "0."
		MnuEntier.Enabled = False
		MnuDécimales.Enabled = True
		' Redisplays from the stored fields, not from the boxes, so switching format back and
		' forth loses no digits.
		Me.CaseX.Text = Format(X / Unité, FormatXYZ)
		Me.CaseY.Text = Format(Y / Unité, FormatXYZ)
		Me.CaseZ.Text = Format(Z / Unité, FormatXYZ)
	End Sub

	Private Sub MnuDécimales_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDécimales.Click
		FormatXYZ = "0.##"
		MnuEntier.Enabled = True
		MnuDécimales.Enabled = False
		Me.CaseX.Text = Format(X / Unité, FormatXYZ)
		Me.CaseY.Text = Format(Y / Unité, FormatXYZ)
		Me.CaseZ.Text = Format(Z / Unité, FormatXYZ)
	End Sub

	Private Sub ValeurX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CaseX.TextChanged
		' Modified is true only after user typing, and the property setters change Text without
		' setting it, so the rounded display is not parsed back over the exact value: with Unité
		' 10, X = 1234.567 shows as 123.46 but stays 1234.567.
		If Me.CaseX.Modified Then
			X = Numcara(Me.CaseX.Text) * Unité
		End If
	End Sub

	Private Sub ValeurY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CaseY.TextChanged
		If Me.CaseY.Modified Then
			Y = Numcara(Me.CaseY.Text) * Unité
		End If
	End Sub

	Private Sub ValeurZ_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CaseZ.TextChanged
		If Me.CaseZ.Modified Then
			Z = Numcara(Me.CaseZ.Text) * Unité
		End If
	End Sub

    Public Property ValX() As Double
        Get
            Return X
        End Get
        Set(ByVal value As Double)
            ' Text is set before the field, so the exact value is the one kept.
            Me.CaseX.Text = Format(value / Unité, FormatXYZ)
            X = value
        End Set
    End Property
    Public Property valY() As Double
        Get
            Return Y
        End Get
        Set(ByVal value As Double)
            Me.CaseY.Text = Format(value / Unité, FormatXYZ)
            Y = value
        End Set
    End Property
    Public Property valZ() As Double
        Get
            Return Z
        End Get
        Set(ByVal value As Double)
            Me.CaseZ.Text = Format(value / Unité, FormatXYZ)
            Z = value
        End Set
    End Property
	Private Sub EditeurPoint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Used by F1 together with the keyword given through Aide.
		HelpProvider1.HelpNamespace = ChmPath & "\Torbelia.chm"
		HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.KeywordIndex)
	End Sub

	Private Sub MnuCopier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuCopier.Click
		PointCopié = New Coordonnées(X, Y, Z)
	End Sub

	Private Sub MnuColler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuColler.Click
		Me.ValX = PointCopié.X
		Me.valY = PointCopié.Y
		Me.valZ = PointCopié.Z
		' Paste clears the shared point, so it can be pasted only once.
		PointCopié = Nothing
	End Sub

	Private Sub MnuEdition_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEdition.Select
		' An all-zero point counts as nothing copied, so a copied origin cannot be pasted.
		If PointCopié.X = 0 And PointCopié.Y = 0 And PointCopié.Z = 0 Then
			MnuColler.Enabled = False
		Else
			MnuColler.Enabled = True
		End If
	End Sub

	Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
		Help.ShowHelp(Me, ChmPath & "\Torbelia.chm", HelpNavigator.KeywordIndex, "Aquisition de coordonnées 3D")
	End Sub
End Class
