''' <summary>
''' The program's own functions that a "Séquoia function" action runs by name (public Sq_ methods,
''' listed by ParamSequoiaFunction), with the values saved for that action.
''' </summary>
Partial Public Class SequoiaFunctions
    Private _Pold As PolyData.PolyData

    Public Sub New(Pold As PolyData.PolyData)
        _Pold = Pold
    End Sub

    ''' <summary>
    ''' Converts a PDF to PDF/A with the program named by parameter "Chemin_Logiciel_PDFA", called as
    ''' "converter source destination"; an empty destination converts the file in place.
    ''' </summary>
    Public Sub Sq_Pdf_To_PdfA(Filename As String, Destination As String)
        Dim Converter As String = _Pold.GetParameter("Chemin_Logiciel_PDFA", "")
        If Converter = "" OrElse Not IO.File.Exists(Filename) Then Exit Sub
        If Destination = "" Then Destination = Filename
        ' The converter is an outside program: off Windows it takes the paths with "/".
        If IO.Path.DirectorySeparatorChar = "/"c Then Filename = Filename.Replace("\", "/") : Destination = Destination.Replace("\", "/")
        Process.Start(Converter, """" & Filename & """ """ & Destination & """").WaitForExit()
    End Sub
End Class
