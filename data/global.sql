-- global.mdb, the global food tables (cn5 for a moment; Add food table), built by
-- data.targets into bin/p/. A country's foods have names starting with its brief, which is
-- how the program tells whether it has added them to glob already. analysis.code = foods.id,
-- nut = a nutrient name of windiets.mdb nuts, amt per 100 g.
-- Sample: three Indian foods (figures as in Indian food composition tables; kcal x 4.184).

CREATE TABLE countries (place TEXT COLLATE NOCASE, brief TEXT COLLATE NOCASE);
INSERT INTO countries VALUES ('India', 'IN');

CREATE TABLE foods (id INTEGER PRIMARY KEY, food TEXT COLLATE NOCASE);
INSERT INTO foods VALUES (1, 'IN Rice, raw, milled'), (2, 'IN Wheat flour, whole (atta)'), (3, 'IN Bengal gram dhal');

CREATE TABLE analysis (code INTEGER, nut TEXT COLLATE NOCASE, amt REAL, warn TEXT COLLATE NOCASE);
INSERT INTO analysis VALUES
 (1,'En',1443,' '), (1,'Water',13.7,' '), (1,'Prot',6.8,' '), (1,'Fat',0.5,' '), (1,'CHO',78.2,' '),
 (1,'Ca',10,' '), (1,'P',160,' '), (1,'Fe',0.7,' '), (1,'Thia',0.06,' '), (1,'Ribo',0.06,' '), (1,'Niac',1.9,' '),
 (2,'En',1427,' '), (2,'Water',12.2,' '), (2,'Prot',12.1,' '), (2,'Fat',1.7,' '), (2,'CHO',69.4,' '),
 (2,'Ca',48,' '), (2,'P',355,' '), (2,'Fe',4.9,' '), (2,'Thia',0.49,' '), (2,'Ribo',0.17,' '), (2,'Niac',4.3,' '),
 (3,'En',1556,' '), (3,'Water',9.9,' '), (3,'Prot',20.8,' '), (3,'Fat',5.6,' '), (3,'CHO',59.8,' '),
 (3,'Ca',56,' '), (3,'P',331,' '), (3,'Fe',5.3,' '), (3,'Thia',0.48,' '), (3,'Ribo',0.18,' '), (3,'Niac',2.4,' ');
