' The program's start, once for the whole run: the main window Fform1 is shown as Rennodex.exe shows
' it, so its Load sets DossierDemarrageRennodex, reads Sprache.spr and sets the defaults. Every test
' class calls it first; the window stays open until the runner ends.
Module Demarrage
    Public Sub DemarrerProgramme()
        If Not Fform1.Created Then Fform1.Show()
    End Sub
End Module
