Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the import of a sales e-invoice (ImportaFEIVA_VEN, opened from the VAT
''' menu): the reading of the file (LeggiFE, SotituisciDes) and the registration date a VAT
''' register gives (CaricaDataReg).
''' </summary>
Public Class SvisteImportaFEIvaVenditeTests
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

    ''' <summary>The sales invoice 16 of 15/03/2024 to the customer with VAT number 09876543210:
    ''' a line of 100 at 22% and one of 50 at 10%, its summary listing the 10% rate first, and a
    ''' withholding of 23% for reason A, paid on 14/04/2024.</summary>
    Private Function Fattura() As String
        Dim file = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, "IT01234567890_VEN02.xml")
        IO.File.WriteAllLines(file, {"<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>01234567890</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Ditta Prova</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "<CessionarioCommittente>", "<DatiAnagrafici>",
            "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>", "<IdCodice>09876543210</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>",
            "<Denominazione>Cliente Uno</Denominazione>", "</Anagrafica>", "</DatiAnagrafici>", "</CessionarioCommittente>",
            "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>", "<DatiGenerali>", "<DatiGeneraliDocumento>",
            "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>", "<Data>2024-03-15</Data>", "<Numero>16</Numero>",
            "<DatiRitenuta>", "<TipoRitenuta>RT02</TipoRitenuta>", "<ImportoRitenuta>23.00</ImportoRitenuta>",
            "<AliquotaRitenuta>23.00</AliquotaRitenuta>", "<CausalePagamento>A</CausalePagamento>", "</DatiRitenuta>",
            "<ImportoTotaleDocumento>177.00</ImportoTotaleDocumento>", "</DatiGeneraliDocumento>", "</DatiGenerali>",
            "<DatiBeniServizi>", "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>", "<Descrizione>Consulenza</Descrizione>",
            "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>", "<PrezzoTotale>100.00</PrezzoTotale>",
            "<AliquotaIVA>22.00</AliquotaIVA>", "</DettaglioLinee>", "<DettaglioLinee>", "<NumeroLinea>2</NumeroLinea>",
            "<Descrizione>Manuale</Descrizione>", "<Quantita>1.00</Quantita>", "<PrezzoUnitario>50.00</PrezzoUnitario>",
            "<PrezzoTotale>50.00</PrezzoTotale>", "<AliquotaIVA>10.00</AliquotaIVA>", "</DettaglioLinee>", "<DatiRiepilogo>",
            "<AliquotaIVA>10.00</AliquotaIVA>", "<ImponibileImporto>50.00</ImponibileImporto>", "<Imposta>5.00</Imposta>",
            "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>", "<DatiRiepilogo>", "<AliquotaIVA>22.00</AliquotaIVA>",
            "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>22.00</Imposta>", "<EsigibilitaIVA>I</EsigibilitaIVA>",
            "</DatiRiepilogo>", "</DatiBeniServizi>", "<DatiPagamento>", "<CondizioniPagamento>TP02</CondizioniPagamento>",
            "<DettaglioPagamento>", "<ModalitaPagamento>MP05</ModalitaPagamento>", "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>",
            "<ImportoPagamento>154.00</ImportoPagamento>", "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>",
            "</p:FatturaElettronica>"})
        Return file
    End Function

    ''' <summary>The form, its code tables made, with the invoice imported through Button2 as the user
    ''' runs it: Yes, then the file typed in the Open dialog.</summary>
    Private Function Importata() As Form
        Dati("DELETE FROM Valute")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("AgenziaDelleEntrateDati", "AltreTabelleFatturaEl"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaFEIVA_VEN", True))
        Dim f = Azienda.Maschera("ImportaFEIVA_VEN")
        Dim xml = Fattura()
        SvisteSyvabexTests.Importa(f, xml)
        Return f
    End Function

    Private Function Riga(id As Integer) As DataRow
        Return Azienda.Sql(Ditta.Db, "SELECT * FROM FE_Temp" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " WHERE ID = @p0", id).Rows(0)
    End Function

    ''' <summary>The summary's rates do not reach the lines: after its last line the body is closed
    ''' (&lt;/DettaglioLinee&gt;), so the second line keeps its own 10% although the summary lists
    ''' 22% last.</summary>
    <Fact>
    Public Sub LUltimaRigaTieneLaSuaAliquotaIva()
        Importata()
        Dim r = Riga(2)
        Assert.Equal(10D, CDec(r("AliquotaIVA")))
        Assert.Equal(5D, CDec(r("QuotaIVA")))
    End Sub

    ''' <summary>A withholding at 23% for reason A: the rate and the reason are read as the file
    ''' gives them.</summary>
    <Fact>
    Public Sub LaRitenutaTieneAliquotaECausaleDelFile()
        Importata()
        Dim r = Riga(1)
        Assert.Equal(23D, If(IsDBNull(r("AlRitFisc")), 0D, CDec(r("AlRitFisc"))))
        Assert.Equal("A", If(IsDBNull(r("CausaleRF")), "", CStr(r("CausaleRF"))))
    End Sub

    ''' <summary>A sales register (type V) proposes as registration date its own last sales date, not
    ''' the last purchase date.</summary>
    <Fact>
    Public Sub LaVenditaPrendeLaDataDelleVendite()
        Dati("DELETE FROM IvaSezionale")
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimoProgressivoAcquisti, UltimoProgressivoVendite, UltimaPaginaAcquisti, UltimaPaginaVendite, UltimaFatturaAcquisti, UltimaFatturaVendite) VALUES (1, 1, @p0, 1, 0, @p1, @p1, @p2, @p3, 0, 0, 0, 0, 0, 0)", "Vendite", #1/10/2024#, #3/20/2024#, #1/1/2024#)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaFEIVA_VEN", True))
        Dim f = Azienda.Maschera("ImportaFEIVA_VEN")
        Dim campi = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        f.GetType().GetField("Tipoiva", campi).SetValue(f, "V")
        f.GetType().GetField("Sezionale_Iva", campi).SetValue(f, 1.0)
        Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("CaricaDataReg", campi).Invoke(f, Nothing))
        Assert.Equal(#3/20/2024#, CDate(Azienda.Controllo(Of TextBox)(f, "Data").Text))
    End Sub

    ''' <summary>The invoice registered (Command8) as a sale (type V) in the VAT section the form
    ''' proposes (1), on a company that has no VAT section yet: the posting says that no VAT number
    ''' came and ends without a ledger row, instead of asking for the number again and again.</summary>
    <Fact>
    Public Sub SenzaSezionaleIvaLaRegistrazioneSiFerma()
        For Each t In {"partitadoppia", "IvaSezionale", "CondizioniPagamento", "progetti", "elencosedi"}
            Dati("DELETE FROM " & t)
        Next
        Dati("INSERT INTO elencosedi (Città) VALUES (@p0)", "Roma")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) VALUES (10000001, @p0, 1, 0, 1001)", "ONG")
        Dati("INSERT INTO CondizioniPagamento (Descrizione, NRrate) VALUES (@p0, 1)", "Rimessa diretta")
        Dim f = Importata()
        Azienda.Controllo(Of ComboBox)(f, "Combo4").SelectedItem = "V"
        Scegli(f, "DCProgetti", 10000001)
        Scegli(f, "DataPagamto", CInt(Azienda.Sql(Ditta.Db, "SELECT IDPagamento FROM CondizioniPagamento").Rows(0)(0)))
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "15/03/2024"
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = "15/03/2024"
        ' The summary rows' account and VAT treatment, as the grid's handler writes them.
        Dati("UPDATE FE_Temp" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " SET IdConto = 520, IdTraiva = 1 WHERE ImponibileImporto <> 0")
        Dim messaggi As List(Of String)
        Using New Threading.Timer(Sub()
                                      Console.Error.WriteLine("ImportaFEIVA_VEN: the registration did not end")
                                      Environment.Exit(1)
                                  End Sub, Nothing, 120000, Threading.Timeout.Infinite)
            messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command8").PerformClick())
        End Using
        Assert.Contains("Numero IVA non assegnato: controllare sezionale e tipo IVA", messaggi)
        Assert.Equal(0, CInt(Azienda.Sql(Ditta.Db, "SELECT COUNT(*) FROM partitadoppia").Rows(0)(0)))
    End Sub

    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        c.SelectedValue = valore
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty))
    End Sub
End Class
