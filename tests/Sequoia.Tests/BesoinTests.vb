''' <summary>
''' The needs calculation (C_Besoin_Graphique, C_Besoin_Net) on the test base, each test on headers
''' and articles of its own; the explosions use the demo bills of materials (db/05_business.sql and
''' db/50_besoin.sql: PORTAIL → 2 VANTAIL of {CF_LARGEUR}/2 → {PARENT_LONGUEUR}/1000*2+2 m of TUBE,
''' whose loss coefficient is 1.05).
''' </summary>
Public Class BesoinTests
    Private Const Cs As String = "Data Source=127.0.0.1,54329;Initial Catalog=SQPX_TEST;Integrated Security=True"
    Private ReadOnly P As New PolyData.PolyData(Cs)

    ''' <summary>The rows of the query, values separated by spaces and rows by "|".</summary>
    Private Function Rows(Sql As String) As String
        ' Turns the rows into one comparable string. Decimals are formatted as "0.####" in the
        ' invariant culture, so 16.8000 gives "16.8" and 2.0000 gives "2". Every other value goes
        ' through ToString, so a NULL (DBNull) gives an empty string and a Boolean gives "True".
        ' That is why a NULL column shows as two spaces in a row, as in "TUBE 000001001  16 16.8",
        ' or as a trailing space, as in "BTL_A 2 ".
        Return String.Join("|", P.GetDataQuery(Sql).Rows.Cast(Of DataRow).Select(Function(R) String.Join(" ", R.ItemArray.Select(
            Function(V) If(TypeOf V Is Decimal, CDec(V).ToString("0.####", Globalization.CultureInfo.InvariantCulture), V.ToString)))))
    End Function

    ''' <summary>
    ''' Hands Calcul a table holding one ET_GLOBAL column and one header row, then shows the
    ''' calculation's form. A test that expects a message wraps this call in Answer.
    ''' </summary>
    Private Sub Explode(Et As String)
        Dim Dt As New DataTable
        Dt.Columns.Add("ET_GLOBAL", GetType(Guid))
        Dt.Rows.Add(New Guid(Et))
        Dim B As New Sequoia.C_Besoin_Graphique(Cs, Nothing, Nothing)
        B.Calcul(Dt)
        B.ShowDialog()
    End Sub

    ''' <summary>
    ''' Orders 2 PORTAIL with the configured value set to 2000. VANTAIL: 2 × 2 = 4 leaves, each
    ''' 2000/2 = 1000 long. TUBE: 1000/1000*2+2 = 4 m per leaf, and 4 × 4 = 16 as BESOIN_BRUT_SP.
    ''' With the 1.05 loss coefficient, 16 × 1.05 = 16.8 as BESOIN_BRUT. CLE gains three digits per
    ''' level: 000, 000001, 000001001.
    ''' </summary>
    Public Sub ThreeLevelsExplodeWithFormulasAndLoss()
        ' The UPDATE only has an effect if inserting the line created its LG_GLOBALE_CONFIGURE
        ' rows.
        P.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000001', 'Commande', 'BT1', 0);
            INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000011', 'b7e50000-0000-4000-8000-000000000001', 1, 'PORTAIL', 'MAG', 2);
            UPDATE LG_GLOBALE_CONFIGURE SET VALEUR = '2000' WHERE LG_GLOBALE = 'b7e50000-0000-4000-8000-000000000011'")
        Explode("b7e50000-0000-4000-8000-000000000001")
        Same("PORTAIL 000 0 2 2|VANTAIL 000001 1000 4 4|TUBE 000001001  16 16.8",
             Rows("SELECT COMPOSANT, CLE, LONGUEUR, BESOIN_BRUT_SP, BESOIN_BRUT FROM BESOIN WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000001' ORDER BY CLE"))
        ' After a successful calculation the header is no longer blocked, BESOIN_CALCULE_PAR holds
        ' the database user, and the calculation date is set.
        Same("0 dbo True", Rows("SELECT BLOQUE, BESOIN_CALCULE_PAR, DATE_CALCUL_BESOIN IS NOT NULL FROM ET_GLOBAL WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000001'"))
    End Sub

    ''' <summary>
    ''' TUBE's formula uses a variable that has no value, while JANTE's formula is a constant.
    ''' </summary>
    Public Sub AFormulaErrorIsLoggedAndItsComponentLeftOut()
        P.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, COEFF_PERTE) VALUES ('BT_ERR', 1);
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES ('BT_ERR', 1, 'TUBE', '{CF_INCONNUE}*2'), ('BT_ERR', 2, 'JANTE', '3');
            INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000002', 'Commande', 'BT2', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000002', 1, 'BT_ERR', 1)")
        ' SYS_ERREUR_BESOIN keeps rows across runs, so the count taken before the calculation is
        ' the baseline and the test only requires it to grow.
        Dim Errors As Integer = P.GetDataScalar("SELECT COUNT(*) FROM SYS_ERREUR_BESOIN WHERE MESSAGE LIKE 'Erreur Calcul de Besoin%CF_INCONNUE%'")
        Explode("b7e50000-0000-4000-8000-000000000002")
        Check(P.GetDataScalar("SELECT COUNT(*) FROM SYS_ERREUR_BESOIN WHERE MESSAGE LIKE 'Erreur Calcul de Besoin%CF_INCONNUE%'") > Errors, "error logged")
        ' The root keeps its quantity of 1 and JANTE gets its 3, but the TUBE whose formula failed
        ' has no BESOIN row.
        Same("BT_ERR 1|JANTE 3", Rows("SELECT COMPOSANT, BESOIN_BRUT FROM BESOIN WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000002' ORDER BY CLE"))
    End Sub

    ''' <summary>
    ''' A header with BLOQUE = 1 is refused with a message. It stays blocked, gets no calculation
    ''' date and has no BESOIN rows, which the "1 True 0" row checks.
    ''' </summary>
    Public Sub ABlockedHeaderIsRefused()
        P.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000003', 'Commande', 'BT3', 1);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000003', 1, 'VELO', 1)")
        Same("Polymorphe 2.0", Answer(Sub() Explode("b7e50000-0000-4000-8000-000000000003")))
        Same("1 True 0", Rows("SELECT BLOQUE, DATE_CALCUL_BESOIN IS NULL, (SELECT COUNT(*) FROM BESOIN B WHERE B.ET_GLOBAL = E.ET_GLOBAL) FROM ET_GLOBAL E WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000003'"))
    End Sub

    ''' <summary>
    ''' Deleting the 'Système' flow type first lets the test check that the calculation creates it
    ''' again, exactly once.
    ''' </summary>
    Public Sub AnArticleAloneExplodesPerUnitOnTheSystemHeader()
        P.ExecuteQuery("DELETE FROM FLUX_TYPE WHERE FLUX_TYPE = 'Système'")
        Dim B As New Sequoia.C_Besoin_Graphique(Cs, Nothing, Nothing)
        B.Calcul_Besoin_Systéme("VELO", False, 4)
        B.ShowDialog()
        Same(1, P.GetDataScalar("SELECT COUNT(*) FROM FLUX_TYPE WHERE FLUX_TYPE = 'Système'"))
        ' Only the per-unit quantities are expected: VELO 1, CADRE 1, TUBE 3.36, ROUE 2, JANTE 2
        ' and RAYON 72. CREATEUR = user_name() picks the system header of the user running the
        ' test.
        Same("VELO 1|CADRE 1|TUBE 3.36|ROUE 2|JANTE 2|RAYON 72", Rows("SELECT B.COMPOSANT, B.BESOIN_BRUT FROM BESOIN B INNER JOIN ET_GLOBAL E ON E.ET_GLOBAL = B.ET_GLOBAL WHERE E.TYPE = 'Système' AND E.CREATEUR = user_name() ORDER BY B.CLE"))
    End Sub

    ''' <summary>
    ''' Nets level by level. Demand for BTN_A is 5 and stock is 2, so the forecast order is 5 - 2 =
    ''' 3. Its explosion needs 3 × 2 = 6 BTN_B, less 1 in stock, so that order is 5. Both orders
    ''' take the header's desired delivery date, and their level-0 BESOIN rows get SOLDE = 1.
    ''' </summary>
    Public Sub NetNeedsCreateForecastOrdersLevelByLevelAndMarkThemBalanced()
        P.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, COEFF_PERTE, STOCK_MINI) VALUES ('BTN_A', 1, 0), ('BTN_B', 1, 0);
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES ('BTN_A', 1, 'BTN_B', '2'), ('BTN_B', 1, 'TUBE', '1');
            INSERT INTO STOCK_MVT (ARTICLE, LOCALISATION, QUANTITE, NON_DISPO) VALUES ('BTN_A', 'MAG', 2, 0), ('BTN_B', 'MAG', 1, 0);
            INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, DATE_LIVRAISON_SOUHAITEE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000004', 'Commande', 'BT4', '2031-01-10', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000004', 1, 'BTN_A', 'MAG', 5)")
        ' C_Besoin_Net gets no header, so the check below filters by the BTN prefix to ignore
        ' forecast orders made for other tests' headers.
        Dim N As New Sequoia.C_Besoin_Net(P)
        N.StartCalcul()
        N.ShowDialog()
        Same("BTN_A 3 2031-01-10 1|BTN_B 5 2031-01-10 1", Rows("SELECT L.ARTICLE, L.QUANTITE_U_STOCK, to_char(E.DATE_LIVRAISON_SOUHAITEE, 'YYYY-MM-DD'), B.SOLDE FROM ET_GLOBAL E INNER JOIN LG_GLOBALE L ON L.ET_GLOBAL = E.ET_GLOBAL INNER JOIN BESOIN B ON B.LG_GLOBALE = L.LG_GLOBALE AND B.NIVEAU = 0 WHERE E.TYPE = 'OF Prévisionnel' AND L.ARTICLE LIKE 'BTN%' ORDER BY 1"))
    End Sub

    ''' <summary>
    ''' No width is configured, so the forecast order's leaves get the default of 1500, which means
    ''' CF_LARGEUR is 3000 under {CF_LARGEUR}/2. Dividing TUBE's BESOIN_BRUT_SP by VANTAIL's cancels
    ''' the quantity of 10 and the loss. What remains is the tube per leaf: 1500/1000*2+2 = 5.
    ''' </summary>
    Public Sub NetNeedsForecastOrderOfAGateTakesItsDefaultWidth()
        P.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, DATE_LIVRAISON_SOUHAITEE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000005', 'Commande', 'BT5', '2031-02-10', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000005', 1, 'PORTAIL', 'MAG', 10)")
        Dim N As New Sequoia.C_Besoin_Net(P)
        N.StartCalcul()
        N.ShowDialog()
        Same("1500 5", Rows("SELECT V.LONGUEUR, T.BESOIN_BRUT_SP / V.BESOIN_BRUT_SP FROM ET_GLOBAL E INNER JOIN LG_GLOBALE L ON L.ET_GLOBAL = E.ET_GLOBAL AND L.ARTICLE = 'PORTAIL' INNER JOIN BESOIN V ON V.LG_GLOBALE = L.LG_GLOBALE AND V.COMPOSANT = 'VANTAIL' INNER JOIN BESOIN T ON T.LG_GLOBALE = L.LG_GLOBALE AND T.COMPOSANT = 'TUBE' WHERE E.TYPE = 'OF Prévisionnel' AND E.CREATEUR = user_name()"), "leaves of 1500 mm, 5 m of tube each")
    End Sub

    ''' <summary>
    ''' With Calcul_de_besoin_Net on, the gross calculation asks whether to run the net need.
    ''' </summary>
    Public Sub TheNetNeedQuestionCanBeDeclined()
        P.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000009', 'Commande', 'BT9', 0);
            INSERT INTO LG_GLOBALE (LG_GLOBALE, ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000019', 'b7e50000-0000-4000-8000-000000000009', 1, 'PORTAIL', 'MAG', 2);
            UPDATE LG_GLOBALE_CONFIGURE SET VALEUR = '2000' WHERE LG_GLOBALE = 'b7e50000-0000-4000-8000-000000000019'")
        P.SetParameter("Calcul_de_besoin_Net", "True")
        Try
            ' The callback clicks the last button of the form shown, which declines the question.
            Same("Polymorphe 2.0", Answer(Sub() Explode("b7e50000-0000-4000-8000-000000000009"), Sub(F) F.Controls.OfType(Of Button).Last.PerformClick()))
        Finally
            ' Resetting the parameter in Finally keeps the question away from the other tests,
            ' even when the assertion fails.
            P.SetParameter("Calcul_de_besoin_Net", Nothing)
        End Try
        ' Declined, so BESOIN_NET equals BESOIN_BRUT (16.8) and no stock is deducted from the
        ' tube.
        Same("16.8 16.8", Rows("SELECT BESOIN_BRUT, BESOIN_NET FROM BESOIN WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000009' AND COMPOSANT = 'TUBE'"), "declined: the net need is the gross one, the tube's stock is not taken")
    End Sub

    Public Sub AFunctionFormulaIsCompiledUnderItsOwnName()
        Dim B As New Sequoia.C_Besoin_Graphique(Cs, Nothing, Nothing)
        ' Nom_Fonction has to skip the leading comment line and return the name declared after
        ' "Public Function". The body is never run here.
        Same("Surface", B.Nom_Fonction("' Surface en m²" & vbLf & "Public Function Surface() As Object" & vbLf & "Return Math.Round(Now().Second / 60)" & vbLf & "End Function"))
    End Sub

    Public Sub AFailedCalculationReleasesItsHeader()
        P.ExecuteQuery("INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000006', 'Commande', 'BT6', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000006', 1, 'VELO', 1)")
        ' Replaces the post-calculation function with one that divides by zero, so the calculation
        ' fails after the explosion.
        P.ExecuteQuery("CREATE OR REPLACE FUNCTION Post_CalculBesoin(p_et_global uuid) RETURNS void LANGUAGE sql AS 'SELECT 1 / 0'")
        Try
            Same("Polymorphe 2.0", Answer(Sub() Explode("b7e50000-0000-4000-8000-000000000006")))
        Finally
            ' The empty body is restored in Finally so the failure cannot leak into the other
            ' tests.
            P.ExecuteQuery("CREATE OR REPLACE FUNCTION Post_CalculBesoin(p_et_global uuid) RETURNS void LANGUAGE sql AS ''")
        End Try
        ' Even though the calculation failed, the header must end up unblocked (BLOQUE 0).
        Same("0", Rows("SELECT BLOQUE FROM ET_GLOBAL WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000006'"))
    End Sub

    Public Sub AVariableSetByALinkOfALineWithoutAnswersIsPassedOver()
        ' The NOMENCLATURE_MAJ_VARIABLE row sets LARGEUR through the link to JANTE, but the line
        ' has no configured answers to update.
        P.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, COEFF_PERTE) VALUES ('BT_MAJ', 1);
            INSERT INTO NOMENCLATURE (NOMENCLATURE, ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES ('b7e50000-0000-4000-8000-000000000071', 'BT_MAJ', 1, 'JANTE', '2');
            INSERT INTO NOMENCLATURE_MAJ_VARIABLE (ID_NOMENCLATURE, VARIABLE, FORMULE) VALUES ('b7e50000-0000-4000-8000-000000000071', 'LARGEUR', '500');
            INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000007', 'Commande', 'BT7', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000007', 1, 'BT_MAJ', 1)")
        ' Nothing is expected from Answer, so the calculation must pass the variable over without
        ' showing any message. The link's JANTE 2 is still exploded.
        Same(Nothing, Answer(Sub() Explode("b7e50000-0000-4000-8000-000000000007")))
        Same("BT_MAJ 1|JANTE 2", Rows("SELECT COMPOSANT, BESOIN_BRUT FROM BESOIN WHERE ET_GLOBAL = 'b7e50000-0000-4000-8000-000000000007' ORDER BY CLE"))
    End Sub

    Public Sub NetNeedsTakeAStoredQueryWithoutLocation()
        P.ExecuteQuery("INSERT INTO ARTICLE (ARTICLE, COEFF_PERTE, STOCK_MINI) VALUES ('BTL_A', 1, 3);
            INSERT INTO NOMENCLATURE (ARTICLE, SOUS_ORDRE, COMPOSANT, QUANTITE) VALUES ('BTL_A', 1, 'TUBE', '1');
            INSERT INTO STOCK_MVT (ARTICLE, LOCALISATION, QUANTITE, NON_DISPO) VALUES ('BTL_A', 'MAG', 1, 0);
            INSERT INTO ET_GLOBAL (ET_GLOBAL, TYPE, REF_INTERNE, DATE_LIVRAISON_SOUHAITEE, BLOQUE) VALUES ('b7e50000-0000-4000-8000-000000000008', 'Commande', 'BT8', '2031-03-10', 0);
            INSERT INTO LG_GLOBALE (ET_GLOBAL, LIGNE, ARTICLE, LOCALISATION, QUANTITE_U_STOCK) VALUES ('b7e50000-0000-4000-8000-000000000008', 1, 'BTL_A', 'MAG', 4)")
        ' The stored query has no location column, and it computes STOCK as stock minus
        ' STOCK_MINI: 1 - 3 = -2.
        P.SetParameter("Gestion_Stock_Req_Besoin_Net", "SELECT S.COMPOSANT, A.DESIGNATION, S.DATE_BESOIN, SUM(S.QTE) AS BESOIN_BRUT, ISNULL(ST.QUANTITE, 0) - A.STOCK_MINI AS STOCK FROM Stock_Detail_Plan S INNER JOIN ARTICLE A ON S.COMPOSANT = A.ARTICLE LEFT OUTER JOIN (SELECT ARTICLE, SUM(QUANTITE) AS QUANTITE FROM STOCK_MVT GROUP BY ARTICLE) ST ON ST.ARTICLE = A.ARTICLE WHERE S.COMPOSANT LIKE 'BTL%' GROUP BY S.COMPOSANT, A.DESIGNATION, S.DATE_BESOIN, ST.QUANTITE, A.STOCK_MINI ORDER BY S.COMPOSANT, S.DATE_BESOIN")
        Try
            Dim N As New Sequoia.C_Besoin_Net(P)
            N.StartCalcul()
            N.ShowDialog()
        Finally
            P.SetParameter("Gestion_Stock_Req_Besoin_Net", Nothing)
        End Try
        ' The first order, of 2, brings the stock back to its minimum, and the second, of 4,
        ' covers the line. ORDER BY 2 sorts them by quantity. LOCALISATION is empty on both, which
        ' gives the trailing spaces.
        Same("BTL_A 2 |BTL_A 4 ", Rows("SELECT L.ARTICLE, L.QUANTITE_U_STOCK, L.LOCALISATION FROM ET_GLOBAL E INNER JOIN LG_GLOBALE L ON L.ET_GLOBAL = E.ET_GLOBAL WHERE E.TYPE = 'OF Prévisionnel' AND L.ARTICLE LIKE 'BTL%' ORDER BY 2"), "a stock order and an order for the shortfall")
    End Sub

    Public Sub NetNeedsShowTheErrorThatStopsThem()
        ' This query returns only two columns and lacks the date, need and stock columns the
        ' previous test's query supplies. The calculation cannot go on, and a message is expected.
        P.SetParameter("Gestion_Stock_Req_Besoin_Net", "SELECT COMPOSANT, DESIGNATIO FROM Stock_Detail_Plan")
        Try
            Dim N As New Sequoia.C_Besoin_Net(P)
            Same("Polymorphe 2.0", Answer(Sub()
                                              N.StartCalcul()
                                              N.ShowDialog()
                                          End Sub))
        Finally
            P.SetParameter("Gestion_Stock_Req_Besoin_Net", Nothing)
        End Try
    End Sub
End Class
