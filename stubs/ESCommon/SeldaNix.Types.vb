' Stand-in for the types of ESCommon, the product's common COM library, that 001_SeldaNix uses.
Public Enum CESENUM_SYSID
    kSysIdAuthId = 1
    kSysIdDmBaseLineId
    kSysIdDmDocId
    kSysIdDmFileId
    kSysIdDmFolderId
    kSysIdDmRepoId
    kSysIdLogId
End Enum

' The state of a connection: the fields 001_SeldaNix reads (Types.vb adds workDir).
Partial Public Structure CESType_ConnState
    Public assigned As Boolean
    Public server As String
    Public db As String
    Public sesId As String
    Public userId As Integer
    Public userName As String
    Public port As Integer
    Public token As String
    Public ip As String
    Public computerName As String
    Public AppNo As Integer
End Structure
