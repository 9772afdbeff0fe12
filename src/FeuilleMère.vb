' Main window of a Windows Forms application, owning the menus shared by its child windows and a
' few public path fields. It also keeps an Escape that closes an open menu list from reaching a
' child window's KeyDown.
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only this container is released in Dispose; the menu fields are not disposed here one by
    ''' one.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuPrincipal As System.Windows.Forms.MainMenu
    Friend WithEvents MnuFichier As System.Windows.Forms.MenuItem
    Friend WithEvents MnuQuitter As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAide As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModEmploi As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFenêtres As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierNouveau As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierOuvrir As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierEnregistrer As System.Windows.Forms.MenuItem
    Friend WithEvents Séparateur1 As System.Windows.Forms.MenuItem
    Friend WithEvents Séparateur2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierDernier As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent5 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent6 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent7 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécent8 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFenêtreEspace3D As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFenêtreNouveauDessin2D As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichierRécents As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEffacerListe As System.Windows.Forms.MenuItem
    Friend WithEvents MenuContextuel As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuOCIA As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MnuGuide As System.Windows.Forms.MenuItem
    Friend WithEvents MnuNorme As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDidactique2D As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEnregistrerTraçabilité As System.Windows.Forms.MenuItem
    Friend WithEvents MnuOptions As System.Windows.Forms.MenuItem

    Public Fichier As String
    Public DernierChemin As String
    ''' <summary>
    ''' Racine starts as "Nouveau"; Fichier and DernierChemin start as Nothing until assigned.
    ''' </summary>
    Public Racine As String = "Nouveau"

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False when called from the finalizer, where managed objects such as
        ' components must not be touched.
        If disposing Then
            ' The container can be Nothing, so it is checked before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever disposing is, so the form's own resources are always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The menu shown for every child window belongs to this form, which holds the mouse capture
    ''' while one of its lists is open. Under Mono an Escape closes that list and then goes on to
    ''' the child's KeyDown, so it stops here.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Capture is read before the base call, which may close the list and release the capture;
        ' read afterwards it would be False and the Escape would pass through.
        Dim ListeOuverte As Boolean = Capture
        ' Or, not OrElse, so the base always runs. With a list open and Escape pressed the result
        ' is True, so the key counts as handled; for other keys the base result stands.
        Return MyBase.ProcessCmdKey(msg, keyData) Or (ListeOuverte And keyData = Keys.Escape)
    End Function

End Class
