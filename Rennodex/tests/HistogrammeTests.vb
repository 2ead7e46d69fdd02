' Class bounds set on the histogram (HISTOGRAMMES): the main window's Button32 shows the
' histogram of the choropleth in place of the discretisation box, and a bound typed for the picked
' bar (TextBox11) cuts the classes again.
Imports System.Windows.Forms

Public Class HistogrammeTests
    Inherits EssaiProgramme

    Public Sub New()
        YaExplo = False
        OKFichierGPKG = "NON"
        FichierCarteMacro = ""
    End Sub

    <Fact>
    Public Sub BorneSaisieSurLHistogramme_ChangeLaClasseDUneCommune()
        ' Four square communes and their ratio, opened as a macro's FOND and STATIS lines open them.
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For Each c In {Tuple.Create("A1", 1000, 1000), Tuple.Create("A2", 1500, 1000), Tuple.Create("A3", 1000, 1500), Tuple.Create("A4", 1500, 1500)}
            Ai.AddRange({$"{c.Item2} {c.Item3} m", $"{c.Item2} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3 + 500} L", $"{c.Item2 + 500} {c.Item3} L", "f", $"/AdobeNoteAttribute ({c.Item1}) XT"})
        Next
        Ai.Add("%AI5_EndLayer--")
        ExecuterLignesMacro("FOND=" & EcrireTexte("fond.ai", Ai.ToArray()),
                            "STATIS=" & EcrireTexte("stat.txt", "Iden" & vbTab & "TAUX_R_", "A1" & vbTab & "2.5", "A2" & vbTab & "0.5", "A3" & vbTab & "1.25", "A4" & vbTab & "4"))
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
