-- Needs calculation (C_Besoin_Graphique, C_Besoin_Net), PostgreSQL form: the explosion view, the hooks
-- run around a calculation, the stock plan of the net calculation, its menu actions and a demo.

-- One row per bill of materials link of each BESOIN still to explode (A_CALCULER): the parent need
-- (BESOIN, its level, key and values as PARENT_...), the link (NOMENCLATURE, SOUS_ORDRE) and, under the
-- BESOIN column names, what the new need takes from the link, formulas included (text).
CREATE VIEW Sys_Création_Besoin AS
SELECT B.BESOIN, B.ET_GLOBAL, B.LG_GLOBALE, B.ARTICLE,
       N.NOMENCLATURE, N.SOUS_ORDRE,
       B.NIVEAU AS PARENT_NIVEAU,
       B.CLE AS PARENT_CLE,
       N.COMPOSANT,
       B.CLE || lpad(coalesce(N.SOUS_ORDRE, 0)::text, 3, '0') AS CLE,
       B.NIVEAU + 1 AS NIVEAU,
       N.LONGUEUR, N.LARGEUR, N.EPAISSEUR,
       N.COEFF_PERTE,
       coalesce(N.QUANTITE_SUPPLEMENTAIRE_PERTE, 0) AS QUANTITE_SUPPLEMENTAIRE_PERTE,
       N.QUANTITE AS NOMBRE_BRUT_SP,
       N.QUANTITE AS BESOIN_BRUT_SP,
       N.TPS_EXECUTION,
       N.CATALOGUE_TEMPS,
       N.TPS_CONVERSION,
       coalesce(N.RUPTURE_LIEN, 0) <> 0 AS RUPTURE_LIEN,
       coalesce(B.LONGUEUR, 0) AS PARENT_LONGUEUR,
       coalesce(B.LARGEUR, 0) AS PARENT_LARGEUR,
       coalesce(B.EPAISSEUR, 0) AS PARENT_EPAISSEUR,
       coalesce(B.BESOIN_BRUT, 0) AS PARENT_BESOIN_BRUT,
       coalesce(B.BESOIN_BRUT_SP, 0) AS PARENT_BESOIN_BRUT_SP,
       coalesce(B.NOMBRE_BRUT, B.NOMBRE_BRUT_SP, 0) AS PARENT_NOMBRE_BRUT,
       coalesce(B.NOMBRE_BRUT_SP, 0) AS PARENT_NOMBRE_BRUT_SP,
       coalesce(B.BESOIN_NET, B.BESOIN_BRUT, 0) AS PARENT_BESOIN_NET,
       coalesce(B.QUANTITE_COMMANDEE_CUMULEE, B.BESOIN_BRUT_SP, 0) AS PARENT_QUANTITE_COMMANDEE_CUMULEE
FROM BESOIN B
INNER JOIN NOMENCLATURE N ON N.ARTICLE = B.COMPOSANT
WHERE B.A_CALCULER = 1;

-- Before a calculation: the header is blocked until the program releases it, and a line given in
-- stock units (the forecast orders of the net calculation) takes that quantity as its need.
CREATE FUNCTION Pre_CalculBesoin(p_et_global uuid) RETURNS void LANGUAGE sql AS $$
    UPDATE ET_GLOBAL SET BLOQUE = 1 WHERE ET_GLOBAL = p_et_global;
    UPDATE LG_GLOBALE SET BESOIN_BRUT_SP = QUANTITE_U_STOCK, NOMBRE_BRUT_SP = QUANTITE_U_STOCK
    WHERE ET_GLOBAL = p_et_global AND QUANTITE_U_STOCK IS NOT NULL;
$$;

-- After a calculation (delays, cost prices...): a site fills it in.
CREATE FUNCTION Post_CalculBesoin(p_et_global uuid) RETURNS void LANGUAGE sql AS '';

-- The planned stock movements by article and date: the lines of the headers whose flow reserves
-- (INFLUENCE_RESERVATION -1: customer orders take, 1: manufacturing orders make) and the first-level
-- needs of the manufacturing orders (what they consume). Takes are negative.
CREATE VIEW Stock_Detail_Plan AS
SELECT L.ARTICLE AS COMPOSANT, L.LOCALISATION, NULL::citext AS LOT,
       date_trunc('day', coalesce(E.DATE_LIVRAISON_SOUHAITEE, E.DATE_CREATION, getdate())) AS DATE_BESOIN,
       F.INFLUENCE_RESERVATION * L.QUANTITE_U_STOCK AS QTE
FROM LG_GLOBALE L
INNER JOIN ET_GLOBAL E ON E.ET_GLOBAL = L.ET_GLOBAL
INNER JOIN FLUX_TYPE F ON F.FLUX_TYPE = E.TYPE
WHERE F.INFLUENCE_RESERVATION IN (-1, 1)
UNION ALL
SELECT B.COMPOSANT, L.LOCALISATION, NULL::citext,
       date_trunc('day', coalesce(E.DATE_LIVRAISON_SOUHAITEE, E.DATE_CREATION, getdate())),
       -B.BESOIN_BRUT
