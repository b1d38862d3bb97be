' Runs two e-invoice import forms end to end against the fixture's database. Each test seeds
' tables through Dati, writes the invoice XML with Xml into a temp folder named after the
' database, then clicks the form's Button2 through Importa, which answers the Open dialog from a
' timer. The sales test then fills the form's choices, posts with Command8 and checks the rows in
' partitadoppia. The purchase test only checks the supplier the import picked. Both tests share
' the fixture's database, so each one deletes the tables whose contents it needs exact.
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' VAT jobs of 005 that came out wrong on a slip of the program's own code: the import of a sales
''' e-invoice (ImportaFEIVA_VEN, opened from the VAT menu) posted its VAT on the purchases' account,
''' and the import of a purchase e-invoice (ImportaFE) did not find its supplier by name.
''' </summary>
Public Class SvisteSyvabexTests
    Implements IClassFixture(Of Azienda), IDisposable

    ''' <summary>
    ''' The fixture shared by both tests; its Db names the database every query targets and the temp
    ''' folder of the XML files.
    ''' </summary>
    Private ReadOnly Ditta As Azienda

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the company is opened and the VAT and insert
    ''' rights set again before every test.
    ''' </summary>
    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
    End Sub

    ''' <summary>
    ''' xUnit calls this after each test, so no form is left open for the next one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>The sales invoice 15 of 15/03/2024 to the customer with VAT number 09876543210:
    ''' 100 taxable at 22%, 22 VAT, 122 in all.</summary>
    Private Function Fattura() As String
        ' The seller's VAT number matches the one given to datiazienda below, the buyer's matches
        ' contact 8, and 100 + 22 gives the total of 122.
        Return Xml("IT01234567890_VEN01.xml", "<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>01234567890</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Ditta Prova</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "<CessionarioCommittente>", "<DatiAnagrafici>",
            "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>", "<IdCodice>09876543210</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>",
            "<Denominazione>Cliente Uno</Denominazione>", "</Anagrafica>", "</DatiAnagrafici>", "</CessionarioCommittente>",
            "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>", "<DatiGenerali>", "<DatiGeneraliDocumento>",
            "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>", "<Data>2024-03-15</Data>", "<Numero>15</Numero>",
            "<ImportoTotaleDocumento>122.00</ImportoTotaleDocumento>", "</DatiGeneraliDocumento>", "</DatiGenerali>",
            "<DatiBeniServizi>", "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>", "<Descrizione>Consulenza</Descrizione>",
            "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>", "<PrezzoTotale>100.00</PrezzoTotale>",
            "<AliquotaIVA>22.00</AliquotaIVA>", "</DettaglioLinee>", "<DatiRiepilogo>", "<AliquotaIVA>22.00</AliquotaIVA>",
            "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>22.00</Imposta>", "<EsigibilitaIVA>I</EsigibilitaIVA>",
            "</DatiRiepilogo>", "</DatiBeniServizi>", "<DatiPagamento>", "<CondizioniPagamento>TP02</CondizioniPagamento>",
            "<DettaglioPagamento>", "<ModalitaPagamento>MP05</ModalitaPagamento>", "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>",
            "<ImportoPagamento>122.00</ImportoPagamento>", "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>")
    End Function

    Private Function Xml(nome As String, ParamArray righe() As String) As String
        ' Directory.CreateDirectory returns the folder even when it already exists, so a second
        ' call with the same name overwrites the same file.
        Dim file = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, nome)
        IO.File.WriteAllLines(file, righe)
        Return file
    End Function

    ''' <summary>Button2 of the import form as the user runs it: Yes, then the file typed in the Open
    ''' dialog.</summary>
    Friend Shared Function Importa(f As Form, xml As String) As List(Of String)
        ' The private field is reached by reflection so the form's Open dialog starts in the XML's
        ' folder. If the field is renamed, GetField returns Nothing and the call throws.
        CType(f.GetType().GetField("_CommonDialog1Open", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).InitialDirectory = Path.GetDirectoryName(xml)
        ' A WinForms Timer ticks on the UI thread's message loop, so it still fires while the
        ' modal Open dialog runs its own loop.
        Dim apri As New Timer With {.Interval = 1000}
        AddHandler apri.Tick, Sub()
                                  For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                      ' Only modal forms with an accept button that are not
                                      ' message boxes are handled here; message boxes are left to
                                      ' the Yes passed to ModaliChiuse.
                                      If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then
                                          ' Every control still showing the "*.xml" pattern gets
                                          ' the full path, so accepting opens that file.
                                          For Each c In Tutti(d).Where(Function(x) x.Text = "*.xml")
                                              c.Text = xml
                                          Next
                                          ' The timer repeats every second, so any later dialog of
                                          ' the same kind is filled and accepted the same way.
                                          d.AcceptButton.PerformClick()
                                      End If
                                  Next
                              End Sub
        apri.Start()
        Try
            Return Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Button2").PerformClick(), DialogResult.Yes)
        Finally
            apri.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Walks the control tree depth first, each control before its children, so a box nested in
    ''' panels of the dialog is still found.
    ''' </summary>
    Private Shared Iterator Function Tutti(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Tutti(x)
                Yield y
            Next
        Next
    End Function

    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        ' Setting SelectedValue in code does not raise SelectionChangeCommitted, so the handler is
        ' run by hand as a user's choice would run it.
        c.SelectedValue = valore
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty))
    End Sub


    ''' <summary>A sales e-invoice imported and posted: the customer's account in debit for the total,
    ''' the revenue and the VAT due on the sales VAT account (row 2 of the VAT accounts) in
    ''' credit.</summary>
    <Fact>
    Public Sub LaFatturaElettronicaDiVenditaRegistraLIvaSulContoIvaVendite()
        ' Emptying these tables leaves the rows inserted below as the only ones, which the Rows(0)
        ' reads of IvaTrattamento and CondizioniPagamento rely on.
        For Each t In {"partitadoppia", "IvaSezionale", "IvaTrattamento", "datiazienda", "contatti", "Valute", "tipoanagrafica", "ivaTabellaContiUtili", "CondizioniPagamento", "progetti", "elencosedi"}
            Dati("DELETE FROM " & t)
        Next
        ' Only the four accounts inserted below are removed; any other account stays.
        Dati("DELETE FROM conti WHERE IdConto IN (410, 520, 600, 610)")
        ' Sales register 1 starts closed at 31/12/2023 with every counter at zero.
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimoProgressivoAcquisti, UltimoProgressivoVendite, UltimaPaginaAcquisti, UltimaPaginaVendite, UltimaFatturaAcquisti, UltimaFatturaVendite) VALUES (1, 1, @p0, 1, 0, @p1, @p1, @p1, @p1, 0, 0, 0, 0, 0, 0)", "Vendite", #12/31/2023#)
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('22', 2, 22, @p0, 1, 100)", "Imponibile 22%")
        ' The insert leaves IdAutoNumber to the database, so it is read back for the staging row's
        ' IdTraiva.
        Dim trattamento = CInt(Azienda.Sql(Ditta.Db, "SELECT IdAutoNumber FROM IvaTrattamento").Rows(0)(0))
        Dati("INSERT INTO datiazienda (Nome, PartitaIva) VALUES (@p0, '01234567890')", "Ditta Prova")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO elencosedi (Città) VALUES (@p0)", "Roma")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) VALUES (10000001, @p0, 1, 0, 1001)", "ONG")
        Dati("INSERT INTO CondizioniPagamento (Descrizione, NRrate) VALUES (@p0, 1)", "Rimessa diretta")
        Dim conto = Sub(id As Integer, nome As String, report As String, mastro As Integer) Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (@p0, @p1, @p2, 10000001, @p3)", id, nome, report, mastro)
        conto(410, "Clienti", "C.II.1", 3)
        conto(520, "Ricavi consulenze", "A.1.2", 1)
        conto(600, "Iva a credito", "C.II.5", 2)
        conto(610, "Iva a debito", "D.12.1", 2)
        ' Contact type 4 ties the customer to account 410, the debit row expected below.
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (4, @p0, 410)", "Clienti")
        ' The VAT number matches the invoice buyer's IdCodice.
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, PartitaIva, IdTipoAnagrafica) VALUES (8, @p0, '09876543210', 4)", "Cliente Uno")
        ' Row 1 holds 600 and row 2 holds 610; the VAT due is expected on 610.
        Dati("INSERT INTO ivaTabellaContiUtili (id, idconto, idconto1) VALUES (1, 600, 600), (2, 610, 610)")
        ' The views the login makes (About runs CreaTutte) and the e-invoices' code tables of its
        ' database update (ModUpdateDB).
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("AgenziaDelleEntrateDati", "AltreTabelleFatturaEl"))

        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "ImportaFEIVA_VEN", True))
        Dim f = Azienda.Maschera("ImportaFEIVA_VEN")
        ' The returned messages are not needed here; the total shown in TFatt is checked instead.
        Importa(f, Fattura())
        Assert.Equal("122,00", Azienda.Controllo(Of TextBox)(f, "TFatt").Text)
        Dim tipo = Azienda.Controllo(Of ComboBox)(f, "Combo4")
        ' V selects the sales side, matching register 1's description.
        tipo.SelectedItem = "V"
        Scegli(f, "DCSezionale", 1)
        Scegli(f, "DCProgetti", 10000001)
        ' The payment condition's id was generated by the database, so it is read back rather than
        ' fixed.
        Scegli(f, "DataPagamto", CInt(Azienda.Sql(Ditta.Db, "SELECT IDPagamento FROM CondizioniPagamento").Rows(0)(0)))
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "15/03/2024"
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = "15/03/2024"
        ' The summary grid's cells take the revenue account and the VAT treatment of the 22% row; their
        ' handler (ComboBox_SelectedIndexChanged) writes them into the staging row as below. Under Mono
        ' the grid that handler rebuilds fails to repaint, so the test writes them as the handler does.
        Dati("UPDATE FE_Temp" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " SET IdConto = 520, IdProgetto = 10000001, IdTraiva = @p0, QuotaDeduzione = 100, Deducibile = 1, QuotaIvaDed = 22, SezIva = 1, Tipoiva = 'V' WHERE ID = 1", trattamento)
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command8").PerformClick())
        ' Ordering by IdConto makes the expected sequence fixed. Each row is printed as account,
        ' debit and credit with two decimals.
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT IdConto, EuroDepositi, EuroPrelievi FROM partitadoppia ORDER BY IdConto").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)) & " " & CDec(r(1)).ToString("0.00") & " " & CDec(r(2)).ToString("0.00"))
        ' 122 in debit on 410 balances 100 of revenue on 520 plus 22 of VAT on 610. The failure
        ' text carries the rows and the messages seen.
        Assert.True({"410 122,00 0,00", "520 0,00 100,00", "610 0,00 22,00"}.SequenceEqual(righe), String.Join(" | ", righe) & " / " & String.Join(" | ", messaggi))
    End Sub

    ''' <summary>A purchase e-invoice from a supplier the company knows by name only (no VAT number
    ''' on its contact): the import finds the supplier by the invoice's company name.</summary>
    <Fact>
    Public Sub LaFatturaDAcquistoTrovaIlFornitoreColNome()
        ' With the contacts emptied, contact 7 is the only candidate, and it has no VAT number, so
        ' only a match by name can find it.
        Dati("DELETE FROM contatti")
        Dati("DELETE FROM Valute")
        ' Only the euro, id 1001, is left in Valute.
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà) VALUES (7, @p0)", "Fornitore Acqua")
        ' The supplier's VAT number matches no contact, while its Denominazione equals contact 7's
        ' NomeSocietà.
        Dim fattura = Xml("IT05555555555_ACQ01.xml", "<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>05555555555</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Fornitore Acqua</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>",
            "<DatiGenerali>", "<DatiGeneraliDocumento>", "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>",
            "<Data>2024-03-15</Data>", "<Numero>16</Numero>", "<ImportoTotaleDocumento>122.00</ImportoTotaleDocumento>",
            "</DatiGeneraliDocumento>", "</DatiGenerali>", "<DatiBeniServizi>", "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>",
            "<Descrizione>Acqua</Descrizione>", "<Quantita>1.00</Quantita>", "<PrezzoUnitario>100.00</PrezzoUnitario>",
            "<PrezzoTotale>100.00</PrezzoTotale>", "<AliquotaIVA>22.00</AliquotaIVA>", "</DettaglioLinee>", "<DatiRiepilogo>",
            "<AliquotaIVA>22.00</AliquotaIVA>", "<ImponibileImporto>100.00</ImponibileImporto>", "<Imposta>22.00</Imposta>",
            "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>", "</DatiBeniServizi>", "<DatiPagamento>", "<CondizioniPagamento>TP02</CondizioniPagamento>",
            "<DettaglioPagamento>", "<ModalitaPagamento>MP05</ModalitaPagamento>", "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>",
            "<ImportoPagamento>122.00</ImportoPagamento>", "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>")
        Dim f = Azienda.Maschera("ImportaFE")
        Azienda.ModaliChiuse(Sub() f.Show())
        Dim messaggi = Importa(f, fattura)
        ' The check reads the combo's shown text, i.e. the name of the contact the import
        ' selected.
        Dim fornitore = Azienda.Controllo(Of ComboBox)(f, "DcContatti").Text
        Assert.True(fornitore = "Fornitore Acqua", fornitore & " / " & String.Join(" | ", messaggi))
    End Sub
End Class
