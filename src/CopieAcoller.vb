''' <summary>
''' The elements picked by Editer > Copier, in pick order, put on the clipboard under the format
''' name "CopieAcoller" and read back by Coller. Indexed from 1 to Taille.
''' </summary>
<Serializable()> Public Class CopieAcoller
    ''' <summary>
    ''' The project the copy was made in; Coller refuses a paste into a project of the same name.
    ''' </summary>
    Public Créateur As String
    Private Eléments As New ArrayList

    Public Sub New()
        If Not Fmère Is Nothing Then Créateur = Fmère.Racine
    End Sub

    ''' <summary>
    ''' Each assignment appends one element.
    ''' </summary>
    Public WriteOnly Property Sélectionné() As Object
        Set(ByVal Valeur As Object)
            Eléments.Add(Valeur)
        End Set
    End Property

    Public ReadOnly Property Taille() As Integer
        Get
            Return Eléments.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
        Get
            Return Eléments(Index - 1)
        End Get
    End Property
End Class
