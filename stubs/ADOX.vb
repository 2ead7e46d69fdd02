' Stand-in for ADOX (ADO Ext. for DDL, COM), not to be had here: the catalogue of an Excel workbook, whose tables are sheets written with NPOI.
Imports System.Data.OleDb

Namespace Global.ADOX

    Public Enum DataTypeEnum
        adInteger = 3
        adDouble = 5
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    ''' <summary>The workbook named by "Data Source" in the connection string given to ActiveConnection.</summary>
    Public Class Catalog
        Private Chaine As String
        Public ReadOnly Property Tables As Tables

        Public Sub New()
            Tables = New Tables(Me)
        End Sub

        Public Property ActiveConnection As Object
            Get
                Return Chaine
            End Get
            Set(value As Object)
                Chaine = If(value Is Nothing, Nothing, CStr(value))
            End Set
        End Property

        Friend ReadOnly Property Chemin As String
            Get
                If Chaine Is Nothing Then Throw New InvalidOperationException("Le catalogue n'a pas de connexion active.")
                Return ClasseurExcel.LireCle(Chaine, "Data Source")
            End Get
        End Property
    End Class

    Public Class Tables
        Private ReadOnly Catalogue As Catalog

        Friend Sub New(ByVal Catalogue As Catalog)
            Me.Catalogue = Catalogue
        End Sub

        Public Sub Append(ByVal Item As Object)
            Dim NouvelleTable As Table = CType(Item, Table)
            ClasseurExcel.CreerTable(Catalogue.Chemin, NouvelleTable.Name, NouvelleTable.Columns.Liste)
        End Sub

        Public Sub Delete(ByVal Item As Object)
            ClasseurExcel.SupprimerTable(Catalogue.Chemin, CStr(Item))
        End Sub
    End Class

    Public Class Table
        Public Property Name As String
        Public ReadOnly Property Columns As New Columns
    End Class

    Public Class Columns
        Friend ReadOnly Liste As New List(Of KeyValuePair(Of String, Integer))

        ''' <summary>A column by name and type; the defined size does not bound a sheet's cells.</summary>
        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            Liste.Add(New KeyValuePair(Of String, Integer)(CStr(Item), CInt(Type)))
        End Sub
    End Class

End Namespace
