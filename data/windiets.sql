-- windiets.mdb, the reference database (cn; cn6 for the password jobs), built by data.targets
-- into bin/p/ with sqlite3. Its nutrient values live in windiets.wdn (composition.txt).
-- Tables the code reads by position rely on insertion order (rowid), so keep rows in order.
-- Text columns are COLLATE NOCASE because Jet's = on text ignores case.

-- The 63 nutrients, in nutrient-number order (row n = nutrient n = slot n of each wdn food).
-- Units are at most 2 characters and names at most 5 (the Redefine page's limits); names are
-- also column names in research databases. 47-63 are free slots named "Empty".
CREATE TABLE nuts (nutname TEXT COLLATE NOCASE, unit TEXT COLLATE NOCASE, dec INTEGER);
INSERT INTO nuts VALUES
 ('En','kJ',0), ('Fat','g',1), ('SFA','g',1), ('NMES','g',1), ('NSP','g',1), ('Prot','g',1),
 ('Thia','mg',2), ('Ribo','mg',2), ('Niac','mg',1), ('Fol','ug',0), ('VitC','mg',0),
 ('VitA','ug',0), ('Ca','mg',0), ('Fe','mg',1), ('VitD','ug',1), ('VitE','mg',2), ('B6','mg',2),
 ('B12','ug',1), ('Zn','mg',1), ('PUFA','g',1), ('Na','mg',0), ('Water','g',1), ('Strch','g',1),
 ('CHO','g',1), ('Monos','g',1), ('Alcoh','g',1), ('Sugrs','g',1), ('K','mg',0), ('Mg','mg',0),
 ('P','mg',0), ('Cl','mg',0), ('Cu','mg',2), ('Mn','mg',2), ('Se','ug',0), ('I','ug',0),
 ('Chol','mg',0), ('Retin','ug',0), ('Carot','ug',0), ('Pant','mg',2), ('Biot','ug',1),
 ('Trans','g',1), ('AOAC','g',1), ('Tryp','mg',1), ('Gluc','g',1), ('Fruct','g',1),
 ('Sucr','g',1);
INSERT INTO nuts SELECT 'Empty', '', 0 FROM (WITH RECURSIVE k(i) AS (SELECT 47 UNION ALL SELECT i + 1 FROM k WHERE i < 63) SELECT i FROM k);

-- One short note per nutrient 1-46 (Help, Nutrients and abbreviations), in nutrient order.
CREATE TABLE notes (Field1 TEXT COLLATE NOCASE);
INSERT INTO notes VALUES
 ('Energy in kilojoules (1 kcal = 4.184 kJ): 37 kJ per g fat, 17 protein, 16 carbohydrate, 29 alcohol.'),
 ('Total fat.'), ('Saturated fatty acids.'),
 ('Non-milk extrinsic sugars: sugars not held in cell walls, except those of milk; mostly added sugar.'),
 ('Non-starch polysaccharides (Englyst method), the UK measure of dietary fibre.'),
 ('Protein: nitrogen times a conversion factor.'), ('Thiamin (vitamin B1).'),
 ('Riboflavin (vitamin B2).'), ('Niacin equivalents: nicotinic acid plus tryptophan/60.'),
 ('Total folate.'), ('Vitamin C (ascorbic acid).'),
 ('Vitamin A as retinol equivalents: retinol plus carotene/6.'), ('Calcium.'), ('Iron.'),
 ('Vitamin D.'), ('Vitamin E (alpha-tocopherol equivalents).'), ('Vitamin B6.'),
 ('Vitamin B12.'), ('Zinc.'), ('Polyunsaturated fatty acids.'),
 ('Sodium; salt = sodium x 2.54.'), ('Water.'), ('Starch.'),
 ('Total carbohydrate, as monosaccharide.'), ('Monounsaturated fatty acids.'), ('Alcohol.'),
 ('Total sugars.'), ('Potassium.'), ('Magnesium.'), ('Phosphorus.'), ('Chloride.'),
 ('Copper.'), ('Manganese.'), ('Selenium.'), ('Iodine.'), ('Cholesterol.'), ('Retinol.'),
 ('Carotene (beta-carotene equivalents).'), ('Pantothenate.'), ('Biotin.'),
 ('Trans fatty acids.'), ('Dietary fibre by the AOAC method.'),
 ('Tryptophan/60, the part of niacin equivalents made from protein.'), ('Glucose.'),
 ('Fructose.'), ('Sucrose.');

-- Default order of nutrients in the analysis tables: 6 tables of 7 nutrient numbers (<= 46).
CREATE TABLE nutorder (field1 INTEGER);
INSERT INTO nutorder VALUES (1),(6),(2),(24),(27),(23),(5), (3),(25),(20),(41),(36),(4),(26),
 (22),(21),(28),(13),(29),(30),(14), (32),(19),(31),(33),(34),(35),(42), (37),(38),(12),(15),(16),(7),(8),
 (9),(17),(18),(10),(39),(40),(11);

-- UK foods. code: 5000 < code < 20000 (below 5000 are a workspace's local foods, above 20000
-- glob foods); anum: 1-3423, the food's block in windiets.wdn; group: the Fi menu number.
CREATE TABLE foods (code INTEGER, anum INTEGER, fname TEXT COLLATE NOCASE,
 portion TEXT COLLATE NOCASE, more TEXT COLLATE NOCASE, "group" INTEGER);
INSERT INTO foods VALUES
 (11101, 1, 'Bread, wholemeal', '1 med sl (36 g); 1 thick sl (44 g)', 'Average of sliced loaves made with wholemeal flour', 4),
 (11102, 2, 'Bread, white', '1 med sl (36 g); 1 thick sl (44 g)', 'Average of sliced loaves; flour fortified with calcium, iron, thiamin and niacin', 4),
 (12101, 3, 'Milk, semi-skimmed, pasteurised', 'in tea or coffee (30 g); on cereal (120 g); 1 glass (200 g); 1 pt (585 g)', 'About 1.7% fat; summer and winter milk', 15),
 (12201, 4, 'Cheese, Cheddar', 'av portion (40 g); 1 tbsp grated (10 g)', 'Average of English and imported Cheddar', 30),
 (12301, 5, 'Eggs, chicken, whole, raw', '1 med egg (50 g); 1 lge egg (60 g)', 'Weighed without shell', 38),
 (13101, 6, 'Potatoes, old, raw', '1 sml (90 g); 1 med (175 g); 1 lge (245 g)', 'Main crop potatoes, flesh only', 42),
 (13102, 7, 'Chips, homemade, fried in sunflower oil', 'av portion (165 g)', 'Old potatoes cut thick and fried in sunflower oil', 43),
 (13201, 8, 'Carrots, old, raw', 'av portion (60 g); 1 med carrot (70 g)', 'Scraped or peeled', 47),
 (14101, 9, 'Apples, eating, raw', '1 sml (75 g); 1 med (100 g); 1 lge (170 g)', 'Flesh and skin, weighed without core', 50),
 (14102, 10, 'Bananas', '1 sml (80 g); 1 med (100 g); 1 lge (130 g)', 'Flesh only', 50),
 (17101, 11, 'Sunflower oil', '1 tsp (5 g); 1 tbsp (11 g)', 'Refined', 83),
 (17102, 12, 'Olive oil', '1 tsp (5 g); 1 tbsp (11 g)', 'Refined and virgin', 83);
-- Redefine nutrient's per-food page names every food number 1-3423, so each number no sample
-- food uses has a row with no code, no group and empty texts, which no lookup or search lists.
INSERT INTO foods (anum, fname, portion, more) SELECT i, '', '', '' FROM (WITH RECURSIVE k(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM k WHERE i < 3423) SELECT i FROM k) WHERE i NOT IN (SELECT anum FROM foods);

-- Fi menu groups: group = n of menu item Fi<n> (there is no Fi69), gnam = its text.
CREATE TABLE typfoods ("group" INTEGER, gnam TEXT COLLATE NOCASE);
INSERT INTO typfoods VALUES (1,'Flours, grains and starches'), (2,'Rice'), (3,'Pasta'), (4,'Breads'),
 (5,'Rolls'), (6,'Breakfast cereals'), (7,'Infant cereal foods'), (8,'Biscuits'), (9,'Cakes'),
 (10,'Pastry'), (11,'Buns and pastries'), (12,'Puddings'), (13,'Savouries'), (14,'Skimmed milk'),
 (15,'Semi-skimmed milk'), (16,'Whole milk'), (17,'Channel Island milk'), (18,'Processed milks'),
 (19,'Other milks'), (20,'Whey-based modified milks'), (21,'Non-whey-based modified milks'),
 (22,'Soya-based modified milks'), (23,'Follow-on formulas'), (24,'Milk-based drinks'),
 (25,'Fresh creams (pasteurised)'), (26,'Frozen creams (pasteurised)'), (27,'Sterilised creams'),
 (28,'UHT creams'), (29,'Imitation creams'), (30,'Cheeses'), (31,'Whole milk yoghurts'),
 (32,'Low fat yoghurts'), (33,'Other yoghurts'), (34,'Ice creams'),
 (35,'Puddings and chilled desserts'), (36,'Butter (see Fats)'), (37,'Savoury dishes and sauces'),
 (38,'Eggs'), (39,'Savoury egg dishes'), (40,'Sweet egg dishes'), (41,'Early potatoes'),
 (42,'Main crop potatoes'), (43,'Chipped old potatoes'), (44,'Potato products'),
 (45,'Beans and lentils'), (46,'Peas'), (47,'Vegetables, general'), (48,'Vegetables, dried'),
 (49,'Vegetable dishes'), (50,'Fruit, general'), (51,'Fruit juices'), (52,'Nuts and seeds, general'),
 (53,'Herbs and spices'), (54,'Baby foods, granulated/powder'), (55,'Baby foods, canned/bottled'),
 (56,'White fish'), (57,'Fatty fish'), (58,'Crustacea'), (59,'Molluscs'),
 (60,'Fish products and dishes'), (61,'Bacon'), (62,'Beef'), (63,'Lamb'), (64,'Pork'), (65,'Veal'),
 (66,'Chicken'), (67,'Duck'), (68,'Goose'), (70,'Grouse'), (71,'Partridge'), (72,'Pheasant'),
 (73,'Pigeon'), (74,'Turkey'), (75,'Hare'), (76,'Rabbit'), (77,'Venison'), (78,'Offal'),
 (79,'Meat products'), (80,'Meat dishes'), (81,'Spreading fats'), (82,'Animal fats'), (83,'Oils'),
 (84,'Non-animal fats'), (85,'Powdered drinks and essences'), (86,'Infusions'),
 (87,'Carbonated drinks'), (88,'Squash and cordials'), (89,'Beers'), (90,'Ciders'), (91,'Wines'),
 (92,'Fortified wines'), (93,'Liqueurs'), (94,'Spirits'), (95,'Sugars, syrups and preserves'),
 (96,'Chocolate confectionery'), (97,'Non-chocolate confectionery'), (98,'Potato-based snacks'),
 (99,'Potato and mixed cereal snacks'), (100,'Non-potato snacks'), (101,'Home made soups'),
 (102,'Canned soups'), (103,'Packet soups'), (104,'Sauces'), (105,'Dairy sauces'),
 (106,'Pickles and chutneys'), (107,'Miscellaneous');

-- US foods. code: minus the USDA number (codes <= 0 are usa foods); anum: 3424-10942; group:
-- the us menu number; fname and english in English, then one column per US language menu item
-- (lan = LCase of its text).
CREATE TABLE usa (code INTEGER, anum INTEGER, fname TEXT COLLATE NOCASE, portion TEXT COLLATE NOCASE,
 "group" INTEGER, english TEXT COLLATE NOCASE, danish TEXT COLLATE NOCASE, finnish TEXT COLLATE NOCASE,
 french TEXT COLLATE NOCASE, german TEXT COLLATE NOCASE, italian TEXT COLLATE NOCASE,
 lithuanian TEXT COLLATE NOCASE, malaysian TEXT COLLATE NOCASE, polish TEXT COLLATE NOCASE,
 portugese TEXT COLLATE NOCASE, spanish TEXT COLLATE NOCASE);
INSERT INTO usa VALUES
 (-1001, 3424, 'Butter, salted', '1 tbsp (14.2 g); 1 pat (5 g)', 1, 'Butter, salted', 'Smør, saltet',
  'Voi, suolattu', 'Beurre salé', 'Butter, gesalzen', 'Burro salato', 'Sviestas, sūdytas',
  'Mentega masin', 'Masło solone', 'Manteiga com sal', 'Mantequilla con sal'),
 (-9003, 3425, 'Apples, raw, with skin', '1 med, 3 in dia (182 g); 1 cup sliced (109 g)', 9,
  'Apples, raw, with skin', 'Æble, råt, med skræl', 'Omena, raaka, kuorineen', 'Pomme crue, avec la peau',
  'Apfel, roh, mit Schale', 'Mela cruda, con buccia', 'Obuolys, žalias, su žievele', 'Epal mentah, berkulit',
  'Jabłko surowe, ze skórką', 'Maçã crua, com casca', 'Manzana cruda, con piel'),
 (-11090, 3426, 'Broccoli, raw', '1 cup chopped (91 g); 1 spear (31 g)', 11, 'Broccoli, raw',
  'Broccoli, rå', 'Parsakaali, raaka', 'Brocoli cru', 'Brokkoli, roh', 'Broccoli crudi', 'Brokoliai, žali',
  'Brokoli mentah', 'Brokuł surowy', 'Brócolos crus', 'Brócoli crudo');
-- Likewise every food number 3424-10942 has a row, for the same page.
INSERT INTO usa (anum, fname, portion, english, danish, finnish, french, german, italian, lithuanian,
 malaysian, polish, portugese, spanish) SELECT i, '', '', '', '', '', '', '', '', '', '', '', '', ''
 FROM (WITH RECURSIVE k(i) AS (SELECT 3424 UNION ALL SELECT i + 1 FROM k WHERE i < 10942) SELECT i FROM k) WHERE i NOT IN (SELECT anum FROM usa);

-- us menu groups: group = n of menu item us<n>, gnam = its text.
CREATE TABLE typusfood ("group" INTEGER, gnam TEXT COLLATE NOCASE);
INSERT INTO typusfood VALUES (1,'Dairy and Egg Products'), (2,'Spices and Herbs'), (3,'Baby Foods'),
 (4,'Fats and Oils'), (5,'Poultry Products'), (6,'Soups, Sauces, and Gravies'),
 (7,'Sausages and Luncheon Meats'), (8,'Breakfast Cereals'), (9,'Fruits and Fruit Juices'),
 (10,'Pork Products'), (11,'Vegetables and Vegetable Products'), (12,'Nut and Seed Products'),
 (13,'Beef Products'), (14,'Beverages'), (15,'Finfish and Shellfish Products'),
 (16,'Legumes and Legume Products'), (17,'Lamb, Veal, and Game Products'), (18,'Baked Products'),
 (19,'Sweets'), (20,'Cereal Grains and Pasta'), (21,'Fast Foods'), (22,'Meals, Entrees, and Sidedishes'),
 (23,'Snacks'), (24,'Ethnic Foods');

-- Global foods: row n gets code 20000 + n and anum 10942 + n when added (Local to global, Add
-- food table); none yet, so global.mdb's country can be added.
CREATE TABLE glob (code INTEGER, anum INTEGER, fname TEXT COLLATE NOCASE);

-- Abbreviations used in portion texts.
CREATE TABLE abrevs (abr TEXT COLLATE NOCASE, "full" TEXT COLLATE NOCASE);
INSERT INTO abrevs VALUES ('av','average'), ('sl','slice'), ('sml','small'), ('med','medium'),
 ('lge','large'), ('tsp','teaspoon'), ('tbsp','tablespoon'), ('pt','pint'), ('dia','diameter');

-- Meanings of the warn character stored with each nutrient value.
CREATE TABLE warns ("let" TEXT COLLATE NOCASE, warn TEXT COLLATE NOCASE);
INSERT INTO warns VALUES (' ','(blank) value from analysis or calculation'),
 ('N','no data: not analysed, counted as zero'), ('T','trace: present in small amounts, counted as zero'),
 ('E','estimated value'), ('R','calculated from a recipe'), ('C','changed by the user'),
 ('P','taken from a dietetic product'), ('Z','ratio not possible: the second nutrient is zero (advanced find)');

-- Nutrients beyond the 63 (extra) and their names (nutsextra). The program skips the first
-- name in alphabetical order when it lists nutsextra, so that row is AOAC, already in nuts.
CREATE TABLE nutsextra (n INTEGER, nn TEXT COLLATE NOCASE, uni TEXT COLLATE NOCASE, "desc" TEXT COLLATE NOCASE);
INSERT INTO nutsextra VALUES (1,'AOAC','g','Dietary fibre, AOAC method (also nutrient 42)'),
 (2,'Galac','g','Galactose'), (3,'Lact','g','Lactose'), (4,'Malt','g','Maltose');
CREATE TABLE extra (code INTEGER, n INTEGER, warn TEXT COLLATE NOCASE, amt REAL);
INSERT INTO extra VALUES (12101,3,' ',4.7), (12201,3,' ',0.1), (11101,4,'E',1.2), (11102,4,'E',1.5),
 (-1001,3,' ',0.06), (-11090,4,' ',0.21);

-- Cooking methods: list position = id; water = weight after cooking as % of raw weight; mno
-- links to vitloss, the % of each nutrient (a nuts name) kept.
CREATE TABLE watloss (id INTEGER PRIMARY KEY, type TEXT COLLATE NOCASE, water REAL, mno INTEGER);
INSERT INTO watloss VALUES (1,'No cooking',100,1), (2,'Boiling vegetables',100,2),
 (3,'Steaming vegetables',100,3), (4,'Baking',85,4), (5,'Roasting meat',70,5), (6,'Stewing meat',75,6),
 (7,'Frying',80,7), (8,'Microwaving vegetables',95,8);
CREATE TABLE vitloss (mno INTEGER, nut TEXT COLLATE NOCASE, perc REAL);
INSERT INTO vitloss VALUES (2,'Thia',65), (2,'Ribo',75), (2,'Niac',70), (2,'Fol',55), (2,'VitC',55), (2,'B6',70),
 (3,'Thia',80), (3,'Fol',75), (3,'VitC',75), (3,'B6',85),
 (4,'Thia',75), (4,'Ribo',85), (4,'Fol',70), (4,'B6',85), (4,'VitC',60),
 (5,'Thia',65), (5,'Ribo',85), (5,'Niac',80), (5,'Fol',70), (5,'B6',70),
 (6,'Thia',50), (6,'Ribo',80), (6,'Niac',70), (6,'Fol',50), (6,'VitC',50), (6,'B6',60),
 (7,'Thia',80), (7,'Ribo',90), (7,'Niac',90), (7,'Fol',80), (7,'VitC',75), (7,'B6',85),
 (8,'Thia',85), (8,'Fol',80), (8,'VitC',80), (8,'B6',90);

-- Fried foods: oils (list position = id) and fried foods, each fried food (code0/anum0) with
-- the same food unfried (anum1); both lists join foods by code.
CREATE TABLE oils (id INTEGER PRIMARY KEY, code INTEGER, anum INTEGER);
INSERT INTO oils VALUES (1,17101,11), (2,17102,12);
CREATE TABLE fried (id INTEGER PRIMARY KEY, code0 INTEGER, anum0 INTEGER, anum1 INTEGER);
INSERT INTO fried VALUES (1,13102,7,6);

-- Activity analysis, read by position: rows 1-8 are the PAR of activity levels 1-8; then BMR
-- (kJ/day) = slope x weight (kg) + intercept, by sex (male, female), age band (10-17, 18-29,
-- 30-59, 60-74, 75+), slope then intercept: the Schofield equations (DoH 1991), MJ x 1000.
CREATE TABLE actnos (actno REAL);
INSERT INTO actnos VALUES (1),(1.2),(1.6),(2.1),(2.8),(3.7),(4.8),(6.9),
 (74),(2754), (63),(2896), (48),(3653), (49.9),(2930), (35),(3434),
 (56),(2898), (62),(2036), (34),(3538), (38.6),(2875), (41),(2610);

-- Activities for custom workspaces, with METs (Compendium of Physical Activities).
CREATE TABLE mets (activity TEXT COLLATE NOCASE, met REAL);
INSERT INTO mets VALUES ('sleeping',0.9), ('sitting quietly, watching television',1.0),
 ('sitting, reading or writing',1.3), ('office work, typing',1.5), ('standing, cooking',2.0),
 ('walking slowly (3 km/h)',2.5), ('walking, moderate pace (5 km/h)',3.3), ('housework, cleaning',3.5),
 ('gardening',4.0), ('cycling, leisurely',6.0), ('swimming, leisurely',6.0), ('dancing, aerobic',6.5),
 ('tennis',7.0), ('football',7.0), ('running (10 km/h)',10.0);

-- Food-group chart: 14 bars in n order (13 takes foods in no group); groups gives each Fi menu
-- text (typfoods.gnam) its bar.
CREATE TABLE piefoods (n INTEGER, words TEXT COLLATE NOCASE);
INSERT INTO piefoods VALUES (0,'Cereals'), (1,'Milk'), (2,'Eggs'), (3,'Potatoes'), (4,'Vegetables'),
 (5,'Fruit, nuts'), (6,'Fish'), (7,'Meat'), (8,'Fats, oils'), (9,'Sugars'), (10,'Drinks'),
 (11,'Alcohol'), (12,'Snacks, misc'), (13,'Other');
CREATE TABLE groups ("group" TEXT COLLATE NOCASE, n INTEGER);
INSERT INTO groups SELECT gnam, CASE WHEN "group" <= 13 THEN 0 WHEN "group" = 36 THEN 8
 WHEN "group" <= 37 THEN 1 WHEN "group" <= 40 THEN 2 WHEN "group" <= 44 THEN 3 WHEN "group" <= 49 THEN 4
 WHEN "group" <= 53 THEN 5 WHEN "group" <= 55 THEN 12 WHEN "group" <= 60 THEN 6 WHEN "group" <= 80 THEN 7
 WHEN "group" <= 84 THEN 8 WHEN "group" <= 88 THEN 10 WHEN "group" <= 94 THEN 11 WHEN "group" <= 97 THEN 9
 ELSE 12 END FROM typfoods;

-- Research, Query: 20 example queries (button text, SQL) for a database made by Create
-- database (tables diets, foods, warn, person, quests, people; nutrient columns named as nuts,
-- here those of the default analysis tables). The SQL avoids <, > and &, as it is held in HTML.
CREATE TABLE sqlinfo (want TEXT COLLATE NOCASE, sql TEXT COLLATE NOCASE);
INSERT INTO sqlinfo VALUES
 ('List the foods', 'select numb, food, code, groups from foods order by food'),
 ('List the people', 'select diets, name, age, sex, weight, height from person order by diets'),
 ('Count the foods recorded for each person', 'select diets, count(*) as items from diets group by diets'),
 ('Total weight of food for each person', 'select diets, sum(weight) as grams from diets group by diets'),
 ('Energy for each person (kJ)', 'select diets, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by diets'),
 ('Average daily energy for each person (days numbered from 1)', 'select diets, sum(weight*En/100)/max(days) as kJ from diets, foods where diets.numb=foods.numb group by diets'),
 ('Energy for each person by day', 'select diets, days, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by diets, days order by diets, days'),
 ('Energy for each person by meal', 'select diets, meals, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by diets, meals order by diets, meals'),
 ('Fat, protein and carbohydrate for each person (g)', 'select diets, sum(weight*Fat/100) as fat, sum(weight*Prot/100) as protein, sum(weight*CHO/100) as carbohydrate from diets, foods where diets.numb=foods.numb group by diets'),
 ('Percentage of energy from fat for each person', 'select diets, 3700*sum(weight*Fat/100)/sum(weight*En/100) as fatpercent from diets, foods where diets.numb=foods.numb group by diets'),
 ('Foods recorded for person 1', 'select days, meals, food, weight from diets, foods where diets.numb=foods.numb and diets=1 order by days, meals'),
 ('Foods in order of the energy they provide', 'select food, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by food order by sum(weight*En/100) desc'),
 ('Most often recorded foods', 'select food, count(*) as times from diets, foods where diets.numb=foods.numb group by food order by count(*) desc'),
 ('Foods with bread in the name', 'select food, En, Fat, Prot from foods where food like ''%bread%'''),
 ('Foods with no fat value', 'select foods.food from foods, warn where foods.numb=warn.numb and warn.Fat=''N'''),
 ('Energy from each food group', 'select groups, sum(weight*En/100) as kJ from diets, foods where diets.numb=foods.numb group by groups'),
 ('People aged 18 or over', 'select diets, name, age, sex from person where age between 18 and 120 order by age'),
 ('Energy for men and women', 'select sex, sum(diets.weight*foods.En/100) as kJ from person, diets, foods where person.diets=diets.diets and diets.numb=foods.numb group by sex'),
 ('Questionnaire answers of person 1', 'select qn, quest, freq, bors from people, quests where people.qn=quests.numbq and person=1 order by qn'),
 ('Questions with their portion weights', 'select numbq, quest, porwt, fact from quests where quest like ''_%'' order by numbq');

-- Help, Dieting assistant (WebBrowser1): clicking a food writes its name (foods.fname) into
-- span chg, which puts its code in the food box.
CREATE TABLE dieting (html TEXT);
INSERT INTO dieting VALUES ('<TABLE CELLSPACING=0 WIDTH=90% ALIGN=CENTER STYLE="border:2 solid GreenYellow;font-size:14;background-color:CornSilk;padding:2">
<TR ALIGN=CENTER STYLE="background-color:GreenYellow;font-size:20"><TD COLSPAN=2><U>Dieting Assistant</U></TD></TR>
<TR><TD COLSPAN=2>To lose weight safely, aim to eat about 2000 kJ (500 kcal) a day less than you need, which loses about half a kilogram a week. Keep meals regular, fill up on starchy foods, vegetables and fruit, and eat less fat and sugar. Click a food below to put its code in the food box, then enter the weight eaten.</TD></TR>
<TR><TD>Instead of white bread, for more fibre:</TD><TD><INPUT TYPE=button VALUE="Bread, wholemeal" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"></TD></TR>
<TR><TD>Instead of whole milk:</TD><TD><INPUT TYPE=button VALUE="Milk, semi-skimmed, pasteurised" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"></TD></TR>
<TR><TD>Instead of chips, boil or bake:</TD><TD><INPUT TYPE=button VALUE="Potatoes, old, raw" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"></TD></TR>
<TR><TD>Instead of biscuits or cake, a snack of:</TD><TD><INPUT TYPE=button VALUE="Apples, eating, raw" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"> <INPUT TYPE=button VALUE="Bananas" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"> <INPUT TYPE=button VALUE="Carrots, old, raw" ONCLICK="document.getElementById(''chg'').innerHTML=this.value"></TD></TR>
</TABLE><SPAN ID="chg" STYLE="visibility:hidden"></SPAN>');

-- Password for the Password menu: the number sum(Asc(char i) * (i + 1)), i from 1, of the
-- password; 2964 is "wdiets".
CREATE TABLE pwd (pass INTEGER);
INSERT INTO pwd VALUES (2964);

-- Page templates read by row position (13.vb), in id order. webdiets (Easy screen): rows 1-12
-- the head, 13-25 the face pictures (replaced by full paths on the standard screen), 26-40 the
-- rest of the head, 41-1888 the foods of the standard screen (replaced by the day's foods when
-- saved), 1889-1931 the person groups, 1932 the face sensitivities (replaced by the workspace's),
-- then the page script and body. quiz: rows 1-27 the head, 28-1237 the foods of the standard quiz
-- and its start of quiz() (replaced by the meal's foods when saved), 1238-1346 the rest of
-- quiz() and the body. Rows without text are empty lines.
CREATE TABLE webdiets (id INTEGER PRIMARY KEY, line TEXT);
INSERT INTO webdiets VALUES
 (1, '<HTML><HEAD><TITLE>Easy screen</TITLE>'),
 (2, '<META HTTP-EQUIV="Content-Type" CONTENT="text/html; charset=windows-1252">'),
 (3, '<SCRIPT TYPE="text/javascript">'),
 (4, '// Easy screen. d[i] is a food, en[i] its energy (kJ), fa[i] fat, sf[i] saturates, sg[i] sugars (NMES) and df[i] fibre (NSP) in g per 100 g, por[i] its portion (g);'),
 (5, '// meal[m][k] = i makes food i the k-th food of meal m (0 the foods of the standard screen, 1 to 6 the meals of the day).'),
 (6, 'd=new Array();en=new Array();fa=new Array();sf=new Array();sg=new Array();df=new Array();por=new Array();'),
 (7, 'meal=new Array();for(m=0;m<7;m++)meal[m]=new Array();'),
 (8, 'mname=new Array("Foods","Breakfast","Mid-morning","Lunch","Mid-afternoon","Evening meal","Late evening");'),
 (9, 'grp=new Array();ear=new Array();defgrp=8;'),
 (10, '// face[0] to face[5]: no fault up to five faults; face[6]: too little energy to judge.'),
 (11, 'face=new Array();'),
 (12, 'face[0]=new Image();'),
 (13, 'face[0].src="face-1.gif";'),
 (14, 'face[1]=new Image();'),
 (15, 'face[1].src="face-2.gif";'),
 (16, 'face[2]=new Image();'),
 (17, 'face[2].src="face-3.gif";'),
 (18, 'face[3]=new Image();'),
 (19, 'face[3].src="face-4.gif";'),
 (20, 'face[4]=new Image();'),
 (21, 'face[4].src="face-5.gif";'),
 (22, 'face[5]=new Image();'),
 (23, 'face[5].src="face-6.gif";'),
 (24, 'face[6]=new Image();'),
 (25, 'face[6].src="face-0.gif";'),
 (41, 'd[0]="Bread, wholemeal";en[0]=922;fa[0]=2.5;sf[0]=0.5;sg[0]=2.8;df[0]=5;por[0]=36;meal[0][0]=0;'),
 (42, 'd[1]="Bread, white";en[1]=931;fa[1]=1.6;sf[1]=0.4;sg[1]=2.6;df[1]=1.5;por[1]=36;meal[0][1]=1;'),
 (43, 'd[2]="Milk, semi-skimmed, pasteurised";en[2]=195;fa[2]=1.7;sf[2]=1.1;sg[2]=0;df[2]=0;por[2]=200;meal[0][2]=2;'),
 (44, 'd[3]="Cheese, Cheddar";en[3]=1708;fa[3]=34.4;sf[3]=21.7;sg[3]=0;df[3]=0;por[3]=40;meal[0][3]=3;'),
 (45, 'd[4]="Eggs, chicken, whole, raw";en[4]=612;fa[4]=10.8;sf[4]=3.1;sg[4]=0;df[4]=0;por[4]=50;meal[0][4]=4;'),
 (46, 'd[5]="Potatoes, old, raw";en[5]=318;fa[5]=0.2;sf[5]=0;sg[5]=0;df[5]=1.3;por[5]=175;meal[0][5]=5;'),
 (47, 'd[6]="Chips, homemade, fried in sunflower oil";en[6]=796;fa[6]=6.7;sf[6]=0.8;sg[6]=0;df[6]=2.2;por[6]=165;meal[0][6]=6;'),
 (48, 'd[7]="Carrots, old, raw";en[7]=146;fa[7]=0.3;sf[7]=0.1;sg[7]=0;df[7]=2.4;por[7]=60;meal[0][7]=7;'),
 (49, 'd[8]="Apples, eating, raw";en[8]=199;fa[8]=0.1;sf[8]=0;sg[8]=0;df[8]=1.8;por[8]=100;meal[0][8]=8;'),
 (50, 'd[9]="Bananas";en[9]=403;fa[9]=0.3;sf[9]=0.1;sg[9]=0;df[9]=1.1;por[9]=100;meal[0][9]=9;'),
 (51, 'd[10]="Sunflower oil";en[10]=3696;fa[10]=99.9;sf[10]=12;sg[10]=0;df[10]=0;por[10]=11;meal[0][10]=10;'),
 (52, 'd[11]="Olive oil";en[11]=3696;fa[11]=99.9;sf[11]=14.3;sg[11]=0;df[11]=0;por[11]=11;meal[0][11]=11;'),
 (1889, '// The person chosen sets the energy need (EAR, kJ a day) and with it the fibre need (18 g a day at the EAR).'),
 (1890, 'grp[0]="Boys 1-3 years";ear[0]=5150;'),
 (1891, 'grp[1]="Girls 1-3 years";ear[1]=4860;'),
 (1892, 'grp[2]="Boys 4-6 years";ear[2]=7160;'),
 (1893, 'grp[3]="Girls 4-6 years";ear[3]=6460;'),
 (1894, 'grp[4]="Boys 7-10 years";ear[4]=8240;'),
 (1895, 'grp[5]="Girls 7-10 years";ear[5]=7280;'),
 (1896, 'grp[6]="Males 11-14 years";ear[6]=9270;'),
 (1897, 'grp[7]="Males 15-18 years";ear[7]=11510;'),
 (1898, 'grp[8]="Males 19-50 years";ear[8]=10600;'),
 (1899, 'grp[9]="Males 51-59 years";ear[9]=10600;'),
 (1900, 'grp[10]="Females 11-14 years";ear[10]=7920;'),
 (1901, 'grp[11]="Females 15-18 years";ear[11]=8830;'),
 (1902, 'grp[12]="Females 19-50 years";ear[12]=8100;'),
 (1903, 'grp[13]="Females 51-59 years";ear[13]=8000;'),
 (1932, 'sens=10;satsens=1;nmessens=1;fibsens=1;'),
 (1933, '// Faults: energy more than sens % over the need; fat over 33 % of the energy; saturates over 10+satsens %, sugars over 10+nmessens % of the energy'),
 (1934, '// (37 kJ a g of fat, 16 kJ a g of sugars); fibre under 18-fibsens g a day at the need. Energy more than sens % under the need is too little to judge.'),
 (1935, 'function g(i){return document.getElementById(i)}'),
 (1936, 'function r1(x){return Math.round(x*10)/10}'),
 (1937, 'function build(){var s="<TABLE>",m,k,i,o=g("grp");for(i=0;i<grp.length;i++)o.options[i]=new Option(grp[i]);o.selectedIndex=defgrp;'),
 (1938, 'for(m=0;m<7;m++)if(meal[m].length>0){s+="<TR><TH COLSPAN=3 ALIGN=LEFT>"+mname[m]+"</TH></TR>";for(k=0;k<meal[m].length;k++){i=meal[m][k];'),
 (1939, 's+="<TR><TD><INPUT TYPE=checkbox ID=c"+i+(m>0?" CHECKED":"")+" ONCLICK=calc()></TD><TD>"+d[i]+"</TD><TD><INPUT TYPE=text SIZE=4 ID=p"+i+" VALUE="+por[i]+" ONKEYUP=calc() ONCHANGE=calc()> g</TD></TR>"}}'),
 (1940, 'g("foods").innerHTML=s+"</TABLE>";calc()}'),
 (1941, 'function calc(){var E=0,F=0,S=0,G=0,N=0,i,w,c,need=ear[g("grp").selectedIndex],k=0,say="";'),
 (1942, 'for(i=0;i<d.length;i++){c=g("c"+i);if(c&&c.checked){w=parseFloat(g("p"+i).value);if(isNaN(w))w=0;E+=en[i]*w/100;F+=fa[i]*w/100;S+=sf[i]*w/100;G+=sg[i]*w/100;N+=df[i]*w/100}}'),
 (1943, 'if(E<need*(100-sens)/100){k=6;say="Too little energy to judge."}else{'),
 (1944, 'if(E>need*(100+sens)/100){k++;say+="Too much energy. "}'),
 (1945, 'if(F*37>E*0.33){k++;say+="Too much fat. "}'),
 (1946, 'if(S*37>E*(10+satsens)/100){k++;say+="Too much saturated fat. "}'),
 (1947, 'if(G*16>E*(10+nmessens)/100){k++;say+="Too much sugar. "}'),
 (1948, 'if(N<(18-fibsens)*E/need){k++;say+="Too little fibre. "}'),
 (1949, 'if(k==0)say="Well balanced."}'),
 (1950, 'g("face").src=face[k].src;g("say").innerHTML=say;'),
 (1951, 'g("tot").innerHTML="Energy "+Math.round(E)+" kJ ("+Math.round(E*100/need)+"% of the need), fat "+r1(F)+" g, saturates "+r1(S)+" g, sugars "+r1(G)+" g, fibre "+r1(N)+" g"}'),
 (1952, '</SCRIPT></HEAD>'),
 (1953, '<BODY ONLOAD="build()" STYLE="font-family:Arial;font-size:14px;background-color:CornSilk">'),
 (1954, '<H2>Easy screen</H2>'),
 (1955, '<P>Tick the foods eaten and change their portions (g): the face shows how healthy they are for the person chosen, by their energy, fat, saturates, sugars and fibre.</P>'),
 (1956, '<P>Person: <SELECT ID="grp" ONCHANGE="calc()"></SELECT></P>'),
 (1957, '<DIV ID="foods"></DIV>'),
 (1958, '<P><IMG ID="face" ALT="face" ALIGN=LEFT> <SPAN ID="tot"></SPAN><BR><SPAN ID="say"></SPAN></P>'),
 (1959, '</BODY></HTML>');
INSERT INTO webdiets SELECT i, '' FROM (WITH RECURSIVE k(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM k WHERE i < 1959) SELECT i FROM k) WHERE i NOT IN (SELECT id FROM webdiets);
CREATE TABLE quiz (id INTEGER PRIMARY KEY, line TEXT);
INSERT INTO quiz VALUES
 (1, '<HTML><HEAD><TITLE>Food quiz</TITLE>'),
 (2, '<META HTTP-EQUIV="Content-Type" CONTENT="text/html; charset=windows-1252">'),
 (3, '<SCRIPT TYPE="text/javascript">'),
 (4, '// Food quiz. food[i] is a food and nut[q][i] its nutrient q (0 energy to 13 iron) in 100 g as a percentage of the daily reference value (DRV).'),
 (5, '// quiz() picks ten different foods into ch[0] to ch[9]; ask() asks which of them is richest in a nutrient; answer(k) marks food k and keeps the score.'),
 (6, 'food=new Array();nut=new Array();for(q=0;q<14;q++)nut[q]=new Array();ch=new Array();q=0;done=0;'),
 (7, 'nname=new Array("energy","fat","saturated fat","sugars (NMES)","fibre (NSP)","protein","thiamin","riboflavin","niacin","folate","vitamin C","vitamin A","calcium","iron");'),
 (8, 'function g(i){return document.getElementById(i)}'),
 (9, 'function ask(){var s="",i;q=Math.floor(Math.random()*14);done=0;'),
 (10, 'for(i=0;i<10;i++)s+="<INPUT TYPE=button STYLE=\"width:320px\" VALUE=\""+food[ch[i]]+"\" ONCLICK=\"answer("+i+")\"><BR>";'),
 (11, 'g("q").innerHTML="Which of these foods is richest in "+nname[q]+" (per 100 g)?";g("ans").innerHTML=s;g("res").innerHTML=""}'),
 (12, 'function answer(k){var i,b=0,s;if(done)return;done=1;tot++;for(i=1;i<10;i++)if(nut[q][ch[i]]>nut[q][ch[b]])b=i;'),
 (13, 'if(nut[q][ch[k]]>=nut[q][ch[b]]){cor++;s="Right! "}else s="Wrong: the richest is "+food[ch[b]]+". ";'),
 (14, 's+="100 g of "+food[ch[k]]+" gives "+Math.round(nut[q][ch[k]])+"% of the DRV of "+nname[q]+"; "+food[ch[b]]+" "+Math.round(nut[q][ch[b]])+"%.";'),
 (15, 'g("res").innerHTML=s;g("score").innerHTML="Score: "+cor+" out of "+tot;g("nbut").style.visibility="visible"}'),
 (28, '// The foods of the standard quiz, against the DRVs of men aged 19-50.'),
 (29, 'food[0]="Bread, wholemeal";nut[0][0]=8.7;nut[1][0]=2.65;nut[2][0]=1.75;nut[3][0]=4.22;nut[4][0]=27.78;nut[5][0]=16.94;nut[6][0]=25;nut[7][0]=6.92;nut[8][0]=34.71;nut[9][0]=20;nut[10][0]=0;nut[11][0]=0;nut[12][0]=7.71;nut[13][0]=31.03;'),
 (30, 'food[1]="Bread, white";nut[0][1]=8.78;nut[1][1]=1.69;nut[2][1]=1.4;nut[3][1]=3.92;nut[4][1]=8.33;nut[5][1]=14.23;nut[6][1]=20;nut[7][1]=4.62;nut[8][1]=19.41;nut[9][1]=14.5;nut[10][1]=0;nut[11][1]=0;nut[12][1]=25.29;nut[13][1]=18.39;'),
 (31, 'food[2]="Milk, semi-skimmed, pasteurised";nut[0][2]=1.84;nut[1][2]=1.8;nut[2][2]=3.85;nut[3][2]=0;nut[4][2]=0;nut[5][2]=6.13;nut[6][2]=3;nut[7][2]=18.46;nut[8][2]=5.29;nut[9][2]=4.5;nut[10][2]=2.5;nut[11][2]=3;nut[12][2]=17.14;nut[13][2]=0.23;'),
 (32, 'food[3]="Cheese, Cheddar";nut[0][3]=16.11;nut[1][3]=36.4;nut[2][3]=75.87;nut[3][3]=0;nut[4][3]=0;nut[5][3]=45.95;nut[6][3]=3;nut[7][3]=30.77;nut[8][3]=35.88;nut[9][3]=16.5;nut[10][3]=0;nut[11][3]=51.86;nut[12][3]=102.86;nut[13][3]=3.45;'),
 (33, 'food[4]="Eggs, chicken, whole, raw";nut[0][4]=5.77;nut[1][4]=11.43;nut[2][4]=10.84;nut[3][4]=0;nut[4][4]=0;nut[5][4]=22.52;nut[6][4]=9;nut[7][4]=36.15;nut[8][4]=22.35;nut[9][4]=25;nut[10][4]=0;nut[11][4]=27.14;nut[12][4]=8.14;nut[13][4]=21.84;'),
 (34, 'food[5]="Potatoes, old, raw";nut[0][5]=3;nut[1][5]=0.21;nut[2][5]=0;nut[3][5]=0;nut[4][5]=7.22;nut[5][5]=3.78;nut[6][5]=21;nut[7][5]=1.54;nut[8][5]=5.88;nut[9][5]=17.5;nut[10][5]=27.5;nut[11][5]=0;nut[12][5]=0.71;nut[13][5]=4.6;'),
 (35, 'food[6]="Chips, homemade, fried in sunflower oil";nut[0][6]=7.51;nut[1][6]=7.09;nut[2][6]=2.8;nut[3][6]=0;nut[4][6]=12.22;nut[5][6]=7.03;nut[6][6]=24;nut[7][6]=1.54;nut[8][6]=9.41;nut[9][6]=14.5;nut[10][6]=22.5;nut[11][6]=0;nut[12][6]=1.57;nut[13][6]=9.2;'),
 (36, 'food[7]="Carrots, old, raw";nut[0][7]=1.38;nut[1][7]=0.32;nut[2][7]=0.35;nut[3][7]=0;nut[4][7]=13.33;nut[5][7]=1.08;nut[6][7]=10;nut[7][7]=0;nut[8][7]=1.76;nut[9][7]=6;nut[10][7]=15;nut[11][7]=193.29;nut[12][7]=3.57;nut[13][7]=3.45;'),
 (37, 'food[8]="Apples, eating, raw";nut[0][8]=1.88;nut[1][8]=0.11;nut[2][8]=0;nut[3][8]=0;nut[4][8]=10;nut[5][8]=0.72;nut[6][8]=3;nut[7][8]=1.54;nut[8][8]=0.59;nut[9][8]=0.5;nut[10][8]=15;nut[11][8]=0.43;nut[12][8]=0.57;nut[13][8]=1.15;'),
 (38, 'food[9]="Bananas";nut[0][9]=3.8;nut[1][9]=0.32;nut[2][9]=0.35;nut[3][9]=0;nut[4][9]=6.11;nut[5][9]=2.16;nut[6][9]=4;nut[7][9]=4.62;nut[8][9]=5.29;nut[9][9]=7;nut[10][9]=27.5;nut[11][9]=0.43;nut[12][9]=0.86;nut[13][9]=3.45;'),
 (39, 'food[10]="Sunflower oil";nut[0][10]=34.87;nut[1][10]=105.71;nut[2][10]=41.96;nut[3][10]=0;nut[4][10]=0;nut[5][10]=0;nut[6][10]=0;nut[7][10]=0;nut[8][10]=0;nut[9][10]=0;nut[10][10]=0;nut[11][10]=0;nut[12][10]=0;nut[13][10]=0;'),
 (40, 'food[11]="Olive oil";nut[0][11]=34.87;nut[1][11]=105.71;nut[2][11]=50;nut[3][11]=0;nut[4][11]=0;nut[5][11]=0;nut[6][11]=0;nut[7][11]=0;nut[8][11]=0;nut[9][11]=0;nut[10][11]=0;nut[11][11]=0;nut[12][11]=0;nut[13][11]=0;'),
 (1237, 'cor=0;tot=0;function start(){quiz();}function quiz(){document.getElementById(''nbut'').style.visibility=''hidden'';for(nf=0;nf<10;nf++){num=Math.random();num=num*12;num=parseInt(num);'),
 (1238, 'ch[nf]=num;for(k=0;k<nf;k++)if(ch[k]==num){nf--;break;}}'),
 (1239, 'ask();}'),
 (1240, '</SCRIPT></HEAD>'),
 (1241, '<BODY ONLOAD="start()" STYLE="font-family:Arial;font-size:14px;background-color:CornSilk">'),
 (1242, '<H2>Food quiz</H2>'),
 (1243, '<P>Which of ten foods is richest in the nutrient asked? Click it, then press Next question.</P>'),
 (1244, '<P ID="q"></P><DIV ID="ans"></DIV><P ID="res"></P><P ID="score">Score: 0 out of 0</P>'),
 (1245, '<INPUT TYPE=button ID="nbut" VALUE="Next question" ONCLICK="quiz()">'),
 (1246, '</BODY></HTML>');
INSERT INTO quiz SELECT i, '' FROM (WITH RECURSIVE k(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM k WHERE i < 1346) SELECT i FROM k) WHERE i NOT IN (SELECT id FROM quiz);

-- UK Dietary Reference Values (DoH 1991) for getdrvs(agesex): agesex is the group's list
-- position, d<n> the DRV of nutrient n (1-21) per day, 0 = none. d1 energy EAR (kJ); d2 fat,
-- d3 saturates, d4 NMES and d20 PUFA are 33%, 10%, 10% and 6% of it, in g, from age 7 only;
-- d5 NSP 18 g from 15; d6-d14, d17-d19, d21 RNIs; d15 vitamin D RNI (under 4 only); d16
-- vitamin E has no RNI.
CREATE TABLE drvs (agesex INTEGER PRIMARY KEY, name TEXT COLLATE NOCASE,
 d1 REAL NOT NULL DEFAULT 0, d2 REAL NOT NULL DEFAULT 0, d3 REAL NOT NULL DEFAULT 0, d4 REAL NOT NULL DEFAULT 0,
 d5 REAL NOT NULL DEFAULT 0, d6 REAL NOT NULL DEFAULT 0, d7 REAL NOT NULL DEFAULT 0, d8 REAL NOT NULL DEFAULT 0,
 d9 REAL NOT NULL DEFAULT 0, d10 REAL NOT NULL DEFAULT 0, d11 REAL NOT NULL DEFAULT 0, d12 REAL NOT NULL DEFAULT 0,
 d13 REAL NOT NULL DEFAULT 0, d14 REAL NOT NULL DEFAULT 0, d15 REAL NOT NULL DEFAULT 0, d16 REAL NOT NULL DEFAULT 0,
 d17 REAL NOT NULL DEFAULT 0, d18 REAL NOT NULL DEFAULT 0, d19 REAL NOT NULL DEFAULT 0, d20 REAL NOT NULL DEFAULT 0,
 d21 REAL NOT NULL DEFAULT 0);
INSERT INTO drvs (agesex, name, d1, d5, d6, d7, d8, d9, d10, d11, d12, d13, d14, d15, d17, d18, d19, d21) VALUES
 (0, 'Boys 1-3 years',      5150,  0, 14.5, 0.5, 0.6,  8,  70, 30, 400,  350,  6.9, 7, 0.7, 0.5, 5.0,  500),
 (1, 'Girls 1-3 years',     4860,  0, 14.5, 0.5, 0.6,  8,  70, 30, 400,  350,  6.9, 7, 0.7, 0.5, 5.0,  500),
 (2, 'Boys 4-6 years',      7160,  0, 19.7, 0.7, 0.8, 11, 100, 30, 400,  450,  6.1, 0, 0.9, 0.8, 6.5,  700),
 (3, 'Girls 4-6 years',     6460,  0, 19.7, 0.7, 0.8, 11, 100, 30, 400,  450,  6.1, 0, 0.9, 0.8, 6.5,  700),
 (4, 'Boys 7-10 years',     8240,  0, 28.3, 0.7, 1.0, 12, 150, 30, 500,  550,  8.7, 0, 1.0, 1.0, 7.0, 1200),
 (5, 'Girls 7-10 years',    7280,  0, 28.3, 0.7, 1.0, 12, 150, 30, 500,  550,  8.7, 0, 1.0, 1.0, 7.0, 1200),
 (6, 'Males 11-14 years',   9270,  0, 42.1, 0.9, 1.2, 15, 200, 35, 600, 1000, 11.3, 0, 1.2, 1.2, 9.0, 1600),
 (7, 'Males 15-18 years',  11510, 18, 55.2, 1.1, 1.3, 18, 200, 40, 700, 1000, 11.3, 0, 1.5, 1.5, 9.5, 1600),
 (8, 'Males 19-50 years',  10600, 18, 55.5, 1.0, 1.3, 17, 200, 40, 700,  700,  8.7, 0, 1.4, 1.5, 9.5, 1600),
 (9, 'Males 51-59 years',  10600, 18, 53.3, 0.9, 1.3, 16, 200, 40, 700,  700,  8.7, 0, 1.4, 1.5, 9.5, 1600),
 (10, 'Females 11-14 years', 7920,  0, 41.2, 0.7, 1.1, 12, 200, 35, 600,  800, 14.8, 0, 1.0, 1.2, 9.0, 1600),
 (11, 'Females 15-18 years', 8830, 18, 45.4, 0.8, 1.1, 14, 200, 40, 600,  800, 14.8, 0, 1.2, 1.5, 7.0, 1600),
 (12, 'Females 19-50 years', 8100, 18, 45.0, 0.8, 1.1, 13, 200, 40, 600,  700, 14.8, 0, 1.2, 1.5, 7.0, 1600),
 (13, 'Females 51-59 years', 8000, 18, 46.5, 0.8, 1.1, 12, 200, 40, 600,  700,  8.7, 0, 1.2, 1.5, 7.0, 1600);
UPDATE drvs SET d2 = round(d1 * 0.33 / 37, 1), d3 = round(d1 * 0.10 / 37, 1),
 d4 = round(d1 * 0.10 / 16, 1), d20 = round(d1 * 0.06 / 37, 1) WHERE agesex >= 4;
