Imports System.Math
Imports System.Drawing.Printing
Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first: until it does, every WithEvents control below is Nothing
    ''' and no Handles handler is attached.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Managed parts are freed only when disposing is True; a finalizer pass skips them, since they
    ''' may already be finalized. The base call runs in both cases.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The Nothing check keeps Dispose from failing when the form holds no component
            ' container.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Variables de fonctionnement-------------------------------------------------------------------
    Public Shift As Boolean = False  'Etat de la touche shift (mouvement, dessin)
    ''' <summary>
    ''' These are VB Collections, so indexes start at 1, not 0.
    ''' </summary>
    Public Sauf As New Collection  'Pour mémoriser les éléments à éviter lors du mouvement
    Public Dans As New Collection  'Eléments recherchés dans l'aimant
    ''' <summary>
    ''' Erased elements stay here so they can be restored; anything removed from this collection can
    ''' no longer be brought back.
    ''' </summary>
    Public Effacés As New Collection  'Eléments effacés (pour pouvoir les ressusciter)
    Public Hors As New Collection  'Eléments non cliquables
    '----------------------------------------------------------------------------------------------
    Public Entités As String = "Point Droite Courbe de Bézier Courbe MiCô Cercle Cote Texte Zone Symbole"
    'Valeurs pour le menu "Outils->Texte"
    Public Alignement As Integer = 0
    ''' <summary>
    ''' Color.Empty means no colour chosen. Test it with IsEmpty, because Empty is not equal to a
    ''' colour built from the same ARGB value.
    ''' </summary>
    Public CouleurContour As Color = Color.Empty
    Public CouleurImposée As Color = Color.Empty
    Public Opacité As Integer = 85
    'Variables pour sauvegarde de géométries----------------------------------
    Public GéométrieNouvelle As New Collection  'Géométrie à charger
    Public OpenContour As New Collection  'Pour la création de contour ouvert
    '-------------------------------------------------------------------------

End Class
