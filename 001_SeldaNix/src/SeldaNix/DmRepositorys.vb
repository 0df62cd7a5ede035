' Loads repository records into a BaseDocumentCollection of DmRepository objects. Both loaders
' reset the error state, clear the collection, run one query through m_oDba, check it with
' m_err.CheckExecIsOk, and then add one DmRepository per row, filled by SetPropFromRs. They return
' True on success, including an empty result, and return False after recording a COM or other
' error in m_err.
Imports SeldaNix
Imports CoDBCommonLib
Imports ESCommon
Namespace SeldaNix
Public Class DmRepositorys
  Inherits BaseDocumentCollection(Of DmRepository)

  Public Sub New()
    MyBase.New(True)
  End Sub

  Public Sub New(ByVal connState As CESType_ConnState, Optional ByVal otherDb As String = "")
    MyBase.New(connState, otherDb)
  End Sub

  Public Function GetAll() As Boolean

    '重置错误信息
    m_err.Reset()

    Try
      Dim objOb As DmRepository
      Dim objP As cESParams
      Dim objRs As IESRecordset

      '清空集合
      Call Me.Clear()

      objP = New cESParams
      ' The whole tbrepository table is read, with every other argument left empty.
      objRs = m_oDba.SelectTable("tbrepository", "", objP, "", "", "")

      If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then
        Return False
      End If

      ' An empty recordset counts as success and leaves the collection empty, since it was cleared
      ' above.
      If objRs.eof Then Return True
      Do While Not objRs.eof

        objOb = New DmRepository(m_oConnState)

        objOb.SetPropFromRs(objRs)

        Me.Add(objOb)

        objRs.MoveNext()
      Loop

      Return True
    Catch ex As Runtime.InteropServices.COMException
      '操作数据库错误
      m_err.SetError(ex)
    Catch ex As Exception
      ' Other failures are recorded under code 20110 with the exception message, and the method
      ' falls through to return False.
      m_err.SetError(20110, ex.Message)
    End Try

    Return False
  End Function


  Public Function GetAllCanManage(ByVal userId As Integer) As Boolean

    '重置错误信息
    m_err.Reset()

    Try
      Dim objOb As DmRepository
      Dim objP As cESParams
      Dim objRs As IESRecordset

      '清空集合
      Call Me.Clear()

      objP = New cESParams
      ' One parameter serves every @KEY1 placeholder.
      objP.SetInt(0, "KEY1", userId, False, "")


      Dim sSql As String = ""
      sSql = "SELECT * FROM ("
      ' The first row set holds the repositories for which the user has a privilege row.
      sSql &= "SELECT T1.*,1 AS OPCODE FROM tbRepository T1 INNER JOIN tbRepositoryPriv T2 ON T1.ID=T2.RepositoryID WHERE T2.UserID=@KEY1 "
      ' Privilege rows are tagged 1 and MainUser rows 2; a repository found both ways is taken
      ' only once, from the privilege rows.
      sSql &= "UNION SELECT *,2 AS OPCODE FROM tbRepository WHERE MainUser=@KEY1 "
      sSql &= "AND NOT EXISTS (SELECT 1 FROM tbRepositoryPriv P WHERE P.RepositoryID=tbRepository.ID AND P.UserID=@KEY1)"
      ' Rows come out with privileged repositories first, then ordered by Code; the outer SELECT *
      ' also returns the OPCODE column.
      sSql &= ")T ORDER BY OPCODE,Code"

      objRs = m_oDba.ExecQuery(sSql, objP, "")

      If Not m_err.CheckExecIsOk(m_oDba, Me.ToString) Then
        Return False
      End If

      If objRs.eof Then Return True
      Do While Not objRs.eof

        objOb = New DmRepository(m_oConnState)

        objOb.SetPropFromRs(objRs)

        Me.Add(objOb)

        objRs.MoveNext()
      Loop

      Return True
    Catch ex As Runtime.InteropServices.COMException
      '操作数据库错误
      m_err.SetError(ex)
    Catch ex As Exception
      ' Error code 20111 tells failures here apart from GetAll's 20110.
      m_err.SetError(20111, ex.Message)
    End Try

    Return False
  End Function

End Class
End Namespace