FROM BESOIN B
INNER JOIN LG_GLOBALE L ON L.LG_GLOBALE = B.LG_GLOBALE
INNER JOIN ET_GLOBAL E ON E.ET_GLOBAL = B.ET_GLOBAL
INNER JOIN FLUX_TYPE F ON F.FLUX_TYPE = E.TYPE
WHERE F.INFLUENCE_RESERVATION = 1 AND B.NIVEAU = 1;

-- Available stock of each article and its planned movements (one row per movement).
CREATE VIEW GESTION_STOCKS AS
SELECT A.ARTICLE, coalesce(ST.QUANTITE, 0) AS STOCK, S.QTE AS BESOIN
FROM ARTICLE A
LEFT OUTER JOIN (SELECT ARTICLE, sum(QUANTITE) AS QUANTITE FROM STOCK_MVT WHERE coalesce(NON_DISPO, 0) = 0 GROUP BY ARTICLE) ST
    ON ST.ARTICLE = A.ARTICLE
LEFT OUTER JOIN Stock_Detail_Plan S ON S.COMPOSANT = A.ARTICLE;

-- The first day on which the planned movements of the article (at that place, of that lot when given)
-- bring the stock below 0; NULL when they never do. The program calls it as dbo.STOCK_DATE_RUPTURE,
-- PolyData drops the dbo. prefix.
CREATE FUNCTION STOCK_DATE_RUPTURE(p_article citext, p_localisation citext, p_lot citext, p_stock numeric)
RETURNS timestamp LANGUAGE sql STABLE AS $$
    SELECT min(DATE_BESOIN) FROM (
        SELECT DATE_BESOIN, p_stock + sum(sum(QTE)) OVER (ORDER BY DATE_BESOIN) AS SOLDE
        FROM Stock_Detail_Plan
        WHERE COMPOSANT = p_article AND coalesce(LOCALISATION, '') = coalesce(p_localisation, '')
          AND (p_lot IS NULL OR LOT = p_lot)
        GROUP BY DATE_BESOIN) S
    WHERE SOLDE < 0
$$;

