''' <summary>
''' Names of the files in use (map, table, sheet, columns, lines, name variable), written by the
''' file readers and the macro engine.
''' </summary>
Public Class Form8

End Class
