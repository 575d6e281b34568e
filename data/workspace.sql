-- workspace.mdb, the empty workspace that New workspace copies to each .wd8 (cn2, cn3), built
-- by data.targets into bin/. Column order matters where noted: some code reads fields by
-- position. Numeric columns default to 0 as Jet number fields do, since rows are often added
-- with only some fields set (local food headers, Add person).

-- Foods eaten: diet > 0 a person; -1 the recipe being built; -2 the header row of a local food
-- (code 1-4999, anum 0, its 63 values in nut). anum 0 also marks local foods elsewhere.
CREATE TABLE eaten (id INTEGER PRIMARY KEY AUTOINCREMENT, diet INTEGER DEFAULT 0, day INTEGER DEFAULT 0,
 meal INTEGER DEFAULT 0, code INTEGER DEFAULT 0, anum INTEGER DEFAULT 0, amt REAL DEFAULT 0,
 fname TEXT COLLATE NOCASE);

-- People, one per diet; fields 1-8 are read by position (Save diet file, Create database).
-- agesex: position in drvs (windiets.mdb); sex 'M' or 'F'; wt kg; ht m. The defaults are the
-- 30-year-old man that Add person promises; a new workspace starts with person 1.
CREATE TABLE person (diet INTEGER DEFAULT 0, agesex INTEGER DEFAULT 8, age INTEGER DEFAULT 30,
 sex TEXT COLLATE NOCASE DEFAULT 'M', wt REAL DEFAULT 70, ht REAL DEFAULT 1.75,
 name TEXT COLLATE NOCASE DEFAULT 'New person', address TEXT COLLATE NOCASE DEFAULT '',
 comments TEXT COLLATE NOCASE DEFAULT '');
INSERT INTO person (diet, name) VALUES (1, 'Person 1');

-- Activity diary: 288 five-minute slots a day (mins 0-287, level 1-8), or for custom
-- workspaces 96 quarter hours (level = bar height, MET x 8).
CREATE TABLE acts (diet INTEGER DEFAULT 0, day INTEGER DEFAULT 0, mins INTEGER DEFAULT 0, level INTEGER DEFAULT 0);

-- Values of local foods: 63 rows per code, nn = nutrient name, warn as in table warns.
CREATE TABLE nut (code INTEGER DEFAULT 0, nn TEXT COLLATE NOCASE, nutr REAL DEFAULT 0, warn TEXT COLLATE NOCASE);

-- Nutrients shown in the analysis tables, 7 per table (nutrient numbers), as windiets.mdb.
CREATE TABLE nutorder (field1 INTEGER);
INSERT INTO nutorder VALUES (1),(6),(2),(24),(27),(23),(5), (3),(25),(20),(41),(36),(4),(26),
 (22),(21),(28),(13),(29),(30),(14), (32),(19),(31),(33),(34),(35),(42), (37),(38),(12),(15),(16),(7),(8),
 (9),(17),(18),(10),(39),(40),(11);

