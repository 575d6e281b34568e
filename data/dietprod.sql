-- dietprod.mdb, the dietetic products database (cn5), built by data.targets into bin/p/.
-- Sample companies and products with typical label values; "P-" kinds are prescribable in
-- the UK. nuts.nut holds nutrient names as in windiets.mdb nuts, amt per 100 g (or 100 ml).

CREATE TABLE comps (co INTEGER, comp TEXT COLLATE NOCASE, address TEXT COLLATE NOCASE, datup DATE);
INSERT INTO comps VALUES (1, 'Example Dietetics Ltd', '1 Sample Street, Sampletown', '2010-01-15'),
 (2, 'Sample Medical Foods', '2 Example Road, Sampleton', '2010-03-01');

CREATE TABLE prods (prod INTEGER, name TEXT COLLATE NOCASE, url TEXT COLLATE NOCASE, co INTEGER);
INSERT INTO prods VALUES (1, 'Gluten-free white bread', 'http://www.example.com/products/gf-bread', 1),
 (2, 'Gluten-free pasta', 'http://www.example.com/products/gf-pasta', 1),
 (3, 'Low-protein bread', 'http://www.example.org/products/lp-bread', 2),
 (4, 'Energy and protein drink, vanilla', 'http://www.example.org/products/drink', 2);

CREATE TABLE kinds (prod INTEGER, kind TEXT COLLATE NOCASE);
INSERT INTO kinds VALUES (1, 'Gluten-free'), (1, 'P-Gluten-free'), (1, 'Bread'),
 (2, 'Gluten-free'), (2, 'P-Gluten-free'), (2, 'Pasta'),
 (3, 'Low protein'), (3, 'P-Low protein'), (3, 'Bread'),
 (4, 'Sip feed'), (4, 'P-Sip feed'), (4, 'Drink');

CREATE TABLE nuts (prod INTEGER, nut TEXT COLLATE NOCASE, amt REAL);
INSERT INTO nuts VALUES (1,'En',1030), (1,'Prot',3.0), (1,'Fat',4.5), (1,'CHO',47.0), (1,'Sugrs',3.0), (1,'Na',480),
 (2,'En',1510), (2,'Prot',7.0), (2,'Fat',1.5), (2,'CHO',78.0), (2,'Sugrs',0.5), (2,'Na',10),
 (3,'En',1100), (3,'Prot',0.4), (3,'Fat',3.0), (3,'CHO',56.0), (3,'Sugrs',2.0), (3,'Na',300),
 (4,'En',630), (4,'Prot',6.0), (4,'Fat',5.8), (4,'CHO',18.4), (4,'Sugrs',6.8), (4,'Na',70);
