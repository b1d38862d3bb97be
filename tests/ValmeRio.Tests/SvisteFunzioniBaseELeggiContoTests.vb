Imports Xunit

''' <summary>
''' Slips in the shared reading functions (Funzioni_base, Funzioni_leggi_conto_fornitori):
''' the supplier name that the payment jobs put in a description, the compensation account of the
''' transfers' settings, and the zero-padding of a number longer than its width.
''' </summary>
Public Class SvisteFunzioniBaseELeggiContoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A contact with no company name (a person): F_NomeAn, which the payment jobs
    ''' (PagamentiEmissione2, PagamentiEmissione4) append to "Pag.Fatt.", gives "" (the null name
    ''' was cast to a String and raised).</summary>
    <Fact>
    Public Sub IlNomeDiUnContattoSenzaRagioneSocialeEVuoto()
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, IdTipoAnagrafica) values (7801, 2)")
        Assert.Equal("", CStr(Azienda.Chiama("Funzioni_leggi_conto_fornitori", "F_NomeAn", 7801)))
    End Sub

    ''' <summary>The compensation account (row 11 of TabellaContiUtiliTransfersHq) and the loan
    ''' account it falls back to (row 7) are not set: F_ContoCompensazioni gives 0, the value that
    ''' Movimenti_mastri_trasf warns on (the null account was cast to a Double and raised).</summary>
    <Fact>
    Public Sub IlContoCompensazioniNonImpostatoDaZero()
        Azienda.Sql(Ditta.Db, "delete from TabellaContiUtiliTransfersHq where id = 11")
        Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (11, NULL, @p0)", "Compensazione Fondi Tra Progetti")
        Azienda.Sql(Ditta.Db, "update TabellaContiUtiliTransfersHq set IDConto = NULL where id = 7")
        Try
            Assert.Equal(0.0, CDbl(Azienda.Chiama("Funzioni_leggi_conto_fornitori", "F_ContoCompensazioni")))
        Finally
            Azienda.Sql(Ditta.Db, "update TabellaContiUtiliTransfersHq set IDConto = 220 where id = 7")
        End Try
    End Sub

    ''' <summary>FormatIntZero of 12345 on 3 digits gives "123", cut as the code says (the cut value
    ''' was overwritten by the whole number).</summary>
    <Fact>
    Public Sub UnNumeroPiuLungoDelFormatoVieneTagliato()
        Assert.Equal("123", CStr(Azienda.Chiama("Funzioni_base", "FormatIntZero", 12345, 3, "0")))
    End Sub
End Class
