''' <summary>
''' Aide > Didactique 2D: the tutorial loads its drawing and its recorded stages, and each step
''' replays one stage.
''' </summary>
<Collection("Programme")>
Public Class DidactiqueTests

    <Fact>
    Public Sub LeDidacticielRejoueUneEtapeParPasEtRepartDuDébut()
        ToutFermer()
        Dim Vus As New List(Of String)
        Dim Pas As Integer = 0
        Sur(Sub()
                FichiersRécents.Add(ChmPath & "\Didact2D.cao")
                NroDidact = 21
                ' Each step is a modal FeuilleDidactique: note what the sheet shows, then go on.
                Dim Minuterie As New Timer With {.Interval = 50}
                AddHandler Minuterie.Tick, Sub()
                                               For Each f As FeuilleDidactique In Application.OpenForms.OfType(Of FeuilleDidactique).ToList
                                                   If Not f.Visible OrElse f.Tag IsNot Nothing Then Continue For
                                                   f.Tag = "vu"
                                                   Pas += 1
                                                   Vus.Add(f.Explication.Lines(0) & " | " & String.Join(",", Géométrie.Cast(Of Object).Select(Function(o) o.GetType.Name)))
                                                   If Pas < 3 Then
                                                       f.Suivant.PerformClick()
                                                   Else
                                                       f.Quitter.PerformClick()
                                                   End If
                                               Next
                                           End Sub
                Minuterie.Start()
                Fmère.MnuDidactique2D.PerformClick()
                Minuterie.Dispose()
            End Sub)
        ' The first step shows the finished drawing, as Lecture loaded it.
        Assert.StartsWith("DIDACTIQUE | Point3D,Droite,Droite,Droite,Cercle", Vus(0))
        Assert.Equal({"Etape 1 : Créer un point H=200 V=0 | Point3D",
                      "Etape 2 : Créer une droite verticale à H=100 | Point3D,Droite"}, Vus.Skip(1))
        Sur(Sub()
                Dim Pt As Point3D = Géométrie(1)
                Assert.Equal(200, Pt.Coor.X, 6)
                Assert.Equal(16, Géométrie.Count)
            End Sub)
        ' Afterwards the last project is open again.
        Assert.Equal("Didact2D", Fmère.Racine)
    End Sub
End Class
