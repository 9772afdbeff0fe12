Imports System.IO
Imports System.Threading

''' <summary>
''' Help: Aide > Manuel de référence, Aide > Normes de dessin industriel and F1 in a sheet start
''' Mono's help viewer (MONO_HELP_VIEWER, here a script that writes down its argument) on a
''' compiled help file beside the program.
''' </summary>
<Collection("Programme")>
Public Class AideTests
    Private ReadOnly Trace As String = Path.Combine(Path.GetTempPath, "vallevo-aide-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Dim Visionneuse As String = Trace & ".sh"
        File.WriteAllText(Visionneuse, "#!/bin/sh" & vbLf & "echo ""$1"" > " & Trace & vbLf)
        Process.Start("chmod", "+x " & Visionneuse).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Visionneuse)
    End Sub

    Private Sub AideOuverte(Nom As String)
        Dim Limite As Date = Now.AddSeconds(10)
        Do Until File.Exists(Trace) AndAlso New FileInfo(Trace).Length > 0
            If Now > Limite Then Throw New TimeoutException("La visionneuse d'aide n'est pas lancée")
            Thread.Sleep(100)
        Loop
        Dim Chemin As String = File.ReadAllText(Trace).Trim
        Assert.Equal(Nom, Path.GetFileName(Chemin))
        ' A compiled help file begins with "ITSF".
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(File.ReadAllBytes(Chemin), 0, 4))
    End Sub

    <Fact>
    Public Sub ManuelDeRéférence()
        Sur(Sub() Fmère.MnuModEmploi.PerformClick())
        AideOuverte("Torbelia.chm")
    End Sub

    <Fact>
    Public Sub NormesDeDessinIndustriel()
        Sur(Sub() Fmère.MnuNorme.PerformClick())
        AideOuverte("Normalisation.chm")
    End Sub

    <Fact>
    Public Sub F1DansUnePlanche()
        ToutFermer()
        Dim P As Planche = NouvellePlanche()
        Dim Ecran As Point
        Sur(Sub() Ecran = P.Dessin1.PointToScreen(New Point(P.Dessin1.Width \ 2, P.Dessin1.Height \ 2)))
        Process.Start("xdotool", $"mousemove {Ecran.X} {Ecran.Y} click 1 sleep 0.5 key F1").WaitForExit()
        AideOuverte("Micosysteme.chm")
    End Sub
End Class
