Option Strict Off
Option Explicit On 
Imports System.Math
Imports ModuleGéométrie
Partial Public Class Planche
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' An IContainer keeps the components added to it, and disposing the container disposes each of
    ''' them. The field starts as Nothing, so any code that disposes through it must check for
    ''' Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handlers bind to these controls with Handles clauses; a Handles clause on a
    ''' field without WithEvents will not compile. Assigning a new instance to one of these fields
    ''' moves its handlers to the new object.
    ''' </summary>
    Friend WithEvents Dessin1 As Vallevo.Dessin
    ''' <summary>
    ''' A ToolBarButton raises no Click event of its own; presses arrive through the ToolBar's
    ''' ButtonClick event, which passes the button pressed.
    ''' </summary>
    Friend WithEvents BoutonPoint As System.Windows.Forms.ToolBarButton
    Friend WithEvents BoutonDroite As System.Windows.Forms.ToolBarButton
    Friend WithEvents BoutonCercle As System.Windows.Forms.ToolBarButton
    Friend WithEvents BoutonCourbe As System.Windows.Forms.ToolBarButton
    Friend WithEvents BoutonCote As System.Windows.Forms.ToolBarButton
    Friend WithEvents BoutonTexte As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' The ToolBar raises ButtonClick with e.Button set to the pressed ToolBarButton. One handler
    ''' can therefore tell BoutonPoint, BoutonDroite, BoutonCercle, BoutonCourbe, BoutonCote,
    ''' BoutonTexte, BoutonZone and BoutonSymbole apart by comparing e.Button with each field. A
    ''' button whose Style is DropDownButton can also carry a menu in its DropDownMenu property.
    ''' </summary>
    Friend WithEvents BarreOutils As System.Windows.Forms.ToolBar
    ''' <summary>
    ''' A MainMenu is shown only after it is assigned to the form's Menu property. Its top-level
    ''' MenuItems, and their children through each item's own MenuItems collection, make up the menu
    ''' bar.
    ''' </summary>
    Friend WithEvents MenuPrincipal As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' A ContextMenu appears when the user right-clicks a control whose ContextMenu property holds
    ''' it. It also appears when Show is called with a control and a point given in that control's
    ''' client coordinates.
    ''' </summary>
    Friend WithEvents MenuDroite As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' A MenuItem raises Click when chosen but never changes its own Checked state, so any item
    ''' that acts as an on/off switch must set Checked in its handler.
    ''' </summary>
    Friend WithEvents MnuDroite2Points As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteVerticale As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteHorizontale As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteOblique As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteParallèle As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroitePerpendiculaire As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteBissectrice As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteMédiatrice As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDroiteTangente As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ToolTip shows text set per control with SetToolTip. ToolBarButtons are not controls: they
    ''' take their tips from their own ToolTipText instead, shown only while the ToolBar's
    ''' ShowToolTips is True.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' A HelpProvider attaches a help string, or a help file and keyword, to individual controls
    ''' through its Set methods. It shows that help when F1 is pressed while the control has focus.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MenuCercle As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuCercleCentrePoint As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCercleCentreRayon As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCercleConcentrique As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCercle3Points As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCercleTangent3droites As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeMiCô As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeBézier As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeParallèle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuCourbe As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuCotes As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuCoteVerticale As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCoteHorizontale As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCoteOblique As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCoteTexte As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCotePolice As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCoteDécimales As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Cancelling the dialog leaves Font at its previous value, so the DialogResult, not the Font,
    ''' tells whether the user chose one.
    ''' </summary>
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents MnuCoteComplément As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTexte As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuTextePolice As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteMajuscules As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCoteCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPoint As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuPointPointage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCercleTangent As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu raises Popup just before it is displayed, which is the place to enable,
    ''' disable or check its items. During that event SourceControl gives the control the menu was
    ''' opened over.
    ''' </summary>
    Friend WithEvents MenuSélectionner As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuAffichageCadrillage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteAlignement As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' RadioCheck only draws the check mark as a dot and does not clear the other items. Choosing
    ''' one of MnuTexteAlignGauche, MnuTexteAlignCentré and MnuTexteAlignDroite therefore means
    ''' setting its Checked to True and the other two to False.
    ''' </summary>
    Friend WithEvents MnuTexteAlignGauche As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteAlignCentré As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteAlignDroite As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerTousTypes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerPoints As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerDroites As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerCercles As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerCourbes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerCotes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerTextes As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A control holds one ContextMenu at a time. Switching between menus such as MenuModifDroite,
    ''' MenuModifCercle and MenuModifCourbeBézier means reassigning that property or calling Show on
    ''' the menu wanted.
    ''' </summary>
    Friend WithEvents MenuModifDroite As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuModifDroiteOrigine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifDroiteExtrémité As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifDroiteSens As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifDroiteLongueur As System.Windows.Forms.MenuItem
    Friend WithEvents MenuModifCercle As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuModifCercleCentre As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMidifCercleRayon As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleOrigine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleExtrémité As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleSens As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleFermé As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleComplément As System.Windows.Forms.MenuItem
    Friend WithEvents MenuModifCourbeMiCô As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuModifMiCôChanger As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifMiCôInverser As System.Windows.Forms.MenuItem
    Friend WithEvents MenuModifCourbeBézier As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuModifBézierRemplacer As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifBézierSens As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem with child items raises Popup just before its submenu opens, so children such as
    ''' MnuCopier and MnuColler can be enabled or disabled at that point, before the user sees them.
    ''' </summary>
    Friend WithEvents MnuEditer As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCopier As System.Windows.Forms.MenuItem
    Friend WithEvents MnuColler As System.Windows.Forms.MenuItem
    Friend WithEvents HV As System.Windows.Forms.Label
    Friend WithEvents MnuHachures As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSortieImprimante As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSortieBitmap As System.Windows.Forms.MenuItem
    Friend WithEvents MenuQuadrillage As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuDésactverQuadrillage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPasDuQuadrillage As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Cancelling the dialog leaves Color at its previous value, so the DialogResult must be
    ''' checked before the colour is used.
    ''' </summary>
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents MnuCouleurQuadrillage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheMarge As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The order of buttons on BarreOutils follows the order in which they are added to its Buttons
    ''' collection, not the order of these declarations.
    ''' </summary>
    Friend WithEvents BoutonZone As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuZone As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuZoneCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerZone As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Checked is a plain flag, so marking this item leaves MnuZoneTransparent as it was. When the
    ''' two are offered as a choice, code must set one and clear the other.
    ''' </summary>
    Friend WithEvents MnuZoneOpaque As System.Windows.Forms.MenuItem
    Friend WithEvents MnuZoneTransparent As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem whose Text is a single hyphen is drawn as a separator line and cannot be chosen,
    ''' so the user never raises its Click from the menu.
    ''' </summary>
    Friend WithEvents Séparateur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuZoneDessus As System.Windows.Forms.MenuItem
    Friend WithEvents MnuZoneDessous As System.Windows.Forms.MenuItem
    Friend WithEvents BoutonSymbole As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuSymbole As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuSymboleCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSymboleHorizontal As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSymboleVertical As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSymboleSens As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSélectionnerSymbole As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexteChaine As System.Windows.Forms.MenuItem
    Friend WithEvents SéparSymbole As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexte1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexte2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexte3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTexte4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointCentreGravité As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Setting Value below Minimum or above Maximum throws ArgumentOutOfRangeException, so any
    ''' computed progress must be clamped to that range first.
    ''' </summary>
    Friend WithEvents Progression As System.Windows.Forms.ProgressBar
    Friend WithEvents MnuCoteFlèches As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifDroiteCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifCercleCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifMicoCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFigure As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAssemblerFigure As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifierFigure As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEclaterFigure As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFusionnerFigures As System.Windows.Forms.MenuItem
    Friend WithEvents MnuFichier As System.Windows.Forms.MenuItem
    Friend WithEvents SéparateurEditer As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEditerPropriétés As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Unlike the ContextMenu fields whose names also begin with Menu, this one is a MenuItem. It
    ''' must sit inside a MainMenu or ContextMenu to appear and has no Show method of its own.
    ''' </summary>
    Friend WithEvents MenuTest As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementAffinité As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSortieSVG As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointsSurCourbe As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeVoirRéseau As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeVoirLieu As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuCourbeVoirTangentes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuConvertirEnMiCô As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifBézierCouleur As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The % suffix makes Rep and Iédit Integer fields that start at 0. A Collection is indexed
    ''' from 1, so 0 is never a valid index into one.
    ''' </summary>
    Dim Rep%
    Dim Iédit%
    ''' <summary>
    ''' The # suffix makes Près a Double that starts at 0.
    ''' </summary>
    Dim Près#
    ''' <summary>
    ''' The $ suffix makes Chaine a String field that starts as Nothing.
    ''' </summary>
    Dim Chaine$
    Dim D1 As Droite
    Dim D2 As Droite
    Dim D3 As Droite
End Class
