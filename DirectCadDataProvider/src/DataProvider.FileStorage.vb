Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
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
            Dim Bin As New BinaryFormatter With {.Binder = New BufferBinder}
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

    ''' <summary>
    ''' Lets the formatter build only the types an ObjectsBuffer save holds: those of this library
    ''' and the framework's primitives and strings. Any other type in the file is refused.
    ''' </summary>
    Private Class BufferBinder
        Inherits SerializationBinder

        Private Shared ReadOnly Admis As Type() = {GetType(String), GetType(Boolean), GetType(Byte), GetType(Char), GetType(Short), GetType(Integer), GetType(Long), GetType(Single), GetType(Double), GetType(Decimal), GetType(Date)}

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim Biblio As Assembly = GetType(ObjectsBuffer).Assembly
            Dim t As Type
            If New AssemblyName(assemblyName).Name = Biblio.GetName().Name Then
                t = Biblio.GetType(typeName, False)
            Else
                t = Array.Find(Admis, Function(a) a.FullName = typeName)
            End If
            If t Is Nothing Then Throw New SerializationException("Type not allowed in a drawing file: " & typeName)
            Return t
        End Function
    End Class

End Class
