' Stand-in for IWshRuntimeLibrary (Windows Script Host, COM), not to be had here: special folders, and shortcuts written as freedesktop link entries (Type=Link, URL=file://...) that CreateShortcut reads back.
Imports System.IO

Namespace Global.IWshRuntimeLibrary

    Public Class WshShell
        Public ReadOnly Property SpecialFolders As New WshCollection

        ''' <summary>The shortcut at that path: read from the file when it exists, else a new one that Save writes there.</summary>
        Public Function CreateShortcut(ByVal PathLink As String) As IWshShortcut
            Dim Raccourci As New IWshShortcut(PathLink)
            If File.Exists(PathLink) Then
                For Each Ligne As String In File.ReadAllLines(PathLink)
                    Dim i As Integer = Ligne.IndexOf("="c)
                    If i < 0 Then Continue For
                    Dim Valeur As String = Ligne.Substring(i + 1)
                    Select Case Ligne.Substring(0, i).Trim()
                        Case "URL"
                            Raccourci.TargetPath = If(Valeur.StartsWith("file:"), New Uri(Valeur).LocalPath, Valeur)
                        Case "Comment"
                            Raccourci.Description = Valeur
                        Case "X-WindowStyle"
                            Integer.TryParse(Valeur, Raccourci.WindowStyle)
                    End Select
                Next
            End If
            Return Raccourci
        End Function
    End Class

    Public Class WshCollection
        ''' <summary>A folder by its Windows Script Host name ("MyDocuments", "Desktop"...); "" for an unknown name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim Dossier As Environment.SpecialFolder
                If [Enum].TryParse(CStr(Index), True, Dossier) Then Return Environment.GetFolderPath(Dossier)
                Return ""
            End Get
        End Property
    End Class

    Public Class IWshShortcut
        Public ReadOnly Property FullName As String
        Public Property TargetPath As String = ""
        Public Property WindowStyle As Integer = 1
        Public Property Description As String = ""

        Friend Sub New(ByVal FullName As String)
            Me.FullName = FullName
        End Sub

        Public Sub Save()
            ' Windows separators become "/" so that the link leads to the file on this system.
            Dim Cible As String = TargetPath.Replace("\", "/")
            Dim Url As String = If(Path.IsPathRooted(Cible), New Uri(Cible).AbsoluteUri, Cible)
            File.WriteAllLines(FullName, {"[Desktop Entry]", "Type=Link", "Name=" & Path.GetFileNameWithoutExtension(FullName),
                                          "Comment=" & Description, "URL=" & Url, "X-WindowStyle=" & WindowStyle.ToString()})
        End Sub
    End Class

End Namespace
