-- recipes.rce, the recipe file that New recipe file copies to each .wr8 (cn4), built by
-- data.targets into bin/. One sample recipe made of windiets.mdb foods.

-- r: recipe number; water: weight after cooking as % of the raw weight; cook: method.
CREATE TABLE recipes (r INTEGER DEFAULT 0, recname TEXT COLLATE NOCASE, cook TEXT COLLATE NOCASE, water REAL DEFAULT 100);
INSERT INTO recipes VALUES (1, 'Cheese on toast', 'Toast the bread, cover with the grated cheese and grill until it bubbles.', 95);

-- Ingredients: c food code (foods > 0, usa <= 0, glob > 20000), w grams, cn name.
CREATE TABLE recs (r INTEGER DEFAULT 0, c INTEGER DEFAULT 0, w REAL DEFAULT 0, cn TEXT COLLATE NOCASE);
INSERT INTO recs VALUES (1, 11102, 72, 'Bread, white'), (1, 12201, 40, 'Cheese, Cheddar');

-- Cooking losses the user set: m nutrient number (1-46), p % kept.
CREATE TABLE alters (r INTEGER DEFAULT 0, m INTEGER DEFAULT 0, p REAL DEFAULT 100);
