''' <summary>
''' Holds a face's index collection, created empty by the constructor, with a non-planar flag and a
''' group id.
''' </summary>
<System.Runtime.InteropServices.ProgId("cFace_NET.cFace")> _
Public Class cFace
    Public Indexes As Collection
    Public UnPlanarFace As Boolean

#Region "ClassConstructorDestructor"
    Private Sub Init()
        Indexes = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Init()
    End Sub
#End Region

    Public GroupID As Integer
End Class
