' Stand-in for ESCore11, the application server's case, template, rule and workflow library:
' the base every server object shares (its connection and last error), the lists the library
' hands out, and xlFunc's A1 addresses.

' A server object keeps the connection state it was given (ESCommon.ServerObject) and the
' local connection.
Public MustInherit Class ESServerObject
    Inherits ESCommon.ServerObject
    Protected mLocal As zenvoRia.cConnection

    Protected Friend Sub Attach(ByVal state As ESCommon.CESType_ConnState, ByVal localConn As zenvoRia.cConnection)
        mLocal = localConn
        SetState(state)
    End Sub
End Class

' A list the server fills: 1-based positions, or keys when the index is a String; an absent key
' gives Nothing.
Public Class ESList(Of T)
    Inherits ESServerObject
    Implements IEnumerable
    Private ReadOnly mItems As New List(Of T)
    Private ReadOnly mKeys As New List(Of String)

    Public ReadOnly Property Count() As Integer
        Get
            Return mItems.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Object) As T
        Get
            If TypeOf index Is String Then
                Dim i As Integer = mKeys.FindIndex(Function(k) String.Equals(k, CStr(index), StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Return Nothing
                Return mItems(i)
            End If
            Return mItems(CInt(index) - 1)
        End Get
    End Property

    Public Sub Add(ByVal value As T, Optional ByVal key As String = Nothing)
        mItems.Add(value)
        mKeys.Add(key)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mItems.GetEnumerator()
    End Function
End Class

' A1-style addresses of the sheet cells the book works on.
Public Class xlFunc
    Public Function CellCombiner(ByVal r As Integer, ByVal c As Integer) As String
        Dim col As String = ""
        Do While c > 0
            col = Chr(65 + (c - 1) Mod 26) & col
            c = (c - 1) \ 26
        Loop
        Return col & r
    End Function

    Public Function rngAddress(ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer) As String
        If r1 = r2 AndAlso c1 = c2 Then Return CellCombiner(r1, c1)
        Return CellCombiner(r1, c1) & ":" & CellCombiner(r2, c2)
    End Function
End Class
