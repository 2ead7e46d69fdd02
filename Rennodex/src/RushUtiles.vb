' Writes the statistics table to the console: first each column name on its own line, then one
' line per row holding its identifier, name and each statistic value, separated by spaces.
Option Strict Off
Option Explicit On
Imports System
Imports VB = Microsoft.VisualBasic
Module RushUtiles
    Public Sub ListerTableauStat()
        Dim chaine As String

        For i As Long = 1 To NumColFichierStat
            chaine = NomColFichierStat(i)
            Console.WriteLine(chaine)
        Next
        For i As Long = 1 To NumLignesFichierStat
            chaine = TabloStat(i).Iden
            chaine = chaine & " " & TabloStat(i).Nom

            ' Values are appended in index order from 1 to NumVarStat; when NumVarStat is zero, a
            ' row shows only its identifier and name.
            For j As Long = 1 To NumVarStat
                chaine = chaine & " " & TabloStat(i).ValeurStat(j)
            Next

            Console.WriteLine(chaine)
        Next

    End Sub

    Private Sub StructureLangue()

        Dim Choix As String
        Choix = Langue
        Select Case Choix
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
