' The program's start, once for the whole run: the main window Fform1 is shown as Rennodex.exe shows
' it, so its Load sets DossierDemarrageRennodex, reads Sprache.spr and sets the defaults. Every test
' class calls it first; the window stays open until the runner ends.
Imports System.Windows.Forms

Module Demarrage
    Public Sub DemarrerProgramme()
        If Not Fform1.Created Then Fform1.Show()
    End Sub
End Module

''' <summary>
''' What every test class of the program sets up: the start, the defaults set again, a temporary
''' folder as the user's documents folder (deleted at the end), and a timer that records and closes
''' each message box the program opens.
''' </summary>
Public MustInherit Class EssaiProgramme
    Implements IDisposable

    Protected ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "rennodex-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Messages As New List(Of String)
    Private WithEvents Minuteur As New Timer With {.Interval = 50}

    Protected Sub New()
        DemarrerProgramme()
        Directory.CreateDirectory(Dossier)
        InitialiserDonnées()
        YaMacroEnCours = False
        YaAffichageMultiple = False
        YaFondEtStatsOuverts = False
        FichierFond = ""
        FichierStat = ""
        CheminMesDocumentsRennodex = Dossier & Path.DirectorySeparatorChar
        ' The smoothing bounds that C8b leaves in their boxes, emptied as at the start.
        Fform1.TextBox3.Text = "" : Fform1.TextBox4.Text = "" : Fform1.TextBox5.Text = ""
        Minuteur.Start()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Minuteur.Stop()
        Try
            Directory.Delete(Dossier, True)
        Catch
        End Try
    End Sub

    ' A modal window the test class answers itself; True when it did.
    Protected Overridable Function Repondre(Fenetre As Form) As Boolean
        Return False
    End Function

    Private Sub Minuteur_Tick(sender As Object, e As EventArgs) Handles Minuteur.Tick
        For Each Fenetre As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Fenetre.Visible OrElse Repondre(Fenetre) Then Continue For
            If Fenetre.GetType().Name.Contains("MessageBox") Then
                Messages.Add(Fenetre.Text & " " & String.Join(" ", Fenetre.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                Fenetre.Close()
            End If
        Next
    End Sub

    Protected Function EcrireTexte(Nom As String, ParamArray Lignes As String()) As String
        Dim Chemin = Path.Combine(Dossier, Nom)
        File.WriteAllLines(Chemin, Lignes)
        Return Chemin
    End Function

    ' Index of a variable of the table, by its name without type.
    Protected Shared Function Variable(Nom As String) As Integer
        Return Array.IndexOf(NomVarStatSansType, Nom)
    End Function

    ' Runs a macro of these lines, as the program runs one (FOND= and STATIS= open a base map and a
    ' table without their dialogs).
    Protected Sub ExecuterLignesMacro(ParamArray Lignes As String())
        FichierMacro = EcrireTexte("macro.txt", {"MacroRennodex"}.Concat(Lignes).ToArray())
        InclureMacro()
        ExecuterMacro()
    End Sub
End Class
