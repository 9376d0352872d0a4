' Computes material requirements (BESOIN rows) for order headers (ET_GLOBAL) on a
' BackgroundWorker, while this form shows progress on three bars. It explodes each header's lines
' (LG_GLOBALE) through their components level by level. Calcul_Besoin_Systéme (one article on a
' per-user system header) and Calcul (a table of headers) fill the shared fields and start Bg.
' Bg_DoWork then runs Calculer for each header: it seeds root rows, blocks the header and calls
' the recursive Calcul_Besoin, whose rows go through Créer_Lg_Besoin and the formula resolvers
' before being saved. Option Compare Text makes every = and <> string comparison here
' case-insensitive.
Option Compare Text
Imports Polymorphe.SQL
Imports PolyData
Imports PolymorpheRévolution
Imports Planning
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports System.ComponentModel
''' <summary>
''' The entry points set the fields below on the UI thread and then start Bg, so only one
''' calculation can run at a time; RunWorkerAsync raises an InvalidOperationException while the
''' worker is busy.
''' </summary>
Public Class C_Besoin_Graphique
    ''' <summary>
    ''' Set once when a run starts, not per header, so the duration shown after each header counts
    ''' from the start of the whole run.
    ''' </summary>
    Friend Start As Date
    ''' <summary>
    ''' _Quest and _Qte are kept from Calcul_Besoin_Systéme for Bg_RunWorkerCompleted, which may
    ''' divide the system results by _Qte.
    ''' </summary>
    Private _Quest As Boolean
    Private _Qte As Integer
    Private _Pold As PolyData.PolyData
    ''' <summary>
    ''' Header being computed: Bg_DoWork sets it before each Calculer call, and every query of that
    ''' call filters on it.
    ''' </summary>
    Private _Et_Global As Guid
    ''' <summary>
    ''' True rebuilds the root rows of every unblocked line; False rebuilds only lines flagged
    ''' A_CALCULER. Both entry points set it to True.
    ''' </summary>
    Private _Forcer As Boolean
    ''' <summary>
    ''' Copied into the SOLDE column of each created row; only system runs set it to True.
    ''' </summary>
    Private _Solde_Besoin As Boolean
    ''' <summary>
    ''' When True, every created row is flagged A_CALCULER, so the explosion also continues below
    ''' broken links and below article types that do not allow a nomenclature.
    ''' </summary>
    Private _Voir_Rupture_Lien As Boolean
    ''' <summary>
    ''' System mode: no net requirement question, no unit rounding, one Calcul_Besoin call over the
    ''' whole header, and a depth limit taken from _Niveau.
    ''' </summary>
    Private _Système As Boolean
    ''' <summary>
    ''' Start level of normal runs (reset to 0 per header) and, in system mode, the level at which
    ''' Calcul_Besoin stops. The default -1 is never reached because levels count up from 0, so the
    ''' explosion goes on until a level returns no rows.
    ''' </summary>
    Private _Niveau As Integer
    ''' <summary>
    ''' Configured variables of every line of the current header, renamed to CF_ form by
    ''' Constituer_Base. Résolution_Formule reads it, and adds the results of named functions to it.
    ''' </summary>
    Private Liste_Variables As Data.DataTable
    ''' <summary>
    ''' Configured variables of the source requirement row being exploded;
    ''' Constituer_Variable_Besoin reloads it for each source row.
    ''' </summary>
    Private Liste_Variables_Besoin As Data.DataTable
    ''' <summary>
    ''' Rounding rule (ARRONDI, TYPE_ARRONDI) of the stock unit of the component being created.
    ''' </summary>
    Private DtUnit As Data.DataTable
    ''' <summary>
    ''' Headers to process, one per row; only the ET_GLOBAL column is read.
    ''' </summary>
    Private _dt As Data.DataTable
    ''' <summary>
    ''' True from the start of a run until RunWorkerCompleted; FormClosing refuses to close the form
    ''' while it is set.
    ''' </summary>
    Private _En_cours As Boolean
    ''' <summary>
    ''' BESOIN table used to build and save new rows; Créer_Lg_Besoin adds each saved row to it.
    ''' </summary>
    Private Dt_Besoin As Data.DataTable
    ''' <summary>
    ''' Rows of the Sys_Création_Besoin view. Each level query fills this table, and its columns
    ''' decide which BESOIN columns a new row receives.
    ''' </summary>
    Private Dt_Req As Data.DataTable
    ''' <summary>
    ''' Names of BESOIN columns that also exist in Dt_Req, in BESOIN column order. Créer_Lg_Besoin
    ''' fills them in that order, which decides what a formula can already read from the new row.
    ''' </summary>
    Private LCh As ArrayList
    ''' <summary>
    ''' Whether BESOIN_NET deducts stock; asked for each header, always False in system mode.
    ''' </summary>
    Private Net As Boolean
    Private Calculate As Boolean
    Private _AfficheMsg As Boolean
    ''' <summary>
    ''' Formula text before #…# expansion, written to the debug log next to the expanded text.
    ''' </summary>
    Private FormuleBase As String
    ''' <summary>
    ''' True when the FORMULE table has rows; #…# references are expanded only then.
    ''' </summary>
    Private FormuleIsReady As Boolean
    ''' <summary>
    ''' When True, Résolution_Formule logs each formula, its expanded text and its result to
    ''' SYS_DEBUG_BESOIN.
    ''' </summary>
    Private DebugIsActivated As Boolean
    ''' <summary>
    ''' True limits a {CF_…} token to the variables of the line being exploded. False lets a
    ''' same-named variable of another line of the header, lowest LIGNE first, be used when the line
    ''' has none.
    ''' </summary>
    Private _SafetyVariable As Boolean = True
    ''' <summary>
    ''' Does the whole calculation off the UI thread and reports progress through
    ''' Bg_ProgressChanged.
    ''' </summary>
    Friend WithEvents Bg As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Opens the PolyData connection used by every query, picks a picture, prepares the worker and
    ''' reads the formula and debug flags. The two status arguments are not used here.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal StatusInformation As ToolStripStatusLabel, ByVal StatusProgression As ToolStripProgressBar)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _Pold = New PolyData.PolyData(ConnectionString)
        ' CInt rounds Rnd()*18, so the index runs from 0 to 18; the resource with that number as
        ' its name is shown. A missing resource is ignored and leaves the picture box as designed.
        Dim DInt As Short = CInt(Rnd() * 18)
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(C_Besoin_Graphique))
        Try
            PBox.Image = CType(Resources.GetObject(DInt.ToString), System.Drawing.Image)
        Catch
        End Try
        Bg = New System.ComponentModel.BackgroundWorker
        ' Cancellation is enabled, but DoWork never checks for it; progress reporting is needed
        ' for the three bars.
        Me.Bg.WorkerSupportsCancellation = True
        Me.Bg.WorkerReportsProgress = True
        ' Calcul_Besoin_Systéme reads these flags again at each call; Calcul keeps the values read
        ' here.
        TestCB()
    End Sub
    ''' <summary>
    ''' Requirement explosion of one article for a given quantity on a header reserved for the
    ''' current database user. It prepares that header, inserts one line, offers the configuration
    ''' dialog and starts the worker. Niveau limits the depth (see _Niveau).
    ''' </summary>
    Public Sub Calcul_Besoin_Systéme(ByVal Article As String, ByVal Quest As Boolean, Optional ByVal Qte As Integer = 1, Optional ByVal Niveau As Integer = -1)
        TestCB()
        ' An unknown article ends the call without any message.
        If _Pold.GetDataScalar("SELECT COUNT(*) FROM ARTICLE WHERE ARTICLE = '" & Replace(Article, "'", "''") & "'") = 0 Then Return
        _Système = True
        _Niveau = Niveau
        Dim dt As DataTable
        dt = _Pold.GetData("FLUX_TYPE", "FLUX_TYPE = 'Système'")
        ' The 'Système' flow type and tiers are created on first use, because the system header
        ' below refers to them.
        If dt.Rows.Count = 0 Then _Pold.ExecuteQuery("INSERT FLUX_TYPE(FLUX_TYPE,DESIGNATION,COMMENTAIRE,INFLUENCE_STOCK,CALCUL_BESOIN,LIEN_COMPTABLE) VALUES ('Système','Flux Système','Ce type de Flux est réservé pour le calcul des arborescences, et d''autres fonctionnalités système',0,1,0)")
        dt = _Pold.GetData("TIERS", "TYPE = 'Système' AND TIERS = 'Système'")
        If dt.Rows.Count = 0 Then _Pold.ExecuteQuery("INSERT TIERS(TYPE,TIERS) VALUES('Système','Système')")
        Dim Et_Global As Guid
        Dim Lg_Global As Guid
        ' Each database user has one system header, found by TYPE and CREATEUR, and it is reused
        ' from call to call.
        Et_Global = _Pold.GetDataScalar("SELECT ET_GLOBAL FROM ET_GLOBAL WHERE TYPE = 'Système' AND CREATEUR = USER_NAME()")
        ' When no header was found, one is created with a fresh GUID and BLOQUE=1. Calculer skips
        ' its blocked check for the Système type, so that flag does not stop the run.
        If Et_Global.ToString.StartsWith("00000000") Then
            Et_Global = Guid.NewGuid
            _Pold.ExecuteQuery("INSERT ET_GLOBAL (ET_GLOBAL,TYPE,TIERS,REF_INTERNE,DEVISE,CREATEUR, BLOQUE) SELECT '" & Et_Global.ToString & "','Système','Système',NEWID(),'EUR',USER_NAME(),1", LogMod:=True)
        End If
        ' The header's previous lines are deleted, so each run starts from the single line
        ' inserted below.
        _Pold.ExecuteQuery("DELETE LG_GLOBALE WHERE ET_GLOBAL = '" & Et_Global.ToString & "'")
        If Quest Then
            Try
                ' The quantity is asked only when the parameter allows it. Input that cannot be
                ' converted to an integer ends the call before anything is computed.
                If GlobalFunctions.LoadParameter(_Pold, "Calcul_Besoin_Question_Quantité", True) = True Then
                    Qte = InputBox("Calculer pour quelle quantité ?", "Séquoia Polymorphic'Révolution", 1)
                End If
            Catch
                Return
            End Try
        End If
        ' A quantity of 0 becomes 1, so the division in Bg_RunWorkerCompleted never divides by
        ' zero.
        If Qte = 0 Then Qte = 1
        Lg_Global = Guid.NewGuid
        _Pold.ExecuteQuery("INSERT LG_GLOBALE(ET_GLOBAL,LG_GLOBALE,ARTICLE) SELECT '" & Et_Global.ToString & "','" & Lg_Global.ToString & "','" & Replace(Article, "'", "''") & "'")
        ' The quantity goes into the per-unit columns of the line; Calculer's seeding query turns
        ' them into the root BESOIN row.
        _Pold.ExecuteQuery("UPDATE LG_GLOBALE SET BESOIN_BRUT_SP = " & Qte.ToString & ", NOMBRE_BRUT_SP = " & Qte.ToString & " WHERE LG_GLOBALE = '" & Lg_Global.ToString & "'")
        Dim Cfg As New Config(_Pold.ConnnectionString, Nothing)
        Cfg.Loaddata(Lg_Global)
        ' The configuration dialog appears only when the article has configurable rows. Any answer
        ' other than OK ends the call, leaving the inserted line in place.
        If Cfg.Dg.Rows.Count > 0 Then
            If Cfg.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return
        End If

        _Solde_Besoin = True
        _Forcer = True
        _Voir_Rupture_Lien = True
        ' One-row header table, so Bg_DoWork runs Calculer once.
        _dt = _Pold.GetDataQuery("SELECT ET_GLOBAL FROM ET_GLOBAL WHERE ET_GLOBAL = '" & Et_Global.ToString & "'")
        Start = Now
        _Quest = Quest
        _Qte = Qte
        _En_cours = True
        ' Runs Bg_DoWork on a pool thread; the form learns the end through Bg_RunWorkerCompleted.
        Bg.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Refreshes FormuleIsReady and DebugIsActivated from the database and the keyboard.
    ''' </summary>
    Private Sub TestCB()
        FormuleIsReady = _Pold.GetDataScalar("SELECT COUNT(*) FROM FORMULE") > 0
        ' Debug needs Shift held at the time of the call and a SYS_DEBUG_BESOIN query that returns
        ' a table.
        DebugIsActivated = My.Computer.Keyboard.ShiftKeyDown And (_Pold.GetDataQuery("SELECT COUNT(*) FROM SYS_DEBUG_BESOIN", , False, False, True) IsNot Nothing)
        ' Debug rows left by this database user are removed, so the log only holds the coming run.
        If DebugIsActivated Then _Pold.ExecuteQuery("DELETE SYS_DEBUG_BESOIN WHERE UTILISATEUR = USER_NAME()")
    End Sub
    ''' <summary>
    ''' Normal requirement explosion for every header in dt, without the per-unit step or the
    ''' rounding exemption of system runs.
    ''' </summary>
    Friend Sub Calcul(ByVal dt As DataTable)
        _dt = dt
        _En_cours = True
        Start = Now
        _Système = False
        _Solde_Besoin = False
        _Forcer = True
        _Voir_Rupture_Lien = False
        Bg.RunWorkerAsync()
    End Sub
    Private Sub Bg_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Bg.DoWork
        ' Calculations use a copy of the application culture with a dot decimal separator, so
        ' numbers turned into text inside formulas and SQL keep a dot. This culture only applies
        ' to the worker thread.
        Dim C As New System.Globalization.CultureInfo(My.Application.Culture.Name)
        C.NumberFormat.NumberDecimalSeparator = "."
        Thread.CurrentThread.CurrentCulture = C

        Dim i As Integer = 0
        Dim message As String
        For Each DrET As DataRow In _dt.Rows
            If Not _Système Then
                ' Label such as "<type> n° <reference> (2/5)" for the header about to be computed.
                message = _Pold.GetDataScalar("SELECT TYPE + ' n° ' + REF_INTERNE FROM ET_GLOBAL WHERE ET_GLOBAL = '" & DrET.Item("ET_GLOBAL").ToString & "'").ToString & " (" & (i + 1).ToString & "/" & _dt.Rows.Count.ToString & ")"
            Else
                message = "Calcul Arbo"
            End If
            ' The "1" prefix drives the overall bar. With 3 headers the values are 0, 33 and 67,
            ' since 200/3 rounds to 67 when converted to Integer.
            Bg.ReportProgress((i * 100) / _dt.Rows.Count, "1" & message)
            _Et_Global = CType(DrET.Item("ET_GLOBAL"), Guid)
            ' Normal runs restart each header at level 0; system runs keep the level limit given
            ' by the caller.
            If Not _Système Then _Niveau = 0
            Calculer()
            i += 1
        Next
        Bg.ReportProgress(100, "1")
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after every header is done. For system runs it may scale the results
    ''' down to one unit before closing the form.
    ''' </summary>
    Private Sub Bg_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Bg.RunWorkerCompleted
        If _Système Then
            ' The per-unit question only makes sense when the quantity was asked and differs from
            ' 1. Yes clears _Quest, which makes the division below run.
            If _Quest And _Qte <> 1 Then
                If GlobalFunctions.PolyMessage("Voir à l'unité", "Polymorphe 2.0", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then _Quest = False
            End If
            ' When the quantity was passed by the caller and not asked, the division always runs.
            ' Example: Qte 4 and BESOIN_BRUT 10 give 2.5, and the other quantity, time and cost
            ' columns are divided the same way.
            If Not _Quest Then
                Try
                    _Pold.ExecuteQuery("UPDATE BESOIN SET NOMBRE_BRUT=NOMBRE_BRUT/" & _Qte.ToString & " , NOMBRE_BRUT_SP=NOMBRE_BRUT_SP/" & _Qte.ToString & ", NOMBRE_NET=NOMBRE_NET/" & _Qte.ToString & ", NOMBRE_NET_SP=NOMBRE_NET_SP/" & _Qte.ToString & ", BESOIN_BRUT=BESOIN_BRUT/" & _Qte.ToString & ", BESOIN_BRUT_SP=BESOIN_BRUT_SP/" & _Qte.ToString & ", BESOIN_NET=BESOIN_NET/" & _Qte.ToString & ", BESOIN_NET_SP=BESOIN_NET_SP/" & _Qte.ToString & ", EN_FABRICATION=EN_FABRICATION/" & _Qte.ToString & ", EN_FABRICATION_SP=EN_FABRICATION_SP/" & _Qte.ToString & ", QUANTITE_COMMANDEE_CUMULEE=QUANTITE_COMMANDEE_CUMULEE/" & _Qte.ToString & ", TPS_REGLAGE=TPS_REGLAGE/" & _Qte.ToString & ", TPS_TRANSIT=TPS_TRANSIT/" & _Qte.ToString & ", TPS_EXECUTION=TPS_EXECUTION/" & _Qte.ToString & ", PRV_MO=PRV_MO/" & _Qte.ToString & ", PRV_MAT=PRV_MAT/" & _Qte.ToString & ", PRV_MAT_SP=PRV_MAT_SP/" & _Qte.ToString & ", PRV=PRV/" & _Qte.ToString & ", PRV_SP=PRV_SP/" & _Qte.ToString & ", PV_ESTIME=PV_ESTIME/" & _Qte.ToString & ", PRV_SIMULATION=PRV_SIMULATION/" & _Qte.ToString & ", PV_SIMULATION_ESTIME=PV_SIMULATION_ESTIME/" & _Qte.ToString & " WHERE ET_GLOBAL ='" & _Et_Global.ToString & "'")
                Catch ex As Exception
                    ' If the first update fails, it is repeated without TPS_EXECUTION.
                    _Pold.ExecuteQuery("UPDATE BESOIN SET NOMBRE_BRUT=NOMBRE_BRUT/" & _Qte.ToString & " , NOMBRE_BRUT_SP=NOMBRE_BRUT_SP/" & _Qte.ToString & ", NOMBRE_NET=NOMBRE_NET/" & _Qte.ToString & ", NOMBRE_NET_SP=NOMBRE_NET_SP/" & _Qte.ToString & ", BESOIN_BRUT=BESOIN_BRUT/" & _Qte.ToString & ", BESOIN_BRUT_SP=BESOIN_BRUT_SP/" & _Qte.ToString & ", BESOIN_NET=BESOIN_NET/" & _Qte.ToString & ", BESOIN_NET_SP=BESOIN_NET_SP/" & _Qte.ToString & ", EN_FABRICATION=EN_FABRICATION/" & _Qte.ToString & ", EN_FABRICATION_SP=EN_FABRICATION_SP/" & _Qte.ToString & ", QUANTITE_COMMANDEE_CUMULEE=QUANTITE_COMMANDEE_CUMULEE/" & _Qte.ToString & ", TPS_REGLAGE=TPS_REGLAGE/" & _Qte.ToString & ", TPS_TRANSIT=TPS_TRANSIT/" & _Qte.ToString & ", PRV_MO=PRV_MO/" & _Qte.ToString & ", PRV_MAT=PRV_MAT/" & _Qte.ToString & ", PRV_MAT_SP=PRV_MAT_SP/" & _Qte.ToString & ", PRV=PRV/" & _Qte.ToString & ", PRV_SP=PRV_SP/" & _Qte.ToString & ", PV_ESTIME=PV_ESTIME/" & _Qte.ToString & ", PRV_SIMULATION=PRV_SIMULATION/" & _Qte.ToString & ", PV_SIMULATION_ESTIME=PV_SIMULATION_ESTIME/" & _Qte.ToString & " WHERE ET_GLOBAL ='" & _Et_Global.ToString & "'")
                End Try
            End If
        End If
        ' _En_cours is cleared before Close, otherwise FormClosing would cancel the close.
        _En_cours = False
        Close()
    End Sub
    Private Sub C_Besoin_Graphique_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyClass.FormClosing
        ' Refuses to close the form while a calculation runs.
        e.Cancel = _En_cours
    End Sub
    ''' <summary>
    ''' Computes one header (_Et_Global). It seeds the root rows, blocks the header, explodes each
    ''' line level by level, runs the post-calculation procedure and unblocks the header. Any
    ''' exception is shown in a message box and also unblocks the header.
    ''' </summary>
    Private Sub Calculer()
        Try
            Calculate = True
            ' Read again for each header, so a parameter change applies to the next header of the
            ' same run.
            _SafetyVariable = _Pold.GetParameter("Calcul_Besoin_Cloisonner_Variable", "True")

            If _Système Then
                Net = False
            Else
                ' The net requirement is asked for each header, and only when the parameter
                ' enables it.
                Net = GlobalFunctions.LoadParameter(_Pold, "Calcul_de_besoin_Net", False)
                If Net Then
                    If GlobalFunctions.PolyMessage("Calculer le besoin Net ?", "Polymorphe 2.0", Windows.Forms.MessageBoxButtons.YesNo, Windows.Forms.MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Net = False
                End If
            End If
            ' Headers blocked by another calculation or by hand are refused. System headers are
            ' exempt because they are created with BLOQUE=1.
            If _Pold.GetDataScalar("SELECT ISNULL(BLOQUE,0) FROM ET_GLOBAL WHERE ET_GLOBAL='" & _Et_Global.ToString & "' AND TYPE <> 'Système'") Then
                GlobalFunctions.PolyMessage("Calcul Impossible, En-tête en cours d'utilisation ou bloquée", "Polymorphe 2.0", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)
                Return
            End If
            Bg.ReportProgress(0, "2Initialisation du Calcul des besoins " & Now.ToString("HH:mm"))

            Bg.ReportProgress(0, "3Exécution de la Procédure stockée Pre_CalculBesoin")
            ' Pre_CalculBesoin runs before any row is deleted or inserted.
            _Pold.ExecuteQuery("EXEC Pre_CalculBesoin '" & _Et_Global.ToString & "'")
            If _Forcer Then
                ' Seeds one root row per unblocked line (COMPOSANT = ARTICLE, CLE '000',
                ' A_CALCULER 1). BESOIN_BRUT = BESOIN_BRUT_SP × COEFF_PERTE (0 or null counts as
                ' 1) + QUANTITE_SUPPLEMENTAIRE_PERTE; for example 10 × 1.05 + 2 = 12.5.
                _Pold.ExecuteQuery("DELETE B FROM BESOIN B INNER JOIN LG_GLOBALE L ON B.LG_GLOBALE = L.LG_GLOBALE WHERE B.ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(L.BLOQUE,0)=0")
                _Pold.ExecuteQuery("INSERT BESOIN(ET_GLOBAL,LG_GLOBALE,ARTICLE,COMPOSANT,NOMBRE_BRUT_SP,LONGUEUR,LARGEUR,EPAISSEUR,BESOIN_BRUT_SP,BESOIN_BRUT,CLE,A_CALCULER,ARTICLE_CONFIGURABLE) SELECT L.ET_GLOBAL,L.LG_GLOBALE,L.ARTICLE,L.ARTICLE,L.NOMBRE_BRUT_SP,ISNULL(L.LONGUEUR,0),ISNULL(L.LARGEUR,0),ISNULL(L.EPAISSEUR,0),L.BESOIN_BRUT_SP,L.BESOIN_BRUT_SP*CASE WHEN ISNULL(A.COEFF_PERTE,0)=0 THEN 1 ELSE ISNULL(A.COEFF_PERTE,0) END+ISNULL(A.QUANTITE_SUPPLEMENTAIRE_PERTE,0),'000',1,L.ARTICLE FROM LG_GLOBALE L INNER JOIN ARTICLE A ON L.ARTICLE=A.ARTICLE WHERE L.ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(L.BLOQUE,0)=0", LogMod:=True)
            Else
                ' Without forcing, only lines flagged A_CALCULER are rebuilt; the other lines keep
                ' their existing BESOIN rows.
                _Pold.ExecuteQuery("DELETE B FROM BESOIN B INNER JOIN LG_GLOBALE L ON B.LG_GLOBALE = L.LG_GLOBALE WHERE B.ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(L.BLOQUE,0)=0 AND ISNULL(L.A_CALCULER,0)=1")
                _Pold.ExecuteQuery("INSERT BESOIN(ET_GLOBAL,LG_GLOBALE,ARTICLE,COMPOSANT,NOMBRE_BRUT_SP,LONGUEUR,LARGEUR,EPAISSEUR,BESOIN_BRUT_SP,BESOIN_BRUT,CLE,A_CALCULER,ARTICLE_CONFIGURABLE) SELECT L.ET_GLOBAL,L.LG_GLOBALE,L.ARTICLE,L.ARTICLE,L.NOMBRE_BRUT_SP,ISNULL(L.LONGUEUR,0),ISNULL(L.LARGEUR,0),ISNULL(L.EPAISSEUR,0),L.BESOIN_BRUT_SP,L.BESOIN_BRUT_SP*CASE WHEN ISNULL(A.COEFF_PERTE,0)=0 THEN 1 ELSE ISNULL(A.COEFF_PERTE,0) END+ISNULL(A.QUANTITE_SUPPLEMENTAIRE_PERTE,0),'000',1,L.ARTICLE FROM LG_GLOBALE L INNER JOIN ARTICLE A ON L.ARTICLE=A.ARTICLE WHERE L.ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(L.BLOQUE,0)=0 AND ISNULL(L.A_CALCULER,0)=1", LogMod:=True)
            End If
            ' Bloque l'en-tête
            _Pold.ExecuteQuery("UPDATE ET_GLOBAL SET BLOQUE=1 WHERE ET_GLOBAL='" & _Et_Global.ToString & "'")

            ' Errors from the previous run of this header are cleared, so SYS_ERREUR_BESOIN only
            ' holds this run's errors.
            _Pold.ExecuteQuery("DELETE SYS_ERREUR_BESOIN WHERE ET_GLOBAL = '" & _Et_Global.ToString & "'")
            If Dt_Req IsNot Nothing Then Dt_Req.Rows.Clear()
            ' Dt_Req is emptied and refilled, so Constituer_Base sees the view's current columns.
            Dt_Req = _Pold.GetDataQuery("SELECT * FROM SYS_Création_Besoin", , , True, , Dt_Req)
            ' Dans ce cas on préfère ne pas initialiser la table des besoins pour garder la sécurité des variables par ligne 
            ' (celles qui ont été affectées par modification dynamique dans la fenêtre des variables)
            Constituer_Base()
            If _Système Then
                _AfficheMsg = True
                ' A system run explodes every line of the header in one call starting at level 0.
                Calcul_Besoin("WHERE ET_GLOBAL = '" & _Et_Global.ToString & "'", 0, _Solde_Besoin, _Voir_Rupture_Lien)
            Else
                _AfficheMsg = False
                Dim Dt As DataTable
                ' Blocked lines are skipped; each remaining line is exploded separately from level
                ' 0.
                Dt = _Pold.GetDataQuery("SELECT LG_GLOBALE, ARTICLE FROM LG_GLOBALE WHERE ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(BLOQUE,0) = 0")
                Dim i As Integer = 1
                For Each Dr As DataRow In Dt.Rows
                    Bg.ReportProgress(CDec(i / Dt.Rows.Count) * 100, "2Calcul des Besoins sur Article " + Dr.Item("ARTICLE") + " (" + i.ToString + "/" + Dt.Rows.Count.ToString + ")")
                    Calcul_Besoin("WHERE LG_GLOBALE = '" & Dr.Item(0).ToString & "'", _Niveau, _Solde_Besoin, _Voir_Rupture_Lien)
                    i += 1
                Next
            End If
            Bg.ReportProgress(100, "2Finalisation du calcul des besoins")
            Bg.ReportProgress(0, "3Exécution de la procédure stockée Post_CalculBesoin (Délais, Prix de Revient, ...)")
            ' Post_CalculBesoin computes lead times and cost prices from the rows just saved, so
            ' it must run after the explosion.
            _Pold.ExecuteQuery("EXEC Post_CalculBesoin '" & _Et_Global.ToString & "'")
            Bg.ReportProgress(50, "3Déblocage de l'en-tête")
            ' Unblocks the header and records who ran the calculation and when.
            _Pold.ExecuteQuery("UPDATE ET_GLOBAL SET BLOQUE=0, BESOIN_CALCULE_PAR = USER_NAME(), DATE_CALCUL_BESOIN = GETDATE() WHERE ET_GLOBAL='" & _Et_Global.ToString & "'")
            Dim SecTotal As Integer = DateDiff(DateInterval.Second, Start, Now)
            ' Example: 125 seconds shows "2 Min. 5 Sec.".
            Bg.ReportProgress(100, "2Calcul des besoins terminé -Début : " & Start.ToString("HH:mm") & "-Fin : " & Now.ToString("HH:mm") & "-Durée : " & Math.Floor(CDec(SecTotal / 60)).ToString & " Min. " & CInt(SecTotal - (Math.Floor(CDec(SecTotal / 60)) * 60)).ToString & " Sec.")
        Catch ex As Exception
            ' The message appears once per failed header; the run then continues with the next
            ' header.
            GlobalFunctions.PolyMessage(ex.Message, "Polymorphe 2.0", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)
            ' The header blocked for this calculation is released, or every later calculation on
            ' it would be refused.
            _Pold.GetDataQuery("UPDATE ET_GLOBAL SET BLOQUE=0 WHERE ET_GLOBAL=@p0", , , , , , {_Et_Global})
        End Try
        ' Reached after the early return for a blocked header as well.
        Calculate = False
    End Sub
    ''' <summary>
    ''' Loads the BESOIN table, the list of columns to fill (LCh) and the header's configured
    ''' variables. Dt_Req must already be loaded, because LCh is built from its columns.
    ''' </summary>
    Private Sub Constituer_Base()
        Dt_Besoin = _Pold.GetDataQuery("SELECT * FROM BESOIN", "BESOIN", , True)
        LCh = New ArrayList
        Dim Ch As Integer
        ' LCh keeps the BESOIN column order, so a formula on a column can use the new row's values
        ' for columns placed earlier.
        For Ch = 0 To Dt_Besoin.Columns.Count - 1
            If Dt_Req.Columns.Contains(Dt_Besoin.Columns.Item(Ch).ColumnName) Then LCh.Add(Dt_Besoin.Columns.Item(Ch).ColumnName)
        Next
        ' Variables marked NON_VISIBLE are left out. If that query fails, it is run again without
        ' the filter.
        Try
            Liste_Variables = _Pold.GetDataQuery("SELECT L.ET_GLOBAL, L.LIGNE, C.LG_GLOBALE, C.VARIABLE VARIABLE,C.VALEUR FROM LG_GLOBALE_CONFIGURE C INNER JOIN LG_GLOBALE L ON C.LG_GLOBALE = L.LG_GLOBALE WHERE L.ET_GLOBAL = '" & _Et_Global.ToString & "' AND ISNULL(C.NON_VISIBLE,0) = 0", , , , True)
        Catch
            Liste_Variables = _Pold.GetDataQuery("SELECT L.ET_GLOBAL, L.LIGNE, C.LG_GLOBALE, C.VARIABLE VARIABLE,C.VALEUR FROM LG_GLOBALE_CONFIGURE C INNER JOIN LG_GLOBALE L ON C.LG_GLOBALE = L.LG_GLOBALE WHERE L.ET_GLOBAL = '" & _Et_Global.ToString & "'", , , , True)
        End Try
        If Liste_Variables IsNot Nothing Then
            Dim Vr As String
            For Each Dr As DataRow In Liste_Variables.Rows
                Vr = CType(Dr.Item("VARIABLE"), String)
                ' Only the part after the last backslash is kept, then it is upper-cased and
                ' prefixed; for example "Dim\Longueur" becomes "CF_LONGUEUR". A backslash at
                ' position 0 alone is kept as is.
                If Vr.LastIndexOf("\") > 0 Then Vr = Vr.Substring(Vr.LastIndexOf("\") + 1)
                Vr = "CF_" & Vr.ToUpper
                Dr.Item("VARIABLE") = Vr
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the configured variables of one requirement row and gives their names the same CF_
    ''' form as Constituer_Base. Errors are ignored, and Liste_Variables_Besoin then keeps its
    ''' previous content.
    ''' </summary>
    Private Sub Constituer_Variable_Besoin(ByVal Besoin As Guid)
        Try
            Liste_Variables_Besoin = _Pold.GetDataQuery("SELECT C.BESOIN, C.VARIABLE,C.VALEUR FROM BESOIN_CONFIGURE C WHERE C.BESOIN = '" & Besoin.ToString & "'", , False, , True)
            Dim Vr As String
            If Liste_Variables_Besoin IsNot Nothing Then
                For Each Dr As DataRow In Liste_Variables_Besoin.Rows
                    Vr = CType(Dr.Item("VARIABLE"), String)
                    If Vr.LastIndexOf("\") > 0 Then Vr = Vr.Substring(Vr.LastIndexOf("\") + 1)
                    Vr = "CF_" & Vr.ToUpper
                    Dr.Item("VARIABLE") = Vr
                Next
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Explodes one level: each Sys_Création_Besoin row whose PARENT_NIVEAU equals Niveau produces
    ''' one child BESOIN row. The method then calls itself for the next level until a level returns
    ''' no rows.
    ''' </summary>
    Public Sub Calcul_Besoin(ByVal Ch_Where As String, ByVal Niveau As Integer, ByVal Solde_Besoin As Boolean, ByVal Voir_Rupture_Lien As Boolean)
        ' In system mode the explosion stops at the requested level; with _Niveau 2, the rows of
        ' levels 0 and 1 are exploded, giving children down to level 2.
        If _Système And (Niveau = _Niveau) Then Exit Sub
        ' Dt_Req and Dt_Besoin are loaded here when the method is called before Calculer has
        ' prepared them.
        If Dt_Req Is Nothing Then Dt_Req = _Pold.GetDataQuery("SELECT * FROM SYS_Création_Besoin", , , True)
        If Dt_Besoin Is Nothing Then Constituer_Base()
        ' The filter may be given with or without WHERE; the level condition is appended with AND.
        If Ch_Where.ToUpper.IndexOf("WHERE") < 0 Then Ch_Where = "WHERE " & Ch_Where
        If Dt_Req IsNot Nothing Then Dt_Req.Rows.Clear()
        ' Rows are ordered by line, parent key and sub-order, which sets the order in which
        ' children are created and saved.
        Dim dt As Data.DataTable = _Pold.GetDataQuery("SELECT * FROM Sys_Création_Besoin " & Ch_Where & " AND PARENT_NIVEAU = " & Niveau.ToString & " ORDER BY LG_GLOBALE,PARENT_CLE,SOUS_ORDRE", , , , True, Dt_Req)
        If dt Is Nothing Then Exit Sub
        Dim Flag As Boolean = False
        Dim OldCle As String = ""
        Dim OldLg_Globale As String = ""
        Dim i As Integer
        For i = 0 To dt.Rows.Count - 1
            If Bg IsNot Nothing Then Bg.ReportProgress((((i + 1) * 100) / dt.Rows.Count), "3Niveau : " + Niveau.ToString + ", Article : " + dt.Rows(i).Item("ARTICLE") + ", Composant : " + dt.Rows(i).Item("COMPOSANT").ToString.Replace(vbNewLine, " "))
            If (OldCle <> GlobalFunctions.Isnull(dt.Rows(i).Item("PARENT_CLE"), "")) Or (OldLg_Globale <> dt.Rows(i).Item("LG_GLOBALE").ToString) Then
                OldCle = GlobalFunctions.Isnull(dt.Rows(i).Item("PARENT_CLE"), "")
                OldLg_Globale = dt.Rows(i).Item("LG_GLOBALE").ToString
            End If
            ' Loads the source row's variables before its child is built, because formulas in
            ' Créer_Lg_Besoin read them.
            Constituer_Variable_Besoin(dt.Rows(i).Item("BESOIN"))
            Créer_Lg_Besoin(dt.Rows(i), Solde_Besoin, Voir_Rupture_Lien)
            Flag = True
            ' The source row is marked done, so it is not exploded again.
            _Pold.ExecuteQuery("UPDATE BESOIN SET A_CALCULER = 0 WHERE BESOIN = '" & dt.Rows(i).Item("BESOIN").ToString & "'")
        Next
        Bg.ReportProgress(100, "3")
        ' Recursion depth equals the deepest component level of the header.
        If Flag Then Calcul_Besoin(Ch_Where, Niveau + 1, Solde_Besoin, Voir_Rupture_Lien)
    End Sub

    ''' <summary>
    ''' Builds and saves the child BESOIN row of one Sys_Création_Besoin row, a parent requirement
    ''' joined with one component. Each LCh column is resolved from formulas and the parent's
    ''' values. Quantities are then multiplied by the parent's, net requirement and rounding are
    ''' applied, and the row is saved when it has a component or a non-zero gross requirement.
    ''' </summary>
    Private Sub Créer_Lg_Besoin(ByVal OriginDr As Data.DataRow, ByVal Solde_Besoin As Boolean, ByVal Voir_Rupture_Lien As Boolean)
        Dim dr As Data.DataRow
        dr = Dt_Besoin.NewRow
        Dim Ch As Integer
        Dim Fld As String
        Dim Formule As Object
        For Ch = 0 To LCh.Count - 1
            Fld = CStr(LCh.Item(Ch))
            ' Identity columns are copied as they are; BESOIN is replaced by a new GUID further
            ' down, after the parent's value has been used in formulas.
            If (Fld = "ARTICLE") Or (Fld = "BESOIN") Or (Fld = "ET_GLOBAL") Or (Fld = "LG_GLOBALE") Then
                dr.Item(Fld) = OriginDr.Item(Fld)
            Else
                Dim Variables As Data.DataTable
                ' The nomenclature's variable updates are re-read and applied for each column, so
                ' a variable changed here is visible to the formulas of the following columns.
                Variables = _Pold.GetDataQuery("SELECT * FROM NOMENCLATURE_MAJ_VARIABLE WHERE ID_NOMENCLATURE = '" & OriginDr.Item("NOMENCLATURE").ToString & "'", "NOMENCLATURE_MAJ_VARIABLE", False, , True)
                If Variables IsNot Nothing And Liste_Variables IsNot Nothing Then
                    For Each drX As Data.DataRow In Variables.Rows
                        If Not IsDBNull(drX.Item("FORMULE")) And Not IsDBNull(drX.Item("VARIABLE")) Then
                            Dim RowVariables As DataRow()
                            ' The first matching configured variable by LIGNE is updated. When
                            ' none exists, RowVariables(0) raises an exception and the caught
                            ' error skips the update.
                            RowVariables = Liste_Variables.Select("VARIABLE = 'CF_" & drX.Item("VARIABLE").ToString.Replace("'", "''") & "'", "LIGNE")
                            Formule = drX.Item("FORMULE")
                            ' Numeric text is stored as is. Other text has #…# references expanded
                            ' first. Text with {…} tokens, or any text going to a numeric column,
                            ' is evaluated by Résolution_Formule; other text is stored literally.
                            ' The type tested is that of the column being filled, not of the
                            ' variable.
                            If Formule.GetType.ToString = "System.String" Then
                                If IsNumeric(Formule) Then
                                    Try
                                        RowVariables(0).Item("VALEUR") = Formule
                                    Catch
                                    End Try
                                Else
                                    FormuleBase = CStr(Formule)
                                    If CType(Formule, String).IndexOf("#") >= 0 And FormuleIsReady Then ChangeFormule(Formule) ' Remplacement des formule
                                    If CType(Formule, String).IndexOf("{") >= 0 Then
                                        Select Case dr.Table.Columns(Fld).DataType.ToString
                                            Case "System.Int16", "System.Int32", "System.Int64", "System.Single", "System.Double", "System.Uint16", "System.Uint32", "System.Uint64", "System.Decimal"
                                                Try
                                                    RowVariables(0).Item("VALEUR") = Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName)
                                                Catch
                                                End Try
                                            Case Else
                                                Try
                                                    ' On a failed evaluation, which gives no value, the
                                                    ' formula text itself is kept.
                                                    RowVariables(0).Item("VALEUR") = GlobalFunctions.Isnull(Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName), Formule)
                                                Catch
                                                End Try
                                        End Select
                                    Else
                                        Select Case dr.Table.Columns(Fld).DataType.ToString
                                            Case "System.Int16", "System.Int32", "System.Int64", "System.Single", "System.Double", "System.Uint16", "System.Uint32", "System.Uint64", "System.Decimal"
                                                Try
                                                    RowVariables(0).Item("VALEUR") = Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName)
                                                Catch
                                                End Try
                                            Case Else
                                                Try
                                                    RowVariables(0).Item("VALEUR") = Formule
                                                Catch
                                                End Try
                                        End Select
                                    End If
                                End If
                            Else
                                Try
                                    RowVariables(0).Item("VALEUR") = Formule
                                Catch
                                End Try
                            End If
                        End If
                    Next
                End If
                ' The parent row's own value for this column goes into the new row under the same
                ' rules; a null value leaves the column unset.
                If Not IsDBNull(OriginDr.Item(Fld)) Then
                    Formule = OriginDr.Item(Fld)
                    If Formule.GetType.ToString = "System.String" Then
                        If IsNumeric(Formule) Then
                            Try
                                dr.Item(Fld) = Formule
                            Catch
                            End Try
                        Else
                            FormuleBase = CStr(Formule)
                            If CType(Formule, String).IndexOf("#") >= 0 And FormuleIsReady Then ChangeFormule(Formule) ' Remplacement des formule
                            If CType(Formule, String).IndexOf("{") >= 0 Then
                                Select Case dr.Table.Columns(Fld).DataType.ToString
                                    Case "System.Int16", "System.Int32", "System.Int64", "System.Single", "System.Double", "System.Uint16", "System.Uint32", "System.Uint64", "System.Decimal"
                                        Try
                                            dr.Item(Fld) = Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName)
                                        Catch
                                        End Try
                                    Case Else
                                        Try
                                            ' Same fallback as for variables: when evaluation
                                            ' gives no value, the formula text is stored.
                                            dr.Item(Fld) = GlobalFunctions.Isnull(Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName), Formule)
                                        Catch
                                        End Try
                                End Select
                            Else
                                Select Case dr.Table.Columns(Fld).DataType.ToString
                                    Case "System.Int16", "System.Int32", "System.Int64", "System.Single", "System.Double", "System.Uint16", "System.Uint32", "System.Uint64", "System.Decimal"
                                        Try
                                            dr.Item(Fld) = Résolution_Formule(CType(Formule, String), OriginDr, dr, dr.Table.Columns(Fld).ColumnName)
                                        Catch
                                        End Try
                                    Case Else
                                        Try
                                            dr.Item(Fld) = Formule
                                        Catch
                                        End Try
                                End Select
                            End If
                        End If
                    Else
                        Try
                            dr.Item(Fld) = Formule
                        Catch
                        End Try
                    End If
                End If
                ' An empty component ends the filling; the remaining columns stay unset.
                If Fld = "COMPOSANT" And GlobalFunctions.Isnull(dr.Item(Fld).ToString, "") = "" Then
                    Exit For
                End If
            End If
        Next
        Dim QteComplément As Decimal
        ' The extra loss quantity is taken only when the view has that column.
        If OriginDr.Table.Columns.Contains("QUANTITE_SUPPLEMENTAIRE_PERTE") Then QteComplément = OriginDr.Item("QUANTITE_SUPPLEMENTAIRE_PERTE") Else QteComplément = 0
        If Not IsDBNull(dr.Item("COMPOSANT")) Then
            If OriginDr.Table.Columns.Contains("COEFF_PERTE") Then
                ' A parent COEFF_PERTE of 0, 1 or null gives way to the component article's
                ' coefficient (1 when missing); any other value is kept.
                If GlobalFunctions.Isnull(OriginDr.Item("COEFF_PERTE"), 0) = 0 Or GlobalFunctions.Isnull(OriginDr.Item("COEFF_PERTE"), 0) = 1 Then
                    dr.Item("COEFF_PERTE") = GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT COEFF_PERTE FROM ARTICLE WHERE ARTICLE = '" + dr("COMPOSANT").replace("'", "''") + "'"), 1)
                Else
                    dr.Item("COEFF_PERTE") = OriginDr.Item("COEFF_PERTE")
                End If
            Else
                dr.Item("COEFF_PERTE") = GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT COEFF_PERTE FROM ARTICLE WHERE ARTICLE = '" + dr("COMPOSANT").replace("'", "''") + "'"), 1)
            End If
        End If
        ' A zero coefficient is treated as 1, so it cannot cancel the requirement.
        If GlobalFunctions.Isnull(dr.Item("COEFF_PERTE"), 0) = 0 Then dr.Item("COEFF_PERTE") = 1
        ' Without a unit requirement, no extra loss quantity is added.
        If GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0) = 0 Then QteComplément = 0
        ' Gross requirement = parent gross × coefficient × unit quantity + extra loss. Example:
        ' 12.5 × 1.1 × 2 + 3 = 30.5. BESOIN_BRUT_SP still holds the unit quantity here; it becomes
        ' cumulative further down.
        dr.Item("BESOIN_BRUT") = OriginDr.Item("PARENT_BESOIN_BRUT") * dr.Item("COEFF_PERTE") * GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0) + QteComplément
        dr.Item("NOMBRE_BRUT") = OriginDr.Item("PARENT_NOMBRE_BRUT") * dr.Item("COEFF_PERTE") * GlobalFunctions.Isnull(dr.Item("NOMBRE_BRUT_SP"), 0)

        ' Cumulative ordered quantity = unit quantity × the parent's cumulative quantity.
        dr.Item("QUANTITE_COMMANDEE_CUMULEE") = GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0) * GlobalFunctions.Isnull(OriginDr.Item("PARENT_QUANTITE_COMMANDEE_CUMULEE"), 0)
        If Net Then
            ' A net value already set by a formula or copied from the parent is kept.
            If IsDBNull(dr.Item("BESOIN_NET")) Then
                Dim Stock_Net As Decimal
                ' For a broken link or an article type with INFLUENCE_STOCK -1, no stock is
                ' deducted: net = parent net × coefficient × unit quantity.
                If GlobalFunctions.Isnull(OriginDr.Item("RUPTURE_LIEN"), False) Or GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT T.INFLUENCE_STOCK FROM ARTICLE_TYPE T INNER JOIN ARTICLE A ON T.ARTICLE_TYPE=A.TYPE WHERE A.ARTICLE='" & dr("COMPOSANT").ToString.Replace("'", "''") & "'", True), 0) = -1 Then
                    Stock_Net = OriginDr.Item("PARENT_BESOIN_NET") * dr.Item("COEFF_PERTE") * GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0)
                Else
                    ' Available stock = STOCK plus the summed BESOIN from GESTION_STOCKS, with
                    ' negatives counted as 0. Example: parent net 10, coefficient 1, unit 3 and
                    ' stock 12 give 30 − 12 = 18. A result below 0 becomes 0.
                    Stock_Net = CDec(GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT ISNULL(STOCK,0)+SUM(ISNULL(BESOIN,0)) FROM GESTION_STOCKS WHERE ARTICLE='" & dr("COMPOSANT").ToString.Replace("'", "''") & "' GROUP BY STOCK", True), 0))
                    If Stock_Net < 0 Then Stock_Net = 0
                    Stock_Net = OriginDr.Item("PARENT_BESOIN_NET") * dr.Item("COEFF_PERTE") * GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0) - Stock_Net
                End If
                If Stock_Net < 0 Then Stock_Net = 0
                dr.Item("BESOIN_NET") = Stock_Net
            End If
        Else
            ' Without net calculation, the net requirement equals the gross one.
            dr.Item("BESOIN_NET") = dr.Item("BESOIN_BRUT")
        End If
        ' The per-unit columns become cumulative from the root: unit × the parent's cumulative
        ' value, for example 2 × 5 = 10.
        dr.Item("BESOIN_BRUT_SP") = GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT_SP"), 0) * OriginDr.Item("PARENT_BESOIN_BRUT_SP")
        dr.Item("NOMBRE_BRUT_SP") = GlobalFunctions.Isnull(dr.Item("NOMBRE_BRUT_SP"), 0) * OriginDr.Item("PARENT_NOMBRE_BRUT_SP")
        If GlobalFunctions.Isnull(OriginDr.Item("CATALOGUE_TEMPS"), "") <> "" Then
            If OriginDr.Table.Columns.Contains("TPS_CONVERSION") And dr.Table.Columns.Contains("TPS_EXECUTION") Then
                ' For components timed from a catalogue, the execution time is first divided by
                ' TPS_CONVERSION, unless that is zero; 60 with a conversion of 60 gives 1.
                If GlobalFunctions.Isnull(OriginDr.Item("TPS_CONVERSION"), 0) <> 0 Then
                    dr.Item("TPS_EXECUTION") = GlobalFunctions.Isnull(dr.Item("TPS_EXECUTION"), 0) / OriginDr.Item("TPS_CONVERSION")
                End If
            Else
            End If
        End If
        If dr.Table.Columns.Contains("TPS_EXECUTION") Then
            ' Execution time is then multiplied by the parent's cumulative quantity, for example 1
            ' × 4 = 4.
            dr.Item("TPS_EXECUTION") = GlobalFunctions.Isnull(dr.Item("TPS_EXECUTION"), 0) * OriginDr.Item("PARENT_BESOIN_BRUT_SP")
        End If
        If Not _Système Then
            If DtUnit IsNot Nothing Then DtUnit.Rows.Clear()
            ' Non-system runs round the quantities to the stock unit's decimals (6 when ARRONDI is
            ' null). TYPE_ARRONDI -1 rounds down, 0 to nearest and 1 up; any other value leaves
            ' the values unrounded.
            DtUnit = _Pold.GetDataQuery("SELECT U.ARRONDI,U.TYPE_ARRONDI FROM UNITE U INNER JOIN ARTICLE A ON U.UNITE=A.UNITE_STOCK WHERE A.ARTICLE='" & dr("COMPOSANT").ToString.Replace("'", "''") & "'", , , , , Nothing)
            If DtUnit IsNot Nothing Then
                If DtUnit.Rows.Count > 0 Then
                    Dim Arrondi As Integer = GlobalFunctions.Isnull(DtUnit.Rows(0).Item("ARRONDI"), 6)
                    Select Case CInt(GlobalFunctions.Isnull(DtUnit.Rows(0).Item("TYPE_ARRONDI"), 0))
                        Case -1
                            dr.Item("BESOIN_BRUT") = Math.Floor(dr.Item("BESOIN_BRUT") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_BRUT_SP") = Math.Floor(dr.Item("BESOIN_BRUT_SP") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET") = Math.Floor(GlobalFunctions.Isnull(dr.Item("BESOIN_NET"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET_SP") = Math.Floor(GlobalFunctions.Isnull(dr.Item("BESOIN_NET_SP"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                        Case 0
                            ' Math.Round uses banker's rounding, so with ARRONDI 2, 0.125 becomes
                            ' 0.12.
                            dr.Item("BESOIN_BRUT") = Math.Round(dr.Item("BESOIN_BRUT") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_BRUT_SP") = Math.Round(dr.Item("BESOIN_BRUT_SP") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET") = Math.Round(GlobalFunctions.Isnull(dr.Item("BESOIN_NET"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET_SP") = Math.Round(GlobalFunctions.Isnull(dr.Item("BESOIN_NET_SP"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                        Case 1
                            ' With ARRONDI 2, rounding up turns 1.234 into 1.24 (123.4 → 124 →
                            ' 1.24).
                            dr.Item("BESOIN_BRUT") = Math.Ceiling(dr.Item("BESOIN_BRUT") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_BRUT_SP") = Math.Ceiling(dr.Item("BESOIN_BRUT_SP") * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET") = Math.Ceiling(GlobalFunctions.Isnull(dr.Item("BESOIN_NET"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                            dr.Item("BESOIN_NET_SP") = Math.Ceiling(GlobalFunctions.Isnull(dr.Item("BESOIN_NET_SP"), 0) * (10 ^ Arrondi)) * (10 ^ -Arrondi)
                    End Select
                End If
            End If
        End If
        dr.Item("BESOIN") = Guid.NewGuid
        ' The source row's BESOIN becomes the parent link of the new row.
        dr.Item("BESOIN_PARENT") = OriginDr.Item("BESOIN")

        If Voir_Rupture_Lien Then
            dr.Item("A_CALCULER") = True
        Else
            ' Without forced explosion, a row is exploded further only when its link is not broken
            ' and its article type allows a nomenclature (1 when the type is not found).
            dr.Item("A_CALCULER") = Not GlobalFunctions.Isnull(OriginDr.Item("RUPTURE_LIEN"), False)
            If dr.Item("A_CALCULER") Then dr.Item("A_CALCULER") = GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT TOP 1 T.AUTORISER_NOMENCLATURE FROM ARTICLE_TYPE T,ARTICLE A WHERE T.ARTICLE_TYPE=A.TYPE AND A.ARTICLE='" & dr("COMPOSANT").ToString.Replace("'", "''") & "'"), 1)
        End If
        dr.Item("SOLDE") = Solde_Besoin
        ' Rows whose component has a zero gross requirement are dropped. A failed save is written
        ' to SYS_ERREUR_BESOIN and the level goes on.
        If GlobalFunctions.Isnull(dr.Item("COMPOSANT"), "").ToString.Trim = "" Or GlobalFunctions.Isnull(dr.Item("BESOIN_BRUT"), 0) <> 0 Then
            Try
                Dt_Besoin.Rows.Add(dr)
                _Pold.SaveDatarow(dr)
            Catch ex As Exception
                Besoin_Erreur(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Replaces each #ID# in the formula with the FORMULE text of that ID and updates the caller's
    ''' variable. A replaced text that contains further #…# references is expanded again, up to 32
    ''' levels.
    ''' </summary>
    Private Sub ChangeFormule(ByRef Formule As String, Optional ByVal Level As Short = 1)
        If Level > 32 Then Exit Sub
        ' A reference is the text between two # signs; it is looked up as an ID in the FORMULE
        ' table.
        Dim r As New System.Text.RegularExpressions.Regex("\#[^#]+\#")
        Dim m As System.Text.RegularExpressions.MatchCollection = r.Matches(Formule)
        Dim i As Short
        Dim Valeur As String
        For i = 0 To m.Count - 1
            Valeur = m(i).ToString.Replace("#", "")
            Valeur = _Pold.GetDataScalar("SELECT FORMULE FROM FORMULE WHERE ID = '" & Valeur.Replace("'", "''") & "'")
            Formule = Formule.Replace(m(i).ToString, Valeur)
        Next
        ' Nested references, for example #A# whose formula contains #B#, are expanded on the next
        ' level.
        If Formule.IndexOf("#") >= 0 Then ChangeFormule(Formule, Level + 1)
    End Sub

    ''' <summary>
    ''' Replaces each {TOKEN} in the formula with a value, then returns the text as a number when it
    ''' is numeric, or else the result of compiling it as a function. On a compile message the error
    ''' is logged and Nothing is returned.
    ''' </summary>
    Private Function Résolution_Formule(ByVal Formule As String, ByVal OriginDr As DataRow, ByVal Dr As DataRow, ByVal Field As String)
        Dim Calcul As String = ""
        Dim Resultat As String = ""
        Dim i As Integer
        Dim Rs As String
        Dim r As New System.Text.RegularExpressions.Regex("\{[^}]+\}")
        Dim m As System.Text.RegularExpressions.MatchCollection = r.Matches(Formule)
        Dim Jetons_Traités As New ArrayList
        Dim a_substituer As Boolean
        Dim Autre_que_Var As Boolean = True
        For i = 0 To m.Count - 1
            ' Tokens are trimmed and upper-cased, and each distinct token is resolved once; Jetons_Traités
            ' records the ones already handled. Configured variables carry the CF_ prefix, so a
            ' formula must write them as {CF_NAME}.
            Rs = m(i).ToString.Replace("{", Nothing).Replace("}", Nothing).Trim.ToUpper
            If Jetons_Traités.IndexOf(Rs) = -1 Then
                a_substituer = True
                Autre_que_Var = True
                ' {LG_GLOBALE.COL} reads column COL of the line being exploded.
                If Rs.StartsWith("LG_GLOBALE.") Then
                    Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(_Pold.GetDataScalar("SELECT " & Nom_Colonne(Rs.Substring(11)) & " FROM LG_GLOBALE WHERE LG_GLOBALE = '" & Dr.Item("LG_GLOBALE").ToString & "'"), "").ToString)
                    a_substituer = False
                Else
                    If (Not Liste_Variables Is Nothing) Then
                        Dim drX As DataRow()
                        ' A configured variable of the same line is preferred; the whole header is
                        ' searched only when _SafetyVariable is False.
                        drX = Liste_Variables.Select("LG_GLOBALE = '" & OriginDr.Item("LG_GLOBALE").ToString & "' AND VARIABLE = '" & Rs & "'")
                        If drX.Length = 0 And Not _SafetyVariable Then drX = Liste_Variables.Select("VARIABLE = '" & Rs & "'", "LIGNE")
                        If Not drX Is Nothing Then
                            If drX.Length > 0 Then
                                Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(drX(0).Item("VALEUR"), ""))
                                a_substituer = False
                                Autre_que_Var = False
                            End If
                        End If
                    End If
                    If (Not Liste_Variables_Besoin Is Nothing) Then
                        Dim drX As DataRow()
                        ' Variables of the source requirement come first; otherwise a variable of
                        ' that name on any loaded requirement row is used.
                        drX = Liste_Variables_Besoin.Select("BESOIN = '" & OriginDr.Item("BESOIN").ToString & "' AND VARIABLE = '" & Rs & "'")
                        If drX.Length = 0 Then drX = Liste_Variables_Besoin.Select("VARIABLE = '" & Rs & "'")
                        If Not drX Is Nothing Then
                            If drX.Length > 0 Then
                                Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(drX(0).Item("VALEUR"), ""))
                                a_substituer = False
                                Autre_que_Var = False
                            End If
                        End If
                    End If
                End If
                If a_substituer Then
                    ' Next, a column of the new row that is already filled, meaning one earlier in
                    ' LCh order.
                    If Dr.Table.Columns.Contains(Rs) Then
                        If Not IsDBNull(Dr.Item(Rs)) Then
                            Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(Dr.Item(Rs), "").ToString)
                            a_substituer = False
                        End If
                    End If
                End If
                If a_substituer Then
                    If OriginDr.Table.Columns.Contains(Rs) Then
                        ' A parent value that is itself an unresolved formula is not copied. The
                        ' new row's value is used instead when the view has that column; otherwise
                        ' the token is left in place.
                        If GlobalFunctions.Isnull(OriginDr.Item(Rs), "").ToString.IndexOf("{") >= 0 Then
                            If Dt_Req.Columns.Contains(Rs) Then Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(Dr.Item(Rs), "").ToString)
                        Else
                            Formule = Formule.Replace(m(i).ToString, GlobalFunctions.Isnull(OriginDr.Item(Rs), "").ToString)
                        End If
                        a_substituer = False
                    End If
                    If a_substituer Then
                        If Rs.IndexOf(".") > -1 Then
                            ' {COMPONENT.COL} reads COL from the BESOIN row of that component on
                            ' the same line whose CLE prefixes the parent key, i.e. an ancestor of
                            ' the row being built.
                            Dim Sq As String = "SELECT " & Nom_Colonne(Rs.Substring(Rs.IndexOf(".") + 1, Rs.Length - Rs.IndexOf(".") - 1)) & " FROM BESOIN WHERE LG_GLOBALE='" & OriginDr.Item("LG_GLOBALE").ToString & "' AND COMPOSANT='" & Rs.Substring(0, Rs.IndexOf(".")).Replace("'", "''") & "' AND '" & OriginDr.Item("PARENT_CLE").ToString.Replace("'", "''") & "' LIKE CLE+'%'"
                            Formule = Formule.Replace(m(i).ToString, _Pold.GetDataScalar(Sq, True))
                        End If
                    End If
                End If
                Jetons_Traités.Add(Rs)
            End If
        Next
        Dim msg As String = Nothing
        Dim nom As String = "Calcul"
        Calcul = Formule
        ' A formula that declares "Public Function" is compiled under that function's name instead
        ' of "Calcul".
        If Formule.IndexOf("Public Function") > -1 Then nom = Nom_Fonction(Formule)
        Dim Retour As Object
        If IsNumeric(Formule) Then
            Retour = Formule
        Else
            ' Text that is still not numeric after substitution, for example "2*3", is compiled
            ' and run as code.
            Retour = GlobalFunctions.CompileFunction(_Pold, Formule, , nom, msg)
        End If
        Resultat = CStr(Retour)
        If DebugIsActivated Then
            Try
                ' Debug logging records the formula before #…# expansion, the text after token
                ' substitution and the result.
                _Pold.ExecuteQuery("INSERT SYS_DEBUG_BESOIN(BESOIN, ARTICLE, COMPOSANT, CHAMP, FORMULE, AVANT_TRAITEMENT, RESULTAT) " & _
                                    "SELECT '" & Dr.Item("BESOIN").ToString & "','" + Dr.Item("ARTICLE").ToString.Replace("'", "''") + "','" + Dr.Item("COMPOSANT").ToString.Replace("'", "''") + "','" + Field + "','" + FormuleBase.Replace("'", "''") + "','" + Calcul.Replace("'", "''") + "','" + _Pold.IsNull(Resultat, "").Replace("'", "''") + "'")
            Catch
            End Try
        End If

        If msg = Nothing Then
            ' The result of a named function becomes a line variable under that name, unless one
            ' already exists, so later formulas on the same line can use it.
            If nom <> "Calcul" Then
                Dim drX As DataRow()
                drX = Liste_Variables.Select("LG_GLOBALE = '" & OriginDr.Item("LG_GLOBALE").ToString & "' AND VARIABLE = '" & nom & "'")
                If drX.Length = 0 Then
                    Try
                        Dim Nr As DataRow
                        Nr = Liste_Variables.NewRow
                        Nr.Item("LG_GLOBALE") = OriginDr.Item("LG_GLOBALE")
                        Nr.Item("VARIABLE") = nom
                        Nr.Item("VALEUR") = Retour
                        Liste_Variables.Rows.Add(Nr)
                    Catch
                    End Try
                End If
            End If
            Return Retour
        Else
            ' The error is written to SYS_ERREUR_BESOIN. The Nothing returned makes text columns
            ' fall back to the raw formula and leaves numeric columns unset.
            Besoin_Erreur("Erreur Calcul de Besoin" & vbCr & nom & vbCr & msg)
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Adds one row to SYS_ERREUR_BESOIN with the message and, when given, the requirement, header
    ''' and line GUIDs parsed from their text. Calculer clears these rows for each header before
    ''' computing it.
    ''' </summary>
    Private Sub Besoin_Erreur(ByVal Message As String, _
                              Optional ByVal Lg_Besoin As String = Nothing, Optional ByVal Et_Global As String = Nothing, _
                              Optional ByVal lg_globale As String = Nothing)
        Dim Dt As DataTable
        Dt = _Pold.GetData("SYS_ERREUR_BESOIN", Nothing, Nothing, 0, True, True)
        Dim Dr As DataRow
        Dr = Dt.NewRow
        Dim Gd As Guid = Nothing
        Dr.Item("SYS_ERREUR_BESOIN") = Guid.NewGuid
        If Lg_Besoin <> Nothing Then Dr.Item("BESOIN") = New Guid(Lg_Besoin)
        If Et_Global <> Nothing Then Dr.Item("ET_GLOBAL") = New Guid(Et_Global)
        If lg_globale <> Nothing Then Dr.Item("LG_GLOBALE") = New Guid(lg_globale)
        Dr.Item("MESSAGE") = Message
        Dt.Rows.Add(Dr)
        _Pold.SaveDatarow(Dr)
    End Sub
    Private Shared Function Nom_Colonne(ByVal Nom As String) As String
        ' Brackets a column name for SQL and doubles any closing bracket; "A]B" becomes "[A]]B]".
        Return "[" & Nom.Trim.Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Returns the name between the last "Public Function " and the next "()" after it. "Public
    ''' Function Surface() As Double" gives "Surface"; Nothing when either marker is missing.
    ''' </summary>
    Public Function Nom_Fonction(ByVal Fonction As String) As String
        Dim Ch_Public_Function As String = "Public Function "
        Dim Ch_Parenthèses As String = "()"
        Dim Deb As Integer = Fonction.LastIndexOf(Ch_Public_Function)
        Dim Fin As Integer = Fonction.IndexOf(Ch_Parenthèses, Deb + 1)
        If Deb = -1 Then
            Return Nothing
        ElseIf Fin = -1 Then
            Return Nothing
        Else
            Return Fonction.Substring(Deb + Ch_Public_Function.Length, Fin - Deb - Ch_Public_Function.Length)
        End If
    End Function
    ''' <summary>
    ''' Runs on the UI thread. The first character of UserState picks the bar: 1 overall, 2 line, 3
    ''' component; the rest of the text becomes its label.
    ''' </summary>
    Private Sub Bg_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Bg.ProgressChanged
        Dim Pb As String
        Pb = e.UserState.ToString.Substring(0, 1)
        If Pb = "1" Then
            PbTotal.Value = e.ProgressPercentage
            ' A bare "1" leaves the overall label unchanged, while a bare "2" or "3" clears its
            ' label.
            If e.UserState.ToString.Length > 1 Then LblRef.Text = e.UserState.ToString.Substring(1)
        ElseIf Pb = "2" Then
            PBLigne.Value = e.ProgressPercentage
            If e.UserState.ToString.Length > 1 Then
                LblCommentaireLigne.Text = e.UserState.ToString.Substring(1)
            Else
                LblCommentaireLigne.Text = ""
            End If
        ElseIf Pb = "3" Then
            PbComposant.Value = e.ProgressPercentage
            If e.UserState.ToString.Length > 1 Then
                LblCommentaireComposant.Text = e.UserState.ToString.Substring(1)
            Else
                LblCommentaireComposant.Text = ""
            End If
        End If
        ' Forces an immediate repaint, so the bars move during long runs.
        Me.Refresh()

    End Sub
End Class
