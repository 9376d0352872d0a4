' Stand-in for the maker's PolyGrid (the grid of a data screen), a DataGridView over the screen's
' table, written from its callers in src/ (Samarkand's handlers and drag-and-drop code).
Namespace PolymorpheRévolution
    Public Class PolyGrid
        Inherits UserControl

        Public WithEvents Dg As DataGridView
        Public Pol As Polymorphe
        Public SelectedZones As New List(Of Rectangle)
        Friend Event CurrentRowChanged()
        Private _Dt As DataTable
        Private _OldValue As Object
        Private _DragRows As List(Of DataRow)
        Private _DragStart As Point
        Private _NewRowColumn As Integer = -1
        Friend ReadOnly _Pending As New List(Of Action)
        Private Shared ReadOnly NewRowEditing As Reflection.FieldInfo = GetType(DataGridView).GetField("new_row_editing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

        Public Sub New()
            Dg = New Grid With {.Owner = Me, .Dock = DockStyle.Fill, .AllowUserToDeleteRows = False, .AllowDrop = True,
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect}
            Controls.Add(Dg)
        End Sub

        Public Property CurrentDt As DataTable
            Get
                Return _Dt
            End Get
            Set(value As DataTable)
                ' Mono's grid would go on adding a row begun over the next table, taking its last row for it.
                Dim V = NewRowBegun()
                If V IsNot Nothing Then DropNewRow(V)
                _Dt = value
                Dg.DataSource = value
                If V IsNot Nothing Then Dg.AllowUserToAddRows = True
            End Set
        End Property

        Public ReadOnly Property CurrentDr As DataRow
            Get
                If Dg.CurrentRow Is Nothing Then Return Nothing
                Dim V = TryCast(Dg.CurrentRow.DataBoundItem, DataRowView)
                Return If(V Is Nothing, Nothing, V.Row)
            End Get
        End Property

        Public Property CurrentCell As PolyCell
            Get
                If Dg.CurrentCell Is Nothing Then Return Nothing
                Return Polymorphe3.GlobalPolymorphe.GetCellByRowColum(Me, Dg.CurrentCell.RowIndex, Dg.CurrentCell.ColumnIndex)
            End Get
            Set(value As PolyCell)
                Dim Last = If(Dg.NewRowIndex >= 0, Dg.NewRowIndex, Dg.RowCount) - 1
                If value Is Nothing OrElse Last < 0 OrElse value.Column >= Dg.ColumnCount Then Return
                If Not Dg.Columns(value.Column).Visible Then Return
                Dg.CurrentCell = Dg(value.Column, Math.Max(0, Math.Min(value.Row, Last)))
            End Set
        End Property

        ''' <summary>Ends the edit of the row under the cursor, so that a new row joins its table.</summary>
        Public Sub ValidateDrUnder()
            NewRowBegun()?.EndEdit()
        End Sub

        Friend Function SelectedDatarows() As List(Of DataRow)
            Dim Rows As IEnumerable(Of DataGridViewRow) = If(Dg.SelectedRows.Count > 0, Dg.SelectedRows.Cast(Of DataGridViewRow), Dg.SelectedCells.Cast(Of DataGridViewCell).Select(Function(c) c.OwningRow))
            Return Rows.Distinct.OrderBy(Function(r) r.Index).Select(Function(r) TryCast(r.DataBoundItem, DataRowView)).Where(Function(v) v IsNot Nothing).Select(Function(v) v.Row).ToList
        End Function

        Friend Sub SelectRowByKey(Key As String)
            If _Dt.PrimaryKey.Length = 0 Then Return
            For Each R As DataGridViewRow In Dg.Rows
                Dim V = TryCast(R.DataBoundItem, DataRowView)
                If V IsNot Nothing AndAlso V.Row(_Dt.PrimaryKey(0)).ToString = Key Then
                    Dg.CurrentCell = R.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    Return
                End If
            Next
        End Sub

#Region "Edit"
        Private Sub Dg_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Dg.CellBeginEdit
            Dim Dr = CurrentDr
            _OldValue = If(Dr Is Nothing, DBNull.Value, Dr(Dg.Columns(e.ColumnIndex).DataPropertyName))
        End Sub

        ''' <summary>Cancels the row begun V and ends the grid's new-row state; the grid has no new row until AllowUserToAddRows is set again.</summary>
        Friend Sub DropNewRow(V As DataRowView)
            Dg.AllowUserToAddRows = False
            V.CancelEdit()
            NewRowEditing?.SetValue(Dg, False)
        End Sub

        ''' <summary>The row the grid has begun, when it is the current one.</summary>
        Friend Function NewRowBegun() As DataRowView
            Dim V = If(Dg.CurrentRow Is Nothing, Nothing, TryCast(Dg.CurrentRow.DataBoundItem, DataRowView))
            Return If(V IsNot Nothing AndAlso V.IsNew, V, Nothing)
        End Function

        Private Sub Dg_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles Dg.CellEndEdit
            Dim V = NewRowBegun()
            If V IsNot Nothing Then
                ' Mono's grid ends the edit of a row it has begun by adding that row to the table and beginning
                ' the next one, which an empty key fails and a row added or a table reloaded meanwhile confuses:
                ' the grid has no new row until the row begun is validated, once the grid is done.
                Dg.AllowUserToAddRows = False
                Dim OldValue = _OldValue
                Dim Pending As Action = Nothing
                Pending = Sub()
                              If _Pending.Remove(Pending) Then EndNewRowEdit(V, e.ColumnIndex, OldValue)
                          End Sub
                _Pending.Add(Pending)
                BeginInvoke(Pending)
                Return
            End If
            ValidateValue(e.ColumnIndex, _OldValue)
        End Sub

        ''' <summary>Validates the value typed in the row begun V; once V is in the table, the grid begins its next row,
        ''' unless the user went on to another cell of V.</summary>
        Private Sub EndNewRowEdit(V As DataRowView, Column As Integer, OldValue As Object)
            If IsDisposed Then Return
            Dim Back = Dg.CurrentCellAddress, Row = Dg.RowCount - 1
            Try
                Dg.CurrentCell = Dg(Column, Row)
                ValidateValue(Column, OldValue)
            Catch ex As Exception
                GlobalFunctions.PolyStatusAlert(ex.Message)
            End Try
            If V.Row.RowState = DataRowState.Detached Then
                If Back.X >= 0 AndAlso Back.Y >= 0 AndAlso Back.Y < Dg.RowCount Then Dg.CurrentCell = Dg(Back.X, Back.Y)
                Dg.AllowUserToAddRows = True
                Return
            End If
            ' Adding V to the table gave the grid one row more: its rows are made again from the table.
            CType(Dg.BindingContext(Dg.DataSource), CurrencyManager).Refresh()
            ReopenNewRow(If(Back.X >= 0, Back.X, Column))
            ' Tab (or a click) to another cell of the row: the user goes on with that row.
            If Back.Y = Row AndAlso Back.X >= 0 AndAlso Back.X <> Column Then Dg.CurrentCell = Dg(Back.X, Row)
        End Sub

        ''' <summary>Ends the edit of the grid, and validates at once a row begun.</summary>
        Friend Sub EndEdit()
            Dg.EndEdit()
            For Each Pending In _Pending.ToList
                Pending.Invoke()
            Next
        End Sub

        ''' <summary>Mono's grid takes its last row for the row it has begun (over a table reloaded too) until
        ''' that edit is cancelled there; the grid then begins its next row.</summary>
        Private Sub ReopenNewRow(Column As Integer)
            Dg.CurrentCell = Dg(Column, Dg.RowCount - 1)
            Dg.AllowUserToAddRows = True
            Dg.CancelEdit()
        End Sub

        Private Sub ValidateValue(Column As Integer, OldValue As Object)
            Dim Dr = CurrentDr
            If Dr Is Nothing Then Return
            Dim Field = Dg.Columns(Column).DataPropertyName
            Dim NewValue As Object = Dr(Field)
            If NewValue.Equals(OldValue) Then Return
            Dr(Field) = OldValue
            Pol.DontSaveNewValue = False
            Pol.Pols.OnBeforeValueValidate(Me, NewValue)
            If Pol.DontSaveNewValue Then Return
            Dr(Field) = NewValue
            ' A new row waits for its key.
            If Dr.RowState = DataRowState.Detached AndAlso Dr.Table.PrimaryKey.Any(Function(C) IsDBNull(Dr(C))) Then Return
            Try
                Dr.EndEdit()
                ValidateDrUnder()
                GlobalFunctions.Pold.SaveDatarow(Dr)
            Catch ex As Exception
                GlobalFunctions.PolyStatusAlert(ex.Message)
                Return
            End Try
            Pol.Pols.OnValueValidate(Me, NewValue)
        End Sub
#End Region

#Region "Delete"
        Private Sub Dg_KeyDown(sender As Object, e As KeyEventArgs) Handles Dg.KeyDown
            If e.KeyCode = Keys.Delete AndAlso Not Dg.IsCurrentCellInEditMode AndAlso Dg.SelectedRows.Count > 0 Then
                DeleteSelectedRows()
                e.Handled = True
            End If
        End Sub

        Public Sub DeleteSelectedRows()
            Dim Rows = SelectedDatarows()
            If Rows.Count = 0 Then Return
            Pol.Pols.OnBeforeDeletedDataRow(Me)
            For Each Dr In Rows
                Dr.Delete()
                GlobalFunctions.Pold.SaveDatarow(Dr)
                Pol.Pols.OnDeleteDatarow(Me, Dr)
            Next
        End Sub
#End Region

#Region "Drag and drop"
        Private Sub Dg_MouseDown(sender As Object, e As MouseEventArgs) Handles Dg.MouseDown
            _DragRows = Nothing
            Dim H = Dg.HitTest(e.X, e.Y)
            If e.Button <> MouseButtons.Left OrElse H.Type <> DataGridViewHitTestType.RowHeader Then Return
            _DragRows = SelectedDatarows()
            Dim V = TryCast(Dg.Rows(H.RowIndex).DataBoundItem, DataRowView)
            If V IsNot Nothing AndAlso Not _DragRows.Contains(V.Row) Then _DragRows = New List(Of DataRow) From {V.Row}
            _DragStart = e.Location
        End Sub

        Private Sub Dg_MouseMove(sender As Object, e As MouseEventArgs) Handles Dg.MouseMove
            If _DragRows Is Nothing OrElse _DragRows.Count = 0 OrElse e.Button <> MouseButtons.Left Then Return
            If Math.Abs(e.X - _DragStart.X) < SystemInformation.DragSize.Width AndAlso Math.Abs(e.Y - _DragStart.Y) < SystemInformation.DragSize.Height Then Return
            Dim Rows = _DragRows
            _DragRows = Nothing
            Dg.DoDragDrop(Rows, DragDropEffects.Move)
        End Sub

        Private Sub Dg_DragOver(sender As Object, e As DragEventArgs) Handles Dg.DragOver
            e.Effect = If(e.Data.GetDataPresent(GetType(List(Of DataRow))), DragDropEffects.Move, DragDropEffects.None)
        End Sub

        ''' <summary>Upper half of the target row: 1 (above), lower half: 2 (below); with Ctrl: 4 and 3.</summary>
        Private Sub Dg_DragDrop(sender As Object, e As DragEventArgs) Handles Dg.DragDrop
            Dim Pt = Dg.PointToClient(New Point(e.X, e.Y))
            Dim H = Dg.HitTest(Pt.X, Pt.Y)
            If H.RowIndex < 0 Then Return
            Dim V = TryCast(Dg.Rows(H.RowIndex).DataBoundItem, DataRowView)
            If V Is Nothing Then Return
            Dim R = Dg.GetRowDisplayRectangle(H.RowIndex, False)
            Dim Upper = Pt.Y < R.Top + R.Height \ 2
            Dim Ctrl = (e.KeyState And 8) = 8
            DropRows(e.Data.GetData(GetType(List(Of DataRow))), V.Row, If(Upper, If(Ctrl, 4, 1), If(Ctrl, 3, 2)))
        End Sub

        Public Sub DropRows(MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short)
            Dim DontRefreshCurrentcell As Boolean
            Dim C = CurrentCell
            Pol.Pols.OnDragDropRow(Me, MoveDatarows, TargetDatarow, TargetDestination, DontRefreshCurrentcell)
            If Not DontRefreshCurrentcell Then CurrentCell = C
        End Sub
#End Region

        Private Sub Dg_CurrentCellChanged(sender As Object, e As EventArgs) Handles Dg.CurrentCellChanged
            ' Going to its new row, Mono's grid begins a row of the table and removes the new one while it is
            ' current, which moves it to the row above and so ends the row begun: the grid leaves its new row
            ' first (for the row above, or none when it is empty), then goes to the row begun.
            If Dg.CurrentRow IsNot Nothing AndAlso Dg.CurrentRow.Index = Dg.NewRowIndex AndAlso Dg.CurrentRow.DataBoundItem Is Nothing Then
                _NewRowColumn = Dg.CurrentCellAddress.X
                Dg.CurrentCell = If(Dg.NewRowIndex > 0, Dg(_NewRowColumn, Dg.NewRowIndex - 1), Nothing)
                Return
            End If
            RaiseEvent CurrentRowChanged()
        End Sub

        ''' <summary>In a grid that was empty, the row begun is current on its first column: back to the column left.</summary>
        Private Sub Dg_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles Dg.UserAddedRow
            If _NewRowColumn >= 0 AndAlso Dg.CurrentCellAddress.X <> _NewRowColumn Then
                Dg.AllowUserToAddRows = False
                Dg.CurrentCell = Dg(_NewRowColumn, Dg.RowCount - 1)
                Dg.AllowUserToAddRows = True
            End If
            _NewRowColumn = -1
        End Sub
    End Class

    ''' <summary>The grid of a PolyGrid. Mono's grid, leaving the row it has begun, cancels it and begins
    ''' another in its new row, which the move then tries to add to the table: the row begun is validated if
    ''' it was being edited, else cancelled, and the grid has its new row again, before it moves.</summary>
    Friend Class Grid
        Inherits DataGridView
        Friend Owner As PolyGrid

        Protected Overrides Function SetCurrentCellAddressCore(columnIndex As Integer, rowIndex As Integer, setAnchorCellAddress As Boolean, validateCurrentCell As Boolean, throughMouseClick As Boolean) As Boolean
            Dim V = Owner.NewRowBegun()
            If V IsNot Nothing AndAlso rowIndex <> CurrentRow.Index Then
                If IsCurrentCellInEditMode OrElse Owner._Pending.Count > 0 Then
                    Owner.EndEdit()
                    If IsCurrentCellInEditMode Then Return False
                    Return SetCurrentCellAddressCore(columnIndex, Math.Min(rowIndex, RowCount - 1), setAnchorCellAddress, validateCurrentCell, throughMouseClick)
                End If
                If AllowUserToAddRows AndAlso rowIndex < CurrentRow.Index Then
                    Owner.DropNewRow(V)
                    AllowUserToAddRows = True
                End If
            ElseIf V IsNot Nothing AndAlso AllowUserToAddRows AndAlso Not IsCurrentCellInEditMode Then
                AllowUserToAddRows = False
                Dim Done = MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
                AllowUserToAddRows = True
                Return Done
            End If
            Return MyBase.SetCurrentCellAddressCore(columnIndex, rowIndex, setAnchorCellAddress, validateCurrentCell, throughMouseClick)
        End Function

        ''' <summary>A click gives the grid the keyboard, also when no control of its window has it (Mono's click
        ''' would not, once the control that had it is closed with its screen or window).</summary>
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not ContainsFocus Then Focus()
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>Escape drops what was typed, and the row begun with it; the grid keeps the keyboard.</summary>
        Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
            Dim V = Owner.NewRowBegun()
            If e.KeyCode <> Keys.Escape OrElse (V Is Nothing AndAlso Not IsCurrentCellInEditMode) Then Return MyBase.ProcessDataGridViewKey(e)
            If V Is Nothing Then
                CancelEdit()
            Else
                Owner._Pending.Clear()
                Owner.DropNewRow(V)
                AllowUserToAddRows = True
            End If
            Focus()
            Return True
        End Function
    End Class

    ''' <summary>A cell of a PolyGrid: its row and column index and the field it shows.</summary>
    Public Class PolyCell
        Public Row As Integer
        Public Column As Integer
        Public FieldName As String

        Public ReadOnly Property FieldNameWithoutAccodance As String
            Get
                Dim F = FieldName.Trim("{"c, "}"c)
                Return F.Substring(F.LastIndexOf("."c) + 1)
            End Get
        End Property
    End Class
End Namespace

Namespace Polymorphe3
    Public Class PolyGrid
        Inherits PolymorpheRévolution.PolyGrid
    End Class
End Namespace
