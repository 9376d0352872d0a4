-- Séquoia business schema (articles, bills of materials, orders, needs, configuration, stock, staff
-- time sheets, report images and traces), PostgreSQL form of the tables the program's statements use.
-- SQL Server bit columns are smallint, uniqueidentifier is uuid. Procedures, functions and views the
-- code calls (Pre_CalculBesoin, SYS_Création_Besoin, Stock_Detail_Plan, GESTION_STOCKS, ...) live in
-- the area files db/20_*.sql ... db/60_*.sql.

CREATE TABLE ARTICLE_TYPE (
    ARTICLE_TYPE citext PRIMARY KEY,
    INFLUENCE_STOCK smallint,
    AUTORISER_NOMENCLATURE smallint
);

CREATE TABLE UNITE (
    UNITE citext PRIMARY KEY,
    ARRONDI integer,
    TYPE_ARRONDI smallint
);

CREATE TABLE FAMILLE (
    FAMILLE citext PRIMARY KEY,
    DESIGNATION citext
);

CREATE TABLE SOUS_FAMILLE (
    SOUS_FAMILLE citext PRIMARY KEY,
    FAMILLE citext,
    DESIGNATION citext
);

CREATE TABLE ARTICLE (
    ARTICLE citext PRIMARY KEY,
    DESIGNATION citext,
    TYPE citext,
    FAMILLE citext,
    SOUS_FAMILLE citext,
    UNITE_STOCK citext,
    COEFF_PERTE numeric,
    QUANTITE_SUPPLEMENTAIRE_PERTE numeric,
    STOCK_MINI numeric,
    INACTIF smallint
);

