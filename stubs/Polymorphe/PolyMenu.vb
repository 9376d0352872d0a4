' Stand-in for the maker's PolyMenu (the main menu of a Polymorphes control, built from the action
' rows of SYS_ACTION2), written from its callers in src/ (Samarkand, Gutemberg).
Imports System.Xml.Linq

Namespace Polymorphe3
    Public Class PolyMenu
        Inherits UserControl

        Public Pols As PolymorpheRévolution.Polymorphes
        ''' <summary>The action tree: Action elements (Id, Libelle, Type, AutoStart) nested as in SYS_ACTION2.</summary>
        Public _Xml As XElement
        Private WithEvents Ms As New MenuStrip With {.Dock = DockStyle.Top}
        Private WithEvents Cmnu As New ContextMenuStrip
        Private WithEvents Cmnu_Param As ToolStripItem = Cmnu.Items.Add("Paramètres")
        Private _External As ToolStrip()

        Public Sub New()
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Controls.Add(Ms)
        End Sub

        Friend Sub LoadMenu()
            Dim Dt = PolymorpheRévolution.GlobalFunctions.Pold.GetDataQuery("SELECT ID, ID_PARENT, LIBELLE, TYPE, AUTO_START FROM SYS_ACTION2 ORDER BY ORDRE, LIBELLE", "SYS_ACTION2")
            Dim Nodes As New Dictionary(Of Guid, XElement)
            For Each Dr As DataRow In Dt.Rows
                Nodes(Dr("ID")) = New XElement("Action", New XAttribute("Id", Dr("ID")), New XAttribute("Libelle", Dr("LIBELLE")),
                                               New XAttribute("Type", Dr("TYPE")), New XAttribute("AutoStart", Dr("AUTO_START")))
            Next
            _Xml = New XElement("Menu")
            For Each Dr As DataRow In Dt.Rows
                Dim Parent As XElement = Nothing
                If IsDBNull(Dr("ID_PARENT")) OrElse Not Nodes.TryGetValue(Dr("ID_PARENT"), Parent) Then Parent = _Xml
                Parent.Add(Nodes(Dr("ID")))
            Next
            Ms.Items.Clear()
            AddItems(Ms.Items, _Xml)
        End Sub

        Private Sub AddItems(Items As ToolStripItemCollection, X As XElement)
            For Each A In X.Elements("Action")
                Dim It As New ToolStripMenuItem(A.Attribute("Libelle").Value) With {.Tag = A}
                AddHandler It.Click, AddressOf Item_Click
                AddHandler It.MouseDown, AddressOf Item_MouseDown
                Items.Add(It)
                AddItems(It.DropDownItems, A)
            Next
        End Sub

        ''' <summary>Runs the actions of the tree marked to start on their own.</summary>
        Public Sub AutoStartAction(X As XElement)
            If X Is Nothing Then Return
            For Each A In X.Elements("Action")
                If A.Attribute("AutoStart").Value = "1" Then Pols.RunAction(New Guid(A.Attribute("Id").Value))
                AutoStartAction(A)
            Next
        End Sub

        ''' <summary>Shows the tool strips of the loaded object (Gutemberg's) under the menu.</summary>
        Public Sub LoadExternalToolStrip(Ts As ToolStrip())
            PolymorpheRévolution.PolyMenu2.ShowStrips(Me, _External, Ts)
        End Sub

        Friend Function HideDropDowns() As Boolean
            For Each It As ToolStripMenuItem In Ms.Items
                If It.DropDown.Visible Then
                    It.HideDropDown()
                    Return True
                End If
            Next
            Return False
        End Function

        Private Sub Item_Click(sender As Object, e As EventArgs)
            Dim A As XElement = sender.Tag
            If A.Attribute("Type").Value <> "Menu" Then Pols.RunAction(New Guid(A.Attribute("Id").Value))
        End Sub

        Private Sub Item_MouseDown(sender As Object, e As MouseEventArgs)
            If e.Button <> MouseButtons.Right Then Return
            Dim A As XElement = sender.Tag
            If A.Attribute("Type").Value <> "Etat" AndAlso A.Attribute("Type").Value <> "Fonction Séquoia" Then Return
            Cmnu.Tag = A
            Cmnu.Show(Cursor.Position)
        End Sub

        Private Sub Cmnu_Param_Click(sender As Object, e As EventArgs) Handles Cmnu_Param.Click
            Dim A As XElement = Cmnu.Tag
            Pols.EditAction(New Guid(A.Attribute("Id").Value), A.Attribute("Type").Value)
        End Sub
    End Class
End Namespace
