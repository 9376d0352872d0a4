Option Compare Text

Imports System.Threading
Imports System.Globalization

Public Class C_Besoin_Net

#Region "Declaration des variables et des propriétés"
    Dim _Pold As PolyData.PolyData

    ''' <summary>
    ''' While True, FormClosing cancels every close, so the form stays open until the worker
    ''' finishes.
    ''' </summary>
    Dim _En_cours As Boolean
#End Region

#Region "Initialisation"
    Public Sub New(Pold As PolyData.PolyData)
        _Pold = Pold
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel du InitializeComponent().


        Dim randomnum As Short = Rnd() * 18
        ' Rnd() * 18 rounds to 0..18 and picks an image by that key. If the key is missing, the
        ' designer image is kept.
        Dim Ressources As New ComponentModel.ComponentResourceManager(GetType(C_Besoin_Graphique))
        Try
            PBox.Image = CType(Ressources.GetObject(randomnum.ToString), Drawing.Image)
        Catch
        End Try


        'Instanciation du background
        Bg = New System.ComponentModel.BackgroundWorker

        'on défini les propriétés du worker : 
        Bg.WorkerSupportsCancellation = True ' On autorise l'arrêt par un cancel
        ' ReportProgress throws unless this is enabled.
        Bg.WorkerReportsProgress = True 'On active le signalement de progression.
    End Sub

    Public Sub StartCalcul()

        ' Set before starting, so the form cannot be closed while the worker runs.
        _En_cours = True

        'On lance le worker
        Bg.RunWorkerAsync()

    End Sub
