-- The framework's tables (stubs/Polymorphe): the menu actions, their settings, the actions queued
-- for a user, and the screen definitions; with the seed rows of a first menu.

-- A menu entry. TYPE: 'Menu' (a folder), 'Polymorphe' (a screen), 'Etat' (a report),
-- 'Fonction Séquoia' (a public Sq_ method of SequoiaFunctions), 'Fonction Perso' (ExecPersoFunction).
CREATE TABLE SYS_ACTION2 (
    ID uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    ID_PARENT uuid REFERENCES SYS_ACTION2 (ID) ON DELETE CASCADE,
    LIBELLE citext NOT NULL,
    TYPE citext NOT NULL,
    ORDRE integer NOT NULL DEFAULT 0,
    AUTO_START smallint NOT NULL DEFAULT 0
);

-- An action's settings, one row a key, as Etat and ParamSequoiaFunction write them. The framework
-- reads 'Id' (the screen, function or personal function name), 'Where' (a screen's filter),
-- 'Parameter' (a function's values joined by '¥') and the report keys Etat saves.
CREATE TABLE SYS_ACTION_PARAM2 (
    ID_ACTION uuid NOT NULL REFERENCES SYS_ACTION2 (ID) ON DELETE CASCADE,
    PARAMETRE citext NOT NULL,
    VALEUR text,
    PRIMARY KEY (ID_ACTION, PARAMETRE)
);

-- Actions the database queues for a user; the program runs and removes them (every 10 s).
CREATE TABLE SYS_ACTION_USER (
    ID uuid PRIMARY KEY DEFAULT gen_random_uuid(),
    UTILISATEUR citext NOT NULL DEFAULT user_name(),
    ID_ACTION uuid NOT NULL REFERENCES SYS_ACTION2 (ID) ON DELETE CASCADE
);

-- A screen: the rows of TABLE_MAIN (filtered by FILTRE, ordered by TRI). A child screen
-- (ID_PARENT) shows the rows linked to its parent's current row by LIEN = 'PARENT_COL¶CHILD_COL'.
CREATE TABLE POLYMORPHE3 (
    ID citext PRIMARY KEY,
    LIBELLE citext,
    TABLE_MAIN citext NOT NULL,
    FILTRE text,
    TRI text,
    ID_PARENT citext REFERENCES POLYMORPHE3 (ID),
    LIEN citext
);

-- The colours of the screens, per user; the users '__MODELE__…' are the models that the data set
-- of each version brings (Samarkand.DownloadXmlDataForSequoia).
CREATE TABLE SYS_COULEUR (
    UTILISATEUR citext NOT NULL,
    ELEMENT citext NOT NULL,
    COULEUR integer,
    PRIMARY KEY (UTILISATEUR, ELEMENT)
);

INSERT INTO POLYMORPHE3 (ID, LIBELLE, TABLE_MAIN, FILTRE, TRI, ID_PARENT, LIEN) VALUES
    ('ARTICLE', 'Articles', 'ARTICLE', NULL, 'ARTICLE', NULL, NULL),
    ('NOMENCLATURE', 'Nomenclature', 'NOMENCLATURE', NULL, 'SOUS_ORDRE', 'ARTICLE', 'ARTICLE¶ARTICLE'),
    ('TIERS', 'Tiers', 'TIERS', NULL, 'TIERS', NULL, NULL);

INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, ORDRE) VALUES
    ('a0000000-0000-0000-0000-000000000001', NULL, 'Données', 'Menu', 10),
    ('a0000000-0000-0000-0000-000000000002', 'a0000000-0000-0000-0000-000000000001', 'Articles', 'Polymorphe', 10),
    ('a0000000-0000-0000-0000-000000000003', 'a0000000-0000-0000-0000-000000000001', 'Tiers', 'Polymorphe', 20),
    ('a0000000-0000-0000-0000-000000000004', NULL, 'Outils', 'Menu', 90);

INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES
    ('a0000000-0000-0000-0000-000000000002', 'Id', 'ARTICLE'),
    ('a0000000-0000-0000-0000-000000000003', 'Id', 'TIERS');
