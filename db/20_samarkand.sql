-- The main window's own jobs (Samarkand), PostgreSQL form: the bill of materials tree that
-- Arbo_Chargement fills before a NOMENCLATURE screen loads, the drag and drop reorderings
-- (DragDrop_<table> 'moved', 'target', position: 1 above the target, 2 below it, 3 after it, 4 after
-- its parent), the entry of an Infocob exchange file, and the demo rows these jobs work on.

-- The tree of the last article loaded (__ARBO_RACINE): the row's place in it and the line it shows.
ALTER TABLE NOMENCLATURE
    ADD COLUMN __ArboView text,
    ADD COLUMN __ARBO_RACINE citext,
    ADD COLUMN __ARBO_ORDRE integer;

-- Explodes the article's bill of materials, depth first in SOUS_ORDRE, into the tree columns; an
-- article met again under itself is not followed.
CREATE FUNCTION Arbo_Chargement(p_article citext) RETURNS void LANGUAGE sql AS $$
    UPDATE NOMENCLATURE SET __ArboView = NULL, __ARBO_RACINE = NULL, __ARBO_ORDRE = NULL
    WHERE __ARBO_RACINE = p_article;
    WITH RECURSIVE R AS (
        SELECT NOMENCLATURE, ARTICLE, COMPOSANT,
               row_number() OVER (PARTITION BY ARTICLE ORDER BY SOUS_ORDRE, COMPOSANT, NOMENCLATURE) AS RANG
        FROM NOMENCLATURE
    ), T AS (
        SELECT NOMENCLATURE, COMPOSANT, 0 AS NIVEAU, ARRAY[RANG] AS CHEMIN, ARRAY[ARTICLE::text] AS VUS
        FROM R WHERE ARTICLE = p_article
        UNION ALL
        SELECT R.NOMENCLATURE, R.COMPOSANT, T.NIVEAU + 1, T.CHEMIN || R.RANG, T.VUS || R.ARTICLE::text
        FROM T JOIN R ON R.ARTICLE = T.COMPOSANT
        WHERE NOT R.ARTICLE::text = ANY (T.VUS)
    ), A AS (
        SELECT DISTINCT ON (NOMENCLATURE) NOMENCLATURE, COMPOSANT, NIVEAU, CHEMIN FROM T ORDER BY NOMENCLATURE, CHEMIN
    )
    UPDATE NOMENCLATURE N
    SET __ARBO_RACINE = p_article,
        __ARBO_ORDRE = O.ORDRE,
        __ArboView = repeat('    ', O.NIVEAU) || coalesce(O.COMPOSANT::text, '')
    FROM (SELECT *, row_number() OVER (ORDER BY CHEMIN) AS ORDRE FROM A) O
    WHERE N.NOMENCLATURE = O.NOMENCLATURE;
$$;

-- Moves a bill of materials line: above (1) or after (3) the target among the target's siblings, first
-- under the target's component (2), or after the line that brings the target's article (4).
CREATE FUNCTION DragDrop_NOMENCLATURE(p_moved uuid, p_target uuid, p_position integer) RETURNS void LANGUAGE plpgsql AS $$
DECLARE
    t NOMENCLATURE;
    v_article citext;
    v_ordre integer;
    v_rang integer;
BEGIN
    SELECT * INTO t FROM NOMENCLATURE WHERE NOMENCLATURE = p_target;
    IF NOT FOUND OR p_moved = p_target THEN RETURN; END IF;
    CASE p_position
        WHEN 1 THEN v_article := t.ARTICLE; v_ordre := t.SOUS_ORDRE; v_rang := 0;
        WHEN 3 THEN v_article := t.ARTICLE; v_ordre := t.SOUS_ORDRE; v_rang := 2;
        WHEN 2 THEN v_article := t.COMPOSANT; v_ordre := NULL; v_rang := 0;
        ELSE
            SELECT ARTICLE, SOUS_ORDRE INTO v_article, v_ordre FROM NOMENCLATURE
            WHERE COMPOSANT = t.ARTICLE
            ORDER BY __ARBO_RACINE IS NOT DISTINCT FROM t.__ARBO_RACINE DESC, SOUS_ORDRE LIMIT 1;
            v_rang := 2;
    END CASE;
    IF v_article IS NULL THEN RETURN; END IF;
    UPDATE NOMENCLATURE SET ARTICLE = v_article WHERE NOMENCLATURE = p_moved;
    UPDATE NOMENCLATURE N SET SOUS_ORDRE = S.RANG
    FROM (SELECT NOMENCLATURE, row_number() OVER (ORDER BY
              CASE WHEN NOMENCLATURE = p_moved THEN v_ordre ELSE SOUS_ORDRE END NULLS FIRST,
              CASE WHEN NOMENCLATURE = p_moved THEN v_rang ELSE 1 END, SOUS_ORDRE, COMPOSANT) AS RANG
          FROM NOMENCLATURE WHERE ARTICLE = v_article) S
    WHERE N.NOMENCLATURE = S.NOMENCLATURE AND N.SOUS_ORDRE IS DISTINCT FROM S.RANG;
