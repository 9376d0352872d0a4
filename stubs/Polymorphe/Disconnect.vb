' Stand-in for the maker's Disconnect (the laptop copy of the database kept in step with the office
' server) and StandardFunctions, written from their callers in src/Samarkand.vb.
Namespace Polymorphe3
    Public Class Disconnect
        Public Shared Function ServerIsLocal(Server As String) As Boolean
            Dim Host As String = Server.Split(","c)(0).Split("\"c)(0).Trim.ToLower
            Return {".", "(local)", "localhost", "127.0.0.1", Environment.MachineName.ToLower}.Contains(Host)
        End Function

        ''' <summary>The office server this copy follows, from the local settings (none by default).</summary>
        Public Shared Function GetLinkServer() As String
            Return GlobalFunctions.GetConfigElement("LinkServer")
        End Function

        ''' <summary>No link to another server exists here: the status bar says so.</summary>
        Public Shared Sub Synchro()
            GlobalFunctions.PolyStatusAlert("Synchronisation impossible avec " & GetLinkServer())
        End Sub
    End Class

    Public Class StandardFunctions
        ''' <summary>Makes the person of the current row (DESIGNATION) a user of the database.</summary>
        Public Function SQ_CreateUser() As Boolean
            Dim Name As String = GlobalFunctions.Pols.CurrentDatarow("DESIGNATION").ToString
            Try
                GlobalFunctions.Pold.ExecuteQuery("CREATE USER [" & Name.Replace("]", "]]") & "]")
                GlobalFunctions.Pold.AuthorizationForUser(Name)
                Return True
            Catch ex As Exception
                GlobalFunctions.PolyMessage(ex.Message, "Séquoia PX", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End Function
    End Class
End Namespace
