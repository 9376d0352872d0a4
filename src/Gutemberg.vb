' Declares the designer-side part of the Gutemberg user control: its disposal logic, the menu
' items, background worker and tab control declared WithEvents, and private fields for report,
' mail, printing and path state. The WithEvents declarations let handler methods attach through
' Handles clauses. The three public events are for the hosting form to subscribe to. Nothing in
' this part reads or assigns the fields.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports PolymorpheRévolution
Imports System.Data.OleDb
Imports OnBarcode.Barcode.WinForms.BarcodeProfessional
Imports System.Environment


#Disable Warning IDE0051 ' Supprimer les membres privés inutilisés
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Gutemberg
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is still disposed if releasing the component
        ' container throws.
        Try
            ' The container is released only on an explicit Dispose call (disposing True), and
            ' only if the designer created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new instance to any WithEvents field moves its Handles-bound handlers to that
    ''' instance.
    ''' </summary>
    Friend WithEvents Cmnu_HTML As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' When started from the UI thread, this worker raises its progress and completion events back
    ''' on that thread.
    ''' </summary>
    Friend WithEvents Bg As System.ComponentModel.BackgroundWorker
    Friend WithEvents CmnuTC As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSClosedAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Ts_UpdateField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsCopy As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents TSCopyExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSCopyWord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSCopyHTML As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FnPerso As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_OpenDir As System.Windows.Forms.ToolStripMenuItem


    ''' <summary>
    ''' IDE0051 is suppressed around these fields, so any private member left unused raises no
    ''' analyzer warning.
    ''' </summary>
    Private _Filename As String
    Private _DispatchNo As Short
    Private _MailTo As String
    Private _MailFrom As String
    Private _ExportPDFName As String
    Private DocAssociates As String
    Private _SubjectMail As String
    Private _BodyMail As String
    Private CCAuto As String
    Private CCIAuto As String

    Private _Sl As Collection
    Private _Pols As Polymorphes
    Private _SPanel As SecondPanel


    ''' <summary>
    ''' RaiseEvent on these does nothing when no host has subscribed.
    ''' </summary>
    Public Event Print As PrintEventHandler
    Public Event FunctionPerso As FunctionPersoEventHandler
    Private _ReportName As String
    Private _Shortname As String
    Private _Refresh As Boolean
    Private _StopEvt As Boolean
    Private _Control As Boolean
    Private Assemblées As Boolean
    Private Nombre_Copie As Integer
    Private TraceImprim As String
    Private _Pold As PolyData.PolyData
    Private _DefaultPath As String
    Private Crystal As Boolean
    Private Erreur As Boolean
    Private NewPage As Integer
    Private SubjectDispatch As String
    Private BodyDispatch As String
    Private _LocalPath As String


#Enable Warning IDE0051 ' Supprimer les membres privés inutilisés


    Public Event GetValue As GetValueEventHandler
    Friend WithEvents Tc As TabControl
    ''' <summary>
    ''' P and _Pold have the same type but are separate fields.
    ''' </summary>
    Private P As PolyData.PolyData

    Private LinkPath As String
End Class
