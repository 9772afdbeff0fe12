Partial Public Class Planche
    Inherits System.Windows.Forms.Form

    Friend WithEvents MnuCréationPointCoordonnées As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointMilieu As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointCentre As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointExtrémité As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointProjection As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointIntersection As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointDansPlan As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPointSurElément As System.Windows.Forms.MenuItem
    Friend WithEvents MnuImprimer As System.Windows.Forms.MenuItem

    Friend WithEvents MnuAffichage As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageEffacer As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageRappeler As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageSupprimer As System.Windows.Forms.MenuItem
    Friend WithEvents SéparateurAfficher As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageEffacés As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichage3D As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageInfoBulle As System.Windows.Forms.MenuItem

    Friend WithEvents MnuTrait As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTraitsForts As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTraitsPointillés As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTraitsMixtes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTraitsFins As System.Windows.Forms.MenuItem

    Friend WithEvents MnuPlanche As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheFormat As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheEchelle As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheTitre As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheOrigine As System.Windows.Forms.MenuItem
    Friend WithEvents MPlancheRotation As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlancheMiroir As System.Windows.Forms.MenuItem
    Friend WithEvents SéparateurDéplacements1 As System.Windows.Forms.MenuItem
    Friend WithEvents SéparateurDéplacements2 As System.Windows.Forms.MenuItem
    Friend WithEvents SéparateurTraits As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacement As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementTranslation As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementRotation As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementSymétrie As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementHomothétie As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementInverse As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDéplacementCopie As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifier As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifierEditer As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifierSegmenter As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifierLimiter As System.Windows.Forms.MenuItem
    Friend WithEvents MnuModifierRaccorder As System.Windows.Forms.MenuItem
    Friend WithEvents MnuTraitCouleur As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAffichageCartouche As System.Windows.Forms.MenuItem

    Friend WithEvents MnuSéparateurPlanche As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPlanche3D As System.Windows.Forms.MenuItem
End Class
