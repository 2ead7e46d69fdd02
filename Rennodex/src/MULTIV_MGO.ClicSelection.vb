' Maps clicks on the MGO grid to cells and reacts to them. RechercheIndexMGO finds the row and
' variable of the clicked cell. PermuterParSecondClic calls PermutationsLignes or
' PermutationsColonnes according to TypePermutation. ErreurIndexClicMGO clears the selection and
' hides its controls. The selection indexes and TypePermutation are module-level state shared
' across the partial module.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Math
Imports Microsoft.VisualBasic.FileIO

Partial Module MULTIV_MGO

    Public Sub ErreurIndexClicMGO()
        IndexLigneDebutSelect = 0
        IndexLigneFinSelect = 0
        IndexLigneTransfertSelect = 0
        IndexColonneDebutSelect = 0
        IndexColonneFinSelect = 0
        IndexColonneTransfertSelect = 0
        ' The indexes are cleared before ReCalculerReAfficherMGO runs, so it sees no selection.
        ReCalculerReAfficherMGO()
        FormMGO.Button1.Hide()
        FormMGO.Button2.Hide()
        FormMGO.Button11.Hide()
        FormMGO.Label1.Text = ""
        FormMGO.Panel5.Hide()
    End Sub


    Public Sub PermuterParSecondClic()

        If TypePermutation = "lignes" Then
            ' TypePermutation is cleared before the swap runs, so a later click does not repeat
            ' it.
            TypePermutation = ""
            PermutationsLignes()
        ElseIf TypePermutation = "colonnes" Then
            TypePermutation = ""
            PermutationsColonnes()
        Else
            FormMGO.Label1.Text = ""
            FormMGO.Label1.Hide()
            FormMGO.Button1.Hide()
            FormMGO.Button2.Hide()
            FormMGO.Button11.Hide()
        End If

    End Sub



    Public Sub RechercheIndexMGO(ByVal PointClic As PointF, ByRef IndexLigne As Long, ByRef IndexColonne As Long)

        'création du path object
        Dim CheminRectanglesDonnees As New System.Drawing.Drawing2D.GraphicsPath
        'création région associée au path
        Dim RegionCarres As Region

        ' Indices are 1-based, so 0 means that no cell was hit.
        IndexLigne = 0
        IndexColonne = 0

        For NumL As Long = 1 To NumLignesMGO
            For NumV As Long = 1 To NumVarMGO
                ' The path is reset after each miss, so the region tests only the current
                ' rectangle. Cells are scanned row by row, and the first one containing the point
                ' wins.
                CheminRectanglesDonnees.AddRectangle(PileCarresMGO(NumL, NumV))
                RegionCarres = New Region(CheminRectanglesDonnees)
                If RegionCarres.IsVisible(PointClic) Then
                    IndexLigne = NumL
                    IndexColonne = NumV
                    RegionCarres.Dispose()
                    GoTo FinRecherche
                End If
                RegionCarres.Dispose()
                CheminRectanglesDonnees.Reset()
            Next NumV
        Next NumL

FinRecherche:
        CheminRectanglesDonnees.Dispose()

        ' On a miss the whole selection is cleared and a beep is sounded.
        If IndexLigne = 0 And IndexColonne = 0 Then
            IndexLigneDebutSelect = 0
            IndexLigneFinSelect = 0
            IndexLigneTransfertSelect = 0
            IndexColonneDebutSelect = 0
            IndexColonneFinSelect = 0
            IndexColonneTransfertSelect = 0
            Beep()
        End If

    End Sub

End Module
