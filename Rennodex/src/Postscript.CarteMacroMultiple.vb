' Exports the four map windows of the multiple view to a folder the user picks.
' EnregistrerCarteMultiple first saves the macro of each window whose radio button is checked. It
' then asks for the folder through SelectionDossierMultiple. For EMF it copies four ready
' metafiles; for AI and SVG it rewrites each window's macro so its output lands in that folder,
' then replays it. EnregistrerMacroMultiple ends both paths by gathering the four window macros
' into one timestamped text file there. All steps share state through _initialisations (macro
' path, macro text, running flag) and the controls of LireDonnees.Fform1.
Option Explicit On
Option Strict On

Imports System
Imports System.IO

Partial Module Postscript

	''' <summary>
	''' TypeMultiple selects the export: "EMF" copies files, while "AI" and "SVG" replay macros; any
	''' other value takes the macro path with nothing appended after the keyword.
	''' </summary>
	Public Sub EnregistrerCarteMultiple(ByVal TypeMultiple As String)

		Dim NomB As String

		' Radio buttons 44 to 47 stand for windows 19 to 22; for each one that is checked, its
		' number is recorded as the last multiple window and its macro is saved under the matching
		' MacroNN name before anything is exported.
		If LireDonnees.Fform1.RadioButton44.Checked = True Then
			_initialisations.DerniereFenetreMultiple = 19
			NomB = "Macro19"
			CommandesCartes.AffichageMultipleEnregistrerCMD(NomB)
		End If
		If LireDonnees.Fform1.RadioButton45.Checked = True Then
			_initialisations.DerniereFenetreMultiple = 20
			NomB = "Macro20"
			CommandesCartes.AffichageMultipleEnregistrerCMD(NomB)
		End If
		If LireDonnees.Fform1.RadioButton46.Checked = True Then
			_initialisations.DerniereFenetreMultiple = 21
			NomB = "Macro21"
			CommandesCartes.AffichageMultipleEnregistrerCMD(NomB)
		End If
		If LireDonnees.Fform1.RadioButton47.Checked = True Then
			_initialisations.DerniereFenetreMultiple = 22
			NomB = "Macro22"
			CommandesCartes.AffichageMultipleEnregistrerCMD(NomB)
		End If
		Dim DossierMultiple As String
		' On cancel the function exits without setting its result, so it returns Nothing; VB
		' string comparison treats Nothing as equal to "", so the whole export is skipped.
		DossierMultiple = SelectionDossierMultiple()
		If DossierMultiple <> "" Then 'OK
			If TypeMultiple = "EMF" Then 'cas spécifique (une seule macro pour les 4 fenêtres)
				Dim NomM2, NomP2 As String
				NomM2 = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
				Dim NumFenetre As Long
				NumFenetre = 1
				' Copies CarteMetafile1 to CarteMetafile4 from the Rennodex alias folder in
				' Documents, naming each copy with resource R079, " n°" and the window number.
				Do While NumFenetre <= 4
					NomP2 = NomM2 & "\Rennodex alias\" & "CarteMetafile" & NumFenetre.ToString & ".emf"
					Dim NouvFic As String
					NouvFic = DossierMultiple & "\" & _initialisations.RechercheResource("R079") & " n°" & NumFenetre.ToString & ".emf"
					Try
						' Overwrites an existing copy; a missing source or a failed copy is
						' swallowed, so that window is simply left out.
						File.Copy(NomP2, NouvFic, True)
					Catch
					End Try
					NumFenetre += 1
				Loop
				'Création de la macro
				EnregistrerMacroMultiple(DossierMultiple)
			Else
				Dim NomM, NomP As String
				NomM = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
				Dim NumFenetre As Long
				NumFenetre = 1
				' Each pass handles one window: passes 1 to 4 map to Macro19 to Macro22 and to
				' PictureBox19 to PictureBox22.
				Do While NumFenetre <= 4
					Select Case NumFenetre
						Case 1
							NomB = "Macro19"
						Case 2
							NomB = "Macro20"
						Case 3
							NomB = "Macro21"
						Case 4
							NomB = "Macro22"
					End Select
					Try
						_initialisations.FichierMacro = NomM & "\Rennodex Alias\" & NomB & ".txt"
						' The macro is read with the system ANSI code page but written back below
						' as UTF-16, so the copy can differ in encoding from its source.
						_initialisations.FileStreamMacro = New StreamReader(_initialisations.FichierMacro, System.Text.Encoding.Default)
						_initialisations.TexteMacro = _initialisations.FileStreamMacro.ReadToEnd
						_initialisations.FileStreamMacro.Dispose()
						Dim MotCle As String
						MotCle = _initialisations.RechercheResource("R643")
						Dim ParamCarte As Long
						' InStr is 1-based, so subtracting 1 gives the length of the text before
						' the keyword: keyword at 11 keeps 10 characters. A missing keyword gives
						' -1, Mid throws, and the Catch skips this window.
						ParamCarte = InStr(1, _initialisations.TexteMacro, MotCle, CompareMethod.Binary) - 1
						_initialisations.TexteMacro = Mid(_initialisations.TexteMacro, 1, CInt(ParamCarte))
						Select Case TypeMultiple
							Case "AI"
								' Keeps everything before the keyword, then adds the keyword and a
								' target in the chosen folder: folder C:\Out with "AI" gives
								' keyword & "C:\Out\rien.ai" plus a line break; anything after the
								' keyword in the original is dropped.
								_initialisations.TexteMacro = _initialisations.TexteMacro & MotCle & DossierMultiple & "\rien.ai" & vbCrLf
							Case "SVG"
								_initialisations.TexteMacro = _initialisations.TexteMacro & MotCle & DossierMultiple & "\rien.svg" & vbCrLf
						End Select
						' The rewritten macro goes to MacroCopy.txt, overwritten on every pass,
						' and FichierMacro is pointed at it just before ExecuterMacro is called.
						Dim FileStreamMacro2 As New StreamWriter(NomM & "\Rennodex Alias\MacroCopy.txt", False, System.Text.Encoding.Unicode)
						FileStreamMacro2.Write(_initialisations.TexteMacro)
						FileStreamMacro2.Dispose()
						_initialisations.FichierMacro = NomM & "\Rennodex Alias\MacroCopy.txt"
						Select Case NumFenetre
							Case 1
								' The flag and the hidden box are restored when ExecuterMacro
								' returns, or by the Catch if an exception is thrown.
								_initialisations.YaMacroEnCours = True
								' Only the window being exported gets the 3D border and its radio
								' button checked; its picture box stays hidden while ExecuterMacro
								' runs.
								LireDonnees.Fform1.PictureBox20.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox21.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox22.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox19.BorderStyle = BorderStyle.Fixed3D
								LireDonnees.Fform1.RadioButton44.Checked = True
								LireDonnees.Fform1.PictureBox19.Hide()
								CommandesCartes.ExecuterMacro()
								LireDonnees.Fform1.PictureBox19.Show()
								_initialisations.YaMacroEnCours = False
							Case 2
								_initialisations.YaMacroEnCours = True
								LireDonnees.Fform1.PictureBox21.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox22.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox19.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox20.BorderStyle = BorderStyle.Fixed3D
								LireDonnees.Fform1.RadioButton45.Checked = True
								LireDonnees.Fform1.PictureBox20.Hide()
								CommandesCartes.ExecuterMacro()
								LireDonnees.Fform1.PictureBox20.Show()
								_initialisations.YaMacroEnCours = False
							Case 3
								_initialisations.YaMacroEnCours = True
								LireDonnees.Fform1.PictureBox22.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox19.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox20.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox21.BorderStyle = BorderStyle.Fixed3D
								LireDonnees.Fform1.RadioButton46.Checked = True
								LireDonnees.Fform1.PictureBox21.Hide()
								CommandesCartes.ExecuterMacro()
								LireDonnees.Fform1.PictureBox21.Show()
								_initialisations.YaMacroEnCours = False
							Case 4
								_initialisations.YaMacroEnCours = True
								LireDonnees.Fform1.PictureBox19.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox20.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox21.BorderStyle = BorderStyle.None
								LireDonnees.Fform1.PictureBox22.BorderStyle = BorderStyle.Fixed3D
								LireDonnees.Fform1.RadioButton47.Checked = True
								LireDonnees.Fform1.PictureBox22.Hide()
								CommandesCartes.ExecuterMacro()
								LireDonnees.Fform1.PictureBox22.Show()
								_initialisations.YaMacroEnCours = False
						End Select
					Catch ex As Exception
						' A failure in one window is reported and the loop moves on, so the
						' remaining windows are still exported.
						_initialisations.YaMacroEnCours = False
						Select Case NumFenetre
							Case 1
								LireDonnees.Fform1.PictureBox19.Show()
							Case 2
								LireDonnees.Fform1.PictureBox20.Show()
							Case 3
								LireDonnees.Fform1.PictureBox21.Show()
							Case 4
								LireDonnees.Fform1.PictureBox22.Show()
						End Select
						MsgBox(ex.Message, MsgBoxStyle.Exclamation)
					End Try
					NumFenetre += 1
				Loop
				' Runs after all four passes, even if some of them failed.
				EnregistrerMacroMultiple(DossierMultiple)
			End If
		End If


	End Sub

	Private Function SelectionDossierMultiple() As String

		' The new-folder button is allowed and browsing starts at the desktop.
		Dim SelectFichier As New FolderBrowserDialog
		SelectFichier.ShowNewFolderButton = True
		SelectFichier.RootFolder = Environment.SpecialFolder.Desktop
		Dim Titre As String
		Titre = _initialisations.RechercheResource("R829")
		SelectFichier.Description = Titre

		Dim FichierRes As String

		If SelectFichier.ShowDialog = DialogResult.OK Then
			FichierRes = SelectFichier.SelectedPath
		Else
			FichierRes = ""
			MsgBox(_initialisations.RechercheResource("R843"), MsgBoxStyle.Exclamation)
			Exit Function
		End If

		Dim FichierFinal As String
		FichierFinal = ""
		FichierFinal = FichierRes
		' A selected path normally exists already; the create call covers the case where it does
		' not.
		If Directory.Exists(FichierFinal) = False Then
			Directory.CreateDirectory(FichierFinal)
		End If

		SelectionDossierMultiple = FichierFinal

		' Repaints the main form after the dialog closes.
		LireDonnees.Fform1.Refresh()

	End Function

	Private Sub EnregistrerMacroMultiple(ByVal DossierFinal As String)

		Dim dtn As String
		' The Date.Now text has slashes turned into dots and colons into underscores, characters
		' Windows forbids in file names, so it can be part of the output name.
		dtn = CStr(Date.Now)
		dtn = Replace(dtn, "/", ".")
		dtn = Replace(dtn, ":", "_")

		'On va chercher la macro
		Dim NomShort As String
		Dim MacroP As String
		Dim MacCarte As String

		'On balaie les macros actives (deux fichiers NomShort$ et MacroP$)
		Dim raca As String
		' Every .txt in the Rennodex alias folder is read, but only Macro19 to Macro22 are kept;
		' MacroCopy.txt and any other file are skipped by the check below.
		Dim FileEntries() As String = Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Rennodex alias\", "*.txt")
		Dim fileName As String
		For Each raca In FileEntries
			fileName = raca.ToString
			NomShort = Path.GetFileNameWithoutExtension(fileName)
			MacroP = System.IO.File.ReadAllText(fileName)

			Select Case NomShort
				Case "Macro19"
					MacCarte = _initialisations.RechercheResource("R643") & DossierFinal & "\1.emf" & _initialisations.RechercheResource("R688")
					' Replaces each occurrence of keyword R643 followed by "0" and R689 with the
					' keyword, that window's N.emf path in the chosen folder, and R688; Macro19
					' gets 1.emf, and so on up to Macro22 with 4.emf.
					MacroP = Replace(MacroP, _initialisations.RechercheResource("R643") & "0" & _initialisations.RechercheResource("R689"), MacCarte)
				Case "Macro20"
					MacCarte = _initialisations.RechercheResource("R643") & DossierFinal & "\2.emf" & _initialisations.RechercheResource("R688")
					MacroP = Replace(MacroP, _initialisations.RechercheResource("R643") & "0" & _initialisations.RechercheResource("R689"), MacCarte)
				Case "Macro21"
					MacCarte = _initialisations.RechercheResource("R643") & DossierFinal & "\3.emf" & _initialisations.RechercheResource("R688")
					MacroP = Replace(MacroP, _initialisations.RechercheResource("R643") & "0" & _initialisations.RechercheResource("R689"), MacCarte)
				Case "Macro22"
					MacCarte = _initialisations.RechercheResource("R643") & DossierFinal & "\4.emf" & _initialisations.RechercheResource("R688")
					MacroP = Replace(MacroP, _initialisations.RechercheResource("R643") & "0" & _initialisations.RechercheResource("R689"), MacCarte)
			End Select

			'Par sécurité !
			If NomShort = "Macro19" OrElse NomShort = "Macro20" OrElse NomShort = "Macro21" OrElse NomShort = "Macro22" Then
				' Appends, so the four macros end up in one file in the order Directory.GetFiles
				' returned them, and a second export within the same second adds to that same
				' file.
				System.IO.File.AppendAllText(DossierFinal & "\Macro " & dtn & ".txt", MacroP, System.Text.Encoding.Default)
			End If

		Next

	End Sub

End Module
