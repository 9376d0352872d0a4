-- The screens started by the Séquoia functions of src/SequoiaFunctions.Screens.vb: the article
-- duplication (Duplique_Article), the agenda standing in for Google's (GA_Events), their menu
-- entries and demo rows for them and for Generateur_Saisie and Gestion_Stock.

-- Prices of an article, by third party and minimum quantity.
CREATE TABLE ARTICLE_TARIF (
    ARTICLE_TARIF uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ARTICLE citext NOT NULL,
    TIERS citext,
    QUANTITE_MINI numeric,
    PRIX numeric
);

-- Revision indexes of an article.
CREATE TABLE ARTICLE_INDICE (
    ARTICLE citext NOT NULL,
    INDICE citext NOT NULL,
    DATE_INDICE timestamp,
    COMMENTAIRE text,
    PRIMARY KEY (ARTICLE, INDICE)
);

-- Google's agenda cannot be had: an event that Sq_GA_Events sends to a user's Google account
-- (UTILISATEUR_RENSEIGNEMENTS.GOOGLE_COMPTE) lands here.
CREATE TABLE GOOGLE_AGENDA (
    ID uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    COMPTE varchar(255) NOT NULL,
    OBJET text,
    LIEU text,
    DESCRIPTION text,
    DEBUT timestamp,
    FIN timestamp,
    JOURNEE smallint
);

-- The code proposed for a copy of an article: its trailing number plus one (zeros kept), or 1
-- appended, the first such code not yet used. CADRE01 gives CADRE02, VELO gives VELO1.
CREATE FUNCTION Duplique_Article_New_Code(p_article citext) RETURNS citext LANGUAGE plpgsql STABLE AS $$
DECLARE
    Digits text := substring(p_article FROM '\d*$');
    N numeric := coalesce(nullif(Digits, '')::numeric, 0);
    Code citext;
BEGIN
    LOOP
        N := N + 1;
        Code := left(p_article, length(p_article) - length(Digits)) || lpad(N::text, greatest(length(Digits), length(N::text)), '0');
        EXIT WHEN NOT EXISTS (SELECT 1 FROM ARTICLE A WHERE A.ARTICLE = Code);
    END LOOP;
    RETURN Code;
END $$;

-- Copies the article ARTICLE_BASE under the code ARTICLE and the designation DESIGNATION, with,
-- for each flag at 1, its tariffs, its bill of materials (lines and their variable updates), its
-- configuration (questions and values) and its indexes. Config names only the article and the
-- designation: every part is copied then.
CREATE FUNCTION Duplique_Article(ARTICLE_BASE citext, ARTICLE citext, TARIF integer = 1, NOMENCLATURE integer = 1,
                                 DESIGNATION citext = NULL, CONFIG integer = 1, INDICE integer = 1) RETURNS void LANGUAGE plpgsql AS $$
#variable_conflict use_column
DECLARE
    Src citext := $1;
    Dst citext := $2;
    Line NOMENCLATURE%ROWTYPE;
    NewLine uuid;
BEGIN
    INSERT INTO ARTICLE SELECT (jsonb_populate_record(A, jsonb_build_object('article', Dst, 'designation', $5))).*
        FROM ARTICLE A WHERE A.ARTICLE = Src;
    IF $3 = 1 THEN
        INSERT INTO ARTICLE_TARIF SELECT (jsonb_populate_record(T, jsonb_build_object('article_tarif', gen_random_uuid(), 'article', Dst))).*
            FROM ARTICLE_TARIF T WHERE T.ARTICLE = Src;
    END IF;
    IF $4 = 1 THEN
        FOR Line IN SELECT * FROM NOMENCLATURE N WHERE N.ARTICLE = Src LOOP
            NewLine := gen_random_uuid();
            INSERT INTO NOMENCLATURE SELECT (jsonb_populate_record(Line, jsonb_build_object('nomenclature', NewLine, 'article', Dst))).*;
            INSERT INTO NOMENCLATURE_MAJ_VARIABLE SELECT (jsonb_populate_record(V, jsonb_build_object('id_nomenclature', NewLine))).*
                FROM NOMENCLATURE_MAJ_VARIABLE V WHERE V.ID_NOMENCLATURE = Line.NOMENCLATURE;
        END LOOP;
    END IF;
    IF $6 = 1 THEN
        INSERT INTO ARTICLE_CONFIGURABLE SELECT (jsonb_populate_record(C, jsonb_build_object('id', gen_random_uuid(), 'article', Dst))).*
            FROM ARTICLE_CONFIGURABLE C WHERE C.ARTICLE = Src;
        INSERT INTO ARTICLE_CONFIGURE SELECT (jsonb_populate_record(C, jsonb_build_object('article', Dst))).*
            FROM ARTICLE_CONFIGURE C WHERE C.ARTICLE = Src;
    END IF;
    IF $7 = 1 THEN
        INSERT INTO ARTICLE_INDICE SELECT (jsonb_populate_record(I, jsonb_build_object('article', Dst))).*
            FROM ARTICLE_INDICE I WHERE I.ARTICLE = Src;
    END IF;
