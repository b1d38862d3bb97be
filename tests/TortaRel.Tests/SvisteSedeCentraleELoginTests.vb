Imports Xunit

''' <summary>
''' Slips in 002, through the forms' own code on a company with the tables of 007's
''' schema builder.
''' </summary>
<Collection("Programma")>
Public Class SvisteSedeCentraleELoginTests
    Private Shared ReadOnly Ditta As String = NuovaAzienda("AziendaCompleta.sql")

    Shared Sub New()
        Sql(Ditta, "INSERT INTO sede (IdSede, Città) VALUES (1, 'Sede')")
    End Sub

    ''' <summary>CaricaSedeCentrale: the head office confirmed twice (here an office whose IdSede is
    ''' not 1) stays one row, with the address of the office chosen.</summary>
    <Fact>
    Public Sub LaSedeCentraleConfermataDueVolteRestaUnaConIlSuoIndirizzo()
        Sql(Ditta, "DELETE FROM elencosedi; DELETE FROM sedecentrale; DELETE FROM stati")
        Dim stato = CInt(Sql(Ditta, "INSERT INTO stati (DescStato) VALUES ('Italia'); SELECT @@IDENTITY").Rows(0)(0))
        Sql(Ditta, "INSERT INTO elencosedi (Città, Indirizzo, StatoOProvincia, CAP, IdStato, TelefonoUfficio, NumeroFax, IndirizzoPostaElettronica, Note) VALUES ('Firenze', 'Via Roma 1', 'FI', '50100', @p0, '', '', '', '')", stato)
        Dim milano = CInt(Sql(Ditta, "INSERT INTO elencosedi (Città, Indirizzo, StatoOProvincia, CAP, IdStato, TelefonoUfficio, NumeroFax, IndirizzoPostaElettronica, Note) VALUES ('Milano', 'Via Po 2', 'MI', '20100', @p0, '', '', '', ''); SELECT @@IDENTITY", stato).Rows(0)(0))
        Dim messaggi = ModaliChiuse(Sub()
                                        For volta = 1 To 2
                                            Dim f As New CaricaSedeCentrale
                                            f.Show()
                                            Dim riga = f.DataGrid1.Rows.Cast(Of DataGridViewRow)().First(Function(x) CInt(x.Cells(0).Value) = milano)
                                            f.DataGrid1.CurrentCell = riga.Cells(1)
                                            Evento(f.DataGrid1, "OnDoubleClick", EventArgs.Empty)
                                            f.Command1.PerformClick()
                                        Next
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Dim r = Sql(Ditta, "SELECT Città, Indirizzo FROM sedecentrale")
        Assert.Equal(1, r.Rows.Count)
        Assert.Equal({"Milano", "Via Po 2"}, r.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
    End Sub

    ''' <summary>About's login: a user whose design right (A_Progetta) is off does not get it.</summary>
    <Fact>
    Public Sub IlLoginNonDaLaProgettazioneAChiNonCeLHa()
        Sql(Ditta, "DELETE FROM AbilitazioneAccessi")
        Sql(Ditta, "INSERT INTO AbilitazioneAccessi (NomeUtente, PaswUtente, Administrator, A_Inserisci, A_Cancella, A_Iva, A_Bilancio, A_DataBilancio, A_Personale, A_ArchivioStoria, A_PFinanza, A_Synchro, A_EmettiPagamenti, A_Progetta, Disabilita) VALUES ('mario', 'segreta', 0, 1, 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0)")
        Dim f As New About
        Dim messaggi = ModaliChiuse(Sub()
                                        f.Show()
                                        f.TxtUserName.Text = "mario"
                                        Tasto(f.TxtUserName, ChrW(13))
                                        f.TxtPassword.Text = "segreta"
                                        Tasto(f.TxtPassword, ChrW(13))
                                    End Sub)
        ChiudiForm()
        Assert.Empty(messaggi)
        Assert.True(AbilitazioneUtente.AB_Inserisci)
        Assert.False(AbilitazioneUtente.AB_Progetta)
    End Sub
End Class
