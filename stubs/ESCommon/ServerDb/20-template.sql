-- One template to open: class "Forms", template 1 "Expense claim" on one sheet with one fixed
-- table of four fields, Total by formula, cases grouped by Item; a workflow task "Approve"; one
-- case with its data row and a to-do work item of it for admin; case locks and auto-numbers
-- held by sessions. Later files add what more the form jobs need.
CREATE TABLE es_tmp_class (id INTEGER PRIMARY KEY, super_id INTEGER NOT NULL DEFAULT 0, name TEXT NOT NULL);
CREATE TABLE es_tmp (id INTEGER PRIMARY KEY, name TEXT NOT NULL, no TEXT NOT NULL DEFAULT '', class_id INTEGER NOT NULL DEFAULT 0, version TEXT NOT NULL DEFAULT '1',
  qry_only INTEGER NOT NULL DEFAULT 0, has_grp INTEGER NOT NULL DEFAULT 0, obj_type INTEGER NOT NULL DEFAULT 0, cre_uid INTEGER NOT NULL DEFAULT 0,
  upd_uid INTEGER NOT NULL DEFAULT 0, upd_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
-- Access of a role (auth_type 0) or a user (1): create, update, delete, read.
CREATE TABLE es_tmp_acl (id INTEGER PRIMARY KEY, rt_id INTEGER NOT NULL, auth_type INTEGER NOT NULL DEFAULT 0, role_id INTEGER NOT NULL DEFAULT 0, user_id INTEGER NOT NULL DEFAULT 0,
  c INTEGER NOT NULL DEFAULT 0, u INTEGER NOT NULL DEFAULT 0, d INTEGER NOT NULL DEFAULT 0, r INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_tmp_sheet (rt_id INTEGER NOT NULL, sheet_id INTEGER NOT NULL, name TEXT NOT NULL, PRIMARY KEY (rt_id, sheet_id));
CREATE TABLE es_tmp_table (id INTEGER PRIMARY KEY, rt_id INTEGER NOT NULL, sheet_id INTEGER NOT NULL, name TEXT NOT NULL, alias TEXT NOT NULL DEFAULT '', style INTEGER NOT NULL DEFAULT 1);
-- A field's cell (r, c on its table's sheet), base type (1 number, 2 text, 3 date), formula and
-- place among the fields the template's cases are grouped by (grp, 0 for none).
CREATE TABLE es_tmp_field (id INTEGER PRIMARY KEY, tab_id INTEGER NOT NULL, name TEXT NOT NULL, alias TEXT NOT NULL DEFAULT '', base_type INTEGER NOT NULL DEFAULT 2,
  r INTEGER NOT NULL, c INTEGER NOT NULL, formula TEXT NOT NULL DEFAULT '', not_null INTEGER NOT NULL DEFAULT 0, grp INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_wf_task (id INTEGER PRIMARY KEY, rt_id INTEGER NOT NULL, name TEXT NOT NULL);
CREATE TABLE es_case (rc_id INTEGER PRIMARY KEY, rt_id INTEGER NOT NULL, fill_uid INTEGER NOT NULL, fill_date TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
-- A work item's state: 0 to do, 2 done (com_date the day it was done).
CREATE TABLE es_work_item (id INTEGER PRIMARY KEY, rc_id INTEGER NOT NULL, rt_id INTEGER NOT NULL, task_id INTEGER NOT NULL, user_id INTEGER NOT NULL,
  state INTEGER NOT NULL DEFAULT 0, cre_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')), com_date TEXT);
-- A case or work item a session has checked out, and the auto-numbers it holds.
CREATE TABLE es_case_lock (rc_id INTEGER NOT NULL DEFAULT 0, wi_id INTEGER NOT NULL DEFAULT 0, ses_id TEXT NOT NULL, user_id INTEGER NOT NULL, lock_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
CREATE TABLE es_auto_id_order (std_id INTEGER NOT NULL, value TEXT NOT NULL, rc_id INTEGER NOT NULL DEFAULT 0, wi_id INTEGER NOT NULL DEFAULT 0, ses_id TEXT NOT NULL);
-- The data of table 1: one row per case and row number, one column per field.
CREATE TABLE T1 (rc_id INTEGER NOT NULL, rn INTEGER NOT NULL DEFAULT 1, F1 TEXT, F2 DOUBLE, F3 DOUBLE, F4 DOUBLE, PRIMARY KEY (rc_id, rn));

INSERT INTO es_tmp_class (id, name) VALUES (1, 'Forms');
INSERT INTO es_tmp (id, name, no, class_id, has_grp, cre_uid, upd_uid) VALUES (1, 'Expense claim', 'EC01', 1, 1, 1, 1);
INSERT INTO es_tmp_acl (rt_id, auth_type, role_id, c, u, d, r) VALUES (1, 0, 2, 1, 1, 1, 1);
INSERT INTO es_tmp_sheet (rt_id, sheet_id, name) VALUES (1, 1, 'Sheet1');
INSERT INTO es_tmp_table (id, rt_id, sheet_id, name) VALUES (1, 1, 1, 'Expense');
INSERT INTO es_tmp_field (id, tab_id, name, base_type, r, c, formula, grp) VALUES
  (1, 1, 'Item', 2, 2, 2, '', 1), (2, 1, 'Price', 1, 3, 2, '', 0), (3, 1, 'Quantity', 1, 4, 2, '', 0), (4, 1, 'Total', 1, 5, 2, '=B3*B4', 0);
INSERT INTO es_wf_task (id, rt_id, name) VALUES (1, 1, 'Approve');
INSERT INTO es_case (rc_id, rt_id, fill_uid) VALUES (1, 1, 2);
INSERT INTO T1 (rc_id, rn, F1, F2, F3, F4) VALUES (1, 1, 'Travel', 12.5, 4, 50);
INSERT INTO es_work_item (id, rc_id, rt_id, task_id, user_id, state) VALUES (1, 1, 1, 1, 1, 0);
