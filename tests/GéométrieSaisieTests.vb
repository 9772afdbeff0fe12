''' <summary>
''' A length typed for a point on a line (Shift + click in the 3D space).
''' </summary>
<Collection("Programme")>
Public Class GéométrieSaisieTests
    <Fact>
    Public Sub UneLongueurTapéeSurUneTangenteSeMesureDepuisSonOrigine()
        ToutFermer()
        Dim Coor As New Coordonnées(10, -990, 0)
        Dim Réponse As DialogResult
        Sur(Sub()
                Fmère.MnuFenêtreEspace3D.PerformClick()
                Dim Espace As QuatreVues = Nothing
                For Each f As Form In Fmère.MdiChildren
                    If TypeOf f Is QuatreVues Then Espace = f
                Next
                ' The tangent at (10, 0, 0) to the circle of radius 10 about Z, as DroiteTangente
                ' builds it: Pt0 to Pt1 is 10 long, drawn from u0 = -100 to u1 = 100.
                Dim Tangente As New Droite(0, 1) With {.Pt0 = New Coordonnées(10, 0, 0), .Pt1 = New Coordonnées(10, 10, 0), .u0 = -100, .u1 = 100}
                ' The length editor gets 3 and OK as soon as it shows.
                Dim Minuterie As New Timer With {.Interval = 100}
                AddHandler Minuterie.Tick, Sub()
                                               For Each f As Form In Application.OpenForms
                                                   If TypeOf f Is EditeurLongueur Then
                                                       Minuterie.Stop()
                                                       CType(f, EditeurLongueur).Nombre = 3
                                                       f.DialogResult = DialogResult.OK
                                                       Exit For
                                                   End If
                                               Next
                                           End Sub
                Minuterie.Start()
                Réponse = EditerPositionNumériqueSurDroite(Tangente, Coor, Espace)
                Minuterie.Dispose()
                EntitésSélectionnées = New Collection
            End Sub)
        Assert.Equal(DialogResult.OK, Réponse)
        ' Origine is (10, -1000, 0); 3 towards Extrémité (10, 1000, 0).
        GéométrieTests.Près(10, -997, 0, Coor)
        ToutFermer()
    End Sub
End Class
