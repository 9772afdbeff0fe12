Partial Public Class QuatreVues
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' The collections are created before InitializeComponent, so none of them is Nothing while
        ' the designer code runs and raises events.
        Sauf = New Collection()
        Dans = New Collection()
        Effacés = New Collection()
        Construction = New Collection()
        LignRapL = Nothing
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing when the designer added no component that needs disposal,
            ' so it is checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Dispose is always called, even when disposing is False, so the form's own
        ' resources are released on both paths.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Under Mono a form's Refresh does not repaint the picture box inside each Vue, so every view
    ''' is refreshed here as well.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        For Each Ct As Control In Me.Controls
            If TypeOf Ct Is Vue Then Ct.Refresh()
        Next
    End Sub

End Class
