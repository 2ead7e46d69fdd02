' The start: when the main window opens, its Load runs the program's initialisation
' (LireTraduction reads Sprache.spr beside Rennodex.exe, InitialiserDonnées sets the defaults).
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
