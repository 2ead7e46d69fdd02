' Stand-in for ADODB (ActiveX Data Objects, COM), not to be had here: a connection that runs INSERT statements on an Excel workbook held open with NPOI and written back on Close.
Imports System.Data.OleDb

Namespace Global.ADODB

    Public Class Connection
        Public Property ConnectionString As String
        Private Classeur As Global.NPOI.SS.UserModel.IWorkbook
        Private Chemin As String

        Public Sub Open(Optional ByVal ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Chemin = ClasseurExcel.LireCle(Me.ConnectionString, "Data Source")
            Classeur = ClasseurExcel.OuvrirClasseur(Chemin, False)
        End Sub

        Public Function Execute(ByVal CommandText As String) As Object
            If Classeur Is Nothing Then Throw New InvalidOperationException("La connexion n'est pas ouverte.")
            ClasseurExcel.Inserer(Classeur, Chemin, CommandText)
            Return Nothing
        End Function

        Public Sub Close()
            If Classeur Is Nothing Then Throw New InvalidOperationException("La connexion n'est pas ouverte.")
            ClasseurExcel.EnregistrerClasseur(Classeur, Chemin)
            Classeur = Nothing
        End Sub

        Public ReadOnly Property State As Integer
            Get
                Return If(Classeur Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property
    End Class

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    ''' <summary>Declared by SQL.ConstruireBDD, which reads nothing through it.</summary>
    Public Class Recordset
    End Class

End Namespace
