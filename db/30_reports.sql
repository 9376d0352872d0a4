-- Reports (Gutemberg, its settings panel Etat) and the QR code window (CB_2D): the parameters they
-- read and the menu actions that reach them.

-- chemin_etat: the reports folder, here db/etats seen from the program's folder (src/bin/Debug/net48).
-- Serveur SMTP: host:port of the local mail sink started by the scripts that send mail.
INSERT INTO SYS_PARAMETRE (SYS_PARAMETRE, VALEUR) VALUES
    ('chemin_etat', '..\..\..\..\db\etats'),
    ('Serveur SMTP', '127.0.0.1:8025');

INSERT INTO SYS_ACTION2 (ID, ID_PARENT, LIBELLE, TYPE, ORDRE) VALUES
    ('e3000000-0000-0000-0000-000000000001', NULL, 'Éditions', 'Menu', 50),
    ('e3000000-0000-0000-0000-000000000002', 'e3000000-0000-0000-0000-000000000001', 'Fiche article', 'Etat', 10),
    ('e3000000-0000-0000-0000-000000000003', 'a0000000-0000-0000-0000-000000000004', 'Code barre 2D', 'Fonction Séquoia', 10);

-- The keys Etat saves. ParamLink: name Ð value Ð dispatch flag, entries ended by ¥; the title is
-- asked, the article picked from a query, the day computed. SQLImage puts a QR code of each article
-- into IMAGE; PrintTrace writes one EVENEMENT per printed article; DocAssociates joins the text files
-- of the reports folder to the mail.
INSERT INTO SYS_ACTION_PARAM2 (ID_ACTION, PARAMETRE, VALEUR) VALUES
    ('e3000000-0000-0000-0000-000000000002', 'FileName', 'fiche_article.rpt'),
    ('e3000000-0000-0000-0000-000000000002', 'ParamLink', 'TitreÐ{QUESTION}ÐFalse¥ArticleÐSELECT ARTICLE, DESIGNATION FROM ARTICLE ORDER BY ARTICLEÐFalse¥JourÐGETDATE()ÐFalse¥'),
    ('e3000000-0000-0000-0000-000000000002', 'NbCopy', '1'),
    ('e3000000-0000-0000-0000-000000000002', 'SQLImage', 'SELECT ARTICLE, NULL, ARTICLE CODE_BARRE_2D FROM ARTICLE'),
    ('e3000000-0000-0000-0000-000000000002', 'PrintTrace', 'SELECT ARTICLE FROM ARTICLE WHERE TYPE = ''Produit fini'''),
    ('e3000000-0000-0000-0000-000000000002', 'DocAssociates', 'SELECT ''..\..\..\..\db\etats\*.txt'''),
    ('e3000000-0000-0000-0000-000000000002', 'MailDestinataire', 'durand@example.com'),
    ('e3000000-0000-0000-0000-000000000002', 'PDFName', 'Fiche article'),
    ('e3000000-0000-0000-0000-000000000002', 'SubjectMail', 'Fiche article'),
    ('e3000000-0000-0000-0000-000000000002', 'BodyMail', 'Veuillez trouver la fiche article ci-jointe.'),
    ('e3000000-0000-0000-0000-000000000003', 'Id', 'Sq_CB_2D');
