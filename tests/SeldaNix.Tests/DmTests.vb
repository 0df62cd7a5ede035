Imports System.IO

Public Class DmTests
    Private ReadOnly db As String = Path.Combine(Path.GetTempPath(), "seldanix-" & Guid.NewGuid().ToString("N") & ".db")
    Private ReadOnly dba As IDBAccessor
    Private ReadOnly cs As ESCommon.CESType_ConnState

    Public Sub New()
        dba = New cDBAccessorCreator().CreateAccessor("", 0, db, "")
        Assert.True(dba.ExecSql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), New cESParams) AndAlso dba.CommitTrans(), dba.errDescription)
        cs = New ESCommon.CESType_ConnState With {.assigned = True, .db = db, .userId = 1, .userName = "admin", .sesId = "t"}
    End Sub

    Private Function NewFolder(name As String, Optional parent As Integer = 0) As DmFolder
        Dim f As New DmFolder(cs) With {.folderName = name, .parentFolderId = parent}
        Assert.True(f.Save(), f.errDescription)
        Return f
    End Function

    Private Sub Exec(sql As String, Optional p As cESParams = Nothing)
        Assert.True(dba.ExecSql(sql, If(p, New cESParams)) AndAlso dba.CommitTrans(), dba.errDescription)
    End Sub

    <Fact>
    Public Sub FolderTreeLoadsPathAndParent()
        Dim root As DmFolder = NewFolder("Projects")
        Dim child As DmFolder = NewFolder("Specs", root.folderId)
        Dim f As New DmFolder(cs)
        Assert.True(f.GetOne(child.folderId), f.errDescription)
        Assert.Equal(root.folderId & "=" & child.folderId & "=", f.pathId)
        Assert.Equal("Projects\Specs", f.pathName)
        Assert.Equal("Projects", f.parentFolderName)
        Assert.Equal(root.folderId & "=", f.parentPathId)
    End Sub

    ' A folder saved again, renamed, updates its row and keeps its one default privilege row.
    <Fact>
    Public Sub SavingAFolderAgainUpdatesIt()
        Dim f As DmFolder = NewFolder("Projects")
        f.folderName = "Plans"
        Assert.True(f.Save(), f.errDescription)
        Dim p As New cESParams
        p.SetInt(0, "folder_id", f.folderId)
        Assert.Equal("Plans", dba.SelectTable("DM_FOLDER", "", p).fieldsText("folder_name"))
        Assert.Equal(1, dba.SelectTable("DM_FOLDER_GRIVILEGE", "", p).rowCount)
    End Sub

    <Fact>
    Public Sub AclOfParentGivesEachUserItsRights()
        Dim root As DmFolder = NewFolder("Projects")
        Dim child As DmFolder = NewFolder("Specs", root.folderId)
        Dim acl As New DmAuthList()
        acl.Add(New DmAuth With {.userId = 1, .r = True, .w = True})
        acl.Add(New DmAuth With {.userId = 3, .r = True})
        root.auth = acl
        Assert.True(root.SaveAuth(), root.errDescription)
        Dim ua As New DmFolderUseAuth(False, False)
        Assert.True(child.GetUseAuth(ua, 3), child.errDescription)
        Assert.True(ua.r)
        Assert.False(ua.w)
        Assert.True(child.GetUseAuth(ua, 1))
        Assert.True(ua.w)
    End Sub

    <Fact>
    Public Sub DeleteWithoutWriteRightIsRefused()
        Dim f As DmFolder = NewFolder("Projects")
        Assert.False(f.Delete())
        Assert.Equal(20010, f.errNumber)
    End Sub

    <Fact>
    Public Sub SiblingNameIsNotUnique()
        Dim root As DmFolder = NewFolder("Projects")
        NewFolder("Specs", root.folderId)
        Dim f As New DmFolder(cs) With {.folderName = "Specs", .parentFolderId = root.folderId}
        Assert.False(f.CheckNameIsUnique())
        Assert.Equal(20005, f.errNumber)
        f.folderName = "Drawings"
        Assert.True(f.CheckNameIsUnique(), f.errDescription)
    End Sub

    <Fact>
    Public Sub CheckedOutDocIsFoundOnlyUnderPath()
        Dim root As DmFolder = NewFolder("Projects")
        Dim p As New cESParams
        p.SetText(1, "path_id", root.folderId & "=")
        Exec("INSERT INTO DM_DOC(docid, status, path_id) VALUES(1, 0, ?)", p)
        Dim ret As Boolean
        Assert.True(root.HasCheckedOutDoc(root.folderId & "=", ret))
        Assert.False(ret)
        Exec("UPDATE DM_DOC SET status = 1")
        Assert.True(root.HasCheckedOutDoc(root.folderId & "=", ret))
        Assert.True(ret)
    End Sub

    <Fact>
    Public Sub BaselineCopiesRepositoryVersionsAndIsListed()
        Exec("INSERT INTO DM_DOC_VER VALUES(5, 10, 2, '10.2', 'spec', 'S-1', 7, 'spec.doc'), (6, 11, 1, '11.1', 'other', 'O-1', 8, 'o.doc')")
        Dim bl As New DmBaseLine(cs) With {.repositoryId = 5, .baseLineName = "R1"}
        Assert.True(bl.CreateBaseLine(), bl.errDescription)
        Dim bls As New DmBaseLines(cs)
        Assert.True(bls.GetAll(5), bls.errDescription)
        Assert.Equal("R1", Assert.Single(bls.list).baseLineName)
        Dim p As New cESParams
        p.SetInt(0, "baseline_id", bl.baseLineId)
        Assert.Equal(1, dba.SelectTable("DM_BASELINE_DOC_VER_FILE", "", p).rowCount)
        Dim other As New DmBaseLine(cs) With {.repositoryId = 5}
        Assert.False(other.CheckNameIsUnique("R1"))
        Assert.Equal(20502, other.errNumber)
    End Sub

    <Fact>
    Public Sub DeletingAnotherBaselineKeepsTheLoadedOne()
        Dim other As New DmBaseLine(cs) With {.repositoryId = 6, .baseLineName = "R2"}
        Assert.True(other.CreateBaseLine(), other.errDescription)
        Dim bl As New DmBaseLine(cs) With {.repositoryId = 5, .baseLineName = "R1"}
        Assert.True(bl.CreateBaseLine(), bl.errDescription)
        Assert.True(bl.Delete(other.baseLineId), bl.errDescription)
        Assert.Equal("R1", bl.baseLineName)
        Dim p As New cESParams
        p.SetInt(0, "obj_id", other.baseLineId)
        p.SetInt(1, "op_type", CESENUM_DMLOG_OPTYPE.kDmLogOpDelete)
        Assert.Equal(6, dba.SelectTable("ES_DM_LOG", "", p).fieldsInt("rep_id"))
    End Sub

    <Fact>
    Public Sub LogEntryIsWrittenWithHeader()
        Dim log As New DmLog(cs)
        Assert.True(log.SaveNewLog("Edit", "", 9, CESENUM_DMLOG_OBJTYPE.kObjIsFolder, CESENUM_DMLOG_OPTYPE.kDmLogOpUpdate, "renamed", 2, "1=9="), log.errDescription)
        Dim rs As IESRecordset = dba.SelectTable("ES_DM_LOG", "", New cESParams)
        Assert.Equal(9, rs.fieldsInt("obj_id"))
        Assert.Equal("renamed", rs.fieldsText("op_spec"))
        Dim p As New cESParams
        p.SetText(0, "log_id", rs.fieldsText("log_id"))
        Assert.Equal("Edit", dba.SelectTable("ES_SP_SaveSysLogV2", "", p).fieldsText("vtype"))
    End Sub

    <Fact>
    Public Sub UnassignedConnectionIsRefused()
        Dim f As New DmFolder(New ESCommon.CESType_ConnState With {.db = db})
        Assert.False(f.connected)
        Assert.Equal(10000, f.errNumber)
    End Sub

    <Fact>
    Public Sub WorkDirSavedFirstIsReadBack()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(Path.Combine(dir, "bin"))
        File.Delete(Path.Combine(dir, "bin", "DmSetting.ini"))
        Dim w As New DmSetting()
        Assert.True(w.SetWorkDir("/data/work"), w.errDescription)
        Dim s As New DmSetting()
        Assert.Equal("/data/work", s.GetWorkDir())
        Assert.Equal(0, s.errNumber)
    End Sub
End Class