END $$;

-- Menu: the screens that only a Séquoia function opens.
INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, ORDRE) VALUES
    ('60000000-0000-0000-0000-000000000001', 'a0000000-0000-0000-0000-000000000004', 'Dupliquer l''article', 'Fonction Séquoia', 10),
    ('60000000-0000-0000-0000-000000000002', 'a0000000-0000-0000-0000-000000000004', 'Évènement Google Agenda', 'Fonction Séquoia', 20),
    ('60000000-0000-0000-0000-000000000003', 'a0000000-0000-0000-0000-000000000004', 'Générateur de saisie', 'Fonction Séquoia', 30),
    ('60000000-0000-0000-0000-000000000004', 'a0000000-0000-0000-0000-000000000004', 'Critères de sélection des stocks', 'Fonction Séquoia', 40),
    ('60000000-0000-0000-0000-000000000005', 'a0000000-0000-0000-0000-000000000004', 'Finalisation de l''installation', 'Fonction Séquoia', 50);
INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES
    ('60000000-0000-0000-0000-000000000001', 'Id', 'Sq_Duplique_Article'),
    ('60000000-0000-0000-0000-000000000002', 'Id', 'Sq_GA_Events'),
    ('60000000-0000-0000-0000-000000000003', 'Id', 'Sq_Generateur_Saisie'),
    ('60000000-0000-0000-0000-000000000004', 'Id', 'Sq_Gestion_Stock'),
    ('60000000-0000-0000-0000-000000000005', 'Id', 'Sq_Finalisation');

-- Demo: the gate's prices and indexes; users with a Google account; staff in two workshops,
-- expense codes and pay comments; a sub-family and a supplier for the stock criteria.
INSERT INTO ARTICLE_TARIF (ARTICLE, TIERS, QUANTITE_MINI, PRIX) VALUES
    ('PORTAIL', 'DURAND', 1, 1250), ('PORTAIL', 'DURAND', 5, 1150);
INSERT INTO ARTICLE_INDICE (ARTICLE, INDICE, DATE_INDICE, COMMENTAIRE) VALUES
    ('PORTAIL', 'A', '2030-01-15', 'Création'), ('PORTAIL', 'B', '2030-04-02', 'Poteaux renforcés');
INSERT INTO UTILISATEUR_RENSEIGNEMENTS (UTILISATEUR, E_MAIL, GOOGLE_COMPTE) VALUES
    ('dbo', 'admin@sequoia.example', 'admin.sequoia@example.com'),
    ('MARTIN', 'martin@sequoia.example', 'martin.sequoia@example.com'),
    ('LEROY', 'leroy@sequoia.example', NULL);
INSERT INTO ATELIER (ATELIER) VALUES ('MONTAGE'), ('PEINTURE');
INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, PRENOM, ATELIER, INTERIM, INACTIF) VALUES
    ('Personnel', 'BERNARD', 'Bernard', 'Paul', 'MONTAGE', 0, 0),
    ('Personnel', 'PETIT', 'Petit', 'Julie', 'PEINTURE', 1, 0),
    ('Personnel', 'ROUX', 'Roux', 'Marc', 'MONTAGE', 0, 1);
INSERT INTO ARTICLE (ARTICLE, DESIGNATION, TYPE) VALUES
    ('CONGE', 'Congés payés', 'Code Dépense'), ('FORMATION', 'Formation', 'Code Dépense');
INSERT INTO SYS_LISTE_ET (SYS_LISTE_ET) VALUES ('Commentaire Paie');
INSERT INTO SYS_LISTE (SYS_LISTE, VALEUR) VALUES ('Commentaire Paie', 'Demi-journée'), ('Commentaire Paie', 'Journée entière');
INSERT INTO SOUS_FAMILLE (SOUS_FAMILLE, FAMILLE, DESIGNATION) VALUES ('VILLE', 'CYCLE', 'Vélos de ville');
INSERT INTO TIERS (TYPE, TIERS, DESIGNATION) VALUES ('Fournisseur', 'ACIERS', 'Aciers du Nord');

-- The workshops, a screen whose selection the time sheet generator takes too.
INSERT INTO POLYMORPHE3 (ID, LIBELLE, TABLE_MAIN, FILTRE, TRI, ID_PARENT, LIEN) VALUES
    ('ATELIER', 'Ateliers', 'ATELIER', NULL, 'ATELIER', NULL, NULL);
INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, ORDRE) VALUES
    ('60000000-0000-0000-0000-000000000006', 'a0000000-0000-0000-0000-000000000001', 'Ateliers', 'Polymorphe', 30);
INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES
    ('60000000-0000-0000-0000-000000000006', 'Id', 'ATELIER');
