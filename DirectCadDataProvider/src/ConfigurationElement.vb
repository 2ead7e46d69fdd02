<Serializable()>
Public Class ConfigurationElement
    'stile di disegno predefinito letto da ObjectsBuffer.SetDefaultStyle
    Public ForeColor As Integer
    Public LineStyle As Integer
    Public DrawWidth As Integer
End Class
