-- The application server stand-in's database: users, departments, roles, sessions, the log,
-- home settings, grid styles and outer links. Passwords are SHA-256 hashes (lower-case hex) of
-- the password text. Seed: "admin" / "admin" (administrator), "user1" / "user1".
CREATE TABLE es_home (id INTEGER PRIMARY KEY, acct_day INTEGER NOT NULL DEFAULT 1, allow_outer INTEGER NOT NULL DEFAULT 0, auto_reg_user INTEGER NOT NULL DEFAULT 0, reg_prompt TEXT NOT NULL DEFAULT '', email_content TEXT NOT NULL DEFAULT '');
CREATE TABLE es_dept (id INTEGER PRIMARY KEY, name TEXT NOT NULL, no TEXT NOT NULL DEFAULT '', super_id INTEGER NOT NULL DEFAULT 0, is_org INTEGER NOT NULL DEFAULT 0, is_outer INTEGER NOT NULL DEFAULT 0, admin TEXT NOT NULL DEFAULT '');
CREATE TABLE es_user (id INTEGER PRIMARY KEY, login TEXT NOT NULL UNIQUE COLLATE NOCASE, name TEXT NOT NULL, pwd TEXT NOT NULL,
  first_name TEXT NOT NULL DEFAULT '', last_name TEXT NOT NULL DEFAULT '', email TEXT NOT NULL DEFAULT '', mobile TEXT NOT NULL DEFAULT '',
  dept_id INTEGER NOT NULL DEFAULT 0, builtin INTEGER NOT NULL DEFAULT 0, is_admin INTEGER NOT NULL DEFAULT 0, is_dept_admin INTEGER NOT NULL DEFAULT 0,
  is_designer INTEGER NOT NULL DEFAULT 0, is_notice_admin INTEGER NOT NULL DEFAULT 0, is_proc_admin INTEGER NOT NULL DEFAULT 0,
  show_done_wi INTEGER NOT NULL DEFAULT 0, wi_date_unit INTEGER NOT NULL DEFAULT 0, wi_date_num INTEGER NOT NULL DEFAULT 0,
  dft_win INTEGER NOT NULL DEFAULT 0, dft_rt_id TEXT NOT NULL DEFAULT '', show_field TEXT NOT NULL DEFAULT '');
CREATE TABLE es_role (id INTEGER PRIMARY KEY, name TEXT NOT NULL, builtin INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_user_role (user_id INTEGER NOT NULL, role_id INTEGER NOT NULL, PRIMARY KEY (user_id, role_id));
CREATE TABLE es_user_dept (user_id INTEGER NOT NULL, dept_id INTEGER NOT NULL, PRIMARY KEY (user_id, dept_id));
CREATE TABLE es_session (ses_id TEXT PRIMARY KEY, user_id INTEGER NOT NULL, agent_id INTEGER NOT NULL DEFAULT 0, app_no INTEGER NOT NULL DEFAULT 0,
  ip TEXT NOT NULL DEFAULT '', host TEXT NOT NULL DEFAULT '', start_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')), end_time TEXT);
CREATE TABLE es_log (id INTEGER PRIMARY KEY AUTOINCREMENT, ses_id TEXT, user_id INTEGER NOT NULL DEFAULT 0, app_no INTEGER NOT NULL DEFAULT 0,
  log_type INTEGER NOT NULL DEFAULT 0, func_name TEXT NOT NULL DEFAULT '', descr TEXT NOT NULL DEFAULT '', log_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
-- Agents: agent_id may work for user_id, on the templates rt_ids (empty: all).
CREATE TABLE es_agent (user_id INTEGER NOT NULL, agent_id INTEGER NOT NULL, rt_ids TEXT NOT NULL DEFAULT '', PRIMARY KEY (user_id, agent_id));
-- Grid style settings by property name; user 0 holds the style every user without one gets.
CREATE TABLE es_grid_style (user_id INTEGER NOT NULL, name TEXT NOT NULL, value TEXT, PRIMARY KEY (user_id, name));
CREATE TABLE es_outer_link (id INTEGER PRIMARY KEY, name TEXT NOT NULL, url TEXT NOT NULL, descr TEXT NOT NULL DEFAULT '', class_id INTEGER NOT NULL DEFAULT 0,
  class_name TEXT NOT NULL DEFAULT '', class_full_name TEXT NOT NULL DEFAULT '', if_show INTEGER NOT NULL DEFAULT 1, if_open INTEGER NOT NULL DEFAULT 0,
  paras TEXT NOT NULL DEFAULT '', cre_uid INTEGER NOT NULL DEFAULT 0, cre_time TEXT NOT NULL DEFAULT (datetime('now', 'localtime')));
CREATE TABLE es_outer_link_acl (link_id INTEGER NOT NULL, role_id INTEGER NOT NULL, dept_ids TEXT NOT NULL DEFAULT '', PRIMARY KEY (link_id, role_id));

INSERT INTO es_home (id, acct_day) VALUES (1, 1);
INSERT INTO es_dept (id, name, no, is_org) VALUES (1, 'Head Office', '01', 1);
INSERT INTO es_role (id, name, builtin) VALUES (1, 'Administrators', 1), (2, 'Staff', 0);
INSERT INTO es_user (id, login, name, pwd, dept_id, builtin, is_admin, is_designer) VALUES
  (1, 'admin', 'Administrator', '8c6976e5b5410415bde908bd4dee15dfb167a9c873fc4bb8a81f6f2ab448a918', 1, 1, 1, 1);
INSERT INTO es_user (id, login, name, pwd, dept_id) VALUES
  (2, 'user1', 'User One', '0a041b9462caa4a31bac3567e0b6e6fd9100787db2ab433d96f6d178cabfce90', 1);
INSERT INTO es_user_role (user_id, role_id) VALUES (1, 1), (1, 2), (2, 2);
INSERT INTO es_user_dept (user_id, dept_id) VALUES (1, 1), (2, 1);
INSERT INTO es_grid_style (user_id, name, value) VALUES (0, 'CInRowNum', '20');
INSERT INTO es_outer_link (id, name, url, class_full_name, if_open) VALUES (1, 'Local site', '127.0.0.1/', 'Links', 1);
INSERT INTO es_outer_link_acl (link_id, role_id) VALUES (1, 2);
