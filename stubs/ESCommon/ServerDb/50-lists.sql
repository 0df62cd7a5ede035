-- What the lists need beyond the core and template tables: the fields a case may be searched
-- by, cases an administrator locked, the log's template, messages, public notices and views
-- (queries over a template table, for the users of a role). Seed: "user2" / "user2" (Staff,
-- Viewers), cases 2 (Hotel, no work item) and 3 (Meals: a work item of user2 that a session has
-- open, one user2 did in January 2026), a done item of user2 on case 1 from June 2025, 25 log
-- entries of user2 in February 2026, three notices (one expired, one opening case 1) and the
-- view "Expense items" for Viewers.
CREATE TABLE es_find_fld (fld_id INTEGER PRIMARY KEY);
CREATE TABLE es_case_fix (rc_id INTEGER PRIMARY KEY, user_id INTEGER NOT NULL, fix_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
ALTER TABLE es_log ADD COLUMN rt_id INTEGER NOT NULL DEFAULT 0;
-- A message to user_id; shown is 1 once a poll has shown it.
CREATE TABLE es_msg (id INTEGER PRIMARY KEY, user_id INTEGER NOT NULL, from_uid INTEGER NOT NULL DEFAULT 0, content TEXT NOT NULL,
  send_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')), shown INTEGER NOT NULL DEFAULT 0);
-- A notice, valid valid_days days from cre_time (0: always); rc_id a case it opens, db its database.
CREATE TABLE es_notice (id INTEGER PRIMARY KEY, title TEXT NOT NULL, content TEXT NOT NULL DEFAULT '', rc_id TEXT NOT NULL DEFAULT '', db TEXT NOT NULL DEFAULT '',
  is_public INTEGER NOT NULL DEFAULT 1, valid_days INTEGER NOT NULL DEFAULT 0, cre_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
CREATE TABLE es_qry (id INTEGER PRIMARY KEY, name TEXT NOT NULL, tab_id INTEGER NOT NULL, role_id INTEGER NOT NULL DEFAULT 0, export INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_qry_fld (qry_id INTEGER NOT NULL, fld_id INTEGER NOT NULL, ord INTEGER NOT NULL, PRIMARY KEY (qry_id, fld_id));

INSERT INTO es_user (id, login, name, pwd, dept_id) VALUES (3, 'user2', 'User Two', '6025d18fe48abd45168528f18a82e265dd98d421a7084aa09f61b341703901a3', 1);
INSERT INTO es_role (id, name) VALUES (4, 'Viewers');
INSERT INTO es_user_role (user_id, role_id) VALUES (3, 2), (3, 4);
INSERT INTO es_user_dept (user_id, dept_id) VALUES (3, 1);
INSERT INTO es_find_fld (fld_id) VALUES (1), (4);
INSERT INTO es_case (rc_id, rt_id, fill_uid) VALUES (2, 1, 1), (3, 1, 2);
INSERT INTO T1 (rc_id, rn, F1, F2, F3, F4) VALUES (2, 1, 'Hotel', 80, 2, 160), (3, 1, 'Meals', 10, 3, 30);
INSERT INTO es_work_item (id, rc_id, rt_id, task_id, user_id, state, cre_time, com_date) VALUES
  (2, 3, 1, 1, 3, 0, '2026-01-10 09:00:00', NULL), (3, 3, 1, 1, 3, 2, '2026-01-10 09:00:00', '2026-01-15 10:00:00'),
  (4, 1, 1, 1, 3, 2, '2025-05-30 09:00:00', '2025-06-01 09:00:00');
INSERT INTO es_case_lock (rc_id, wi_id, ses_id, user_id) VALUES (3, 2, 'seed', 3);
WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 25)
  INSERT INTO es_log (user_id, app_no, func_name, descr, log_time) SELECT 3, 1, 'Web', 'Entry ' || i, datetime('2026-02-01 08:00:00', '+' || i || ' hours') FROM n;
INSERT INTO es_notice (id, title, content, rc_id, valid_days, cre_time) VALUES
  (1, 'Office closed on Friday', 'The office is closed on Friday.', '', 0, '2026-01-05 08:00:00'),
  (2, 'Old notice', 'Expired.', '', 10, '2020-01-01 08:00:00'),
  (3, 'Claim to approve', '', '1', 0, '2026-01-06 08:00:00');
INSERT INTO es_qry (id, name, tab_id, role_id) VALUES (1, 'Expense items', 1, 4);
INSERT INTO es_qry_fld (qry_id, fld_id, ord) VALUES (1, 1, 1), (1, 4, 2);
