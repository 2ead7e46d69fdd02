Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary


Partial Public Class DataProvider

    Public Sub New()
       
    End Sub

    ''' <summary>
    ''' Deserialize and return the object that contains our database
    ''' </summary>
    Public Overridable Function LoadFromFile(fileName As String) As ObjectsBuffer

        Try
            If Not File.Exists(fileName) Then Return Nothing
            Dim Bin As New BinaryFormatter
            Using fs As New FileStream(fileName, FileMode.Open)
                Return Bin.Deserialize(fs)
            End Using
        Catch ex As Exception
            Throw New ApplicationException("File failed to load.", ex)

        End Try
    End Function

    ''' <summary>
    ''' Serialize and save to disk the object that contains our database
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, Buffer As ObjectsBuffer)

        Try
            Dim Bin As New BinaryFormatter
            Using fs As New FileStream(fileName, FileMode.Create)
                Bin.Serialize(fs, Buffer)
            End Using
        Catch ex As Exception
            Throw New ApplicationException("Save Failed.", ex)
        End Try

    End Sub

End Class
