Imports System.IO
Imports Xunit

Public Class AddKeysTests

    Private Shared Function Minuscole(l As IEnumerable(Of String)) As List(Of String)
        Return l.Select(Function(s) s.ToLowerInvariant()).OrderBy(Function(s) s).ToList()
    End Function

    ''' <summary>What a run leaves in a company: its keys, the one-time steps done, the tax rows.</summary>
    Private Shared Function Stato(nome As String) As List(Of String)
        Dim l = Minuscole(Chiavi(nome))
        l.AddRange(Righe(nome, "select Descrizione, SiNo from FlagFatto order by ID"))
        l.AddRange(Righe(nome, "select count(*) from F24_Regioni"))
        Return l
    End Function

    ''' <summary>Starts the program from the working folder and waits for it to end on its own.</summary>
    Friend Shared Sub Avvia()
        Dim info As New ProcessStartInfo("mono", """" & GetType(Avvio).Assembly.Location & """") With {.UseShellExecute = False}
        Using p = Process.Start(info)
            If Not p.WaitForExit(300000) Then p.Kill() : p.WaitForExit()
            Assert.True(p.HasExited AndAlso p.ExitCode = 0, "AddKeys did not end by itself")
        End Using
    End Sub

    ' K-1..K-5: the program goes through every registered company and gives each its keys; run
    ' again it finds them there and changes nothing.
    <Fact>
    Public Sub Il_programma_aggiunge_le_chiavi_a_ogni_azienda_e_ripetuto_non_cambia_nulla()
        Dim a = NuovaAzienda(), b = NuovaAzienda()
        Try
            Registra(a)
            Registra(b)
            Assert.Empty(Chiavi(a))

            Avvia()

            Dim prima As New List(Of List(Of String))
            For Each n In {a, b}
                Assert.Equal(Minuscole(ChiaviAcquisti), Minuscole(Chiavi(n)))
                prima.Add(Stato(n))
            Next

            Avvia()

            Assert.Equal(prima(0), Stato(a))
            Assert.Equal(prima(1), Stato(b))
        Finally
            Elimina(a)
            Elimina(b)
        End Try
    End Sub

    ' K-2: work tables are dropped by prefix; one named just as its prefix, and the others, stay.
    <Fact>
    Public Sub PulisciTemp_toglie_le_tabelle_di_lavoro()
        Dim a = NuovaAzienda("CREATE TABLE tempProva (id int NULL)", "CREATE TABLE TempLgg (id int NULL)")
        Try
            ApriAzienda(a)
            PulisciTemp()
            cn.Close()
            Dim tabelle = Minuscole(Righe(a, "select TABLE_NAME from INFORMATION_SCHEMA.TABLES"))
            Assert.DoesNotContain("tempprova", tabelle)
            Assert.Contains("templgg", tabelle)
            Assert.Contains("acquisti", tabelle)
        Finally
            Elimina(a)
        End Try
    End Sub

    ' K-3/K-4: the one-time steps run once, flagged in FlagFatto; a table they made keeps its rows
    ' on the next run.
    <Fact>
    Public Sub UpdateTables_esegue_i_passi_una_volta_sola()
        Dim a = NuovaAzienda()
        Try
            ApriAzienda(a)
            UpdateTables()
            Dim rs As New ADODB.Recordset
            rs.Open("select * from CambiaDiretto", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rs.AddNew()
            rs.Fields("Tasso").Value = 2.5
            rs.Update()
            rs.Close()
            UpdateTables()
            cn.Close()
            Assert.Equal({"CreaNewTabellaCambi|True", "AbilitaTabPd2|True", "CreaPD_users|True", "CreaTabelleAdE1|True", "CaricaTabelleAdE1|True", "CreaFattureElettroniche12|True"}, Righe(a, "select Descrizione, SiNo from FlagFatto order by ID"))
            Assert.Equal({"1"}, Righe(a, "select count(*) from CambiaDiretto"))
            Assert.NotEqual({"0"}, Righe(a, "select count(*) from FE_Stati"))
        Finally
            Elimina(a)
        End Try
    End Sub

    ' K-4 error path: a statement that cannot run is written to C:\Coge\query.txt, the last one kept.
    <Fact>
    Public Sub Le_istruzioni_non_eseguite_vanno_in_query_txt()
        Dim a = NuovaAzienda()
        Try
            File.Delete("C:/Coge/query.txt")
            ApriAzienda(a)
            ' FE_CodiciDiCarica is gone and its load step is cleared to run again, so its INSERT fails.
            UpdateTables()
            cn.Execute("DROP TABLE FE_CodiciDiCarica")
            F_EliminoEseguoSP("CaricaTabelleAdE1")
            UpdateTables()
            cn.Close()
            Assert.StartsWith("INSERT INTO FE_CodiciDiCarica", File.ReadAllText("C:/Coge/query.txt").Trim())
        Finally
            Elimina(a)
        End Try
    End Sub
End Class
