Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the import of the purchase e-invoices of the VAT menu (ImportaFEIVA_ACQ):
''' how it reads an invoice into its staging table, and the supplier lists it shows.
''' </summary>
Public Class SvisteImportaFEIvaAcquistiTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>A supplier (type 10, account 400 of mastro 2) with no badge, a customer (type 4,
    ''' account 410 of mastro 3), and the purchase import form opened as the VAT menu opens it.</summary>
    Private Function Maschera() As Form
        For Each t In {"contatti", "tipoanagrafica", "Valute"}
            Dati("DELETE FROM " & t)
        Next
        Dati("DELETE FROM conti WHERE IdConto IN (400, 410)")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (400, @p0, 'D.7.1', 10000001, 2)", "Fornitori")
        Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (410, @p0, 'C.II.1', 10000001, 3)", "Clienti")
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (10, @p0, 400), (4, @p1, 410)", "Fornitori", "Clienti")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, PartitaIva, IdTipoAnagrafica) VALUES (7, @p0, '05555555555', 10), (8, @p1, '09876543210', 4)", "Fornitore Acqua", "Cliente Uno")
        ' The start's update (Avvio runs UpdateTables), which makes the e-invoices' code tables, and
        ' the views the login makes (About runs CreaTutte).
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "UpdateTables"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaFEIVA_ACQ", True))
        Return Azienda.Maschera("ImportaFEIVA_ACQ")
    End Function

    Private Shared Function Voci(c As ComboBox) As List(Of String)
        Return c.Items.Cast(Of Object).Select(Function(x) c.GetItemText(x).Trim()).ToList()
    End Function

    ''' <summary>The purchase invoice FT.16 of 15/03/2024 of the supplier: water at 22% and books at
    ''' 10% (its VAT summary lists the 10% rate first), with a 4% withholding of payment reason A.
    ''' The staging rows keep the invoice's number, the withholding's rate and reason, and each line
    ''' its own VAT rate.</summary>
    <Fact>
    Public Sub LaFatturaDAcquistoSiLeggeComeÈScritta()
        Dim f = Maschera()
        Dim xml = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, "IT05555555555_ACQ68.xml")
        File.WriteAllLines(xml, {"<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>05555555555</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Fornitore Acqua</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>",
            "<DatiGenerali>", "<DatiGeneraliDocumento>", "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>",
            "<Data>2024-03-15</Data>", "<Numero>FT.16</Numero>", "<DatiRitenuta>", "<TipoRitenuta>RT02</TipoRitenuta>",
            "<ImportoRitenuta>6.00</ImportoRitenuta>", "<AliquotaRitenuta>4.00</AliquotaRitenuta>", "<CausalePagamento>A</CausalePagamento>",
            "</DatiRitenuta>", "<ImportoTotaleDocumento>232.00</ImportoTotaleDocumento>", "</DatiGeneraliDocumento>", "</DatiGenerali>",
            "<DatiBeniServizi>", "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>", "<Descrizione>Acqua</Descrizione>",
            "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>", "<PrezzoTotale>100.00</PrezzoTotale>",
            "<AliquotaIVA>22.00</AliquotaIVA>", "</DettaglioLinee>", "<DettaglioLinee>", "<NumeroLinea>2</NumeroLinea>",
            "<Descrizione>Libri</Descrizione>", "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>",
            "<PrezzoTotale>100.00</PrezzoTotale>", "<AliquotaIVA>10.00</AliquotaIVA>", "</DettaglioLinee>", "<DatiRiepilogo>",
            "<AliquotaIVA>10.00</AliquotaIVA>", "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>10.00</Imposta>",
            "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>", "<DatiRiepilogo>", "<AliquotaIVA>22.00</AliquotaIVA>",
            "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>22.00</Imposta>", "<EsigibilitaIVA>I</EsigibilitaIVA>",
            "</DatiRiepilogo>", "</DatiBeniServizi>", "<DatiPagamento>", "<CondizioniPagamento>TP02</CondizioniPagamento>",
            "<DettaglioPagamento>", "<ModalitaPagamento>MP05</ModalitaPagamento>", "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>",
            "<ImportoPagamento>226.00</ImportoPagamento>", "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>"})
        Dim messaggi = SvisteSyvabexTests.Importa(f, xml)
        Dim temp = "FE_Temp" & CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim testa = Azienda.Sql(Ditta.Db, "SELECT Numero, AlRitFisc, CausaleRF FROM " & temp & " WHERE ID = 1")
        Assert.True(testa.Rows.Count = 1, String.Join(" | ", messaggi))
        Dim r0 = testa.Rows(0)
        Assert.Equal("FT.16 4,00 A", CStr(r0(0)) & " " & If(IsDBNull(r0(1)), "NULL", CDec(r0(1)).ToString("0.00")) & " " & If(IsDBNull(r0(2)), "NULL", CStr(r0(2))))
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT Descrizione, AliquotaIVA FROM " & temp & " ORDER BY ID").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & " " & CDec(r(1)).ToString("0.00")).ToList()
        Assert.True({"Acqua 22,00", "Libri 10,00"}.SequenceEqual(righe), String.Join(" | ", righe) & " / " & String.Join(" | ", messaggi))
    End Sub

    ''' <summary>The form's supplier lists: the supplier with no badge shows by name, and the
    ''' registry types are those of the suppliers only.</summary>
    <Fact>
    Public Sub LeListeDeiFornitoriMostranoSoloIFornitoriColNome()
        Dim f = Maschera()
        Assert.Equal({"Fornitore Acqua"}, Voci(Azienda.Controllo(Of ComboBox)(f, "DcContatti")))
        Assert.Equal({"Fornitori"}, Voci(Azienda.Controllo(Of ComboBox)(f, "DataTipoAnagr")))
    End Sub
End Class
