-- What saving, export and print need beyond the earlier tables: a work item saved for later
-- (temp_saved), the last print of a case, a task's next tasks (next_ids, a comma list), the roles
-- and departments (depts) whose users may take it, the users assigned to it (assigned_users, all
-- when empty), whether the user who hands a case on is left out of them (except_com), whether its
-- work items may go back (can_return) and how its users share it (co_manner, 0 one of them), and
-- a template's file (made at its first download).
-- Seed: task 1 "Approve" of template 1 is followed by task 2 "Pay" for Staff of the Head Office,
-- assigned to User Two, the user who hands it on left out, and may go back;
-- Staff may export the cases of template 1, the view "Expense items" allows export, and template
-- 1 has print settings (per sheet: header, orientation 1 portrait, margins in points l|t|r|b).
ALTER TABLE es_case ADD COLUMN print_time TEXT;
ALTER TABLE es_work_item ADD COLUMN temp_saved INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_wf_task ADD COLUMN next_ids TEXT NOT NULL DEFAULT '';
ALTER TABLE es_wf_task ADD COLUMN roles TEXT NOT NULL DEFAULT '';
ALTER TABLE es_wf_task ADD COLUMN can_return INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_wf_task ADD COLUMN co_manner INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_wf_task ADD COLUMN depts TEXT NOT NULL DEFAULT '';
ALTER TABLE es_wf_task ADD COLUMN except_com INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_wf_task ADD COLUMN assigned_users TEXT NOT NULL DEFAULT '';
CREATE TABLE es_tmp_file (rt_id INTEGER PRIMARY KEY, ext TEXT NOT NULL, data BLOB NOT NULL);

INSERT INTO es_wf_task (id, rt_id, name, roles, depts, except_com, assigned_users) VALUES (2, 1, 'Pay', '2', '1', 1, '3');
UPDATE es_wf_task SET next_ids = '2', can_return = 1, co_manner = 1 WHERE id = 1;
UPDATE es_tmp_acl SET export = 1 WHERE rt_id = 1 AND role_id = 2;
UPDATE es_qry SET export = 1 WHERE id = 1;
INSERT INTO es_tmp_print (rt_id, xml) VALUES (1, '<Print><RT><Sheet sh="1"><Prop PropName="WebPageHeader" PropValue1="Expense claim"/><Prop PropName="Orientation" PropValue1="1"/><Prop PropName="Margin" PropValue1="54|72|54|72"/></Sheet></RT></Print>');
