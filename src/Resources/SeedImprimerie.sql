-- Jeu de démonstration imprimerie / librairie (Paramètres → Maintenance).
-- Idempotent : chaque ligne n'est ajoutée que si elle n'existe pas déjà.

INSERT OR IGNORE INTO categories (nom_categorie, description) VALUES
    ('Impression grand format', 'Bâches, vinyles et affiches imprimés au m²'),
    ('Impression numérique', 'Copies, cartes de visite et flyers'),
    ('Papeterie', 'Fournitures vendues en boutique');

INSERT INTO fournisseurs (nom_fournisseur, contact, telephone, ville, pays)
SELECT 'Papeterie Centrale', 'Service commercial', '+226 25 30 00 01', 'Ouagadougou', 'Burkina Faso'
WHERE NOT EXISTS (SELECT 1 FROM fournisseurs WHERE nom_fournisseur = 'Papeterie Centrale');
INSERT INTO fournisseurs (nom_fournisseur, contact, telephone, ville, pays)
SELECT 'Médias Grand Format', 'Service commercial', '+226 25 30 00 02', 'Ouagadougou', 'Burkina Faso'
WHERE NOT EXISTS (SELECT 1 FROM fournisseurs WHERE nom_fournisseur = 'Médias Grand Format');

INSERT INTO consommables (nom, unite, stock_actuel, seuil_alerte, chute_pourcent, largeur_rouleau, longueur_rouleau)
SELECT 'Bâche frontlit 440 g (rouleau 3,20 m)', 'm²', 160, 30, 5, 3.2, 50
WHERE NOT EXISTS (SELECT 1 FROM consommables WHERE nom = 'Bâche frontlit 440 g (rouleau 3,20 m)');
INSERT INTO consommables (nom, unite, stock_actuel, seuil_alerte, chute_pourcent, largeur_rouleau, longueur_rouleau)
SELECT 'Vinyle adhésif blanc (rouleau 1,52 m)', 'm²', 76, 15, 5, 1.52, 50
WHERE NOT EXISTS (SELECT 1 FROM consommables WHERE nom = 'Vinyle adhésif blanc (rouleau 1,52 m)');
INSERT INTO consommables (nom, unite, stock_actuel, seuil_alerte, unites_par_paquet)
SELECT 'Papier A4 80 g (rame)', 'unité', 5000, 1000, 500
WHERE NOT EXISTS (SELECT 1 FROM consommables WHERE nom = 'Papier A4 80 g (rame)');

INSERT OR IGNORE INTO produits (id_categorie, id_fournisseur, code_produit, nom_produit, prix_achat, prix_vente, unite_mesure, stock_actuel, stock_minimum, type_produit, prix_m2, id_consommable) VALUES
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Impression grand format'), NULL,
     'DEMO-BACHE', 'Impression bâche (m²)', 0, 0, 'm²', 0, 0, 'service_m2', 5000,
     (SELECT id_consommable FROM consommables WHERE nom = 'Bâche frontlit 440 g (rouleau 3,20 m)')),
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Impression grand format'), NULL,
     'DEMO-VINYLE', 'Impression vinyle adhésif (m²)', 0, 0, 'm²', 0, 0, 'service_m2', 7500,
     (SELECT id_consommable FROM consommables WHERE nom = 'Vinyle adhésif blanc (rouleau 1,52 m)')),
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Impression numérique'), NULL,
     'DEMO-COPIE', 'Copie A4 noir et blanc', 0, 50, 'unité', 0, 0, 'service_unite', 0,
     (SELECT id_consommable FROM consommables WHERE nom = 'Papier A4 80 g (rame)')),
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Impression numérique'), NULL,
     'DEMO-CARTES', 'Cartes de visite (boîte de 100)', 0, 10000, 'unité', 0, 0, 'service_unite', 0, NULL),
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Papeterie'),
     (SELECT id_fournisseur FROM fournisseurs WHERE nom_fournisseur = 'Papeterie Centrale'),
     'DEMO-RAME', 'Rame papier A4 80 g', 2800, 3500, 'unité', 40, 10, 'article', 0, NULL),
    ((SELECT id_categorie FROM categories WHERE nom_categorie = 'Papeterie'),
     (SELECT id_fournisseur FROM fournisseurs WHERE nom_fournisseur = 'Papeterie Centrale'),
     'DEMO-STYLO', 'Stylo bille bleu', 100, 150, 'unité', 200, 50, 'article', 0, NULL);
