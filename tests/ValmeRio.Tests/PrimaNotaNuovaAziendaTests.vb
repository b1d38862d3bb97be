Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' On a new company made by the schema builder and Files\Azienda.sql's settings rows (AziendaNuova),
''' with the offices, projects and accounts of Contabilita and a cost account: the journal entry and
''' the offices' balances that the account classes and the balance order give.
''' </summary>
Public Class PrimaNotaNuovaAziendaTests
    Inherits Contabilita
    Implements IClassFixture(Of AziendaNuova)

    Public Sub New(ditta As AziendaNuova)
        MyBase.New(ditta)
        If Azienda.Sql(ditta.Db, "select * from conti where IdConto = 400").Rows.Count = 0 Then
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 52, 'B.7', 4, 1)", "Affitti")
        End If
    End Sub

    ''' <summary>Book-Keeping > journal entry (I_partita_doppia_ConValuta): a rent paid from the bank,
    ''' one line each confirmed with Enter, saved with Command1.</summary>
    <Fact>
    Public Sub LaPrimaNotaRegistraLeRighe()
        Dim f = Apri("I_partita_doppia_ConValuta")
        Controllo(f, "Data").Text = "15/03/2024"
        Scegli(f, "DcProgetto", 10000001)
        Controllo(f, "Data_report").Text = "15/03/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "Data_report"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Scegli(f, "DataCombo3", 1001)
        For Each riga In {New String() {"400", "Eurodepositi"}, New String() {"100", "Europrelievi"}}
            Azienda.ModaliChiuse(Sub()
                                     Scegli(f, "DCBItem", CInt(riga(0)))
                                     Controllo(f, "Description").Text = "Affitto marzo"
                                     Controllo(f, riga(1)).Text = "250"
                                     Azienda.Evento(Controllo(f, riga(1)), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
                                 End Sub)
        Next
        Clic(f, "Command1")
        Assert.Equal("100:0-250 400:250-0", Movimenti(Ultima()))
    End Sub
End Class
