Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The VAT jobs of 005 on a company made on the stand-in, through the forms' own code: the VAT
''' register print, which reaches Access (the stand-in writes C:\coge\Reports\&lt;report&gt;.txt), the
''' monthly settlement and the e-invoice import.
''' </summary>
Public Class IvaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda
    ' The treatments' ids: invoice total, taxable at 22%, deductible VAT.
    Private TrTotale, TrImponibile, TrIva As Integer

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        ' The main menu, as the user reaches the VAT menu from it (it names the reports' database).
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>What a company holds before its first invoice: purchase register 1 (monthly
    ''' settlement, printed in final up to the end of 2023), the treatments (invoice total, taxable at 22% fully deductible, deductible, partly
    ''' deductible and non-deductible VAT),
    ''' the company's name and VAT number, a supplier.</summary>
    Private Sub ImpostaIva()
        For Each t In {"partitadoppia", "IvaSezionale", "IvaTrattamento", "IvaTipoTrattamento", "datiazienda", "contatti", "contatorepd"}
            Dati("DELETE FROM " & t)
        Next
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimoProgressivoAcquisti, UltimoProgressivoVendite, UltimaPaginaAcquisti, UltimaPaginaVendite) VALUES (1, 1, @p0, 1, 0, @p1, @p1, @p1, @p1, 0, 0, 0, 0)", "Acquisti", #12/31/2023#)
        ' The program knows the invoice total as treatment 1 (I_Iva's C_traiva = 1).
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Descrizione) VALUES (1, 'TF', 1, @p0); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('22', 2, 22, @p0, 1, 100)", "Imponibile 22%")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('IVA', 99, 22, @p0, 1, 100)", "Iva detraibile")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('IPD', 97, @p0, 1, 0)", "Iva parz. detraibile")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('IND', 98, @p0, 0, 0)", "Iva non detraibile")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva) VALUES ('TF', 1, @p0, 0)", "Totale")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva) VALUES ('IMP', 2, @p0, 1)", "Imponibile")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva) VALUES ('IVA', 99, @p0, 1)", "Iva")
        Dati("INSERT INTO datiazienda (Nome, PartitaIva) VALUES (@p0, '01234567890')", "Ditta Prova")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà) VALUES (7, @p0)", "Fornitore Uno")
        Dim id = Function(tipo As Integer) CInt(Azienda.Sql(Ditta.Db, "SELECT IdAutoNumber FROM IvaTrattamento WHERE Tipo = @p0", tipo).Rows(0)(0))
        TrTotale = id(1)
        TrImponibile = id(2)
        TrIva = id(99)
    End Sub

    ''' <summary>A purchase invoice as I_Iva posts it on register 1: the supplier's total, then the
    ''' taxable amount and the deductible VAT with no contact.</summary>
    Private Sub Acquisto(transazione As Integer, numero As Integer, data As Date, imponibile As Decimal)
        Dim iva = Math.Round(imponibile * 0.22D, 2)
        Dim riga = "INSERT INTO partitadoppia (NumeroTransazione, DataTransazione, IDContatto, SezIva, TipoIva, NumeroFattura, NumeroFatturaAcquisto, DataFattura, TraIva, Aliquota, QuotaDeduzione, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, IdSede) VALUES (@p0, @p1, @p8, 1, 'A', @p2, @p3, @p1, @p4, @p5, 100, @p6, @p7, @p6, @p7, 1)"
        Dati(riga, transazione, data, numero, "F-" & numero, TrTotale, 0, 0D, imponibile + iva, 7)
        Dati(riga, transazione, data, numero, "F-" & numero, TrImponibile, 22, imponibile, 0D, 0)
        Dati(riga, transazione, data, numero, "F-" & numero, TrIva, 22, iva, 0D, 0)
    End Sub

    ''' <summary>A sales invoice on register 1: the client's total, the taxable amount and the VAT due,
    ''' on the other side from a purchase.</summary>
    Private Sub Vendita(transazione As Integer, numero As Integer, data As Date, imponibile As Decimal)
        Dim iva = Math.Round(imponibile * 0.22D, 2)
        Dim riga = "INSERT INTO partitadoppia (NumeroTransazione, DataTransazione, IDContatto, SezIva, TipoIva, NumeroFattura, DataFattura, TraIva, Aliquota, QuotaDeduzione, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, IdSede) VALUES (@p0, @p1, @p7, 1, 'V', @p2, @p1, @p3, @p4, 100, @p5, @p6, @p5, @p6, 1)"
        Dati(riga, transazione, data, numero, TrTotale, 0, imponibile + iva, 0D, 7)
        Dati(riga, transazione, data, numero, TrImponibile, 22, 0D, imponibile, 0)
        Dati(riga, transazione, data, numero, TrIva, 22, 0D, iva, 0)
    End Sub

    Private Function RegistroIva() As Form
        Dim f = Azienda.Maschera("I_Iva_stamparegistri")
        Azienda.ModaliChiuse(Sub() f.Show())
        Dim tipo = Azienda.Controllo(Of ComboBox)(f, "Combo4")
        tipo.SelectedItem = "A"
        Dim sezionale = Azienda.Controllo(Of ComboBox)(f, "DCSezionale")
        sezionale.SelectedValue = 1D
        Azienda.Evento(sezionale, "OnSelectionChangeCommitted", EventArgs.Empty)
        Return f
    End Function

    <Fact>
    Public Sub IlRegistroIvaStampaOgniFatturaDellAnnoConImponibileEIvaEApreIlReport()
        ImpostaIva()
        Acquisto(1, 1, #3/10/2024#, 100D)
        Acquisto(2, 2, #4/20/2024#, 50D)
        File.Delete("C:/coge/Reports/StampaRegistroIva.txt")
        Dim f = RegistroIva()
        Azienda.Controllo(Of TextBox)(f, "Anno").Text = "2024"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command1").PerformClick())
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT NumeroFattura, Descrizione, ImponibileEuro, IvaDeducibile FROM StampaIva WHERE Aliquota = '22' ORDER BY ID")
        Assert.True(righe.Rows.Count = 2, String.Join("|", messaggi))
        Assert.Equal({"1", "100,00", "22,00"}, {CStr(righe.Rows(0)(0)), CStr(righe.Rows(0)(2)), CStr(righe.Rows(0)(3))})
        Assert.Equal({"2", "50,00", "11,00"}, {CStr(righe.Rows(1)(0)), CStr(righe.Rows(1)(2)), CStr(righe.Rows(1)(3))})
        Assert.Contains("Report: StampaRegistroIva", File.ReadAllText("C:/coge/Reports/StampaRegistroIva.txt"))
    End Sub

    <Fact>
    Public Sub LaLiquidazioneDelMeseSaldaLIvaDegliAcquistiConQuellaDelleVenditeDelMese()
        ImpostaIva()
        Acquisto(1, 1, #3/10/2024#, 100D)
        Vendita(2, 1, #3/15/2024#, 200D)
        Acquisto(3, 2, #4/20/2024#, 50D)
        File.Delete("C:/coge/Reports/LiquidazioneIvaEuro2023.txt")
        Dim f = Azienda.Maschera("I_IvaPreparaStampe")
        Azienda.ModaliChiuse(Sub() f.Show())
        Azienda.Controllo(Of TextBox)(f, "Mese").Text = "3"
        Azienda.Controllo(Of TextBox)(f, "Anno").Text = "2024"
        ' No credit of the month before is deducted.
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command6").PerformClick(), DialogResult.No)
        Dim iva = Azienda.Sql(Ditta.Db, "SELECT SUM(IvaDetraibile), MIN(Saldo) FROM ViewLiquidazioneIVA WHERE Tipo = 99")
        Assert.Equal(-22D, CDec(iva.Rows(0)(0)))
        Assert.Equal(-22D, CDec(iva.Rows(0)(1)))
        Assert.Contains("Report: LiquidazioneIvaEuro2023", File.ReadAllText("C:/coge/Reports/LiquidazioneIvaEuro2023.txt"))
    End Sub

    ''' <summary>An e-invoice (FatturaPA XML) imported as the user does it: Import, Yes, then the file
    ''' typed in the Open dialog; the form shows the document's total and the detail lines' totals.</summary>
    <Fact>
    Public Sub LaFatturaElettronicaImportataMostraTotaleERighe()
        Dim xml = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, "IT01234567890_FPR01.xml")
        File.WriteAllLines(xml, {"<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>01234567890</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Fornitore Acqua</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>",
            "<DatiGenerali>", "<DatiGeneraliDocumento>", "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>",
            "<Data>2024-03-15</Data>", "<Numero>15</Numero>", "<ImportoTotaleDocumento>122.00</ImportoTotaleDocumento>",
            "</DatiGeneraliDocumento>", "</DatiGenerali>", "<DatiBeniServizi>", "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>",
            "<Descrizione>Acqua</Descrizione>", "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>",
            "<PrezzoTotale>100.00</PrezzoTotale>", "<AliquotaIVA>22.00</AliquotaIVA>", "</DettaglioLinee>", "<DatiRiepilogo>",
            "<AliquotaIVA>22.00</AliquotaIVA>", "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>22.00</Imposta>",
            "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>", "</DatiBeniServizi>", "<DatiPagamento>",
            "<CondizioniPagamento>TP02</CondizioniPagamento>", "<DettaglioPagamento>", "<ModalitaPagamento>MP05</ModalitaPagamento>",
            "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>", "<ImportoPagamento>122.00</ImportoPagamento>",
            "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>"})
        ' The invoice's currency (Divisa EUR) is found among the company's currencies by its name's start.
        Dati("DELETE FROM Valute")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dim f = Azienda.Maschera("ImportaFE")
        Azienda.ModaliChiuse(Sub() f.Show())
        ' The Open dialog starts in the invoice's folder rather than in whatever folder Mono remembers.
        CType(f.GetType().GetField("_CommonDialog1Open", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).InitialDirectory = Path.GetDirectoryName(xml)
        Dim apri As New Timer With {.Interval = 1000}
        AddHandler apri.Tick, Sub()
                                  For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                      If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then
                                          For Each c In AllControls(d).Where(Function(x) x.Text = "*.xml")
                                              c.Text = xml
                                          Next
                                          d.AcceptButton.PerformClick()
                                      End If
                                  Next
                              End Sub
        apri.Start()
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Button2").PerformClick(), DialogResult.Yes)
        Finally
            apri.Dispose()
        End Try
        Assert.Equal("122,00", Azienda.Controllo(Of TextBox)(f, "TFatt").Text)
        Assert.Equal("100,00", Azienda.Controllo(Of TextBox)(f, "TImpDett").Text)
    End Sub

    ''' <summary>What invoice entry needs besides ImpostaIva: the views the login makes (CreaTutte,
    ''' as About runs it), the register's counters, a supplier (7) and a customer (8) whose registry
    ''' types give their accounts, a cost and a revenue account, and the VAT accounts of purchases
    ''' (row 1) and sales (row 2).</summary>
    Private Sub ImpostaRegistrazione()
        ImpostaIva()
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        For Each t In {"Valute", "tipoanagrafica", "ivaTabellaContiUtili"}
            Dati("DELETE FROM " & t)
        Next
        Dati("UPDATE IvaSezionale SET UltimaFatturaAcquisti = 0, UltimaFatturaVendite = 0")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("DELETE FROM conti WHERE IdConto BETWEEN 400 AND 699")
        Dim conto = Sub(id As Integer, nome As String, report As String, mastro As Integer) Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (@p0, @p1, @p2, 10000001, @p3)", id, nome, report, mastro)
        conto(400, "Fornitori", "D.7.1", 3)
        conto(410, "Clienti", "C.II.1", 2)
        conto(500, "Acquisti", "B.7.1", 4)
        conto(510, "Vendite", "A.1.1", 5)
        conto(600, "Iva a credito", "C.II.5", 2)
        conto(610, "Iva a debito", "D.12.1", 3)
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (3, @p0, 400), (4, @p1, 410)", "Fornitori", "Clienti")
        Dati("UPDATE contatti SET IdTipoAnagrafica = 3 WHERE IdContatto = 7")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) VALUES (8, @p0, 4)", "Cliente Uno")
        Dati("INSERT INTO ivaTabellaContiUtili (id, idconto, idconto1) VALUES (1, 600, 600), (2, 610, 610)")
    End Sub

    ''' <summary>Picks a combo's row by its value, as a click in its list does.</summary>
    Private Shared Sub Scegli(f As Form, nome As String, valore As Integer)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty))
        c.SelectedIndex = Enumerable.Range(0, c.Items.Count).First(Function(k) CInt(CType(c.Items(k), DataRowView)(c.ValueMember)) = valore)
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Types invoice F-15 of 15/03/2024 into I_Iva, opened from the VAT menu, as the user
    ''' does: type, register 1, dates, contact, number, then each line: treatment, the account when
    ''' the treatment gives none, currency, amount (Enter with 0 on Eurodepositi moves to
    ''' Europrelievi) and Enter. The line that balances the invoice asks to save it; Yes.</summary>
    Private Sub Registra(tipo As String, contatto As Integer, ParamArray righe()() As Object)
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_Iva", True))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Command1").PerformClick())
        Dim f = Azienda.Maschera("I_Iva")
        Dim tipi = Azienda.Controllo(Of ComboBox)(f, "Combo4")
        tipi.SelectedItem = tipo
        Azienda.ModaliChiuse(Sub() Azienda.Evento(tipi, "OnLeave", EventArgs.Empty))
        Scegli(f, "DCSezionale", 1)
        Dim giorno = "15/03/2024"
        Azienda.Controllo(Of TextBox)(f, "Data").Text = giorno
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = giorno
        Scegli(f, "DataCombo2", contatto)
        Azienda.Controllo(Of TextBox)(f, "DataFattura").Text = giorno
        Azienda.Controllo(Of TextBox)(f, "NumeroFattura").Text = "F-15"
        Dim invio = Sub(campo As String, importo As String)
                        Dim box = Azienda.Controllo(Of TextBox)(f, campo)
                        box.Text = importo
                        Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), DialogResult.Yes)
                    End Sub
        For Each riga In righe
            Scegli(f, "DCIvaTrattamento", CInt(riga(0)))
            Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCBItem"), "OnEnter", EventArgs.Empty))
            If riga(1) IsNot Nothing Then Scegli(f, "DCBItem", CInt(riga(1)))
            Azienda.Controllo(Of TextBox)(f, "DescrizioneRiga").Text = "Fattura F-15"
            Scegli(f, "DataCombo3", 1001)
            If CStr(riga(2)) = "Europrelievi" Then invio("Eurodepositi", "0")
            invio(CStr(riga(2)), CStr(riga(3)))
        Next
    End Sub

    Private Function Registrate() As String()
        Return Azienda.Sql(Ditta.Db, "SELECT IdConto, IdContatto, TipoIva, NumeroFattura, NumeroFatturaAcquisto, EuroDepositi, EuroPrelievi FROM partitadoppia ORDER BY IdConto").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) CStr(If(IsDBNull(o), "-", o))))).ToArray()
    End Function

    ''' <summary>A purchase: the supplier's account (from its registry type) in credit for the
    ''' total, the cost and the deductible VAT (purchase VAT account) in debit; the register gives
    ''' it its number 1.</summary>
    <Fact>
    Public Sub LaFatturaDAcquistoInseritaVaInPartitaDoppiaColNumeroDelRegistro()
        ImpostaRegistrazione()
        Registra("A", 7, {TrTotale, Nothing, "Europrelievi", "122"}, {TrImponibile, 500, "Eurodepositi", "100"}, {TrIva, Nothing, "Eurodepositi", "22"})
        Assert.Equal({"400 7 A 1 F-15 0,00 122,00", "500 - A 1 F-15 100,00 0,00", "600 0 A 1 F-15 22,00 0,00"}, Registrate())
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "SELECT UltimaFatturaAcquisti FROM IvaSezionale").Rows(0)(0)))
    End Sub

    ''' <summary>A sale: the customer in debit, the revenue and the VAT due (sales VAT account) in
    ''' credit; the sales counter numbers it, and the number is also the document's.</summary>
    <Fact>
    Public Sub LaFatturaDiVenditaInseritaVaInPartitaDoppiaColNumeroDelRegistro()
        ImpostaRegistrazione()
        Registra("V", 8, {TrTotale, Nothing, "Eurodepositi", "244"}, {TrImponibile, 510, "Europrelievi", "200"}, {TrIva, Nothing, "Europrelievi", "44"})
        Assert.Equal({"410 8 V 1 1 244,00 0,00", "510 - V 1 1 0,00 200,00", "610 0 V 1 1 0,00 44,00"}, Registrate())
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "SELECT UltimaFatturaVendite FROM IvaSezionale").Rows(0)(0)))
    End Sub

    Private Shared Iterator Function AllControls(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In AllControls(x)
                Yield y
            Next
        Next
    End Function
End Class
