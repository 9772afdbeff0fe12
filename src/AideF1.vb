''' <summary>
''' F1 under Mono. There a HelpProvider opens no help file (it only shows a HelpString) and F1
''' reaches only the focused control, not its form. This filter opens the help file named by the
''' HelpNamespace of the focused form's HelpProvider1, as Windows does; Mono's viewer takes no
''' keyword, so the keyword stays in the file's index. On Windows the HelpProvider does it itself.
''' </summary>
Friend Class AideF1
    Implements IMessageFilter

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        Const WM_KEYDOWN As Integer = &H100
        If m.Msg <> WM_KEYDOWN OrElse m.WParam.ToInt32 <> Keys.F1 OrElse Type.GetType("Mono.Runtime") Is Nothing Then Return False
        Dim Contrôle As Control = Control.FromHandle(m.HWnd)
        If Contrôle Is Nothing OrElse Contrôle.FindForm Is Nothing Then Return False
        Dim Feuille As Form = Contrôle.FindForm
        Dim Propriété = Feuille.GetType.GetProperty("HelpProvider1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        If Propriété Is Nothing Then Return False
        Dim Aide As HelpProvider = Propriété.GetValue(Feuille)
        If String.IsNullOrEmpty(Aide.HelpNamespace) Then Return False
        Help.ShowHelp(Feuille, Aide.HelpNamespace)
        Return True
    End Function
End Class
