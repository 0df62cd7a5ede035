-- What administration and self-registration keep beyond the core tables: the rest of a
-- template right (departments, print, save to disk, export, read scope and the field lists),
-- a template's designers, an outer user's address. Seed: the role "Dept Admin" with user1 as
-- department administrator, self-registration open, template 1's right of Staff may save to disk.
ALTER TABLE es_tmp_acl ADD COLUMN dept_ids TEXT NOT NULL DEFAULT '';
ALTER TABLE es_tmp_acl ADD COLUMN prt INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN save_local INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN export INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN read_scope INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN part_in_proc INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN fill_by_sub INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN fill_by_super INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN flds_editable TEXT NOT NULL DEFAULT '';
ALTER TABLE es_tmp_acl ADD COLUMN flds_hidden TEXT NOT NULL DEFAULT '';
ALTER TABLE es_tmp_acl ADD COLUMN self_upd INTEGER NOT NULL DEFAULT 0;
ALTER TABLE es_tmp_acl ADD COLUMN by_flds TEXT NOT NULL DEFAULT '';
ALTER TABLE es_tmp_acl ADD COLUMN exp_spec TEXT NOT NULL DEFAULT '';
ALTER TABLE es_tmp_acl ADD COLUMN exp_desc TEXT NOT NULL DEFAULT '';
CREATE TABLE es_tmp_designer (rt_id INTEGER NOT NULL, user_id INTEGER NOT NULL, r INTEGER NOT NULL DEFAULT 0, w INTEGER NOT NULL DEFAULT 0,
  map INTEGER NOT NULL DEFAULT 0, dgn INTEGER NOT NULL DEFAULT 0, PRIMARY KEY (rt_id, user_id));
ALTER TABLE es_user ADD COLUMN company TEXT NOT NULL DEFAULT '';
ALTER TABLE es_user ADD COLUMN address TEXT NOT NULL DEFAULT '';
ALTER TABLE es_user ADD COLUMN zipcode TEXT NOT NULL DEFAULT '';
ALTER TABLE es_user ADD COLUMN phone TEXT NOT NULL DEFAULT '';
ALTER TABLE es_user ADD COLUMN is_outer INTEGER NOT NULL DEFAULT 0;

INSERT INTO es_role (id, name) VALUES (3, 'Dept Admin');
INSERT INTO es_user_role (user_id, role_id) VALUES (2, 3);
UPDATE es_user SET is_dept_admin = 1 WHERE id = 2;
UPDATE es_home SET auto_reg_user = 1, reg_prompt = 'Fill in the form to get an account.';
UPDATE es_tmp_acl SET save_local = 1 WHERE rt_id = 1 AND role_id = 2;
INSERT INTO es_tmp_designer (rt_id, user_id, r) VALUES (1, 1, 1);