-- An order line of an article that asks questions gets them, for Config to show, answered with their
-- plain default (a "Choix" one as Config reads it: True for true, vrai or oui, else False); a default
-- formula ({CF_...}) is left to Config. A line whose article is set or changed gets those of that
-- article, keeping the answers (and sub-answers) to the questions it asks too, as Config's configured
-- copy of the article does.
CREATE FUNCTION LG_GLOBALE_QUESTIONS() RETURNS trigger LANGUAGE plpgsql AS $$
BEGIN
    IF TG_OP = 'UPDATE' THEN
        IF OLD.ARTICLE IS NOT DISTINCT FROM NEW.ARTICLE THEN RETURN NULL; END IF;
        DELETE FROM LG_GLOBALE_CONFIGURE L WHERE L.LG_GLOBALE = NEW.LG_GLOBALE
            AND NOT EXISTS (SELECT FROM ARTICLE_CONFIGURABLE C WHERE C.ARTICLE = NEW.ARTICLE AND C.VARIABLE = split_part(L.VARIABLE, '\', 1));
    END IF;
    INSERT INTO LG_GLOBALE_CONFIGURE (LG_GLOBALE, VARIABLE, ID_CONFIGURABLE, GROUPE, ORDRE, COMMENTAIRE, VALEUR)
    SELECT NEW.LG_GLOBALE, C.VARIABLE, C.ID, C.GROUPE, C.ORDRE, C.COMMENTAIRE,
           CASE WHEN C.TYPE = 'Choix' THEN CASE WHEN lower(trim(C.DEFAUT)) IN ('true', 'vrai', 'oui') THEN 'True' ELSE 'False' END
                WHEN C.DEFAUT NOT LIKE '%{%' THEN C.DEFAUT END
    FROM ARTICLE_CONFIGURABLE C WHERE C.ARTICLE = NEW.ARTICLE
    ON CONFLICT DO NOTHING;
    RETURN NULL;
END $$;
CREATE TRIGGER LG_GLOBALE_QUESTIONS AFTER INSERT OR UPDATE OF ARTICLE ON LG_GLOBALE FOR EACH ROW EXECUTE FUNCTION LG_GLOBALE_QUESTIONS();

-- The system flow and third party of the single-article explosion, and the flow of the forecast
-- manufacturing orders, as the program creates them when missing.
INSERT INTO FLUX_TYPE (FLUX_TYPE, DESIGNATION, COMMENTAIRE, INFLUENCE_STOCK, CALCUL_BESOIN, LIEN_COMPTABLE) VALUES
    ('Système', 'Flux Système', 'Ce type de Flux est réservé pour le calcul des arborescences, et d''autres fonctionnalités système', 0, 1, 0);
INSERT INTO FLUX_TYPE (FLUX_TYPE, COMMENTAIRE, INFLUENCE_STOCK, INFLUENCE_RESERVATION, CALCUL_BESOIN, COMPTEUR, LONGUEUR_COMPTEUR) VALUES
    ('OF Prévisionnel', 'Utilisé pour le calcul des besoins net : simulation d''OF', 0, 1, 1, 'OFP', 5);
INSERT INTO TIERS (TYPE, TIERS) VALUES ('Système', 'Système');

-- Screens: the headers with their lines and needs, and the menu that opens them and starts the
-- calculations (on the selected headers, on the current article, net).
INSERT INTO POLYMORPHE3 (ID, LIBELLE, TABLE_MAIN, FILTRE, TRI, ID_PARENT, LIEN) VALUES
    ('BESOIN_EN_TETE', 'En-têtes', 'ET_GLOBAL', NULL, 'TYPE, REF_INTERNE', NULL, NULL),
    ('BESOIN_LIGNE', 'Lignes', 'LG_GLOBALE', NULL, 'LIGNE', 'BESOIN_EN_TETE', 'ET_GLOBAL¶ET_GLOBAL'),
    ('BESOIN_DETAIL', 'Besoins', 'BESOIN', NULL, 'LG_GLOBALE, CLE', 'BESOIN_EN_TETE', 'ET_GLOBAL¶ET_GLOBAL');
INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, ORDRE) VALUES
    ('b7000000-0000-0000-0000-000000000001', NULL, 'Besoins', 'Menu', 30),
    ('b7000000-0000-0000-0000-000000000002', 'b7000000-0000-0000-0000-000000000001', 'Commandes et besoins', 'Polymorphe', 10),
    ('b7000000-0000-0000-0000-000000000003', 'b7000000-0000-0000-0000-000000000001', 'Calcul des besoins', 'Fonction Séquoia', 20),
    ('b7000000-0000-0000-0000-000000000004', 'b7000000-0000-0000-0000-000000000001', 'Arborescence de l''article', 'Fonction Séquoia', 30),
    ('b7000000-0000-0000-0000-000000000005', 'b7000000-0000-0000-0000-000000000001', 'Calcul des besoins nets', 'Fonction Séquoia', 40);
INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES
    ('b7000000-0000-0000-0000-000000000002', 'Id', 'BESOIN_EN_TETE'),
    ('b7000000-0000-0000-0000-000000000002', 'Where', 'TYPE <> ''Système'''),
    ('b7000000-0000-0000-0000-000000000003', 'Id', 'Sq_Calcul_Besoin'),
    ('b7000000-0000-0000-0000-000000000004', 'Id', 'Sq_Calcul_Besoin_Article'),
    ('b7000000-0000-0000-0000-000000000005', 'Id', 'Sq_Calcul_Besoin_Net');

-- Demo: a gate whose width is asked when it is ordered. Each of its two leaves is half that width
-- long ({CF_LARGEUR}), and takes twice its parent's length in tube plus two metres of posts
-- ({PARENT_LONGUEUR}). Ordered: two gates of the default width, 3000 mm.
INSERT INTO ARTICLE (ARTICLE, DESIGNATION, TYPE, FAMILLE, UNITE_STOCK, COEFF_PERTE, STOCK_MINI) VALUES
    ('PORTAIL', 'Portail deux vantaux', 'Produit fini', NULL, 'U', 1, 0),
    ('VANTAIL', 'Vantail de portail', 'Sous-ensemble', NULL, 'U', 1, 0);
INSERT INTO ARTICLE_CONFIGURABLE (ARTICLE, VARIABLE, GROUPE, ORDRE, COMMENTAIRE, TYPE, DEFAUT, OBLIGATOIRE) VALUES
    ('PORTAIL', 'LARGEUR', 'Dimensions', 1, 'Largeur du passage (mm)', 'Valeur', '3000', 1);
INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE, LONGUEUR) VALUES
    ('PORTAIL', 1, 'VANTAIL', '2', '{CF_LARGEUR}/2'),
    ('VANTAIL', 1, 'TUBE', '{PARENT_LONGUEUR}/1000*2+2', NULL);
INSERT INTO STOCK_MVT (ARTICLE, LOCALISATION, QUANTITE, NON_DISPO) VALUES ('PORTAIL', 'MAG', 5, 0);
INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, TIERS, REF_INTERNE, DESIGNATION_AD1, DEVISE, DATE_LIVRAISON_SOUHAITEE, CREATEUR, DATE_CREATION, BLOQUE) VALUES
    ('5e9d1c2a-0000-4000-8000-000000000002', 'Commande', 'DURAND', 'CC00002', 'Cycles Durand', 'EUR', '2030-07-01', 'dbo', '2030-06-01', 0);
INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK, NOMBRE_BRUT_SP, BESOIN_BRUT_SP, A_CALCULER, BLOQUE) VALUES
    ('5e9d1c2a-0000-4000-8000-000000000021', '5e9d1c2a-0000-4000-8000-000000000002', 1, 'PORTAIL', 'MAG', 2, 2, 2, 1, 0);
