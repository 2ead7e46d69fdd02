''' <summary>
''' Shows a language-specific HTML info page alongside FormMGO. On load it matches FormMGO's top and
''' height, sizes the browser to leave room for the button, sets the button caption from a resource
''' lookup, and navigates to a help file chosen by the language code. The button only hides the
''' form, so the same instance can be shown again.
''' </summary>
Public Class Form9

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' In WinForms, Load runs only when an instance is first shown, so re-showing a hidden form
        ' keeps its earlier sizing and page.
        Me.Hide()
    End Sub

    Private Sub Form9_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sinfo As String = ""

        Me.Top = FormMGO.Top
        Me.Height = FormMGO.Height
        ' This reserves 80 pixels below the browser, and the button sits 10 pixels under it: a
        ' height of 600 gives a 520-pixel browser and a button top of 530.
        WebBrowser1.Height = Me.Height - 80
        Button1.Top = WebBrowser1.Height + 10

        Button1.Text = RechercheResource("R064")

        Try
            ' The codes _B, _F and _H, and any unmatched code, all load the GB page.
            Select Case LangueShort
                Case "_A"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_FR.htm"
                Case "_B"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_GB.htm"
                Case "_C"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_SP.htm"
                Case "_D"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_PT.htm"
                Case "_E"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_DE.htm"
                Case "_F"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_GB.htm"
                Case "_G"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_IT.htm"
                Case "_H"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_GB.htm"
                Case "_J"
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_RO.htm"
                Case Else
                    sinfo = Application.StartupPath + "\Aides\MGO\Info_GB.htm"
            End Select

            WebBrowser1.Navigate(sinfo)
        Catch
        End Try
    End Sub

End Class