-- Report settings, 14 rows in order for nutrients 1-14; read by position, so id comes first:
-- 1 l, 2 lp, 3 r, 4 rp, 5 t, 6 t2, 7 ord. Intake below lp % of the target (or, for rows 2-4,
-- share of energy against the target's) is low, above rp % high. l = 1: t when low, else t2;
-- r = 1: t2 when high, else t; ord: place in the report (0 leaves the row out). The energy row
-- uses t and t2 itself, so its flags are 0.
CREATE TABLE report (id INTEGER PRIMARY KEY, l INTEGER DEFAULT 0, lp INTEGER DEFAULT 70, r INTEGER DEFAULT 0,
 rp INTEGER DEFAULT 130, t TEXT COLLATE NOCASE, t2 TEXT COLLATE NOCASE, ord INTEGER DEFAULT 0);
INSERT INTO report VALUES
 (1, 0, 90, 0, 110, 'Your energy intake is below your needs; unless you mean to lose weight, eat a little more, mainly starchy foods.', 'Your energy intake is above your needs; if this goes on you will gain weight.', 1),
 (2, 0, 80, 1, 110, 'The share of energy from fat is within the target.', 'Too much of your energy comes from fat: choose lower-fat foods and cook with less fat.', 2),
 (3, 0, 80, 1, 110, 'Saturated fat is within the target.', 'Too much saturated fat: eat less fatty meat, full-fat dairy foods, pastry, cakes and biscuits.', 3),
 (4, 0, 80, 1, 110, 'Sugars are within the target.', 'Too much sugar: cut down on sugary drinks, sweets, cakes and biscuits.', 4),
 (5, 1, 70, 0, 140, 'Your fibre intake is low: eat more wholegrain cereals, vegetables, fruit, beans and lentils.', 'Your fibre intake is good.', 5),
 (6, 1, 70, 0, 140, 'Your protein intake is low: have meat, fish, eggs, milk, beans or lentils every day.', 'Your protein intake is enough.', 6),
 (7, 1, 70, 0, 140, 'Thiamin is low: wholegrain and fortified cereals, bread, potatoes and pork are good sources.', 'Thiamin is enough.', 7),
 (8, 1, 70, 0, 140, 'Riboflavin is low: milk, yoghurt, eggs and fortified breakfast cereals are good sources.', 'Riboflavin is enough.', 8),
 (9, 1, 70, 0, 140, 'Niacin is low: meat, fish, wholegrain cereals and pulses are good sources.', 'Niacin is enough.', 9),
 (10, 1, 70, 0, 140, 'Folate is low: eat more green vegetables, oranges, pulses and fortified cereals.', 'Folate is enough.', 10),
 (11, 1, 70, 0, 140, 'Vitamin C is low: eat more fruit and vegetables, especially citrus fruit, berries, peppers and potatoes.', 'Vitamin C is enough.', 11),
 (12, 1, 70, 0, 140, 'Vitamin A is low: eat more dark green and orange vegetables, eggs and dairy foods.', 'Vitamin A is enough.', 12),
 (13, 1, 70, 0, 140, 'Calcium is low: have milk, cheese, yoghurt or a calcium-fortified alternative every day.', 'Calcium is enough.', 13),
 (14, 1, 70, 0, 140, 'Iron is low: eat more red meat, pulses, dark green vegetables and fortified cereals, with fruit for vitamin C.', 'Iron is enough.', 14);

-- Find by composition: row n = nutrient n (63 rows); sel yes/no, min and max per 100 g.
CREATE TABLE ficomp (sel BOOLEAN DEFAULT 0, min REAL DEFAULT 0, max REAL DEFAULT 0);
INSERT INTO ficomp (sel) SELECT 0 FROM (WITH RECURSIVE k(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM k WHERE i < 63) SELECT i FROM k);

-- The user's RDAs: rda id counts from 0 (list position); rdanums n = nutrient number - 1.
CREATE TABLE rda (id INTEGER DEFAULT 0, rdaname TEXT COLLATE NOCASE);
CREATE TABLE rdanums (id INTEGER DEFAULT 0, n INTEGER DEFAULT 0, amt REAL DEFAULT 0);

-- Settings, one row: face sensitivities (the Defaults menu values), advanced find (n1, n2
-- nutrient numbers, 0 = none; exch; fac), chosen RDA (-1 none), Order and Include person
-- data menu checks, custom workspace (yes/no).
CREATE TABLE settings (sens REAL DEFAULT 10, satsens REAL DEFAULT 1, nmessens REAL DEFAULT 1,
 fibsens REAL DEFAULT 1, n1 INTEGER DEFAULT 0, n2 INTEGER DEFAULT 0, exch REAL DEFAULT 0, fac REAL DEFAULT 0,
 rda INTEGER DEFAULT -1, "order" BOOLEAN DEFAULT 0, person BOOLEAN DEFAULT 0, custom BOOLEAN DEFAULT 0);
INSERT INTO settings DEFAULT VALUES;
