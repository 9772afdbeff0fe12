''' <summary>
''' Boîte de composition d'une suite de déplacements : ListBox1 liste les déplacements définis ;
''' Valider compose ceux qui sont choisis, dans l'ordre de la liste, en un nouveau déplacement
''' ajouté à Déplacements et activé dans Déplacement1.
''' </summary>
Public Class SuiteDéplacements

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ListBox1.SelectedIndices.Count < 2 Then
            MsgBox("Choisir au moins deux déplacements", MsgBoxStyle.Information, "Suite de déplacements")
            Exit Sub
        End If

        ' Row-vector convention: P' = P·M1 + V1 then P'' = P'·M2 + V2, so the matrix is M1·M2 and
        ' the vector is V1·M2 + V2. Starting from the identity and a zero vector, each chosen
        ' move is appended in list order (SelectedIndices is in ascending order).
        Dim Mat(,) As Double = Nothing, Produit(,) As Double = Nothing
        Dim Vec As New Vecteur(0, 0, 0)
        Dim Numéros As String = ""
        For Each i As Integer In ListBox1.SelectedIndices
            Dim Dépl As Déplacement = Déplacements.Item(i + 1)
            Dim M2(,) As Double = Dépl.Matrice
            ProdMat(Produit, Mat, M2)
            Mat = Produit
            Dim u As Coordonnées = Déplace(New Coordonnées(Vec.X, Vec.Y, Vec.Z), M2, Dépl.Vecteur)
            Vec = New Vecteur(u.X, u.Y, u.Z)
            If Numéros <> "" Then Numéros = Numéros & "+"
            Numéros = Numéros & CStr(i + 1)
        Next

        ' Built the same way as an inverse move: ratio 1 at the origin, then matrix and vector
        ' overwritten.
        Déplacement1 = New Déplacement(1, New Coordonnées(0, 0, 0))
        Déplacement1.Matrice = Mat
        Déplacement1.Vecteur = Vec
        Déplacement1.Nom = "Déplacement N°" & CStr(Déplacements.Count + 1) & " (Suite " & Numéros & ")"
        Déplacement1.Typ = "Suite"
        Déplacements.Add(Déplacement1)

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
