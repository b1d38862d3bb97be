Imports Xunit

''' <summary>
''' Slips in the shared reading functions (Funzioni_base, Funzioni_leggi_conto_fornitori):
''' the supplier name that the payment jobs put in a description, the compensation account of the
''' transfers' settings, the staff-loan account of the closings' settings, and the zero-padding of a number longer than its width.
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

    ''' <summary>The staff-loan account (row 106 of TabellaContiUtili, "Prestito di personale a
    ''' progetti") set to 399001 and the expenses to allocate (row 105) to 1496001: F_PdCPrestitoStaf
    ''' gives 399001 (it read row 105 and gave the expenses' account).</summary>
    <Fact>
    Public Sub IlContoPrestitoDiPersonaleLeggeLaSuaRiga()
        For Each riga In {New Object() {105, "Spese da allocare", 1496001}, New Object() {106, "Prestito di personale a progetti", 399001}}
            Azienda.Sql(Ditta.Db, "delete from TabellaContiUtili where id = @p0", riga(0))
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, Description, IdConto, IdConto1) values (@p0, @p1, 0, @p2)", riga(0), riga(1), riga(2))
        Next
        Assert.Equal(399001.0, CDbl(Azienda.Chiama("Funzioni_leggi_conto_fornitori", "F_PdCPrestitoStaf")))
    End Sub

    ''' <summary>FormatIntZero of 12345 on 3 digits gives "123", cut as the code says (the cut value
    ''' was overwritten by the whole number).</summary>
    <Fact>
    Public Sub UnNumeroPiuLungoDelFormatoVieneTagliato()
        Assert.Equal("123", CStr(Azienda.Chiama("Funzioni_base", "FormatIntZero", 12345, 3, "0")))
    End Sub
End Class
