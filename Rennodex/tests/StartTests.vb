' The start: when the main window opens, its Load runs the program's initialisation
' (LireTraduction reads Sprache.spr beside Rennodex.exe, InitialiserDonnées sets the defaults).
Imports System.Drawing
Imports System.Windows.Forms

Public Class StartTests

    <Fact>
    Public Sub Form1_AuDemarrage_ChargeLesTraductionsEtLesValeursParDefaut()
        ' A second main window, after the program's own (Fform1): its Load reads Sprache.spr again
        ' into the buffer as sized at the start.
        DemarrerProgramme()
        ReDim ResourceTraduction(12000)
        nRessource = 0
        Nclas = 0
        Using Fenetre As New Form1()
            Fenetre.Show()
            Application.DoEvents()
            ' Sprache.spr was read: ten languages a key, each key found in the current language.
            Assert.True(nRessource >= 10, "nRessource = " & nRessource)
            Assert.Equal(0L, nRessource Mod 10)
            Assert.Equal("_A", LangueShort)
            Assert.NotEqual("", RechercheResource("T0028"))
            Assert.NotEqual("", RechercheResource("MenuItem10"))
            ' InitialiserDonnées ran, and the window shows its defaults.
            Assert.Equal(6, Nclas)
            Assert.Equal("[Q6]", NomDiscret)
            Assert.Equal(6D, Fenetre.NumericUpDown1.Value)
            Assert.True(Fenetre.RadioButton35.Checked)
            Fenetre.Hide()
        End Using
    End Sub

End Class

' Maps drawn one after another from the window: what the map before left stays out of the next.
Public Class CartesSuccessivesTests
    Inherits EssaiProgramme

    ' Three squares in a row, A1 to A3; TYPE and CAH are nominal, TAUX a ratio.
    Private Sub OuvrirTroisCarres()
        Dim Ai As New List(Of String) From {"%!PS-Adobe-3.0", "%AI5_BeginLayer", "(communes.S) Ln"}
        For x = 1 To 3
            Ai.AddRange({$"{x * 500} 1000 m", $"{x * 500} 1500 L", $"{x * 500 + 500} 1500 L", $"{x * 500 + 500} 1000 L", $"{x * 500} 1000 L", "f", $"/AdobeNoteAttribute (A{x}) XT"})
        Next
        Ai.Add("%AI5_EndLayer--")
        ExecuterLignesMacro("FOND=" & EcrireTexte("fond.ai", Ai.ToArray()), "STATIS=" & EcrireTexte("stat.txt", "Iden" & vbTab & "TYPE_N_" & vbTab & "CAH_N_" & vbTab & "TAUX_R_",
                            "A1" & vbTab & "rural" & vbTab & "C1" & vbTab & "1", "A2" & vbTab & "urbain" & vbTab & "C2" & vbTab & "2", "A3" & vbTab & "rural" & vbTab & "C2" & vbTab & "3"))
        YaMacroEnCours = False
        AfficherTypesCartes()
    End Sub

    <Fact>
    Public Sub DeuxChoroplethesNominales_ChacuneColorieSesModalites()
        OuvrirTroisCarres()
        Fform1.ListBox1.SelectedItem = "TYPE"
        Fform1.Button5.PerformClick()
        Fform1.ListBox1.SelectedItem = "CAH"
        Fform1.Button5.PerformClick()

        Assert.Equal({"C1", "C2"}, Fform1.CheckedListBox3.Items.Cast(Of String)())
        For Each c In CarteChoro.Skip(1)
            Dim Centre As New PointF((c.XminPolyEcran + c.XmaxPolyEcran) / 2, (c.YminPolyEcran + c.YmaxPolyEcran) / 2)
            Assert.Equal(PinceauxChoro(CInt(c.ClasseStatCouleur)).Color.ToArgb(), CarteBitmap.GetPixel(CInt(Centre.X), CInt(Centre.Y)).ToArgb())
        Next
    End Sub

    <Fact>
    Public Sub CadreChoisiApresUneCarteEnBandes_NEstPlusCouvert()
        OuvrirTroisCarres()
        Fform1.ListBox1.SelectedItem = "TAUX"
        Fform1.Button96.PerformClick()
        Fform1.Button98.PerformClick()
        Assert.True(Fform1.Panel60.Visible)

        Fform1.RadioButton45.PerformClick()   ' Cadre 2

        Assert.False(Fform1.Panel60.Visible)
    End Sub

End Class
