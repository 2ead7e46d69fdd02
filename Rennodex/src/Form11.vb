''' <summary>
''' Koroskop: Panel2 holds one check box per crossed category; each one redraws the map through
''' KOROSCKOP.CaseACocherKoroskop_CheckedChanged.
''' </summary>
Public Class Form11

    Private Sub Panel2_ControlAdded(sender As Object, e As ControlEventArgs) Handles Panel2.ControlAdded
        If TypeOf e.Control Is CheckBox Then
            AddHandler CType(e.Control, CheckBox).CheckedChanged, AddressOf KOROSCKOP.CaseACocherKoroskop_CheckedChanged
        End If
    End Sub

End Class
