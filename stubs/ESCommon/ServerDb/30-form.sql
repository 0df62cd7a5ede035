-- What the form needs of template 1 beyond its tables and fields: its settings, its layout on
-- the sheets (the layout XML the book reads: sheets, cell texts, a chart of the Details rows,
-- styles, Total marked xlOver above 100, a check that Quantity is a whole number of at least 1;
-- the fields' formulas join it from es_tmp_field), the standard values and links of fields,
-- print settings and rules; a repeating table "Details" (rows 8-9) of the template. A field of
-- a table of records in rows (style 2) spans rows r..r2.
ALTER TABLE es_tmp_field ADD COLUMN r2 INTEGER NOT NULL DEFAULT 0;
-- A template's settings; pop_win_on_save 1 shows the save dialog also when no next task asks for it.
CREATE TABLE es_tmp_prop (rt_id INTEGER PRIMARY KEY, make_web INTEGER NOT NULL DEFAULT 1, lock_formula INTEGER NOT NULL DEFAULT 0,
  prompt_print INTEGER NOT NULL DEFAULT 0, prompt_next INTEGER NOT NULL DEFAULT 0, no_save_no_print INTEGER NOT NULL DEFAULT 0, web_fillable INTEGER NOT NULL DEFAULT 1,
  pop_win_on_save INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_tmp_css (rt_id INTEGER PRIMARY KEY, xml TEXT NOT NULL);
CREATE TABLE es_tmp_print (rt_id INTEGER PRIMARY KEY, xml TEXT NOT NULL);
-- A field's standard values: std_type 3 a drop-down, 4 a tree, 5 a list, 6 one picked per cell; std_id names es_std_list or es_std_tree;
-- multi_sel 1 lets several rows of a list be picked.
CREATE TABLE es_tmp_field_std (fld_id INTEGER PRIMARY KEY, std_type INTEGER NOT NULL, std_id INTEGER NOT NULL, std_name TEXT NOT NULL DEFAULT '', mia INTEGER NOT NULL DEFAULT 0, multi_sel INTEGER NOT NULL DEFAULT 0);
-- A rule of a template: op the comma list of when it runs (7 chosen by the user), app_menu 1 to
-- show it in the menu, wft_id 0 for every task; it fills the fields data_flds of the table
-- dest_tab (local names) with the rows of the server query src_sql, whose ? take the book's
-- values of the fields params of the one-record tables read_tabs (ids), $name the user's value of
-- its input variable name (input_vars: "name[type]" comma-joined).
CREATE TABLE es_rule (id INTEGER PRIMARY KEY, rt_id INTEGER NOT NULL, name TEXT NOT NULL, op TEXT NOT NULL DEFAULT '7', app_menu INTEGER NOT NULL DEFAULT 0,
  wft_id INTEGER NOT NULL DEFAULT 0, dest_tab TEXT NOT NULL, input_vars TEXT NOT NULL DEFAULT '', data_flds TEXT NOT NULL, src_sql TEXT NOT NULL,
  params TEXT NOT NULL DEFAULT '', read_tabs TEXT NOT NULL DEFAULT '');

INSERT INTO es_tmp_prop (rt_id) VALUES (1);
INSERT INTO es_tmp_css (rt_id, xml) VALUES (1, '<WebContent>
<bk><sh i="1" n="Sheet1" r1="1" c1="1" rn="9" cn="4"><att><standard header="1" gridline="1" width="60" height="18"/><rows/><cols/></att></sh></bk>
<cs><cssh i="1"><c r1="1" c1="1" r2="1" c2="2"><val v="Expense claim"/></c><c r1="2" c1="1"><val v="Item"/></c><c r1="2" c1="3"><val v="Paid by"/></c><c r1="3" c1="1"><val v="Price"/></c><c r1="4" c1="1"><val v="Quantity"/></c><c r1="5" c1="1"><val v="Total"/></c><c r1="6" c1="1"><val v="Receipt"/></c><c r1="7" c1="1"><val v="Date"/></c><c r1="7" c1="2"><val v="Description"/></c><c r1="7" c1="3"><val v="Amount"/></c></cssh></cs>
<fs/><charts><chart sheet="0" width="240" height="160" left="280" top="20"><chartType>0</chartType><datasource><series><caption>Amount</caption><catagory><item type="0" sheet="1" r1="8" c1="2" r2="9" c2="2"/></catagory><values><item type="0" sheet="1" r1="8" c1="3" r2="9" c2="3"/></values></series></datasource><chartOption><title caption="Details"/><legend ifHas="0"/></chartOption></chart></charts><css><fonts><font id="1" color="#9C0006" style="bold"/></fonts><borders/><xl id="xlOver" color="#FFC7CE" fontid="1"/></css><sts/><ifsts/><fcsall><fcs><rng sh="1" r1="5" c1="2" r2="5" c2="2" xl=""/><fc type="1" op="5" xl="xlOver"><fm i="1" txt1="100"/></fc></fcs></fcsall><dvsall><dvs><rng sh="1" r1="4" c1="2" r2="4" c2="2"/><dv t="1" op="7" as="1" it="" im="" et="Quantity" em="A whole number of at least 1." ib="True" si="False" se="True" ime="0"><fm i="1" txt1="1"/></dv></dvs></dvsall><options/>
</WebContent>');
UPDATE es_tmp_field SET not_null = 1 WHERE id = 1;
-- Receipt, a picture (base type 6) of table 1.
INSERT INTO es_tmp_field (id, tab_id, name, base_type, r, c) VALUES (8, 1, 'Receipt', 6, 6, 2);
ALTER TABLE T1 ADD COLUMN F8 TEXT;
INSERT INTO es_tmp_table (id, rt_id, sheet_id, name, style) VALUES (2, 1, 1, 'Details', 2);
INSERT INTO es_tmp_field (id, tab_id, name, base_type, r, c, r2) VALUES (5, 2, 'Date', 2, 8, 1, 9), (6, 2, 'Description', 2, 8, 2, 9), (7, 2, 'Amount', 1, 8, 3, 9);
CREATE TABLE T2 (rc_id INTEGER NOT NULL, rn INTEGER NOT NULL DEFAULT 1, F5 TEXT, F6 TEXT, F7 DOUBLE, PRIMARY KEY (rc_id, rn));
INSERT INTO T2 (rc_id, rn, F5, F6, F7) VALUES (1, 1, '2026-01-05', 'Train', 30), (1, 2, '2026-01-06', 'Taxi', 20), (1, 3, '2026-01-07', 'Bus', 2.5);
-- Standard lists: the rows of server table src, shown by the columns es_std_list_fld names;
-- grouped by its is_grp columns (has_grp) or, grp_type 2, by the standard tree tree_id of a
-- column, whose nodes' codes (tree_fld_id not 0) or names it holds.
CREATE TABLE es_std_list (id INTEGER PRIMARY KEY, name TEXT NOT NULL UNIQUE, src TEXT NOT NULL, has_grp INTEGER NOT NULL DEFAULT 0, grp_type INTEGER NOT NULL DEFAULT 0);
CREATE TABLE es_std_list_fld (list_id INTEGER NOT NULL, pos INTEGER NOT NULL, fld_id INTEGER NOT NULL, name TEXT NOT NULL, disp_name TEXT NOT NULL,
  base_type INTEGER NOT NULL DEFAULT 2, hidden INTEGER NOT NULL DEFAULT 0, is_grp INTEGER NOT NULL DEFAULT 0, is_return_text INTEGER NOT NULL DEFAULT 0,
  tree_id INTEGER NOT NULL DEFAULT 0, tree_fld_id INTEGER NOT NULL DEFAULT 0, PRIMARY KEY (list_id, pos));
-- Standard trees: the (code, name) rows of src; a code's parent is the code cut by the last of
-- the code lengths it spans ("2,2": 01 heads 0101).
CREATE TABLE es_std_tree (id INTEGER PRIMARY KEY, name TEXT NOT NULL UNIQUE, src TEXT NOT NULL, code_len TEXT NOT NULL, leaf_only INTEGER NOT NULL DEFAULT 0, multi_select INTEGER NOT NULL DEFAULT 0);
CREATE TABLE std_expense_type (code TEXT PRIMARY KEY, name TEXT NOT NULL, grp TEXT NOT NULL, rate DOUBLE NOT NULL DEFAULT 0);
CREATE TABLE std_cost_center (code TEXT PRIMARY KEY, name TEXT NOT NULL);

INSERT INTO es_std_list (id, name, src, has_grp) VALUES (1, 'Expense types', 'std_expense_type', 1);
INSERT INTO es_std_list_fld (list_id, pos, fld_id, name, disp_name, is_grp, is_return_text) VALUES
  (1, 1, 1, 'code', 'Code', 0, 0), (1, 2, 2, 'name', 'Name', 0, 1), (1, 3, 3, 'grp', 'Group', 1, 0);
INSERT INTO std_expense_type (code, name, grp, rate) VALUES ('T01', 'Travel', 'Trips', 40), ('T02', 'Hotel', 'Trips', 90), ('T03', 'Meals', 'Trips', 25), ('O01', 'Office supplies', 'Office', 15), ('O02', 'Postage', 'Office', 5);
INSERT INTO es_std_tree (id, name, src, code_len) VALUES (1, 'Cost centers', 'std_cost_center', '2,2');
INSERT INTO std_cost_center (code, name) VALUES ('01', 'Sales'), ('0101', 'Sales North'), ('0102', 'Sales South'), ('02', 'Service'), ('0201', 'Help desk');
INSERT INTO es_tmp_field_std (fld_id, std_type, std_id, std_name, multi_sel) VALUES (1, 5, 1, 'Expense types', 1), (6, 4, 1, 'Cost centers', 0);
-- The list "Staff", twenty people grouped by the cost-center tree through their center's code.
CREATE TABLE std_staff (code TEXT PRIMARY KEY, name TEXT NOT NULL, center TEXT NOT NULL);
INSERT INTO es_std_list (id, name, src, grp_type) VALUES (2, 'Staff', 'std_staff', 2);
INSERT INTO es_std_list_fld (list_id, pos, fld_id, name, disp_name, is_return_text, tree_id, tree_fld_id) VALUES
  (2, 1, 1, 'code', 'Code', 0, 0, 0), (2, 2, 2, 'name', 'Name', 1, 0, 0), (2, 3, 3, 'center', 'Center', 0, 1, 1);
WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < 20)
  INSERT INTO std_staff (code, name, center) SELECT printf('S%02d', i), 'Person ' || i, CASE i % 4 WHEN 0 THEN '0201' WHEN 1 THEN '0101' ELSE '0102' END FROM n;
-- Pictures of saved cases (no, the picture's number) and users' fingerprint templates (base64).
CREATE TABLE es_case_pic (no TEXT PRIMARY KEY, rc_id INTEGER NOT NULL, name TEXT NOT NULL DEFAULT '', type TEXT NOT NULL DEFAULT '', data BLOB NOT NULL);
CREATE TABLE es_user_fp (user_id INTEGER PRIMARY KEY, tmpl TEXT NOT NULL);
INSERT INTO es_user_fp (user_id, tmpl) VALUES (1, 'AAECAwQFBgcICQ=='), (2, 'CgsMDQ4PEBESEw==');
-- Rule 1, chosen by the user and run when Item changes (a field's rules, the rules a change of
-- it runs): the Details rows get the expense types of the group named in Item with their
-- standard rates.
INSERT INTO es_rule (id, rt_id, name, app_menu, dest_tab, data_flds, src_sql, params, read_tabs) VALUES
  (1, 1, 'Standard rates', 1, 'T2', 'F6,F7', 'select name, rate from std_expense_type where grp = ? order by code', 'F1', '1');
ALTER TABLE es_tmp_field ADD COLUMN rules TEXT NOT NULL DEFAULT '';
UPDATE es_tmp_field SET rules = '1' WHERE id = 1;
-- A field's link: link_type 2 a web address (link_url), else a case of template link_rt_id;
-- link_para the values it passes, "name=field id" comma-joined.
CREATE TABLE es_tmp_field_link (fld_id INTEGER PRIMARY KEY, link_type INTEGER NOT NULL, link_rt_id TEXT NOT NULL DEFAULT '', link_url TEXT NOT NULL DEFAULT '',
  link_para TEXT NOT NULL DEFAULT '', link_edit_mode INTEGER NOT NULL DEFAULT 0);
INSERT INTO es_tmp_field_link (fld_id, link_type, link_url, link_para) VALUES (1, 2, 'https://www.example.com/find', 'item=1');
-- Description opens, read-only, the claim whose Item is the row's Description.
INSERT INTO es_tmp_field_link (fld_id, link_type, link_rt_id, link_para) VALUES (6, 1, '1', 'Item=6');
-- A field whose standard is picked per cell: cond (<cond tabs params>server query</cond>, its ?
-- taking the book's values of the fields params of the tables tabs) gives the no of one of the
-- field's standards in es_tmp_field_stdlist (std_type on ESCore11's scale: 4 a tree, 5 a list).
CREATE TABLE es_tmp_field_dyn (fld_id INTEGER PRIMARY KEY, cond TEXT NOT NULL);
CREATE TABLE es_tmp_field_stdlist (fld_id INTEGER NOT NULL, no INTEGER NOT NULL, std_type INTEGER NOT NULL, std_name TEXT NOT NULL, mia INTEGER NOT NULL DEFAULT 0, PRIMARY KEY (fld_id, no));
-- Date (std_type 6) picks the cost centers when Item is "Trips" or one of its types, else the
-- expense types.
INSERT INTO es_tmp_field_std (fld_id, std_type, std_id) VALUES (5, 6, 0);
INSERT INTO es_tmp_field_dyn (fld_id, cond) VALUES (5, '<cond tabs="1" params="F1">select case when exists (select 1 from std_expense_type where grp = ''Trips'' and ? in (grp, name)) then 1 else 2 end</cond>');
INSERT INTO es_tmp_field_stdlist (fld_id, no, std_type, std_name) VALUES (5, 1, 4, 'Cost centers'), (5, 2, 5, 'Expense types');
-- Rule 2 asks the user for a group and fills the Details rows with its expense types.
INSERT INTO es_rule (id, rt_id, name, dest_tab, input_vars, data_flds, src_sql, params) VALUES
  (2, 1, 'Rates of a group', 'T2', 'grp[2]', 'F6,F7', 'select name, rate from std_expense_type where grp = ? order by code', '$grp');
-- Paid by (D2), a drop-down (std_type 3) of the return-text column of the list "Payers".
INSERT INTO es_tmp_field (id, tab_id, name, base_type, r, c) VALUES (9, 1, 'Paid by', 2, 2, 4);
ALTER TABLE T1 ADD COLUMN F9 TEXT;
CREATE TABLE std_payer (name TEXT NOT NULL);
INSERT INTO std_payer (name) VALUES ('Employee'), ('Company card'), ('Client');
INSERT INTO es_std_list (id, name, src) VALUES (3, 'Payers', 'std_payer');
INSERT INTO es_std_list_fld (list_id, pos, fld_id, name, disp_name, is_return_text) VALUES (3, 1, 1, 'name', 'Name', 1);
INSERT INTO es_tmp_field_std (fld_id, std_type, std_id, std_name) VALUES (9, 3, 3, 'Payers');
