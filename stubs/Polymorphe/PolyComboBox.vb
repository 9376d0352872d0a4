' Stand-in for the maker's PolyComboBox, a pick list over a query or a table, written from its
' callers in src/ (Config, Gestion_Stock, Generateur_Saisie, Gutemberg). OK returns the first column
' of the chosen rows (joined by "|" when several), Ignore asks to clear the value, Cancel gives up.
Namespace PolymorpheRévolution
    Public Class PolyComboBox
        Inherits Form

        Public WithEvents Dg As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
        Private BtnNull As New Button With {.Text = "Vider", .DialogResult = DialogResult.Ignore, .Visible = False}
        Private _Pold As PolyData.PolyData

        ''' <summary>Names the saved size and position of the list (kept per user in the configuration).</summary>
        Public IdSave As String
        Public Result As Object

        Public Sub New(ConnectionString As String)
            _Pold = New PolyData.PolyData(ConnectionString)
            Text = "Sélection"
            Size = New Size(500, 400)
            StartPosition = FormStartPosition.CenterParent
            Dim BtnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim BtnCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
            Dim Bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Bar.Controls.AddRange({BtnCancel, BtnOk, BtnNull})
            Controls.Add(Dg)
            Controls.Add(Bar)
            AcceptButton = BtnOk
            CancelButton = BtnCancel
        End Sub

        Public Property ShowBtnNull As Boolean
            Get
                Return BtnNull.Visible
            End Get
            Set(Value As Boolean)
                BtnNull.Visible = Value
            End Set
        End Property

        Public Property MultiSelect As Boolean
            Get
                Return Dg.MultiSelect
            End Get
            Set(Value As Boolean)
                Dg.MultiSelect = Value
            End Set
        End Property

        Public Sub LoadData(Sql As String)
            LoadData(_Pold.GetDataQuery(Sql))
        End Sub

        Public Sub LoadData(Dt As DataTable)
            Dg.Rows.Clear()
            Dg.Columns.Clear()
            For Each C As DataColumn In Dt.Columns
                Dg.Columns.Add(C.ColumnName, C.ColumnName)
            Next
            For Each R As DataRow In Dt.Rows
                Dg.Rows.Add(R.ItemArray)
            Next
        End Sub

        Private _StartCell As DataGridViewCell

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            _StartCell = Dg.CurrentCell
            MyBase.OnHandleCreated(e)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If String.IsNullOrEmpty(IdSave) Then Return
            Dim B() As String = If(_Pold.GetConfig("PolyComboBox:" & IdSave), "").Split(","c)
            If B.Length = 4 Then
                StartPosition = FormStartPosition.Manual
                SetBounds(B(0), B(1), B(2), B(3))
            End If
        End Sub

        ''' <summary>Keeps the row chosen before the list was shown (its first display selects the first row).</summary>
        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If _StartCell IsNot Nothing Then Dg.CurrentCell = _StartCell
        End Sub

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK Then
                Dim Rows = Dg.SelectedRows.Cast(Of DataGridViewRow).OrderBy(Function(R) R.Index).ToList
                If Rows.Count = 0 AndAlso Dg.CurrentRow IsNot Nothing Then Rows.Add(Dg.CurrentRow)
                If Rows.Count = 1 Then
                    Result = Rows(0).Cells(0).Value
                ElseIf Rows.Count > 1 Then
                    Result = String.Join("|", Rows.Select(Function(R) Convert.ToString(R.Cells(0).Value)))
                End If
            End If
            If Not String.IsNullOrEmpty(IdSave) Then _Pold.SaveConfig("PolyComboBox:" & IdSave, Left & "," & Top & "," & Width & "," & Height)
            MyBase.OnFormClosing(e)
        End Sub

        Private Sub Dg_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Dg.CellDoubleClick
            If e.RowIndex >= 0 Then DialogResult = DialogResult.OK
        End Sub

        Private Sub Dg_KeyDown(sender As Object, e As KeyEventArgs) Handles Dg.KeyDown
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                DialogResult = DialogResult.OK
            End If
        End Sub
    End Class
End Namespace
