' Stand-in for NfsWrapper, the client of the product's file server: a repository's files are kept
' in the local folder nfs\<repository id> beside the database file of the connection state.
Imports System.IO

Public Module NfsWrapper
    Public ReadOnly Instance As New NfsClient
End Module

Public Class NfsClient
    Private m_root As String = "nfs"
    Public Property errNumber As Integer
    Public Property errDescription As String = ""

    Public Function Connect(connState As Object) As Boolean
        Return Attempt(Sub() m_root = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(CStr(connState.db))), "nfs"))
    End Function

    Public Function UploadFile(repoId As Integer, localFile As String, phyurl As String) As Boolean
        Return Attempt(Sub() Copy(localFile, Repo(repoId, phyurl)))
    End Function

    Public Function CopyFileTo(repoId As Integer, src As String, dest As String) As Boolean
        Return Attempt(Sub() Copy(Repo(repoId, src), Repo(repoId, dest)))
    End Function

    Public Function DeleteFile(repoId As Integer, phyurl As String) As Boolean
        Return Attempt(Sub() File.Delete(Repo(repoId, phyurl)))
    End Function

    Public Function DownFile(repoId As Integer, localFolder As String, localName As String, phyurl As String) As Boolean
        Return Attempt(Sub() Copy(Repo(repoId, phyurl), Path.Combine(localFolder, localName)))
    End Function

    Public Function DownFile(phyurl As String, repoId As Short, src As String, localFolder As String, localName As String) As Boolean
        Return DownFile(repoId, localFolder, localName, phyurl)
    End Function

    Public Function RenameFolder(repoId As Integer, oldPath As String, newPath As String) As Boolean
        Return Attempt(Sub() Directory.Move(Repo(repoId, ""), Path.Combine(m_root, newPath)))
    End Function

    Public Function Mk(server As String, port As Integer, dir As String, subDir As String) As Boolean
        Return Attempt(Sub() Directory.CreateDirectory(Path.Combine(m_root, dir, subDir)))
    End Function

    ' The free space of the store's drive, in bytes.
    Public Function getSpace(server As String, port As Integer, ByRef xml As String) As Boolean
        Dim s As String = ""
        Dim ok As Boolean = Attempt(Sub() s = "<space free=""" & New DriveInfo(Path.GetFullPath(m_root)).AvailableFreeSpace & """/>")
        xml = s
        Return ok
    End Function

    Public Function backRepository(repoId As Integer, dir As String, withHis As Boolean) As Boolean
        Return Attempt(Sub() CopyTree(Repo(repoId, ""), dir))
    End Function

    Public Function copyOnRepository(repoId As Integer, dir As String, withHis As Boolean) As Boolean
        Return backRepository(repoId, dir, withHis)
    End Function

    Public Function copyToRepository(repoId As Integer, dir As String, withHis As Boolean) As Boolean
        Return backRepository(repoId, dir, withHis)
    End Function

    Public Function UploadRepository(repoId As Integer, server As String, port As Integer, dir As String, withHis As Boolean) As Boolean
        Return Attempt(Sub() CopyTree(dir, Repo(repoId, "")))
    End Function

    Private Function Repo(repoId As Integer, name As String) As String
        Return Path.Combine(m_root, repoId.ToString(), name)
    End Function

    Private Shared Sub Copy(src As String, dest As String)
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(dest)))
        File.Copy(src, dest, True)
    End Sub

    Private Shared Sub CopyTree(src As String, dest As String)
        For Each f As String In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Copy(f, Path.Combine(dest, f.Substring(src.Length).TrimStart(Path.DirectorySeparatorChar)))
        Next
    End Sub

    Private Function Attempt(work As Action) As Boolean
        errNumber = 0 : errDescription = ""
        Try
            work()
            Return True
        Catch ex As Exception
            errNumber = -1 : errDescription = ex.Message
            Return False
        End Try
    End Function
End Class
