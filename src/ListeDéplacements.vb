''' <summary>
''' Boîte de choix du déplacement à activer : ComboBox1 liste les noms des déplacements définis et
''' l'appelant relit SelectedIndex après la fermeture.
''' </summary>
Public Class ListeDéplacements

End Class
