''' <summary>
''' Choice dialog whose result is read from Action after it closes: "Rappeler" by default or from
''' its button, "Supprimer" from the other button, and an empty string when Enter or Escape closes
''' it.
''' </summary>
Public Class DialogueEffacer
    Public Action As String = "Rappeler"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub DialogueEffacer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            Action = ""
            Me.Close()
        End If
    End Sub
    Public Sub AfficherInfobulle(ByVal Message As String)
        ' When InfoBulle is off, every tooltip is removed; otherwise Message is attached to the
        ' Information control.
        If Not InfoBulle Then
            ToolTip1.RemoveAll()
        Else
            ToolTip1.SetToolTip(Me.Information, Message)
            ToolTip1.Active = True
        End If
    End Sub
    Private Sub DialogueEffacer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AfficherInfobulle("RETURN ou ESCAPE pour fermer")
    End Sub
    Private Sub BoutonRappeler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonRappeler.Click
        Action = "Rappeler" : Me.Close()
    End Sub
    Private Sub BoutonSupprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BoutonSupprimer.Click
        Action = "Supprimer" : Me.Close()
    End Sub
End Class
