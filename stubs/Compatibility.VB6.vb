' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), not to be had here: only the members Terrain14 calls.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    Friend Module Support

        ''' <summary>Returns a copy of the array (elements copied by value, references shared).</summary>
        Public Function CopyArray(ByVal Source As Array) As Array
            If Source Is Nothing Then Return Nothing
            Return CType(Source.Clone(), Array)
        End Function

        ''' <summary>VB6 Format: a numeric string is formatted as the number it holds; the rest goes to Strings.Format.</summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If TypeOf Expression Is String AndAlso Information.IsNumeric(Expression) Then
                Expression = CDbl(Expression)
            End If
            Return Strings.Format(Expression, Style)
        End Function

    End Module

End Namespace
