-- Tables of 001_SeldaNix's plain SQL and of its schema constants (SQLite).
CREATE TABLE IF NOT EXISTS DM_REPOSITORY(repository_id INTEGER PRIMARY KEY, name TEXT);
CREATE TABLE IF NOT EXISTS DM_FOLDER(folder_id INTEGER PRIMARY KEY, folder_name TEXT, parent_folder_id INTEGER, path_id TEXT, path_name TEXT, folder_level INTEGER DEFAULT 0, repository_id INTEGER, inherit_super INTEGER DEFAULT 1);
-- A new folder takes its path id ("12=34="), path name, level and repository from its parent.
CREATE TRIGGER IF NOT EXISTS DM_FOLDER_PATH AFTER INSERT ON DM_FOLDER WHEN NEW.path_id IS NULL BEGIN
  UPDATE DM_FOLDER SET
    path_id = COALESCE((SELECT path_id FROM DM_FOLDER WHERE folder_id = NEW.parent_folder_id), '') || NEW.folder_id || '=',
    path_name = COALESCE((SELECT path_name || '\' FROM DM_FOLDER WHERE folder_id = NEW.parent_folder_id), '') || NEW.folder_name,
    folder_level = COALESCE((SELECT folder_level + 1 FROM DM_FOLDER WHERE folder_id = NEW.parent_folder_id), 0),
    repository_id = COALESCE(NEW.repository_id, (SELECT repository_id FROM DM_FOLDER WHERE folder_id = NEW.parent_folder_id))
  WHERE folder_id = NEW.folder_id;
END;
CREATE TABLE IF NOT EXISTS DM_FOLDER_USER(folder_id INTEGER, user_id INTEGER);
CREATE TABLE IF NOT EXISTS DM_FOLDER_GRIVILEGE(folder_id INTEGER, user_group_id TEXT, "read" INTEGER, "write" INTEGER, "delete" INTEGER, alter_acl INTEGER, customize INTEGER, del_folder INTEGER, edit_attr INTEGER);
CREATE TABLE IF NOT EXISTS DM_FOLDER_AUTH(auth_id INTEGER PRIMARY KEY, folder_id INTEGER, user_or_role INTEGER, user_id INTEGER, role_id INTEGER, dept_scope INTEGER, dept_ids TEXT, r INTEGER, w INTEGER);
CREATE TABLE IF NOT EXISTS ES_USER(user_id INTEGER PRIMARY KEY, user_name TEXT);
CREATE TABLE IF NOT EXISTS DM_DOC(docid INTEGER PRIMARY KEY, status INTEGER DEFAULT 0, path_id TEXT);
CREATE TABLE IF NOT EXISTS DM_DOC_VER(repository_id INTEGER, doc_id INTEGER, version_id INTEGER, version_full_id TEXT, doc_name TEXT, doc_outer_id TEXT, file_id INTEGER, file_name TEXT);
CREATE TABLE IF NOT EXISTS DM_BASELINE(baseline_id INTEGER PRIMARY KEY, repository_id INTEGER, baseline_name TEXT, create_time DATETIME, description TEXT);
CREATE TABLE IF NOT EXISTS DM_BASELINE_DOC(baseline_id INTEGER, repository_id INTEGER, doc_id INTEGER, version_id INTEGER, version_full_id TEXT, doc_name TEXT, doc_outer_id TEXT);
CREATE TABLE IF NOT EXISTS DM_BASELINE_DOC_VER(baseline_id INTEGER, doc_id INTEGER, version_id INTEGER);
CREATE TABLE IF NOT EXISTS DM_BASELINE_DOC_VER_FILE(baseline_id INTEGER, doc_id INTEGER, version_id INTEGER, file_id INTEGER);
CREATE TABLE IF NOT EXISTS DM_BASELINE_DATA_FILE(baseline_id INTEGER, repository_id INTEGER, file_id INTEGER, file_name TEXT);
-- The log header that the procedure ES_SP_SaveSysLogV2 stores: one row of its named arguments.
CREATE TABLE IF NOT EXISTS ES_SP_SaveSysLogV2(log_id TEXT, note TEXT, descrip TEXT, user_id INTEGER, user_name TEXT, app_no INTEGER, vtype TEXT, vid TEXT, op_time DATETIME DEFAULT CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS ES_DM_LOG(log_id TEXT, log_no INTEGER, obj_id INTEGER, obj_type INTEGER, op_type INTEGER, op_spec TEXT, rep_id INTEGER, path_id TEXT, content TEXT, doc_rev INTEGER);
CREATE TABLE IF NOT EXISTS tbRepository(ID INTEGER PRIMARY KEY, MainUser INTEGER, Code TEXT);
CREATE TABLE IF NOT EXISTS tbRepositoryPriv(RepositoryID INTEGER, UserID INTEGER);
