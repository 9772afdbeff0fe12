' Writes a symbol to a file opened with Visual Basic's sequential Write/Input functions, and reads
' text and zone records back from such a file. Each record is a flat list of fields in a fixed
' order, and every collection is preceded by its count, so a reader must consume fields in exactly
' the order the writer emits them. Each item in a mixed list is written after its runtime type
' name, which selects the matching Ecrire routine here and tells a reader which record comes next.
' Colors are stored as ARGB integers.
Option Explicit On
Option Infer Off
Imports VB = Microsoft.VisualBasic
Partial Public Class FeuilleMère
    Inherits System.Windows.Forms.Form
#Region "géométrie des dessins"

    ''' <summary>
    ''' FF is the number of an already open sequential file. Fields are emitted in this order: name,
    ''' tag, geometry list, texts, HVA, orientation, position, bounding box, color, visibility, then
    ''' the main and referent link lists.
    ''' </summary>
    Private Sub EcrireSymbole(ByVal FF As Integer, ByVal Smb As Symbole)
        Write(FF, Smb.Nom)
        Write(FF, Smb.Tag)

        Write(FF, Smb.Géométrie.Count)
        ' Each geometry item is written as its full type name, where '+' marks a type nested in
        ' ModuleGéométrie, followed by its own fields; an item whose type matches no case leaves
        ' only its name in the file.
        For Each geo As Object In Smb.Géométrie
            Write(FF, geo.GetType.ToString)
            Select Case geo.GetType.ToString
                Case "Vallevo.ModuleGéométrie+Droite"
                    EcrireDroite(FF, CType(geo, Droite))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    EcrireCercle(FF, CType(geo, Cercle))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    EcrireBézier(FF, CType(geo, Bézier))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    EcrireCourbeLT(FF, CType(geo, CourbeLT))
                Case "Vallevo.ModuleGéométrie+Zone"
                    EcrireZone(FF, CType(geo, Zone))
            End Select
        Next
        Write(FF, Smb.Ecritures.Count)
        For Each ecr As Texte In Smb.Ecritures
            EcrireTexte(FF, ecr)
        Next
        Write(FF, Smb.HVA)
        Write(FF, Smb.Orientation)
        Write(FF, Smb.Position.X) : Write(FF, Smb.Position.Y) : Write(FF, Smb.Position.Z)
        Write(FF, Smb.Xmin) : Write(FF, Smb.Xmax)
        Write(FF, Smb.Ymin) : Write(FF, Smb.Ymax)
        Write(FF, Smb.Couleur.ToArgb)
        Write(FF, Smb.Visible)
        Write(FF, Smb.LienPrincipal.Count)
        ' Links can mix booleans, coordinates, points and geometry. A boolean is written directly
        ' after its type name, and a Coordonnées is written as three late-bound components rather
        ' than through a dedicated routine.
        For Each lien As Object In Smb.LienPrincipal
            Write(FF, lien.GetType.ToString)
            Select Case lien.GetType.ToString
                Case "System.Boolean"
                    Write(FF, lien)
                Case "Vallevo.ModuleGéométrie+Coordonnées"
                    Write(FF, lien.X) : Write(FF, lien.Y) : Write(FF, lien.Z)
                Case "Vallevo.ModuleGéométrie+Point3D"
                    EcrirePoint(FF, CType(lien, Point3D))
                Case "Vallevo.ModuleGéométrie+Droite"
                    EcrireDroite(FF, CType(lien, Droite))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    EcrireCercle(FF, CType(lien, Cercle))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    EcrireBézier(FF, CType(lien, Bézier))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    EcrireCourbeLT(FF, CType(lien, CourbeLT))
                Case "Vallevo.ModuleGéométrie+Zone"
                    EcrireZone(FF, CType(lien, Zone))
            End Select
        Next
        Write(FF, Smb.LienRéférent.Count)
        ' Referent links use the same layout as the main links: the type name, then the data.
        For Each lien As Object In Smb.LienRéférent
            Write(FF, lien.GetType.ToString)
            Select Case lien.GetType.ToString
                Case "System.Boolean"
                    Write(FF, lien)
                Case "Vallevo.ModuleGéométrie+Coordonnées"
                    Write(FF, lien.X) : Write(FF, lien.Y) : Write(FF, lien.Z)
                Case "Vallevo.ModuleGéométrie+Point3D"
                    EcrirePoint(FF, CType(lien, Point3D))
                Case "Vallevo.ModuleGéométrie+Droite"
                    EcrireDroite(FF, CType(lien, Droite))
                Case "Vallevo.ModuleGéométrie+Cercle"
                    EcrireCercle(FF, CType(lien, Cercle))
                Case "Vallevo.ModuleGéométrie+Bézier"
                    EcrireBézier(FF, CType(lien, Bézier))
                Case "Vallevo.ModuleGéométrie+CourbeLT"
                    EcrireCourbeLT(FF, CType(lien, CourbeLT))
                Case "Vallevo.ModuleGéométrie+Zone"
                    EcrireZone(FF, CType(lien, Zone))
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Fields are read in this order: position, string, color, visibility, tag, font, alignment.
    ''' Any code that writes texts must follow the same order.
    ''' </summary>
    Private Function LireTexte(ByVal FF As Integer) As Texte
        Dim T As Texte
        Input(FF, T.Position.X)
        Input(FF, T.Position.Y)
        Input(FF, T.Position.Z)
        T.Chaine = "" : Input(FF, T.Chaine)
        Dim argb As Int32
        Input(FF, argb)
        T.Couleur = Color.FromArgb(argb)
        ' A Color built by FromArgb does not compare equal to the named Color.Black even when the
        ' values match, so this stored value is mapped to the named color and comparisons with
        ' Color.Black stay true.
        If argb = -16777216 Then T.Couleur = Color.Black
        Input(FF, T.Visible)
        T.Tag = "" : Input(FF, T.Tag)
        T.Police = LirePolice(FF)
        Input(FF, T.Alignement)
        Return T
    End Function
    Private Function LireZone(ByVal FF As Integer) As Zone
        Dim Z As Zone
        ' Contour is allocated before the count is read, so a stored count of zero gives an empty
        ' collection rather than none.
        Z.Contour = New Collection
        Dim n As Int32, argb As Int32
        ' The count n drives the loop. For example, n = 3 reads three points through LirePoint
        ' before the color, tag, visibility and transparency.
        Input(FF, n)
        For i As Integer = 1 To n
            Z.Contour.Add(LirePoint(FF))
        Next
        Input(FF, argb)
        Z.Couleur = Color.FromArgb(argb)
        Z.Tag = "" : Input(FF, Z.Tag)
        Input(FF, Z.Visible)
        Input(FF, Z.Transparence)
        Return Z
    End Function

#End Region
End Class
