' Runs the document-management jobs of 001_SeldaNix that work on the SQLite stand-in.
' Usage: SeldaNixExample.exe [database file, default seldanix.db beside the program]
Imports System.IO

Module Program
    Function Main(args As String()) As Integer
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim db As String = Path.GetFullPath(If(args.Length > 0, args(0), Path.Combine(dir, "seldanix.db")))
        File.Delete(db)
        Dim dba As IDBAccessor = New cDBAccessorCreator().CreateAccessor("", 0, db, "")
        If Not dba.ExecSql(File.ReadAllText(Path.Combine(dir, "schema.sql")), New cESParams) OrElse Not dba.CommitTrans() Then Return Fail(dba.errDescription)

        Dim cs As New ESCommon.CESType_ConnState With {.assigned = True, .db = db, .userId = 1, .userName = "admin", .sesId = "example"}

        ' A folder tree: a root and a child below it.
        Dim root As New DmFolder(cs) With {.folderName = "Projects"}
        If Not root.Save() Then Return Fail(root.errDescription)
        Dim child As New DmFolder(cs) With {.folderName = "Specs", .parentFolderId = root.folderId}
        If Not child.Save() Then Return Fail(child.errDescription)
        Dim loaded As New DmFolder(cs)
        If Not loaded.GetOne(child.folderId) Then Return Fail(loaded.errDescription)
        Console.WriteLine("folder {0}: path {1} ({2}), parent {3}", loaded.folderName, loaded.pathName, loaded.pathId, loaded.parentFolderName)

        ' The root's ACL grants user 1 read and write; the child inherits it.
        Dim acl As New DmAuthList()
        acl.Add(New DmAuth With {.userId = 1, .r = True, .w = True})
        root.auth = acl
        If Not root.SaveAuth() Then Return Fail(root.errDescription)
        Dim rights As New DmFolderUseAuth(False, False)
        If Not loaded.GetUseAuth(rights, 1) Then Return Fail(loaded.errDescription)
        Console.WriteLine("user 1 on {0}: read {1}, write {2}", loaded.folderName, rights.r, rights.w)

        ' A baseline of repository 1, then the repository's baselines.
        Dim bl As New DmBaseLine(cs) With {.repositoryId = 1, .baseLineName = "Release 1", .description = "first"}
        If Not bl.CreateBaseLine() Then Return Fail(bl.errDescription)
        Dim bls As New DmBaseLines(cs)
        If Not bls.GetAll(1) Then Return Fail(bls.errDescription)
        For Each b As DmBaseLine In bls.list
            Console.WriteLine("baseline {0}: {1}, {2:yyyy-MM-dd HH:mm}", b.baseLineId, b.baseLineName, b.createTime)
        Next

        ' A log entry; DmLogs.GetAll's query is hidden text, so it is read through the accessor.
        Dim log As New DmLog(cs)
        If Not log.SaveNewLog("Example", "", child.folderId, CESENUM_DMLOG_OBJTYPE.kObjIsFolder, CESENUM_DMLOG_OPTYPE.kDmLogOpUpdate, "checked", 0, loaded.pathId) Then Return Fail(log.errDescription)
        Dim p As New cESParams
        p.SetText(0, "op_spec", "checked")
        Dim rs As IESRecordset = dba.SelectTable("ES_DM_LOG", "", p)
        Console.WriteLine("log {0}: object {1}, path {2}, {3}", rs.fieldsText("log_id"), rs.fieldsInt("obj_id"), rs.fieldsText("path_id"), rs.fieldsText("op_spec"))

        ' The work directory, kept in bin\DmSetting.ini beside the program.
        Directory.CreateDirectory(Path.Combine(dir, "bin"))
        If Not New DmSetting().SetWorkDir(Path.GetTempPath()) Then Return Fail("work directory not saved")
        Console.WriteLine("work directory: {0}", New DmSetting().GetWorkDir())
        Return 0
    End Function

    Private Function Fail(message As String) As Integer
        Console.Error.WriteLine(message)
        Return 1
    End Function
End Module
