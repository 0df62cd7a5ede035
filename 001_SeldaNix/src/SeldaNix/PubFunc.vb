Imports System.IO

Namespace SeldaNix
''' <summary>
''' Helpers for lists, paths and file sizes.
''' </summary>
Public Module PubFunc
    ''' <summary>
    ''' Appends item to the sep-separated list; unless ignoreRepeat, an item already in the list
    ''' is not added again.
    ''' </summary>
    Public Function AppItemToList(item As String, ByRef list As String, Optional sep As String = ",", Optional ignoreRepeat As Boolean = False) As Boolean
        If String.IsNullOrEmpty(list) Then
            list = item
        ElseIf ignoreRepeat OrElse InStr(sep & list & sep, sep & item & sep) = 0 Then
            list = list & sep & item
        End If
        Return True
    End Function

    Public Function GetFileSizeSpec(g As Integer, m As Integer, kb As Integer) As String
        If g > 0 Then Return g & "G " & m & "M"
        If m > 0 Then Return m & "M " & kb & "KB"
        Return kb & "KB"
    End Function

    Public Sub AppendPathSplitChar(ByRef path As String, sep As String)
        If Not path.EndsWith(sep) Then path &= sep
    End Sub

    ''' <summary>
    ''' The size of a file split into whole gigabytes, megabytes and kilobytes (rounded up).
    ''' </summary>
    Public Function getFileSpace(file As String, ByRef g As Long, ByRef m As Long, ByRef kb As Long) As Boolean
        If Not System.IO.File.Exists(file) Then Return False
        Dim size As Long = New FileInfo(file).Length
        g = size >> 30
        m = (size >> 20) And 1023
        kb = ((size And &HFFFFF) + 1023) >> 10
        Return True
    End Function

    ''' <summary>
    ''' A key that marks one check-out.
    ''' </summary>
    Public Function getRandDocCheckOut() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>
    ''' A versioned file name ("part.prt.3") without its numeric version suffix ("part.prt").
    ''' </summary>
    Public Function ProFileNameNoVer(name As String) As String
        Dim ext As String = Path.GetExtension(name)
        Return If(ext.Length > 1 AndAlso IsNumeric(ext.Substring(1)), Path.GetFileNameWithoutExtension(name), name)
    End Function

    ''' <summary>
    ''' The file name of a document in folder: for versioned files (caxDocType 2) the highest
    ''' version present there, otherwise the user's file name.
    ''' </summary>
    Public Function realFileName(caxDocType As Integer, folder As String, fileNameUser As String) As String
        If caxDocType <> 2 OrElse Not Directory.Exists(folder) Then Return fileNameUser
        Dim best As String = fileNameUser, bestVer As Integer = -1
        For Each f As String In Directory.GetFiles(folder, ProFileNameNoVer(fileNameUser) & ".*")
            Dim ext As String = Path.GetExtension(f).Substring(1)
            If IsNumeric(ext) AndAlso CInt(ext) > bestVer Then bestVer = CInt(ext) : best = Path.GetFileName(f)
        Next
        Return best
    End Function
End Module

''' <summary>
''' A node of a document dependency tree.
''' </summary>
Public Class DTreeNode
    Public id As Integer
    Public name As String
    Public Children As New List(Of DTreeNode)

    ''' <summary>
    ''' Finds the node with this id in this subtree; node stays unchanged when there is none.
    ''' </summary>
    Public Function findNode(id As Integer, ByRef node As DTreeNode) As Boolean
        If Me.id = id Then node = Me : Return True
        For Each c As DTreeNode In Children
            If c.findNode(id, node) Then Return True
        Next
        Return False
    End Function
End Class
End Namespace