END $$;

-- Moves an order line above (1) or below (else) another line of its order; LIGNE is renumbered.
CREATE FUNCTION DragDrop_LG_GLOBALE(p_moved uuid, p_target uuid, p_position integer) RETURNS void LANGUAGE sql AS $$
    UPDATE LG_GLOBALE L SET LIGNE = S.RANG
    FROM (SELECT M.LG_GLOBALE, row_number() OVER (ORDER BY
              CASE WHEN M.LG_GLOBALE = p_moved THEN T.LIGNE ELSE M.LIGNE END,
              CASE WHEN M.LG_GLOBALE <> p_moved THEN 1 WHEN p_position = 1 THEN 0 ELSE 2 END, M.LIGNE) AS RANG
          FROM LG_GLOBALE M
          JOIN LG_GLOBALE T ON T.LG_GLOBALE = p_target AND T.ET_GLOBAL = M.ET_GLOBAL
          WHERE EXISTS (SELECT 1 FROM LG_GLOBALE X WHERE X.LG_GLOBALE = p_moved AND X.ET_GLOBAL = T.ET_GLOBAL)) S
    WHERE L.LG_GLOBALE = S.LG_GLOBALE AND L.LIGNE IS DISTINCT FROM S.RANG;
$$;

-- Moves a need above (1) or below (else) a sibling need (same line, same parent key): the siblings
-- are numbered anew, and their keys (CLE, three digits a level) with those of the needs under them.
CREATE FUNCTION DragDrop_BESOIN(p_moved uuid, p_target uuid, p_position integer) RETURNS void LANGUAGE sql AS $$
    WITH T AS (
        SELECT T.LG_GLOBALE, T.CLE, left(T.CLE, -3) AS PARENT FROM BESOIN T, BESOIN M
        WHERE T.BESOIN = p_target AND M.BESOIN = p_moved AND M.BESOIN <> T.BESOIN
          AND M.LG_GLOBALE = T.LG_GLOBALE AND length(M.CLE) = length(T.CLE) AND left(M.CLE, -3) = left(T.CLE, -3)
    ), S AS (
        SELECT B.CLE, T.PARENT, row_number() OVER (ORDER BY
                   CASE WHEN B.BESOIN = p_moved THEN T.CLE ELSE B.CLE END,
                   CASE WHEN B.BESOIN <> p_moved THEN 1 WHEN p_position = 1 THEN 0 ELSE 2 END) AS RANG
        FROM BESOIN B, T
        WHERE B.LG_GLOBALE = T.LG_GLOBALE AND length(B.CLE) = length(T.CLE) AND left(B.CLE, -3) = T.PARENT
    )
    UPDATE BESOIN B
    SET CLE = S.PARENT || lpad(S.RANG::text, 3, '0') || substr(B.CLE, length(S.CLE) + 1),
        SOUS_ORDRE = CASE WHEN length(B.CLE) = length(S.CLE) THEN S.RANG ELSE B.SOUS_ORDRE END
    FROM S, T
    WHERE B.LG_GLOBALE = T.LG_GLOBALE AND left(B.CLE, length(S.CLE)) = S.CLE;
$$;

