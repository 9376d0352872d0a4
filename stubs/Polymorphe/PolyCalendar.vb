' Stand-in for the maker's PolyCalendar, a date prompt, written from its caller in src/Gutemberg.LoadData.vb.
Namespace PolymorpheRévolution
    Public Class PolyCalendar
        Inherits Form

        Private Lbl As New Label With {.Dock = DockStyle.Top, .Height = 40}
        Private Mc As New MonthCalendar With {.Dock = DockStyle.Fill, .MaxSelectionCount = 1}

        Public Sub New()
            Text = "Date"
            StartPosition = FormStartPosition.CenterParent
            FormBorderStyle = FormBorderStyle.FixedDialog
            ClientSize = New Size(260, 260)
            Dim BtnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim BtnCancel As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
            Dim Bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Bar.Controls.AddRange({BtnCancel, BtnOk})
            Controls.Add(Mc)
            Controls.Add(Lbl)
            Controls.Add(Bar)
            AcceptButton = BtnOk
            CancelButton = BtnCancel
        End Sub

        Public Property MultiSelect As Boolean
            Get
                Return Mc.MaxSelectionCount > 1
            End Get
            Set(Value As Boolean)
                Mc.MaxSelectionCount = If(Value, 31, 1)
            End Set
        End Property

        Public Sub LoadData(Prompt As String, Value As Date)
            Lbl.Text = Prompt
            Mc.SetDate(Value)
        End Sub

        Public ReadOnly Property SelectedDate As Date
            Get
                Return Mc.SelectionStart
            End Get
        End Property
    End Class
End Namespace
