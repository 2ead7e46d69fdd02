<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form9
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Button1 = New Button()
        WebBrowser1 = New WebBrowser()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(222, 730)
        Button1.Name = "Button1"
        Button1.Size = New Size(140, 23)
        Button1.TabIndex = 0
        Button1.Text = "Fermer la fenêtre"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' WebBrowser1
        ' 
        WebBrowser1.Location = New Point(0, 0)
        WebBrowser1.MinimumSize = New Size(20, 20)
        WebBrowser1.Name = "WebBrowser1"
        WebBrowser1.Size = New Size(581, 720)
        WebBrowser1.TabIndex = 1
        ' 
        ' Form9
        ' 
        AutoScaleMode = AutoScaleMode.Inherit
        BackColor = Color.AliceBlue
        ClientSize = New Size(584, 761)
        ControlBox = False
        Controls.Add(WebBrowser1)
        Controls.Add(Button1)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        MaximizeBox = False
        MinimizeBox = False
        Name = "Form9"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Aide"
        ResumeLayout(False)
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents WebBrowser1 As WebBrowser
End Class
