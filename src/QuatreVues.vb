' Declares the fields of a Windows Forms window: four Vue controls, one tooltip, several context
' menus with their menu items, and private fields that hold mouse-position and construction state
' between events. Every control and menu field is declared WithEvents, so any method with a
' matching Handles clause is connected to that object's events. Option Strict Off allows late
' binding and implicit narrowing conversions throughout the class, so type mismatches show up at
' run time rather than at compile time.
Option Strict Off
Option Explicit On
Partial Public Class QuatreVues
	Inherits System.Windows.Forms.Form
	
#Region " Windows Form Designer generated code "

	''' <summary>
	''' The Vue fields are Friend as well as WithEvents, so other code in the same assembly can read
	''' them or swap them out. Assigning a different instance moves any Handles-based event wiring
	''' to that new object.
	''' </summary>
	Friend WithEvents VueF As Vue
	Friend WithEvents VueG As Vue
	Friend WithEvents VueD As Vue
	Friend WithEvents VueP As Vue

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' The menus use the older ContextMenu and MenuItem types rather than ContextMenuStrip. A menu
	''' item therefore raises Click as a MenuItem, and it can hold child MenuItems in its MenuItems
	''' collection.
	''' </summary>
	Friend WithEvents MenuPoint As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuPointMilieu As System.Windows.Forms.MenuItem
	Friend WithEvents MnuPointCentre As System.Windows.Forms.MenuItem
	Friend WithEvents MnuPointExtrémité As System.Windows.Forms.MenuItem
	Friend WithEvents MnuPointIntersection As System.Windows.Forms.MenuItem
	Friend WithEvents MnuPointDansPlan As System.Windows.Forms.MenuItem
	Friend WithEvents MenuCourbe As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuCourbeBézier As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbeLieu As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbeIsoU As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbeIsoV As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbeIntersection As System.Windows.Forms.MenuItem
	Friend WithEvents MenuSurface As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuSurfaceBézier As System.Windows.Forms.MenuItem
	Friend WithEvents MnuSurfaceLieux As System.Windows.Forms.MenuItem
	Friend WithEvents MenuDroite As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuCréationDroite2Points As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCréationDroiteParallèle As System.Windows.Forms.MenuItem
	Friend WithEvents mnuCréationDroitePerpendiculaire As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCréationDroiteTangente As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEffacer As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuEffacerTousTypes As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerPoints As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerDroites As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerCercles As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerCourbes As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerSurfaces As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEffacerPlans As System.Windows.Forms.MenuItem
	Friend WithEvents MenuCercle As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuCréationCercleAxeRayon As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCréationCercle3Points As System.Windows.Forms.MenuItem
	Friend WithEvents MnuSurfaceTuyau As System.Windows.Forms.MenuItem
	Friend WithEvents MnuSurfaceMoulure As System.Windows.Forms.MenuItem
	Friend WithEvents MenuModifCercle As System.Windows.Forms.ContextMenu
	Friend WithEvents MnuModifCercleCentre As System.Windows.Forms.MenuItem
	Friend WithEvents MnuAffichageSupprimer As System.Windows.Forms.MenuItem
	Friend WithEvents SéparateurAffichage As System.Windows.Forms.MenuItem
	Friend WithEvents MnuAffichageInfoBulle As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDep As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepTranslation As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepRotation As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepSymétrie As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepBalancement As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepHomothétie As System.Windows.Forms.MenuItem
	Friend WithEvents SéparateurDep As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepSuite As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepActiver As System.Windows.Forms.MenuItem
	Friend WithEvents SéparateurCopie As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepCopie As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepInverse As System.Windows.Forms.MenuItem
	Friend WithEvents MnuEditer As System.Windows.Forms.MenuItem
	Friend WithEvents MnuFichier As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCopier As System.Windows.Forms.MenuItem
	Friend WithEvents MnuColler As System.Windows.Forms.MenuItem
	Friend WithEvents DeusièmeSéparateur As System.Windows.Forms.MenuItem
	Friend WithEvents MnuAffichageInitialiser As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbeContour As System.Windows.Forms.MenuItem
	Friend WithEvents MnuCourbesGénératrices As System.Windows.Forms.MenuItem
	Friend WithEvents MnuAffichageRecadrer As System.Windows.Forms.MenuItem
	Friend WithEvents MenuEdit As System.Windows.Forms.MenuItem
	Friend WithEvents MnuDepAffinité As System.Windows.Forms.MenuItem
	Friend WithEvents MnuAffichageAutomatique As System.Windows.Forms.MenuItem
#End Region
	''' <summary>
	''' Rep is an Integer field, so it keeps its value between mouse events and reads 0 until first
	''' assigned.
	''' </summary>
	Private Rep As Integer ' position actuelle du bouton de souris, Rep de repère
	''' <summary>
	''' A form-level field is needed here because the starting position must still be available in
	''' later mouse events, after the event that recorded it has returned.
	''' </summary>
	Private Où As Coordonnées 'position initiale du bouton de souris
	''' <summary>
	''' Collection here is the Visual Basic Collection type, which is indexed from 1 rather than 0.
	''' This field and the other Collection fields stay Nothing until an instance is assigned, so
	''' reading or adding to one before then throws NullReferenceException.
	''' </summary>
	Private Sauf As Collection 'Collection d'entités interdites lors de création de points
	Private Dans As Collection
	Private Effacés As Collection 'Collection d'entités effacées (relatives à un dessin)
	''' <summary>
	''' Iédit is 0 until first assigned, and that 0 is indistinguishable from a deliberately stored
	''' 0.
	''' </summary>
	Private Iédit As Integer 'Pour pointer les objets copiés contenus dans Microsystème. Clipboard
	Private Construction As Collection 'Contient les entités font l'objet de la construction en cours
	''' <summary>
	''' Shift is the only Public state field, so code outside the form can change it at any time.
	''' </summary>
	Public Shift As Boolean 'Calque avec ou sans valeurs actuelles
	''' <summary>
	''' LignRapL stays Nothing until a Rappel is assigned to it.
	''' </summary>
	Private LignRapL As Rappel 'Dernière ligne rappelée
End Class
