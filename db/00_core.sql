-- Core of the Séquoia schema (PostgreSQL form): what the program reads or calls at its start and the
-- per-user and global settings kept by PolyData.

CREATE TABLE SYS_PARAMETRE (
    SYS_PARAMETRE citext PRIMARY KEY,
    VALEUR text
);

CREATE TABLE SYS_CONFIG2 (
    UTILISATEUR citext NOT NULL,
    PARAMETRE citext NOT NULL,
    VALEUR text,
    PRIMARY KEY (UTILISATEUR, PARAMETRE)
);

CREATE TABLE UTILISATEUR_RENSEIGNEMENTS (
    UTILISATEUR citext PRIMARY KEY,
    E_MAIL varchar(255),
    GOOGLE_COMPTE varchar(255),
    COPIE_LOCAL_ETATS smallint,
    PB_IMP_WIN7 smallint
);

-- Hooks run when the program opens and closes; a site fills them in.
CREATE FUNCTION AutoStart() RETURNS void LANGUAGE sql AS '';
CREATE FUNCTION AutoExit() RETURNS void LANGUAGE sql AS '';
