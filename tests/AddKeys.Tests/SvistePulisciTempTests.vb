Imports Xunit

''' <summary>
''' Slips in AddKeys' work-table sweep.
''' </summary>
Public Class SvistePulisciTempTests

    ''' <summary>PulisciTemp on a company whose connection has dropped cannot open its list of work
    ''' tables; it ends instead of looping on the list forever.</summary>
    <Fact>
    Public Sub PulisciTemp_con_la_connessione_caduta_finisce()
        Dim a = NuovaAzienda()
        Try
            ApriAzienda(a)
            cn.Close()
            Dim filo As New System.Threading.Thread(AddressOf PulisciTemp) With {.IsBackground = True}
            filo.Start()
            Assert.True(filo.Join(60000), "PulisciTemp did not end")
        Finally
            Elimina(a)
        End Try
    End Sub
End Class