#End Region

    ''' <summary>
    ''' Runs level by level. Each pass creates forecast orders for shortfalls, explodes them through
    ''' C_Besoin_Graphique and re-reads the needs, until a pass creates no order.
    ''' </summary>
    Private Sub Calcul_Besoin_Net()

        Dim Tb_Calcul_Besoins As DataTable
        Dim Count_Bb As Integer
        Dim Best_Net As Double
        Dim Composant As String
        Dim Site As String
        Dim GUID_OF As Guid
        Dim GUID_LC As Guid
        Dim SQL_REQ As String
        Dim Dr As DataRow
        Dim Niveau As Integer
        Dim Bf_BN As C_Besoin_Graphique
        Dim Tb_Besoins As DataTable
        Dim Index As Integer

        Cursor.Current = Cursors.WaitCursor

        'Suppression des OFs prévisionnels précédemments calculés
        ' Only the current user's earlier forecast orders are removed, so other users' simulations
        ' stay intact.
        _Pold.ExecuteQuery("DELETE ET_GLOBAL WHERE TYPE = 'OF Prévisionnel' AND CREATEUR = USER_NAME()", False, 0)

        'Vérification de la présence du type de flux OF Prévisionnel
        Try
            ' The flow type is inserted only when missing. Any failure is ignored and the
            ' calculation goes on.
            _Pold.ExecuteQuery("INSERT FLUX_TYPE (FLUX_TYPE, COMMENTAIRE, INFLUENCE_STOCK, INFLUENCE_RESERVATION, CALCUL_BESOIN, COMPTEUR, LONGUEUR_COMPTEUR) " &
                            "SELECT 'OF Prévisionnel', 'Utilisé pour le calcul des besoins net : simulation d''OF', 0, 1, 1, 'OFP', 5 WHERE NOT EXISTS (SELECT * FROM FLUX_TYPE WHERE FLUX_TYPE= 'OF Prévisionnel')", False, 0)
        Catch ex As Exception
        End Try

        'Variables initialisées
        Best_Net = 0
        Composant = ""
        Count_Bb = 0
        Niveau = 0

        'Liste des besoins articles cumulés par jour 
        SQL_REQ = "SELECT S.COMPOSANT, ISNULL(S.LOCALISATION, '') AS LOCALISATION, A.DESIGNATION, S.DATE_BESOIN, SUM(S.QTE) AS BESOIN_BRUT, ISNULL(ST.QUANTITE, 0) - ISNULL(A.STOCK_MINI, 0) AS STOCK" &
                " FROM Stock_Detail_Plan S" &
                " INNER JOIN ARTICLE A ON S.COMPOSANT = A.ARTICLE" &
                " LEFT OUTER JOIN (SELECT ARTICLE, ISNULL(LOCALISATION, '') AS LOCALISATION, SUM(QUANTITE) AS QUANTITE FROM STOCK_MVT WHERE ISNULL(NON_DISPO, 0) = 0 GROUP BY ARTICLE, ISNULL(LOCALISATION, '')) AS ST ON A.ARTICLE = ST.ARTICLE AND ISNULL(S.LOCALISATION, '') = ST.LOCALISATION" &
                " WHERE ISNULL(S.QTE, 0) <> 0 AND EXISTS (SELECT * FROM NOMENCLATURE N WHERE N.ARTICLE = A.ARTICLE) AND NOT dbo.STOCK_DATE_RUPTURE(A.ARTICLE, S.LOCALISATION, S.LOT, ISNULL(ST.QUANTITE, 0) - ISNULL(A.STOCK_MINI, 0)) IS NULL" &
                " GROUP BY S.COMPOSANT, ISNULL(S.LOCALISATION, ''), A.DESIGNATION, S.DATE_BESOIN, ISNULL(ST.QUANTITE, 0) - ISNULL(A.STOCK_MINI, 0)" &
                " ORDER BY S.COMPOSANT, ISNULL(S.LOCALISATION, ''), S.DATE_BESOIN, SUM(S.QTE) DESC"
        ' The query can be replaced by a stored parameter. Any replacement must return COMPOSANT,
        ' DESIGNATION, DATE_BESOIN, BESOIN_BRUT and STOCK, sorted by component then date, or the
        ' running balance mixes components. LOCALISATION is optional.
        SQL_REQ = CStr(PolymorpheRévolution.GlobalFunctions.LoadParameter(_Pold, "Gestion_Stock_Req_Besoin_Net", SQL_REQ))
        Tb_Calcul_Besoins = _Pold.GetDataQuery(SQL_REQ, Nothing, True, False, False)

        While Tb_Calcul_Besoins.Rows.Count > 0
            Niveau = Niveau + 1
            'Calcul du net cumulé sur la liste des besoins
            For Index = 0 To Tb_Calcul_Besoins.Rows.Count - 1
                Dr = Tb_Calcul_Besoins.Rows(Index)
                ' The five fields are split on "|" in Bg_ProgressChanged, so their order must
                ' match there.
                Bg.ReportProgress(CInt((Index + 1) * 100 / Tb_Calcul_Besoins.Rows.Count), Niveau.ToString & "|" & Dr("COMPOSANT").ToString & "|" & Dr("DESIGNATION") & "|" & Math.Round(Math.Abs(Dr("BESOIN_BRUT")), 2).ToString & "|" & Dr("DATE_BESOIN").ToString.Substring(0, 10))
                ' Option Compare Text makes this change-of-component test case-insensitive.
                If Composant <> Dr("COMPOSANT") Then
                    'Changement de composant, init du stock avec le stock disponible
                    Composant = CStr(Dr("COMPOSANT"))
                    ' STOCK is available stock minus minimum stock, so a negative value means the
                    ' component already sits below its minimum.
                    Best_Net = CDbl(Dr("STOCK"))
                    'Réapprovisionnement en stock si le stock disponible est inférieur à 0 et si c'est un OF de premier niveau (pas d'explosion sur ces besoins)
                    If Best_Net < 0 And Niveau = 1 Then
                        Count_Bb = Count_Bb + 1
                        GUID_OF = Guid.NewGuid()
                        GUID_LC = Guid.NewGuid()

                        'Création de l'OF Prévisionnel à T-0 (pour placer le réappro en stock à date et pas avant)
                        _Pold.ExecuteQuery("INSERT ET_GLOBAL (ET_GLOBAL, REF_INTERNE, TYPE, TIERS, DATE_LIVRAISON_SOUHAITEE, CREATEUR, DATE_CREATION) " &
                                    "SELECT '" & GUID_OF.ToString & "', " &
                                    "CONVERT(nvarchar(50), NEWID()), " &
                                    "'OF Prévisionnel', " &
                                    "'Société', " &
                                    "getdate(), " &
                                    "user_name(), " &
                                    "getdate()", False, 0)

                        'Création des lignes de gamme de l'OF Prévisionnel
                        _Pold.ExecuteQuery("INSERT LG_GLOBALE (ET_GLOBAL, LG_GLOBALE, ARTICLE, LOCALISATION)" &
                        " SELECT '" & GUID_OF.ToString & "', '" & GUID_LC.ToString & "', '" & Dr("COMPOSANT").ToString.Replace("'", "''") & "', '" & If(Tb_Calcul_Besoins.Columns.Contains("LOCALISATION"), Dr("LOCALISATION"), "").ToString.Replace("'", "''") & "'", False, 0)
                        'Réapprovisionnement du stock sur la LG
                        _Pold.ExecuteQuery("UPDATE LG_GLOBALE SET QUANTITE_U_STOCK = " & (-Best_Net).ToString & " WHERE LG_GLOBALE = '" & GUID_LC.ToString & "'", False, 0)

                        'On reset le besoin net
                        Best_Net = 0
                    End If
                End If
                'Net cumulé sur la ligne de besoin
                Best_Net = Best_Net + Dr("BESOIN_BRUT")

                'Sur le jour, si besoin net cumulé <0 creer d'un  OF
                If Best_Net < 0 Then
                    Count_Bb = Count_Bb + 1
                    GUID_OF = Guid.NewGuid()
                    GUID_LC = Guid.NewGuid()

                    'Création de l'OF Prévisionnel à T-0 (pour placer le réappro en stock à date et pas avant)
                    _Pold.ExecuteQuery("INSERT ET_GLOBAL (ET_GLOBAL, REF_INTERNE, TYPE, TIERS, DATE_LIVRAISON_SOUHAITEE, CREATEUR, DATE_CREATION) " &
                                "SELECT '" & GUID_OF.ToString & "', " &
                                "CONVERT(nvarchar(50), NEWID()), " &
                                "'OF Prévisionnel', " &
                                "'Société', " &
                                "'" & Dr("DATE_BESOIN").ToString & "', " &
                                "user_name(), " &
                                "getdate()", False, 0)

                    'Création des lignes de gamme de l'OF Prévisionnel
                    _Pold.ExecuteQuery("INSERT LG_GLOBALE (ET_GLOBAL, LG_GLOBALE, ARTICLE, LOCALISATION)" &
                    " SELECT '" & GUID_OF.ToString & "', '" & GUID_LC.ToString & "', '" & Dr("COMPOSANT").ToString.Replace("'", "''") & "', '" & If(Tb_Calcul_Besoins.Columns.Contains("LOCALISATION"), Dr("LOCALISATION"), "").ToString.Replace("'", "''") & "'", False, 0)
                    'Réapprovisionnement du stock sur la LG
                    _Pold.ExecuteQuery("UPDATE LG_GLOBALE SET QUANTITE_U_STOCK = " & (-Best_Net).ToString & " WHERE LG_GLOBALE = '" & GUID_LC.ToString & "'", False, 0)

                    'On reset le besoin net
                    Best_Net = 0
                End If

            Next

            ' With no order created in this pass there is nothing to explode and the loop ends.
            If Count_Bb > 0 Then

                'Calcul de besoin graphique
                Bf_BN = New C_Besoin_Graphique(_Pold.ConnnectionString, Nothing, Nothing)
                ' Orders with no DATE_CALCUL_BESOIN are the ones not yet exploded.
                Tb_Besoins = _Pold.GetDataQuery("SELECT ET_GLOBAL FROM ET_GLOBAL WHERE TYPE = 'OF Prévisionnel' AND DATE_CALCUL_BESOIN IS NULL AND CREATEUR = USER_NAME()", Nothing, False, False, True)
                If Tb_Besoins IsNot Nothing Then
                    Bf_BN.Calcul(Tb_Besoins)
                    ' Shown from the window's own thread: a second message loop on this worker paints
                    ' at the same time as the window's and crashes the drawing library.
                    Invoke(Sub() Bf_BN.ShowDialog())
                    Invoke(Sub() Bf_BN.Dispose())
                End If
                ' The dialog resets the cursor, so the wait cursor is set again.
                Cursor.Current = Cursors.WaitCursor

                'Dans la mesure d'un réappro, recalcul de la liste des besoins
                Tb_Calcul_Besoins = _Pold.GetDataQuery(SQL_REQ, Nothing, True, False, False)
                ' Clearing Composant makes the first row of the new list reload its stock.
                Composant = ""
                Count_Bb = 0
            Else
                Exit While
            End If
        End While

        'Flage des besoins équilibrés par le stock
        _Pold.ExecuteQuery("UPDATE B SET B.SOLDE = 1 " &
                           "FROM BESOIN B " &
                           "INNER JOIN ET_GLOBAL E ON B.ET_GLOBAL = E.ET_GLOBAL " &
                           "WHERE E.TYPE = 'OF Prévisionnel' AND E.CREATEUR = USER_NAME() AND B.ARTICLE = B.COMPOSANT", False, 0)

        Cursor.Current = Cursors.Arrow

    End Sub

#Region "BackGround"

#Region "Evènements"

    Private Sub Bg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Bg.DoWork

        Dim cInfo As CultureInfo

        'on déclare le separateur décimal en '.'
        cInfo = New CultureInfo(My.Application.Culture.Name)
        ' The decimal separator is forced to "." because (-Best_Net).ToString is written straight
        ' into SQL, where a comma would break the numeric literal. It is set here because
        ' Calcul_Besoin_Net runs on this worker thread.
        cInfo.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture = cInfo

        Calcul_Besoin_Net()

    End Sub

    Private Sub Bg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Bg.RunWorkerCompleted
        ' Cleared before Close, or FormClosing would cancel it.
        _En_cours = False
        ' An error that stopped the calculation is shown, as the forecast orders made so far stay.
        If e.Error IsNot Nothing Then PolymorpheRévolution.GlobalFunctions.PolyMessage(e.Error.Message, "Polymorphe 2.0", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)
        Me.Close()


    End Sub

    Private Sub C_Besoin_Net_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        e.Cancel = _En_cours
    End Sub
    Private Sub Bg_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles Bg.ProgressChanged

        ' (Index + 1) * 100 / Count stays within 1..100, the bar's range.
        Pb.Value = e.ProgressPercentage
        LblNiveau.Text = "Niveau " & e.UserState.ToString.Split("|"c)(0)
        LblArticle.Text = "Article : " & e.UserState.ToString.Split("|"c)(1)
        LblDesignation.Text = "Désignation : " & e.UserState.ToString.Split("|"c)(2)
        LblQte.Text = "Qté : " & e.UserState.ToString.Split("|"c)(3)
        LblDateBesoin.Text = "Date besoin : " & e.UserState.ToString.Split("|"c)(4)


        ' Forces an immediate repaint between rapid progress reports.
        Refresh()
    End Sub

#End Region

#End Region

End Class
