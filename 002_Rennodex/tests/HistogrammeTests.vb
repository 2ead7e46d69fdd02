' Class bounds set on the histogram (HISTOGRAMMES, J16): the main window's Button32 shows the
' histogram of the choropleth in place of the discretisation box, and a bound typed for the picked
' bar (TextBox11) cuts the classes again.
Imports System.Windows.Forms

Public Class HistogrammeTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "rennodex-histo-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Messages As New List(Of String)
    Private WithEvents Minuteur As New Timer With {.Interval = 50}

    Public Sub New()
        DemarrerProgramme()
        Directory.CreateDirectory(Dossier)
        InitialiserDonnées()
        YaMacroEnCours = False
        YaAffichageMultiple = False
        YaExplo = False
        YaFondEtStatsOuverts = False
        FichierFond = ""
        FichierStat = ""
        OKFichierGPKG = "NON"
        FichierCarteMacro = ""
        CheminMesDocumentsRennodex = Dossier & Path.DirectorySeparatorChar
        Minuteur.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Minuteur.Stop()
        Try
            Directory.Delete(Dossier, True)
        Catch
        End Try
    End Sub

    ' Any message box the program opens is recorded and closed.
    Private Sub Minuteur_Tick(sender As Object, e As EventArgs) Handles Minuteur.Tick
        For Each Fenetre As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Fenetre.Visible AndAlso Fenetre.GetType().Name.Contains("MessageBox") Then
                Messages.Add(Fenetre.Text)
                Fenetre.Close()
            End If
        Next
    End Sub

    <Fact>
    Public Sub BorneSaisieSurLHistogramme_ChangeLaClasseDUneCommune()
        ' Four square communes and their ratio, opened as a macro's FOND and STATIS lines open them.
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For Each c In {Tuple.Create("A1", 1000, 1000), Tuple.Create("A2", 1500, 1000), Tuple.Create("A3", 1000, 1500), Tuple.Create("A4", 1500, 1500)}
            Ai.AddRange({$"{c.Item2} {c.Item3} m", $"{c.Item2} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3} L", "f", $"/AdobeNoteAttribute ({c.Item1}) XT"})
        Next
        Ai.Add("%AI5_EndLayer--")
        File.WriteAllLines(Path.Combine(Dossier, "fond.ai"), Ai)
        File.WriteAllLines(Path.Combine(Dossier, "stat.txt"), {"Iden" & vbTab & "TAUX_R_", "A1" & vbTab & "2.5", "A2" & vbTab & "0.5", "A3" & vbTab & "1.25", "A4" & vbTab & "4"})
        FichierMacro = Path.Combine(Dossier, "ouvrir.txt")
        File.WriteAllLines(FichierMacro, {"MacroRennodex", "FOND=" & Path.Combine(Dossier, "fond.ai"), "STATIS=" & Path.Combine(Dossier, "stat.txt")})
        InclureMacro()
        ExecuterMacro()
        YaMacroEnCours = False

        ' Six classes of equal amplitude from 0.5 to 4: A3 (1.25) lies between 1.083 and 1.667.
        Nclas = 6
        TypeDiscret = 5
        Fform1.CheckBox42.Checked = True
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button5.PerformClick()
        Dim Classe = Function(Iden As String) CarteChoro.Skip(1).First(Function(c) c.IdenChoro = Iden).ClasseStatCouleur
        Assert.Equal(2.0, Classe("A3"))

        Fform1.Button32.PerformClick()
        Assert.Equal(7, TypeDiscret)
        Assert.True(Fform1.GroupBox8.Visible)

        ' The second bound, picked on the histogram, typed as 1.5: A3 joins A2 in the first class.
        BorneChangeBis = 1
        Fform1.TextBox11.Text = "1.5"
        HISTOGRAMMES.HistogrammeBorneSaisie()
        Assert.Equal(1.5, Born(1))
        Assert.Equal(1.0, Classe("A3"))
        Assert.Equal(1.0, Classe("A2"))

        ' Outside its neighbours the bound is refused and stays.
        Fform1.TextBox11.Text = "9"
        HISTOGRAMMES.HistogrammeBorneSaisie()
        Assert.Equal(1.5, Born(1))
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

End Class
