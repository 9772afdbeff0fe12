''' <summary>
''' Under Mono a maximized child window shows a copy of the menus: what a Select handler sets on
''' its own items must reach the menu shown, opened here as the menu bar opens it.
''' </summary>
<Collection("Programme")>
Public Class MenuMontréTests

    ''' <summary>
    ''' Selects, in the menu the main window shows, the copy of a child's menu, and returns it.
    ''' </summary>
    Private Function Montré(Original As MenuItem) As MenuItem
        Dim Copie As MenuItem = Nothing
        Sur(Sub()
                Application.DoEvents()
                Copie = CopieMontrée(Original)
                Copie.PerformSelect()
            End Sub)
        Return Copie
    End Function

    <Fact>
    Public Sub SansDéplacementInverseEstGriséDansLeMenuMontré()
        ToutFermer()
        Déplacements = New Collection
        Dim P As Planche = NouvellePlanche()
        Assert.False(Montré(P.MnuDéplacement).MenuItems(P.MnuDéplacementInverse.Index).Enabled)
        Dim F As QuatreVues = Ouvrir()
        Dim Dep As MenuItem = Montré(F.MnuDep)
        Assert.False(Dep.MenuItems(F.MnuDepInverse.Index).Enabled)
        Assert.False(Dep.MenuItems(F.MnuDepActiver.Index).Enabled)
    End Sub
End Class
