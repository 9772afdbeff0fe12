Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every test that runs the program belongs to this collection; the program stops after the last.
''' </summary>
<CollectionDefinition("Programme")>
Public Class CollectionProgramme
    Implements ICollectionFixture(Of Arrêt)
End Class

Public Class Arrêt
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        If Fmère IsNot Nothing AndAlso Fmère.IsHandleCreated Then
            ToutFermer()
            Fmère.Invoke(Sub() Fmère.DialogResult = DialogResult.Cancel)
            Fil.Join(2000)
        End If
    End Sub
End Class

''' <summary>
''' Starts the program once, as Sub Main does, on its own STA thread, and runs test code on that
''' thread through the main window.
''' </summary>
Public Module Programme
    Friend Fil As Thread

    Public Sub Démarrer()
        If Fil IsNot Nothing Then Exit Sub
        ' The program's own files (tutorial, help) lie beside the program, not beside the runner.
        ChmPath = IO.Path.GetDirectoryName(GetType(Planche).Assembly.Location)
        Fil = New Thread(AddressOf ModuleGlobal.Main)
        Fil.SetApartmentState(ApartmentState.STA)
        Fil.IsBackground = True
        Fil.Start()
        Dim Limite As Date = Now.AddSeconds(60)
        Do Until Fmère IsNot Nothing AndAlso Fmère.IsHandleCreated AndAlso Fmère.Visible
            If Now > Limite Then Throw New TimeoutException("La fenêtre principale ne s'ouvre pas")
            Thread.Sleep(50)
        Loop
        ' Sub Main reads the runner's own command line as a project file to open, and says it
        ' cannot: that message is closed.
        Thread.Sleep(500)
        Fmère.Invoke(Sub()
                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                             If f IsNot Fmère AndAlso f.Modal Then f.DialogResult = DialogResult.Cancel
                         Next
                     End Sub)
    End Sub

    ''' <summary>
    ''' Runs Action on the program's thread and waits for it.
    ''' </summary>
    Public Sub Sur(ByVal Action As Action)
        Démarrer()
        Fmère.Invoke(Action)
    End Sub

    ''' <summary>
    ''' Closes every window the main window holds, so each test starts from an empty workspace.
    ''' </summary>
    Public Sub ToutFermer()
        Sur(Sub()
                For Each f As Form In Fmère.MdiChildren
                    f.Dispose()
                Next
                Géométrie = New Collection
            End Sub)
    End Sub
End Module