-- One line of an article's bill of materials. QUANTITE and the dimensions hold a number or a
-- formula ({CF_...}, {PARENT_...}, #FORMULE#), resolved by the need calculation.
CREATE TABLE NOMENCLATURE (
    NOMENCLATURE uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ARTICLE citext NOT NULL,
    SOUS_ORDRE integer,
    COMPOSANT citext,
    QUANTITE text,
    LONGUEUR text,
    LARGEUR text,
    EPAISSEUR text,
    COEFF_PERTE numeric,
    QUANTITE_SUPPLEMENTAIRE_PERTE numeric,
    RUPTURE_LIEN smallint,
    CATALOGUE_TEMPS citext,
    TPS_CONVERSION numeric,
    TPS_EXECUTION text
);

CREATE TABLE NOMENCLATURE_MAJ_VARIABLE (
    ID_NOMENCLATURE uuid NOT NULL REFERENCES NOMENCLATURE ON DELETE CASCADE,
    VARIABLE citext NOT NULL,
    FORMULE text,
    PRIMARY KEY (ID_NOMENCLATURE, VARIABLE)
);

CREATE TABLE ARTICLE_LISTE (
    ARTICLE citext NOT NULL,
    LISTE citext NOT NULL,
    PRIMARY KEY (ARTICLE, LISTE)
);

-- The questions an article asks when it is ordered (Config).
CREATE TABLE ARTICLE_CONFIGURABLE (
    ID uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ARTICLE citext NOT NULL,
    VARIABLE citext NOT NULL,
    GROUPE citext,
    ORDRE integer,
    COMMENTAIRE text,
    TYPE citext,
    VALEUR text,
    FORMAT citext,
    DEFAUT text,
    OBLIGATOIRE smallint,
    LIMITER_LISTE smallint,
    TEST text,
    MESSAGE_TEST text,
    LECTURE_SEULE smallint,
    BLOQUE smallint,
    VISIBLE text,
    TRACE_VARIABLE smallint,
    LIEN_HYPERTEXTE smallint
);

CREATE TABLE ARTICLE_CONFIGURE (
    ARTICLE citext NOT NULL,
    VARIABLE citext NOT NULL,
    VALEUR citext,
    PRIMARY KEY (ARTICLE, VARIABLE)
);

CREATE TABLE FORMULE (
    ID citext PRIMARY KEY,
    FORMULE text
);

CREATE TABLE FLUX_TYPE (
    FLUX_TYPE citext PRIMARY KEY,
    DESIGNATION citext,
    COMMENTAIRE text,
    INFLUENCE_STOCK smallint,
    INFLUENCE_RESERVATION smallint,
    CALCUL_BESOIN smallint,
    LIEN_COMPTABLE smallint,
    COMPTEUR citext,
    LONGUEUR_COMPTEUR integer
);

CREATE TABLE ATELIER (
    ATELIER citext PRIMARY KEY
);

CREATE TABLE TIERS (
    TYPE citext NOT NULL,
    TIERS citext NOT NULL,
    DESIGNATION citext,
    PRENOM citext,
    ADRESSE text,
    VILLE citext,
    ATELIER citext,
    INTERIM smallint,
    INACTIF smallint,
    UTILISATEUR_SEQUOIA smallint,
    PRIMARY KEY (TYPE, TIERS)
);

CREATE TABLE LOCALISATION (
    LOCALISATION citext PRIMARY KEY,
    DESIGNATION citext
);

-- Order (or forecast manufacturing order, or per-user system) header.
CREATE TABLE ET_GLOBAL (
    ET_GLOBAL uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    TYPE citext,
    TIERS citext,
    REF_INTERNE citext,
    DESIGNATION_AD1 citext,
    DEVISE citext,
    DATE_LIVRAISON_SOUHAITEE timestamp,
    CREATEUR citext,
    DATE_CREATION timestamp,
    BLOQUE smallint,
    BESOIN_CALCULE_PAR citext,
    DATE_CALCUL_BESOIN timestamp
);

-- Order line. ID and ID_ET are the names the line grid and its drag and drop use.
CREATE TABLE LG_GLOBALE (
    LG_GLOBALE uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ID uuid GENERATED ALWAYS AS (LG_GLOBALE) STORED,
    ET_GLOBAL uuid NOT NULL REFERENCES ET_GLOBAL ON DELETE CASCADE,
    ID_ET uuid GENERATED ALWAYS AS (ET_GLOBAL) STORED,
    LIGNE integer,
    ARTICLE citext,
    LOCALISATION citext,
    QUANTITE_U_STOCK numeric,
    NOMBRE_BRUT_SP numeric,
    BESOIN_BRUT_SP numeric,
    LONGUEUR numeric,
    LARGEUR numeric,
    EPAISSEUR numeric,
    A_CALCULER smallint,
    BLOQUE smallint
);
CREATE INDEX LG_GLOBALE_ET_GLOBAL ON LG_GLOBALE (ET_GLOBAL);

CREATE TABLE LG_GLOBALE_CONFIGURE (
    LG_GLOBALE uuid NOT NULL REFERENCES LG_GLOBALE ON DELETE CASCADE,
    VARIABLE citext NOT NULL,
    VALEUR citext,
    ID_CONFIGURABLE uuid,
    GROUPE citext,
    ORDRE integer,
    COMMENTAIRE text,
    NON_VISIBLE smallint,
    PRIMARY KEY (LG_GLOBALE, VARIABLE)
);

-- One exploded need: level 0 is the order line itself (CLE '000'), each deeper row a bill of
-- materials component of its BESOIN_PARENT. Column order matters to C_Besoin_Graphique: the
-- columns after COMPOSANT stay unset when the component resolves to empty.
CREATE TABLE BESOIN (
    BESOIN uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ID uuid GENERATED ALWAYS AS (BESOIN) STORED,
    ET_GLOBAL uuid NOT NULL REFERENCES ET_GLOBAL ON DELETE CASCADE,
    LG_GLOBALE uuid NOT NULL REFERENCES LG_GLOBALE ON DELETE CASCADE,
    ARTICLE citext,
    COMPOSANT citext,
    CLE citext,
    NIVEAU integer NOT NULL DEFAULT 0,
    SOUS_ORDRE integer,
    BESOIN_PARENT uuid,
    ARTICLE_CONFIGURABLE citext,
    A_CALCULER smallint,
    SOLDE smallint,
    LONGUEUR numeric,
    LARGEUR numeric,
    EPAISSEUR numeric,
    COEFF_PERTE numeric,
    NOMBRE_BRUT numeric,
    NOMBRE_BRUT_SP numeric,
    NOMBRE_NET numeric,
    NOMBRE_NET_SP numeric,
    BESOIN_BRUT numeric,
    BESOIN_BRUT_SP numeric,
    BESOIN_NET numeric,
    BESOIN_NET_SP numeric,
    EN_FABRICATION numeric,
    EN_FABRICATION_SP numeric,
    QUANTITE_COMMANDEE_CUMULEE numeric,
    TPS_REGLAGE numeric,
    TPS_TRANSIT numeric,
    TPS_EXECUTION numeric,
    PRV_MO numeric,
    PRV_MAT numeric,
    PRV_MAT_SP numeric,
    PRV numeric,
    PRV_SP numeric,
    PV_ESTIME numeric,
    PRV_SIMULATION numeric,
    PV_SIMULATION_ESTIME numeric
);
CREATE INDEX BESOIN_ET_GLOBAL ON BESOIN (ET_GLOBAL);
CREATE INDEX BESOIN_LG_GLOBALE ON BESOIN (LG_GLOBALE);

CREATE TABLE BESOIN_CONFIGURE (
    BESOIN uuid NOT NULL REFERENCES BESOIN ON DELETE CASCADE,
    VARIABLE citext NOT NULL,
    LG_GLOBALE uuid,
    VALEUR citext,
    ID_CONFIGURABLE uuid,
    GROUPE citext,
    ORDRE integer,
    COMMENTAIRE text,
    NON_VISIBLE smallint,
    PRIMARY KEY (BESOIN, VARIABLE)
);

CREATE TABLE SYS_ERREUR_BESOIN (
    SYS_ERREUR_BESOIN uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ET_GLOBAL uuid,
    LG_GLOBALE uuid,
    BESOIN uuid,
    MESSAGE text
);

CREATE TABLE SYS_DEBUG_BESOIN (
    SYS_DEBUG_BESOIN uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    UTILISATEUR citext DEFAULT user_name(),
    BESOIN uuid,
    ARTICLE citext,
    COMPOSANT citext,
    CHAMP citext,
    FORMULE text,
    AVANT_TRAITEMENT text,
    RESULTAT text
);

CREATE TABLE STOCK_MVT (
    STOCK_MVT uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ARTICLE citext NOT NULL,
    LOCALISATION citext,
    LOT citext,
    QUANTITE numeric,
    NON_DISPO smallint
);
CREATE INDEX STOCK_MVT_ARTICLE ON STOCK_MVT (ARTICLE);

-- Time sheet entries written by Generateur_Saisie.
CREATE TABLE FICHE_SAISIE (
    FICHE_SAISIE uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    TIERS citext,
    ARTICLE citext,
    DATE_HEURE_DEBUT timestamp,
    DATE_HEURE_FIN timestamp,
    HEURE_REEL_DEBUT timestamp,
    HEURE_REEL_FIN timestamp,
    INTERIM smallint,
    NO_ENREG uuid,
    ATELIER citext,
    COMMENTAIRE_PAYE citext,
    DUREE_DEDUCTIBLE numeric
);

-- Print traces of reports (Gutemberg.Trace).
CREATE TABLE EVENEMENT (
    EVENEMENT uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ATTACHE citext,
    MESSAGE text
);

-- Per-user images that reports read (Gutemberg.LoadImage).
CREATE TABLE IMAGE (
    ID_IMAGE uuid DEFAULT gen_random_uuid(),
    ID citext,
    UTILISATEUR citext,
    IMAGE bytea
);

CREATE TABLE SYS_LISTE_ET (
    SYS_LISTE_ET citext PRIMARY KEY
);

CREATE TABLE SYS_LISTE (
    SYS_LISTE citext NOT NULL,
    VALEUR citext NOT NULL,
    CODIFICATION_TEXTE citext,
    PRIMARY KEY (SYS_LISTE, VALEUR)
);

-- Files shipped inside the database, extracted by Finalisation.
CREATE TABLE SYS_FICHIERS (
    FICHIER citext PRIMARY KEY,
    CONTENU bytea
);

-- Demo data: a bicycle with a three-level bill of materials, a customer and one order for two
-- bicycles.
INSERT INTO UNITE (UNITE, ARRONDI, TYPE_ARRONDI) VALUES ('U', 0, 1), ('M', 3, 0);
INSERT INTO ARTICLE_TYPE (ARTICLE_TYPE, INFLUENCE_STOCK, AUTORISER_NOMENCLATURE) VALUES
    ('Produit fini', 1, 1), ('Sous-ensemble', 1, 1), ('Matière première', 1, 1), ('Code Dépense', -1, 0);
INSERT INTO FAMILLE (FAMILLE, DESIGNATION) VALUES ('CYCLE', 'Cycles');
INSERT INTO ARTICLE (ARTICLE, DESIGNATION, TYPE, FAMILLE, UNITE_STOCK, COEFF_PERTE, STOCK_MINI) VALUES
    ('VELO', 'Vélo de ville', 'Produit fini', 'CYCLE', 'U', 1, 0),
    ('CADRE', 'Cadre acier', 'Sous-ensemble', 'CYCLE', 'U', 1, 0),
    ('ROUE', 'Roue 28 pouces', 'Sous-ensemble', 'CYCLE', 'U', 1, 0),
    ('TUBE', 'Tube acier 25 mm', 'Matière première', 'CYCLE', 'M', 1.05, 10),
    ('JANTE', 'Jante aluminium 28 pouces', 'Matière première', 'CYCLE', 'U', 1, 4),
    ('RAYON', 'Rayon inox', 'Matière première', 'CYCLE', 'U', 1, 100);
INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES
    ('VELO', 1, 'CADRE', '1'),
    ('VELO', 2, 'ROUE', '2'),
    ('CADRE', 1, 'TUBE', '3.2'),
    ('ROUE', 1, 'JANTE', '1'),
    ('ROUE', 2, 'RAYON', '36');
INSERT INTO LOCALISATION (LOCALISATION, DESIGNATION) VALUES ('MAG', 'Magasin');
INSERT INTO STOCK_MVT (ARTICLE, LOCALISATION, QUANTITE, NON_DISPO) VALUES
    ('TUBE', 'MAG', 20, 0), ('JANTE', 'MAG', 6, 0), ('RAYON', 'MAG', 150, 0);
INSERT INTO FLUX_TYPE (FLUX_TYPE, DESIGNATION, INFLUENCE_STOCK, INFLUENCE_RESERVATION, CALCUL_BESOIN, LIEN_COMPTABLE, COMPTEUR, LONGUEUR_COMPTEUR) VALUES
    ('Commande', 'Commande client', -1, -1, 1, 1, 'CC', 5);
INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, ADRESSE, VILLE) VALUES
    ('Client', 'DURAND', 'Cycles Durand', '12 rue des Lilas', 'Nantes');
INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, TIERS, REF_INTERNE, DESIGNATION_AD1, DEVISE, DATE_LIVRAISON_SOUHAITEE, CREATEUR, DATE_CREATION, BLOQUE) VALUES
    ('5e9d1c2a-0000-4000-8000-000000000001', 'Commande', 'DURAND', 'CC00001', 'Cycles Durand', 'EUR', '2030-06-15', 'dbo', '2030-06-01', 0);
INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK, NOMBRE_BRUT_SP, BESOIN_BRUT_SP, A_CALCULER, BLOQUE) VALUES
    ('5e9d1c2a-0000-4000-8000-000000000011', '5e9d1c2a-0000-4000-8000-000000000001', 1, 'VELO', 'MAG', 2, 2, 2, 1, 0);
