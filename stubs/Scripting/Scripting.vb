' Stand-in for the Scripting runtime's Dictionary: a keyed collection that keeps the order of adding.
Public Class Dictionary
    Private ReadOnly d As New System.Collections.Specialized.OrderedDictionary

    Public Sub Add(ByVal Key As Object, ByVal Item As Object)
        d.Add(Key, Item)
    End Sub

    Public Function Exists(ByVal Key As Object) As Boolean
        Return d.Contains(Key)
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return d.Count
        End Get
    End Property

    Public Function Items() As Object()
        Dim a(d.Count - 1) As Object
        d.Values.CopyTo(a, 0)
        Return a
    End Function

    Public Function Keys() As Object()
        Dim a(d.Count - 1) As Object
        d.Keys.CopyTo(a, 0)
        Return a
    End Function
End Class
