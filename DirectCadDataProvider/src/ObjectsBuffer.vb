' Keeps a growable 1-based array of Record entries, where nObj counts filled slots and MaxObj is
' the allocated upper bound; slot 0 is carried along by copies but never filled by Add. Add grows
' the array by doubling, AddRange appends another buffer's entries, and Clear either resets to ten
' slots or drops the records whose Source equals a code, compared case-insensitively under Option
' Compare Text.
Option Compare Text
Option Explicit On

Imports System.Collections.Generic
Imports System.IO.File
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()>
Public Class ObjectsBuffer
    Implements IDisposable

    Public Sub AddRange(e As ObjectsBuffer)
        Dim NewObNum As Integer = Me.nObj + e.nObj
        Dim I As Integer = 0
        Dim NewArray(NewObNum) As Record
        ' Copies slots 0 through nObj, so slot 0 travels with the data, and the other buffer's
        ' entries then land from nObj+1 on.
        Array.Copy(Me.Obj, NewArray, Me.nObj + 1)
        I = Me.nObj
        For n As Integer = 1 To e.nObj
            I = I + 1
            NewArray(I) = e.Obj(n)
        Next

        ReDim Me.Obj(NewObNum)
        NewArray.CopyTo(Me.Obj, 0)
        Me.nObj = NewObNum
        ' Capacity now equals the count, so the next Add reallocates.
        Me.MaxObj = NewObNum
    End Sub

    Public Curfile As String
    Public Size As Box2
    Public Obj() As Record
    Public nObj As Integer

    Private MaxObj As Integer = 10

    Public RealExtents As Box2

    Public Sub New()
        ReDim Obj(MaxObj)
    End Sub

    Public Function SetDefaultStyle(cfg As ConfigurationElement)
        Dim ret As Record
        ret.Color = cfg.ForeColor
        ret.DrawStyle = cfg.LineStyle
        ret.DrawWidth = cfg.DrawWidth
        Return ret
    End Function

    Public Sub CopyPointListToCad(p As Object, ByVal Cad As Object, ByVal Style As Record, ObjCategory As String)
        Dim Pts() As Coord3 = p.CopyToArray
        Style.Source = ObjCategory
        Cad.LoadPointsArray(Pts, p.Count, Style)
        Pts = Nothing
    End Sub

    Public Sub Clear(Code As String)
        If Code = "" Then
            Call Clear()
            Exit Sub
        End If

        Dim bMatch As Boolean = False
        Dim tempObj(nObj) As Record
        Dim tempI As Integer
        For i As Integer = 1 To nObj
            If Obj(i).Source <> Code Then
                tempI += 1
                tempObj(tempI) = Obj(i)
            Else
                bMatch = True
            End If
        Next

        ' The array is rebuilt only when some record was removed; with 3 records and one match,
        ' nObj becomes 2 and Obj is resized to an upper bound of 2.
        If bMatch Then
            ReDim Obj(tempI)
            nObj = tempI
            Array.Copy(tempObj, Obj, nObj + 1)
            MaxObj = nObj
            tempObj = Nothing
        End If
    End Sub

    Public Sub Clear()
        nObj = 0
        MaxObj = 10
        ReDim Obj(MaxObj)
    End Sub

    Public Function Add(ByVal r As Record) As Integer
        nObj += 1
        ' With MaxObj 10, the tenth Add doubles capacity to 20 before storing.
        If nObj >= MaxObj Then
            ReallocateObjectArray()
        End If
        Obj(nObj) = r
        Return nObj
    End Function

    Private Overloads Sub ReallocateObjectArray()
        MaxObj *= 2
        ' Covers a capacity that doubling cannot lift past nObj, such as 0 after Clear(Code)
        ' removed every record: nObj 1 then gives MaxObj 2.
        If nObj >= MaxObj Then MaxObj = nObj * 2
        ReDim Preserve Obj(MaxObj)
    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clears only on the first call; later calls do nothing.
        If Not Me.disposedValue Then
            Clear()

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura nel metodo Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
