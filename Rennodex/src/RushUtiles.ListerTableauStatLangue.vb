''' <summary>
''' Prints the statistics table held in _initialisations to the console: first the column names one
''' per line, then one line per row with its identifier, name and values separated by spaces.
''' </summary>
Module RushUtiles

    Public Sub ListerTableauStat()
        Dim ligneS As String
        Dim a, b As Long

        ' Loops start at 1, so index 0 of NomColFichierStat, TabloStat and ValeurStat is never
        ' read.
        For a = 1 To _initialisations.NumColFichierStat
            ligneS = _initialisations.NomColFichierStat(CInt(a))
            Console.WriteLine(ligneS)
        Next
        For a = 1 To _initialisations.NumLignesFichierStat
            ligneS = _initialisations.TabloStat(CInt(a)).Iden
            ligneS = ligneS & " " & _initialisations.TabloStat(CInt(a)).Nom
            ' Each row prints NumVarStat values, whatever the number of column names printed
            ' above.
            For b = 1 To _initialisations.NumVarStat
                ligneS = ligneS & " " & _initialisations.TabloStat(CInt(a)).ValeurStat(CInt(b))
            Next
            Console.WriteLine(ligneS)
        Next

    End Sub

    Private Sub StructureLangue()

        Select Case _initialisations.Langue
            Case "Français"
            Case "Anglais"
            Case "Espagnol"
            Case "Portugais"
            Case "Allemand"
            Case "Vietnamien"
            Case "Italien"
        End Select

    End Sub

End Module
