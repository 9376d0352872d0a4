' Inserts or deletes time-entry rows in FICHE_SAISIE for a group of staff over a date range.
' LoadData must run first: it reads the cells selected in the Polymorphe grid, gathers their TIERS
' or ATELIER values and loads the matching active staff into _dt_personnel. The user then picks an
' expense code, which is held in CDep.Tag, plus an optional comment, hours and weekdays. AddDel
' walks each day of the range, and for each checked weekday RecordTiers writes or removes one row
' per staff member. The window position is saved to config on close and restored on load.
Option Compare Text
Imports PolymorpheRévolution
Imports PolyData


Public Class Generateur_Saisie
    Private _Pold As PolyData.PolyData
    Private _Pol As Polymorphe

    ''' <summary>
    ''' Holds the TIERS and ATELIER of active 'Personnel' records matched by the grid selection;
    ''' RecordTiers acts once per row of this table.
    ''' </summary>
    Private _dt_personnel As DataTable
    
    Sub LoadData(ByVal Pold As PolyData.PolyData, ByVal Pol As Polymorphe)
        _Pold = Pold
        _Pol = Pol
        DTDeb.Value = _Pold.GetDate.Date
        DTFin.Value = DTDeb.Value
        Dim Liste_Personnel As String = Nothing
        Dim dr As DataRow
        Dim COL As String = ""
        ' Several selected cells on one row give the same value. The TIERS branch skips values
        ' already in the list, but the ATELIER branch does not, which is harmless inside an IN
        ' list. Each value is quoted with its apostrophes doubled and ends with a comma, giving
        ' text such as 'A','B',.
        For Each Cell As DataGridViewCell In Pol.PgDg.SelectedCells
            ' The empty Catch silently skips any cell whose row has no DataRowView behind it or
            ' lacks the column being read.
            Try
                dr = DirectCast(Pol.PgDg.Rows(Cell.RowIndex).DataBoundItem, DataRowView).Row
                If dr.Table.Columns.Contains("TIERS") Then
                    ' Liste_Personnel starts as Nothing, and VB's = treats Nothing as equal to "",
                    ' so the first value always takes this path.
                    If Liste_Personnel = "" Then
                        Liste_Personnel += "'" + dr("TIERS").ToString.Replace("'", "''") + "',"
                    Else
                        If Not Liste_Personnel.Contains("'" + dr("TIERS").ToString.Replace("'", "''") + "'") Then
                            Liste_Personnel += "'" + dr("TIERS").ToString.Replace("'", "''") + "',"
                        End If
                    End If
                    ' COL keeps the column of the last row read, and the query filters on that
                    ' single column.
                    COL = "TIERS"
                Else
                    Liste_Personnel += "'" + dr("ATELIER").ToString.Replace("'", "''") + "',"
                    COL = "ATELIER"
                End If
            Catch
            End Try
        Next
        If Liste_Personnel <> "" Then
            ' Drops the trailing comma, so 'A','B', becomes 'A','B'.
            Liste_Personnel = Liste_Personnel.Remove(Liste_Personnel.Length - 1, 1)
            ' The query chosen depends on whether reading ATELIER returns Nothing. Without it,
            ' rows are ordered by T.ATELIER with no join. Both queries return the same two
            ' columns.
            If _Pold.GetDataQuery("SELECT * FROM ATELIER", "", False, False, True) Is Nothing Then
                _dt_personnel = _Pold.GetDataQuery("SELECT T.TIERS, T.ATELIER FROM TIERS T WHERE T.TYPE = 'Personnel' AND ISNULL(T.INACTIF,0) = 0 AND T." + COL + " IN(" + Liste_Personnel + ") ORDER BY T.ATELIER,T.DESIGNATION,T.PRENOM", Nothing, True, False, True)
            Else
                _dt_personnel = _Pold.GetDataQuery("SELECT T.TIERS, T.ATELIER FROM TIERS T LEFT OUTER JOIN ATELIER A ON T.ATELIER = A.ATELIER WHERE T.TYPE = 'Personnel' AND ISNULL(T.INACTIF,0) = 0 AND T." + COL + " IN(" + Liste_Personnel + ") ORDER BY A.ATELIER,T.DESIGNATION,T.PRENOM", Nothing, True, False, True)
            End If
        End If
        ' _dt_personnel is Nothing when no staff or workshop row is selected, or when the query
        ' finds no staff, and the form then closes.
        If _dt_personnel Is Nothing Then
            PolyMessage("Aucune Sélection de Personnel ou d'atelier sur le Polymorphe sous jacent" + vbCrLf + "le générateur va être fermé", "Polymorphe 2.0", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.Close()
        End If
        EnableAffecter()
    End Sub
    ''' <summary>
    ''' Both buttons stay disabled until a staff table exists and an expense code is stored in
    ''' CDep.Tag. It is called again after every choice so the state stays current.
    ''' </summary>
    Private Sub EnableAffecter()
        BtnAdd.Enabled = False
        BtnDelete.Enabled = False
        If _dt_personnel Is Nothing Then Exit Sub
        If CDep.Tag Is Nothing Then Exit Sub
        BtnAdd.Enabled = True
        BtnDelete.Enabled = True
    End Sub
    Private Sub DTDeb_ValueChanged(sender As Object, e As EventArgs) Handles DTDeb.ValueChanged
        ' Keeps the end date from being set before the start date.
        DTFin.MinDate = DTDeb.Value
    End Sub

    Private Sub Generateur_Saisie_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Saves the text "left,top,width,height". Load reads only the first two values, so the
        ' form keeps its designed size.
        _Pold.SaveConfig("Générateur de saisie", Me.Left.ToString + "," + Me.Top.ToString + "," + Me.Width.ToString + "," + Me.Height.ToString)
    End Sub

    Private Sub Generateur_Saisie_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim PosForm As String = _Pold.GetConfig("Générateur de saisie")
        If PosForm <> "" Then
            Try
                Dim TPosForm() As String = PosForm.Split(",")
                ' A malformed stored value makes CInt throw, and the Catch then leaves the default
                ' position.
                Me.SetBounds(CInt(TPosForm(0)), CInt(TPosForm(1)), Me.Width, Me.Height)
            Catch
            End Try
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        CDepListe()
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Opens a picker over the payroll comments; the chosen value fills both CComm.Tag and
        ' CComm.Text.
        Dim PP As New PolymorpheRévolution.PolyComboBox(_Pold.ConnnectionString)
        PP.LoadData(LoadParameter(_Pold, "Générateur de saisie : Commentaire", "SELECT VALEUR AS Commentaire FROM SYS_LISTE WHERE SYS_LISTE = 'Commentaire Paie' ORDER BY VALEUR"))
        PP.MultiSelect = False

        If PP.ShowDialog = Windows.Forms.DialogResult.OK Then
            CComm.Tag = PP.Result
            CComm.Text = PP.Result
        End If
        PP.Dispose()
        EnableAffecter()
    End Sub

    Private Sub CDepListe()
        Dim PP As New PolymorpheRévolution.PolyComboBox(_Pold.ConnnectionString)
        PP.LoadData(LoadParameter(_Pold, "Générateur de saisie : Codes Dépenses", "SELECT ARTICLE, DESIGNATION FROM ARTICLE WHERE TYPE = 'Code Dépense' AND ISNULL(INACTIF, 0) = 0 ORDER BY ARTICLE"))
        PP.MultiSelect = False

        If PP.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Je construit l'expression des articles pour la requete
            CDep.Tag = PP.Result
            ' The Tag keeps the ARTICLE code used later in SQL, while the Text shows its
            ' DESIGNATION, or the code itself when that is null.
            CDep.Text = Isnull(_Pold.GetDataScalar("SELECT ISNULL(DESIGNATION,ARTICLE) FROM ARTICLE WHERE ARTICLE='" + PP.Result.ToString.Replace("'", "''") + "'", True, False), "")
        End If
        PP.Dispose()
        EnableAffecter()
    End Sub

    Private Sub Affecter_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click
        AddDel(False)
    End Sub
    ''' <summary>
    ''' Del chooses delete (True) or insert (False). Nothing happens unless the user answers Yes to
    ''' the confirmation.
    ''' </summary>
    Private Sub AddDel(ByVal Del As Boolean)
        If MsgBox("Etes Vous certains de vouloir " + IIf(Del, "supprimer", "ajouter") + " les saisies de " + CDep.Text + "," + vbCrLf + "sur la période du " + DTDeb.Value.ToString("dd/MM/yy") + " au " + DTFin.Value.ToString("dd/MM/yy"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Séquoia PR") = MsgBoxResult.No Then Exit Sub
        ' The loop bound is inclusive, so a range from the 1st to the 3rd gives NbJour = 2 and
        ' processes three days (i = 0, 1, 2); equal dates give one day.
        Dim NbJour As Integer = DateDiff(DateInterval.Day, DTDeb.Value, DTFin.Value)
        For i As Integer = 0 To NbJour
            ' An empty time box shows only ":", which is treated as midnight.
            If HDeb.Text.Trim = ":" Then HDeb.Text = "00:00"
            If HFin.Text.Trim = ":" Then HFin.Text = "00:00"

            Dim Jr As DateTime = DTDeb.Value.AddDays(i).Date
            ' Takes the first ten characters of the date's current-culture text as the date part
            ' and appends the start time to it.
            Dim Dd As DateTime = CDate(Jr.ToString.Substring(0, 10) & " " & HDeb.Text)
            Dim Tr As Boolean = False
            ' Chk1 to Chk7 stand for Monday to Sunday; only days whose box is checked are
            ' generated.
            Select Case Dd.DayOfWeek
                Case DayOfWeek.Monday
                    If Chk1.Checked Then Tr = True
                Case DayOfWeek.Tuesday
                    If Chk2.Checked Then Tr = True
                Case DayOfWeek.Wednesday
                    If Chk3.Checked Then Tr = True
                Case DayOfWeek.Thursday
                    If Chk4.Checked Then Tr = True
                Case DayOfWeek.Friday
                    If Chk5.Checked Then Tr = True
                Case DayOfWeek.Saturday
                    If Chk6.Checked Then Tr = True
                Case DayOfWeek.Sunday
                    If Chk7.Checked Then Tr = True
            End Select
            If Tr Then
                Affiche_Message("Génération de la journée du " & Dd.Date.ToString, 0)
                ' The end time is placed on the same day as the start with no roll-over, so an end
                ' hour earlier than the start hour gives an end before the start.
                Dim Df As DateTime = CDate(Jr.ToString.Substring(0, 10) & " " & HFin.Text)
                Dim De As DateTime = CDate("01/01/1900" & " " & HFin.Text)
                Dim ded As Decimal
                Try
                    Dim De2 As DateTime = CDate("01/01/1900" & " " & HDed.Text)
                    ' Converts HDed to decimal hours, for example "01:30" gives 1 + 30/60 = 1.5.
                    ' Unparseable text gives 0, which is later written as NULL.
                    ded = De2.Hour + De2.Minute / 60
                Catch ex As Exception
                    ded = 0
                End Try
                RecordTiers(Dd, Df, De, Del, ded)
            End If
        Next
        Affiche_Message("Traitement Terminé", 0)
    End Sub
    Private Sub RecordTiers(ByVal Dd As DateTime, ByVal Df As DateTime, ByVal De As DateTime, ByVal Del As Boolean, ByVal Hded As Decimal)
        For Each Rw As DataRow In _dt_personnel.Rows
            If Del Then
                ' A row is deleted only when its TIERS, code, start and end match exactly. Rows
                ' created with other hours stay, and matching relies on the dates being rendered
                ' the same way as at insert.
                _Pold.ExecuteQuery("DELETE FICHE_SAISIE WHERE TIERS = '" + Rw("TIERS").ToString.Replace("'", "''") _
                    + "' AND DATE_HEURE_DEBUT = '" + Dd.ToString _
                    + "' AND DATE_HEURE_FIN = '" + Df.ToString _
                    + "' AND ARTICLE = '" + CDep.Tag.replace("'", "''") + "'", False, 0)
            Else
                ' The INSERT...SELECT copies INTERIM and ATELIER from the staff member's TIERS
                ' record and creates new GUIDs for FICHE_SAISIE and NO_ENREG. Real hours are set
                ' equal to the planned ones. Hded is written in invariant culture, so 1.5 becomes
                ' "1.5" rather than "1,5".
                _Pold.ExecuteQuery("INSERT FICHE_SAISIE(FICHE_SAISIE, TIERS, ARTICLE, [DATE_HEURE_DEBUT], [DATE_HEURE_FIN], [HEURE_REEL_DEBUT], [HEURE_REEL_FIN], [INTERIM], [NO_ENREG], [ATELIER], COMMENTAIRE_PAYE, DUREE_DEDUCTIBLE) " _
                 & "SELECT NewId(),'" + Rw("TIERS").ToString.Replace("'", "''") _
                 + "','" + CDep.Tag.Replace("'", "''") _
                     + "','" + Dd.ToString _
                     + "','" + Df.ToString _
                     + "','" + Dd.ToString _
                     + "','" + Df.ToString _
                     + "',T.INTERIM,newid(),T.ATELIER, '" + Isnull(CComm.Text, "").Replace("'", "''") + "'," + IIf(Hded = 0, "NULL", Hded.ToString(System.Globalization.CultureInfo.InvariantCulture)) _
                 & " FROM TIERS T WHERE T.TIERS = '" + Rw("TIERS").ToString.Replace("'", "''") + "'", True, 0)
            End If
        Next
    End Sub

    Private Sub Supprimer_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        AddDel(True)
    End Sub

    ''' <summary>
    ''' Clicking a time label focuses its box and selects its text for retyping.
    ''' </summary>
    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        HDeb.SelectAll()
        HDeb.Focus()
    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles Label5.Click
        HFin.SelectAll()
        HFin.Focus()
    End Sub

    Private Sub CDep_KeyUp(sender As Object, e As KeyEventArgs) Handles CDep.KeyUp
        ' Ctrl+Space in the code box opens the same picker as LinkLabel1.
        If e.Control And e.KeyCode = Keys.Space Then
            CDepListe()
        End If
    End Sub
End Class