-- Through the generic DragDrop_<table>: a question moves above (1) or below (else) another question
-- of its article, joining its group; ORDRE is renumbered in the group.
CREATE FUNCTION DragDrop_ARTICLE_CONFIGURABLE(p_moved uuid, p_target uuid, p_position integer) RETURNS void LANGUAGE sql AS $$
    UPDATE ARTICLE_CONFIGURABLE M SET GROUPE = T.GROUPE
    FROM ARTICLE_CONFIGURABLE T WHERE M.ID = p_moved AND T.ID = p_target AND T.ARTICLE = M.ARTICLE;
    UPDATE ARTICLE_CONFIGURABLE Q SET ORDRE = S.RANG
    FROM (SELECT C.ID, row_number() OVER (ORDER BY
              CASE WHEN C.ID = p_moved THEN T.ORDRE ELSE C.ORDRE END,
              CASE WHEN C.ID <> p_moved THEN 1 WHEN p_position = 1 THEN 0 ELSE 2 END, C.ORDRE, C.VARIABLE) AS RANG
          FROM ARTICLE_CONFIGURABLE C
          JOIN ARTICLE_CONFIGURABLE T ON T.ID = p_target AND T.ARTICLE = C.ARTICLE AND T.GROUPE IS NOT DISTINCT FROM C.GROUPE
          WHERE EXISTS (SELECT 1 FROM ARTICLE_CONFIGURABLE X WHERE X.ID = p_moved AND X.ARTICLE = T.ARTICLE)) S
    WHERE Q.ID = S.ID AND Q.ORDRE IS DISTINCT FROM S.RANG;
$$;

-- A file Infocob (the CRM) hands over: one third party as "FIELD=value" lines (TIERS required, else
-- passed over; TYPE 'Client' when not given, DESIGNATION, PRENOM, ADRESSE, VILLE), created or updated.
CREATE FUNCTION Infocob_Fichier_Entree(p_contenu text) RETURNS void LANGUAGE plpgsql AS $$
DECLARE
    v jsonb := '{"type": "Client"}';
    l text;
BEGIN
    FOREACH l IN ARRAY regexp_split_to_array(p_contenu, E'\r?\n') LOOP
        IF position('=' IN l) > 1 THEN
            v := v || jsonb_build_object(lower(trim(split_part(l, '=', 1))), nullif(trim(substr(l, position('=' IN l) + 1)), ''));
        END IF;
    END LOOP;
    IF v->>'tiers' IS NULL THEN
        RETURN;
    END IF;
    INSERT INTO TIERS (TYPE, TIERS, DESIGNATION, PRENOM, ADRESSE, VILLE)
    SELECT TYPE, TIERS, DESIGNATION, PRENOM, ADRESSE, VILLE FROM jsonb_populate_record(NULL::TIERS, v)
    ON CONFLICT (TYPE, TIERS) DO UPDATE SET
        DESIGNATION = coalesce(EXCLUDED.DESIGNATION, TIERS.DESIGNATION),
        PRENOM = coalesce(EXCLUDED.PRENOM, TIERS.PRENOM),
        ADRESSE = coalesce(EXCLUDED.ADRESSE, TIERS.ADRESSE),
        VILLE = coalesce(EXCLUDED.VILLE, TIERS.VILLE);
END $$;

-- The article's bill of materials as a tree, beside its flat one.
INSERT INTO POLYMORPHE3 (ID, LIBELLE, TABLE_MAIN, FILTRE, TRI, ID_PARENT, LIEN) VALUES
    ('NOMENCLATURE_ARBO', 'Arborescence', 'NOMENCLATURE', NULL, '__ARBO_ORDRE', 'ARTICLE', 'ARTICLE¶__ARBO_RACINE');

-- Demo: a quote of three lines to reorder.
INSERT INTO FLUX_TYPE (FLUX_TYPE, DESIGNATION, INFLUENCE_STOCK, INFLUENCE_RESERVATION, CALCUL_BESOIN, LIEN_COMPTABLE, COMPTEUR, LONGUEUR_COMPTEUR) VALUES
    ('Devis', 'Devis client', 0, 0, 1, 0, 'DV', 5);
INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, TIERS, REF_INTERNE, DESIGNATION_AD1, DEVISE, DATE_LIVRAISON_SOUHAITEE, CREATEUR, DATE_CREATION, BLOQUE) VALUES
    ('5a3c0000-0000-4000-8000-000000000001', 'Devis', 'DURAND', 'DV00001', 'Cycles Durand', 'EUR', '2030-09-01', 'dbo', '2030-06-01', 0);
INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK, NOMBRE_BRUT_SP, BESOIN_BRUT_SP, A_CALCULER, BLOQUE) VALUES
    ('5a3c0000-0000-4000-8000-000000000011', '5a3c0000-0000-4000-8000-000000000001', 1, 'CADRE', 'MAG', 1, 1, 1, 1, 0),
    ('5a3c0000-0000-4000-8000-000000000012', '5a3c0000-0000-4000-8000-000000000001', 2, 'ROUE', 'MAG', 2, 2, 2, 1, 0),
    ('5a3c0000-0000-4000-8000-000000000013', '5a3c0000-0000-4000-8000-000000000001', 3, 'TUBE', 'MAG', 5, 5, 5, 1, 0);
