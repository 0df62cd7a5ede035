Imports ESCommon

Namespace SeldaNix
''' <summary>
''' A list of business objects that shares BusinessObject's connection and error handling.
''' </summary>
Public MustInherit Class BaseDocumentCollection(Of T)
    Inherits BusinessObject

    Protected m_oList As New List(Of T)
    Protected m_bCanFindByKey As Boolean

    Public Sub New(canFindByKey As Boolean, Optional flag As Boolean = False)
        m_bCanFindByKey = canFindByKey
    End Sub

    Public Sub New(connState As CESType_ConnState, otherDb As String, Optional canFindByKey As Boolean = False, Optional flag As Boolean = False)
        MyBase.New(connState, otherDb)
        m_bCanFindByKey = canFindByKey
    End Sub

    Public ReadOnly Property list As List(Of T)
        Get
            Return m_oList
        End Get
    End Property

    Public ReadOnly Property count As Integer
        Get
            Return m_oList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As T
        Get
            Return m_oList(index)
        End Get
    End Property

    Public Sub Add(item As T)
        m_oList.Add(item)
    End Sub

    Public Sub Clear()
        m_oList.Clear()
    End Sub
End Class

''' <summary>
''' Base of the business objects that are always connected on creation.
''' </summary>
Public MustInherit Class Bo
    Inherits BusinessObject

    Public Sub New(connState As CESType_ConnState, otherDb As String)
        MyBase.New(connState, otherDb)
    End Sub
End Class
End Namespace
