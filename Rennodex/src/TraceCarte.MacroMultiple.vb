Imports System.IO
Partial Module TraceCarte

    ''' <summary>
    ''' Builds one combined macro from the per-map files Macro19.txt to Macro22.txt, taking the maps
    ''' in order 19, 20, 21, 22 and skipping any whose picture box has no image.
    ''' </summary>
    Public Sub EnregistrerMacroMultiple(ByVal NomFichierMultiple As String)
        ' An empty name returns before anything is refreshed or written.
        If NomFichierMultiple = "" Then Exit Sub
        ' This must run before the files are read, so the last active window's commands are on
        ' disk first.
        EcrireMacroMultiple()
        Dim Ecriture As String = "" ' texte pour enregistrer la macro-commande
        Dim dossier As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim i As Long
        Dim CHAINE As String
        Dim Fichier As Object
        Dim ecrit As Boolean = False
        TexteEnteMacro = ""
        ' si le menu multiples-fenetres est visible avec deux cartes ou plus
        If Fform1.PictureBox19.Image IsNot Nothing Then
            ' If the file is missing or unreadable, the rest of this map is skipped. Lines already
            ' appended stay in Ecriture, and ecrit stays False.
            Try
                ' recuperaer les tables chargees dans la carte 
                FichierMacro = dossier & "\Rennodex alias\Macro19.txt"
                FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                ' The five header lines are copied only from the first map read, so the combined
                ' file has a single header. TexteEnteMacro ends up holding only the fifth line.
                For i = 1 To 5 'sauter les lignes de modele et d'action 
                    CHAINE = FileStreamMacro.ReadLine()
                    If Not ecrit Then
                        Ecriture = Ecriture & CHAINE & vbCrLf
                        TexteEnteMacro = CHAINE & vbCrLf
                    End If
                Next
                ' ecrire que la premiere carte est la carte En cours 
                CHAINE = RechercheResource("R860") & "=1" & vbCrLf
                Ecriture = Ecriture & CHAINE & vbCrLf
                ' macro Qui respecte les emplacements pour la premiere carte
                Ecriture = Ecriture & RechercheResource("R861") & "1" & vbCrLf

                While Not FileStreamMacro.EndOfStream
                    CHAINE = FileStreamMacro.ReadLine()
                    Ecriture = Ecriture & CHAINE & vbCrLf
                End While
                'enregistrer l'action
                Ecriture = Ecriture & RechercheResource("R862") & "1" & vbCrLf
                ' From here on, later maps skip the header and get a selection line before their
                ' body instead.
                ecrit = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        If Fform1.PictureBox20.Image IsNot Nothing Then
            Try
                ' recuperaer les tables chargees dans la carte 
                FichierMacro = dossier & "\Rennodex alias\Macro20.txt"
                FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                For i = 1 To 5 'sauter les lignes de modele et d'action 
                    CHAINE = FileStreamMacro.ReadLine()
                    If Not ecrit Then
                        Ecriture = Ecriture & CHAINE & vbCrLf
                        TexteEnteMacro = CHAINE & vbCrLf
                    End If
                Next
                ' ecrire que cette  carte est la carte En cours 
                CHAINE = RechercheResource("R860") & "=2" & vbCrLf
                ' The selection line goes before the body, so the frame is chosen before its map is
                ' drawn.
                Ecriture = Ecriture & CHAINE & vbCrLf
                ' macro Qui respecte les emplacements pour cette carte
                Ecriture = Ecriture & RechercheResource("R861") & "2" & vbCrLf
                While Not FileStreamMacro.EndOfStream
                    CHAINE = FileStreamMacro.ReadLine()
                    Ecriture = Ecriture & CHAINE & vbCrLf
                End While
                'enregistrer l'action
                Ecriture = Ecriture & RechercheResource("R862") & "2" & vbCrLf
                ecrit = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        If Fform1.PictureBox21.Image IsNot Nothing Then
            Try
                ' recuperaer les tables chargees dans la carte 
                FichierMacro = dossier & "\Rennodex alias\Macro21.txt"
                FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                For i = 1 To 5 'sauter les lignes de modele et d'action 
                    CHAINE = FileStreamMacro.ReadLine()
                    If Not ecrit Then
                        Ecriture = Ecriture & CHAINE & vbCrLf
                        TexteEnteMacro = CHAINE & vbCrLf
                    End If
                Next
                ' ecrire que cette  carte est la carte En cours 
                CHAINE = RechercheResource("R860") & "=3" & vbCrLf
                Ecriture = Ecriture & CHAINE & vbCrLf
                ' macro Qui respecte les emplacements pour cette carte
                Ecriture = Ecriture & RechercheResource("R861") & "3" & vbCrLf
                While Not FileStreamMacro.EndOfStream
                    CHAINE = FileStreamMacro.ReadLine()
                    Ecriture = Ecriture & CHAINE & vbCrLf
                End While
                'enregistrer l'action
                Ecriture = Ecriture & RechercheResource("R862") & "3" & vbCrLf
                ecrit = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        If Fform1.PictureBox22.Image IsNot Nothing Then
            Try
                ' recuperaer les tables chargees dans la carte 
                FichierMacro = dossier & "\Rennodex alias\Macro22.txt"
                FileStreamMacro = New StreamReader(FichierMacro, System.Text.Encoding.Default)
                For i = 1 To 5 'sauter les lignes de modele et d'action 
                    CHAINE = FileStreamMacro.ReadLine()
                    If Not ecrit Then
                        Ecriture = Ecriture & CHAINE & vbCrLf
                        TexteEnteMacro = CHAINE & vbCrLf
                    End If
                Next
                ' ecrire que cette  carte est la carte En cours 
                CHAINE = RechercheResource("R860") & "=4" & vbCrLf
                Ecriture = Ecriture & CHAINE & vbCrLf
                ' macro Qui respecte les emplacements pour cette carte
                Ecriture = Ecriture & RechercheResource("R861") & "4" & vbCrLf
                While Not FileStreamMacro.EndOfStream
                    CHAINE = FileStreamMacro.ReadLine()
                    Ecriture = Ecriture & CHAINE & vbCrLf
                End While
                'enregistrer l'action
                Ecriture = Ecriture & RechercheResource("R862") & "4" & vbCrLf
                ecrit = True
                FileStreamMacro.Dispose()
            Catch
            End Try
        End If
        ' If no map was read, no file is created and any existing one is left untouched.
        If Len(Ecriture) = 0 Then 'rien  a enregistrer 
            Exit Sub
        End If
        ' enregistrement
        Dim Pos As Long
        ' InStr is case-sensitive here. For example, "C:\cartes\nord.emf" becomes
        ' "C:\cartes\nordMACRO.pmc", while a name without ".emf" just gets "MACRO.pmc" appended.
        Pos = InStr(1, NomFichierMultiple, ".emf")
        If Pos > 0 Then NomFichierMultiple = Mid(NomFichierMultiple, 1, Pos - 1)
        NomFichierMultiple = NomFichierMultiple & "MACRO.pmc"
        ' This overwrites any existing file and writes UTF-16 with a byte-order mark, although the
        ' sources were read with the ANSI code page.
        Fichier = New StreamWriter(NomFichierMultiple, False, System.Text.Encoding.Unicode)

        Fichier.Write(Ecriture)
        Fichier.Close()
    End Sub
    Private Sub EcrireMacroMultiple()
        Dim s As String
        ' For any value outside 19 to 22, s stays Nothing and no file is refreshed.
        If DerniereFenetreMultiple = 19 Then s = "Macro19.txt"
        If DerniereFenetreMultiple = 20 Then s = "Macro20.txt"
        If DerniereFenetreMultiple = 21 Then s = "Macro21.txt"
        If DerniereFenetreMultiple = 22 Then s = "Macro22.txt"
        ' The file is refreshed only while that window's picture box is visible.
        If Fform1.PictureBox19.Visible And s = "Macro19.txt" Then AffichageMultipleEnregistrerCMD("Macro19")
        If Fform1.PictureBox20.Visible And s = "Macro20.txt" Then AffichageMultipleEnregistrerCMD("Macro20")
        If Fform1.PictureBox21.Visible And s = "Macro21.txt" Then AffichageMultipleEnregistrerCMD("Macro21")
        If Fform1.PictureBox22.Visible And s = "Macro22.txt" Then AffichageMultipleEnregistrerCMD("Macro22")
    End Sub

End Module
