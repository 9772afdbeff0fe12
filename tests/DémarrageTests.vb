''' <summary>
''' Opens a 2D sheet and the 3D space through the menus, then checks the MDI children by type name
''' and title: one QuatreVues titled "Espace 3D" and one Planche.
''' </summary>
<Collection("Programme")>
Public Class DémarrageTests
    <Fact>
    Public Sub LeProgrammeOuvreLEspace3DEtUnePlancheDepuisLesMenus()
        ToutFermer()
        Dim Types As New List(Of String)
        Sur(Sub()
                Fmère.MnuFenêtreNouveauDessin2D.PerformClick()
                Fmère.MnuFenêtreEspace3D.PerformClick()
                For Each f As Form In Fmère.MdiChildren
                    Types.Add(f.GetType.Name & ":" & f.Text)
                Next
            End Sub)
        Assert.Contains("QuatreVues:Espace 3D", Types)
        Assert.Contains(Types, Function(t) t.StartsWith("Planche"))
    End Sub
End Class
