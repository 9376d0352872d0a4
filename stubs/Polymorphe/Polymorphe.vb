' Stand-in for the maker's Polymorphe (one data screen over a table, defined by a POLYMORPHE3 row),
' written from its callers in src/ (Samarkand's handlers, Generateur_Saisie, ReplaceAccodance users).
Namespace PolymorpheRévolution
    Public Class Polymorphe
        Inherits UserControl

        Public Pols As Polymorphes
        Public TableMain As String
        Public Filter As String
        Public Sort As String
        Public Where As String
        ''' <summary>PARENT_COL¶CHILD_COL: the child shows the rows whose CHILD_COL is the parent's current PARENT_COL.</summary>
        Public Link As String
        Public ParentPolymorphe As Polymorphe
        Public Children As New List(Of Polymorphe)
        Public DontSaveNewValue As Boolean
        Public WithEvents PgGrid As Polymorphe3.PolyGrid
        Private _LinkedDr As DataRow

        Public Sub New()
            PgGrid = New Polymorphe3.PolyGrid With {.Dock = DockStyle.Fill, .Pol = Me}
            Controls.Add(PgGrid)
        End Sub

        Public ReadOnly Property PgDg As DataGridView
            Get
                Return PgGrid.Dg
            End Get
        End Property

        Public ReadOnly Property CurrentDt As DataTable
            Get
                Return PgGrid.CurrentDt
            End Get
        End Property

        Public ReadOnly Property CurrentDr As DataRow
            Get
                Return PgGrid.CurrentDr
            End Get
        End Property

        ''' <summary>A new row is being typed and is not in the database yet.</summary>
        Public ReadOnly Property Create As Boolean
            Get
                Return PgGrid.Dg.CurrentRow IsNot Nothing AndAlso PgGrid.Dg.CurrentRow.IsNewRow
            End Get
        End Property

        Public Sub LoadData(Where As String)
            Me.Where = Where
            If CurrentDt Is Nothing Then PgGrid.CurrentDt = Polymorphe3.GlobalPolymorphe.Query("SELECT * FROM " & TableMain & " WHERE 1 = 0", TableMain)
            Pols.OnBeforeLoadData(Me)
            Dim W As New List(Of String)
            Dim Values As New List(Of Object)
            If Filter <> "" Then W.Add("(" & Filter & ")")
            If Where <> "" Then W.Add("(" & Where & ")")
            If ParentPolymorphe IsNot Nothing Then
                Dim L = Link.Split("¶"c)
                _LinkedDr = ParentPolymorphe.CurrentDr
                W.Add(L(1) & " = @p0")
                Values.Add(If(_LinkedDr Is Nothing, DBNull.Value, _LinkedDr(L(0))))
            End If
            Dim Sql = "SELECT * FROM " & TableMain & If(W.Count > 0, " WHERE " & String.Join(" AND ", W), "") & If(Sort <> "", " ORDER BY " & Sort, "")
            Dim Dt = Polymorphe3.GlobalPolymorphe.Query(Sql, TableMain, Values.ToArray)
            ' A row added under the parent's current row takes its link.
            If ParentPolymorphe IsNot Nothing Then AddHandler Dt.TableNewRow, Sub(o, e) e.Row(Link.Split("¶"c)(1)) = Values(0)
            PgGrid.CurrentDt = Dt
            PgGrid_CurrentRowChanged()
        End Sub

        Public Sub RefreshDatas()
            Dim C = PgGrid.CurrentCell
            LoadData(Where)
            PgGrid.CurrentCell = C
        End Sub

        ''' <summary>Reads the current row again from the database (after a child screen changed what it shows).</summary>
        Public Sub RefreshCurrentData(Child As Polymorphe)
            Dim Dr = CurrentDr
            If Dr Is Nothing OrElse CurrentDt.PrimaryKey.Length = 0 Then Return
            Dim Pk = CurrentDt.PrimaryKey
            Dim Sql = "SELECT * FROM " & TableMain & " WHERE " & String.Join(" AND ", Pk.Select(Function(c, i) c.ColumnName & " = @p" & i))
            Dim Fresh = Polymorphe3.GlobalPolymorphe.Query(Sql, TableMain, Pk.Select(Function(c) Dr(c)).ToArray)
            If Fresh.Rows.Count = 0 Then Return
            For Each C As DataColumn In CurrentDt.Columns
                If Fresh.Columns.Contains(C.ColumnName) AndAlso Not C.ReadOnly Then Dr(C) = Fresh.Rows(0)(C.ColumnName)
            Next
            Dr.AcceptChanges()
        End Sub

        Private Sub PgGrid_CurrentRowChanged() Handles PgGrid.CurrentRowChanged
            For Each C In Children
                If C._LinkedDr IsNot CurrentDr Then C.LoadData(C.Where)
            Next
        End Sub

        Private Sub PgGrid_Enter(sender As Object, e As EventArgs) Handles PgGrid.Enter
            Pols.CurrentPolymorphe = Me
        End Sub
    End Class
End Namespace

Namespace Polymorphe3
    Public Class Polymorphe
        Inherits PolymorpheRévolution.Polymorphe
    End Class
End Namespace
