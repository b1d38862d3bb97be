' One end-to-end test imports a supplier's e-invoice through the accounting menu's ImportaFE form.
' It then fills project, office, dates, the line's cost account and a bank payment, registers the
' invoice, and checks both the ledger rows and the bank coordinates saved on the supplier. The
' helpers act as a user would: Scegli sets a combo and raises its commit event, Avanti brings
' every tab that holds a control to the front, and Clic does that for a button and clicks it with
' a given answer for its dialogs. A second class registers an intra-EU purchase, opens it in the
' VAT edit forms and saves it unchanged. It also checks the edit's invoice types in English and
' the letter they map to.
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Mends of the e-invoice import (ImportaFE), through the form's own code on a
''' company made from Azienda.sql.</summary>
Public Class SvisteImportaFETests
    Implements IClassFixture(Of AziendaDaSchema), IDisposable

    Private ReadOnly Ditta As AziendaDaSchema

    ''' <summary>
    ''' Runs before each test. It also applies the schema update and the views, which the second
    ''' class's constructor does not, and grants only the insert right.
    ''' </summary>
    Public Sub New(ditta As AziendaDaSchema)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "UpdateTables"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>
    ''' Setting SelectedValue from code does not raise SelectionChangeCommitted, so the event is
    ''' raised by hand to run the form's handler. This version is not wrapped in ModaliChiuse; where
    ''' the handler can show a dialog, the caller wraps it.
    ''' </summary>
    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        c.SelectedValue = valore
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Climbs from the control to the form and selects each TabPage it passes in that page's
    ''' TabControl. With nested tabs, the inner page and then each outer one is brought forward, so
    ''' the control sits on a visible page as when a user reaches it.
    ''' </summary>
    Private Shared Sub Avanti(controllo As Control)
        Dim c = controllo.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
    End Sub

    ''' <summary>
    ''' The default answer is OK. Callers whose button asks a Yes/No question pass DialogResult.Yes.
    ''' </summary>
    Private Shared Function Clic(f As Form, bottone As String, Optional risposta As DialogResult = DialogResult.OK) As List(Of String)
        Dim b = Azienda.Controllo(Of Button)(f, bottone)
        Avanti(b)
        Return Azienda.ModaliChiuse(Sub() b.PerformClick(), risposta)
    End Function

    Private Shared Iterator Function Controlli(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Controlli(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>Supplier 7's invoice 15 of 15/03/2024 (100 + 22% VAT, paid to IBAN
    ''' IT60X0542811101000000123456), imported, its report date typed as 31/03/2024 and the box
    ''' entered again, paid on 15/04/2024 from the bank account and registered (Command8). The books
    ''' keep the typed report date (the box's Enter put the document date back); the supplier gets
    ''' ABI 05428, CAB 11101 and account 000000123456 (12 digits, not the last CAB digit in front);
    ''' the payment is a balanced pair.</summary>
    <Fact>
    Public Sub LaFatturaElettronicaRegistrataTieneDataReportEContoDelFornitore()
        Dati("INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p0)", "Roma")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDataBilancio) VALUES (10000001, @p0, 1, 0, 1001, @p1)", "ONG", New Date(2023, 12, 31))
        ' Every account is created in project 10000001 with IdGruppoCoge 0, so only id, name,
        ' report code and mastro vary between calls.
        Dim conto = Sub(id As Integer, nome As String, report As String, mastro As Integer) Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro, IdGruppoCoge) VALUES (@p0, @p1, @p2, 10000001, @p3, 0)", id, nome, report, mastro)
        conto(300, "Banca", "C.IV.1.1", 3)
        conto(400, "Fornitori Italia", "D.7.1", 2)
        conto(500, "Acquisti", "B.7.1", 4)
        conto(510, "Utenze", "B.7.2", 4)
        ' The bank account, as the payment's list (DCBItem) takes it.
        Dati("UPDATE conti SET IdGruppi = 'C.IV.1.1' WHERE IdConto = 300")
        ' This relies on registry type 10 already existing in the schema-made company; if it did
        ' not, the UPDATE would change no row. Type 10's account 400 is the supplier account that
        ' the first ledger row expects.
        Dati("UPDATE tipoanagrafica SET IDConto = 400 WHERE IdTipoAnagrafica = 10")
        ' The VAT number equals the IdCodice in the XML, which lets the import match the invoice
        ' to contact 7.
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, PartitaIva, IdTipoAnagrafica) VALUES (7, @p0, '12345678901', 10)", "Fornitore Acqua")
        Dim xml = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, "IT12345678901_FPR15.xml")
        File.WriteAllLines(xml, {"<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>12345678901</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Fornitore Acqua</Denominazione>",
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
            "<IBAN>IT60X0542811101000000123456</IBAN>",
            "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>"})
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_contabilita", True))
        ' Button20 of the accounting menu opens ImportaFE, the way the user reaches it.
        Clic(Azienda.Maschera("Avvio_contabilita"), "Button20")
        Dim f = Azienda.Maschera("ImportaFE")
        ' The dialog field is set after the form exists but before Button2, because the Open
        ' dialog appears inside that click.
        CType(f.GetType().GetField("_CommonDialog1Open", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).InitialDirectory = Path.GetDirectoryName(xml)
        Dim apri As New Timer With {.Interval = 1000}
        AddHandler apri.Tick, Sub()
                                  For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                      If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then
                                          For Each c In Controlli(d).Where(Function(x) x.Text = "*.xml")
                                              c.Text = xml
                                          Next
                                          d.AcceptButton.PerformClick()
                                      End If
                                  Next
                              End Sub
        apri.Start()
        Try
            Clic(f, "Button2", DialogResult.Yes)
        Finally
            apri.Dispose()
        End Try
        Scegli(f, "DCProgetti", 10000001)
        ' Leave is raised after the project is committed, so the project's Leave handler runs as
        ' when the user tabs out of the list.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCProgetti"), "OnLeave", EventArgs.Empty))
        Scegli(f, "ComboSede", 1)
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "15/03/2024"
        Dim dataReport = Azienda.Controllo(Of TextBox)(f, "Data_report")
        dataReport.Text = "31/03/2024"
        ' The report date is typed first and Enter is raised afterwards. The assertion checks that
        ' the Enter handler keeps the typed value.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(dataReport, "OnEnter", EventArgs.Empty))
        Assert.Equal("31/03/2024", dataReport.Text)
        Dim righe = Azienda.Controllo(Of DataGridView)(f, "DataGrid3")
        ' The grid's new-row placeholder is skipped, so the cell edited is the single imported
        ' line.
        Dim riga = righe.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow)
        Avanti(righe)
        righe.CurrentCell = riga.Cells("BLine")
        ' BeginEdit creates the combo editing control. Its SelectedValue is set to account 510,
        ' and EndEdit commits it into the BLine cell, replacing 500. The ledger below expects 510.
        righe.BeginEdit(True)
        CType(righe.EditingControl, ComboBox).SelectedValue = 510
        righe.EndEdit()
        ' The supplier's page, looked at.
        Dim anagrafica = Azienda.Controllo(Of TabPage)(f, "TabPage2")
        CType(anagrafica.Parent, TabControl).SelectedTab = anagrafica
        ' The page is selected and its Enter raised by hand, so the supplier page's handler runs
        ' before registration.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(anagrafica, "OnEnter", EventArgs.Empty))
        Dim pag = Azienda.Controllo(Of TextBox)(f, "DataPag")
        Avanti(pag)
        pag.Text = "15/04/2024"
        Azienda.ModaliChiuse(Sub() Scegli(f, "DCBItem", 300))
        Dim messaggi = Clic(f, "Command8")
        ' CONVERT style 103 prints the date as dd/mm/yyyy. Ordering by transaction and then
        ' account fixes the sequence: 400 before 510 in the invoice, 300 before 400 in the
        ' payment.
        Dim libro = Azienda.Sql(Ditta.Db, "SELECT IdConto, CONVERT(varchar(10), DataReport, 103), EuroDepositi, EuroPrelievi FROM partitadoppia WHERE NumeroFatturaAcquisto = '15' ORDER BY NumeroTransazione, IdConto").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) Convert.ToString(o)))).ToArray()
        ' Each transaction balances. In the invoice, 400 has 122 in EuroPrelievi and 510 has 122
        ' in EuroDepositi. In the payment, 300 has 122 in EuroPrelievi and 400 has 122 in
        ' EuroDepositi. The invoice rows carry the typed report date and the payment rows carry
        ' the payment date.
        Assert.True({"400 31/03/2024 0,00 122,00", "510 31/03/2024 122,00 0,00", "300 15/04/2024 0,00 122,00", "400 15/04/2024 122,00 0,00"}.SequenceEqual(libro), String.Join(" | ", libro) & " / " & String.Join(" | ", messaggi))
        Dim banca = Azienda.Sql(Ditta.Db, "SELECT Abi, Cab, CCorrente FROM contatti WHERE IdContatto = 7")
        ' Assert.Single also fails if contact 7 appears in more than one row.
        Assert.Equal("05428 11101 000000123456", String.Join(" ", CType(Assert.Single(banca.Rows), DataRow).ItemArray.Select(Function(o) Convert.ToString(o))))
    End Sub
End Class

''' <summary>Mends of the VAT invoice edit (Avvio_Iva > Command2, I_Iva_Modifica and
''' I_Iva_ModificaModifica) on a company made on the stand-in, through the forms' own code.</summary>
Public Class SvisteIIvaModificaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    ''' <summary>
    ''' Unlike the schema-based class, this constructor runs no update or views. The test calls
    ''' CreaTutte itself once its data are in place.
    ''' </summary>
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

    ''' <summary>
    ''' Enter is raised first, in ModaliChiuse, so anything the Enter handler loads is there before
    ''' the search. The item is found by reading each DataRowView's ValueMember column, and First
    ''' throws when no item holds the value. The commit event is then raised, because setting
    ''' SelectedIndex from code does not raise it.
    ''' </summary>
    Private Shared Sub Scegli(f As Form, nome As String, valore As Integer)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty))
        c.SelectedIndex = Enumerable.Range(0, c.Items.Count).First(Function(k) CInt(CType(c.Items(k), DataRowView)(c.ValueMember)) = valore)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty))
    End Sub

    ''' <summary>
    ''' Each row becomes one string. An empty TipoIva leaves two spaces in a row, as in "2 400
    ''' 22,00 0,00".
    ''' </summary>
    Private Function Righe(tabella As String) As String()
        Return Azienda.Sql(Ditta.Db, "SELECT NumeroTransazione, IdConto, TipoIva, EuroDepositi, EuroPrelievi FROM " & tabella & " ORDER BY NumeroTransazione, IdConto").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) Convert.ToString(o)))).ToArray()
    End Function

    ''' <summary>The intra-EU purchase F-15 (100 + 22% VAT from EU supplier 7) registered as in
    ''' IvaIntraTests, then opened for edit (type A, the intra register, the invoice's row
    ''' double-clicked, Edit) and saved again unchanged (Command1, Yes): its self-invoice lines are
    ''' written to partitadoppiaIntra again (that table has no NrPr, IDPagamento or Badge column,
    ''' whose copies the save skips).</summary>
    <Fact>
    Public Sub LAcquistoIntraModificatoRestaNelRegistroIntra()
        Dati("DELETE FROM ivaTabellaContiUtili; DELETE FROM tipoanagrafica")
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimaFatturaAcquisti, UltimaFatturaVendite) VALUES (1, 1, @p0, 1, 1, @p1, @p1, @p1, @p1, 0, 0)", "Intra", #12/31/2023#)
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Descrizione) VALUES (1, 'TF', 1, @p0); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('22', 2, 22, @p0, 0, 100), ('IVA', 99, 22, @p1, 1, 100)", "Imponibile 22%", "Iva detraibile")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione) VALUES ('TF', 1, @p0), ('IMP', 2, @p1), ('IVA', 99, @p2)", "Totale", "Imponibile", "Iva")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p0)", "Roma")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDataBilancio) VALUES (10000001, @p0, 1, 0, 1001, @p1)", "ONG", #12/31/2023#)
        ' Each Object array is passed whole as the ParamArray, so its four items bind to @p0
        ' through @p3.
        For Each c In {({400, "Fornitori UE", "D.7.1", 3}), ({500, "Acquisti", "B.7.1", 4}), ({600, "Iva a credito", "C.II.5", 2}), ({610, "Iva a debito", "D.12.1", 3})}
            Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (@p0, @p1, @p2, 10000001, @p3)", c)
        Next
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (10, @p0, 400)", "Fornitori UE")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) VALUES (7, @p0, 10)", "Fornitore UE")
        ' Entries 1 and 2 of ivaTabellaContiUtili point at accounts 600 and 610. Those are the VAT
        ' accounts in the expected rows.
        Dati("INSERT INTO ivaTabellaContiUtili (id, idconto, idconto1) VALUES (1, 600, 600), (2, 610, 610)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        ' Command14 on avvio_1 opens Avvio_Iva, and its Button2 opens the intra registration form
        ' I_IvaIntra.
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command14").PerformClick())
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Button2").PerformClick())
        Dim f = Azienda.Maschera("I_IvaIntra")
        Dim tipi = Azienda.Controllo(Of ComboBox)(f, "Combo4")
        tipi.SelectedItem = "A"
        ' Leave is raised after type A is picked, so the form's handler applies the type before
        ' the register is chosen.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(tipi, "OnLeave", EventArgs.Empty))
        Scegli(f, "DCSezionale", 1)
        For Each b In {"Data", "Data_report", "DataFattura"}
            Azienda.Controllo(Of TextBox)(f, b).Text = "15/03/2024"
        Next
        Scegli(f, "ComboSede", 1)
        Scegli(f, "DataCombo2", 7)
        Azienda.Controllo(Of TextBox)(f, "NumeroFattura").Text = "F-15"
        Dim messaggi As New List(Of String)
        ' A save that never returns would stall the whole run, so after 240000 ms (four minutes)
        ' this timer writes a line and ends the process with code 1. Using disposes it once both
        ' saves are done.
        Using New Threading.Timer(Sub()
                                      Console.Error.WriteLine("I_Iva_Modifica: a save did not end")
                                      Environment.Exit(1)
                                  End Sub, Nothing, 240000, Threading.Timeout.Infinite)
            ' Each entry is: treatment id, account (0 means none is chosen), amount box, amount.
            ' The total of 122 goes in Europrelievi with no account, and the 100 taxable goes in
            ' Eurodepositi on account 500.
            For Each riga In {({1, 0, "Europrelievi", "122"}), ({2, 500, "Eurodepositi", "100"})}
                Scegli(f, "DCIvaTrattamento", CInt(riga(0)))
                Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCBItem"), "OnEnter", EventArgs.Empty))
                If CInt(riga(1)) > 0 Then Scegli(f, "DCBItem", CInt(riga(1)))
                Azienda.Controllo(Of TextBox)(f, "DescrizioneRiga").Text = "Fattura F-15"
                Scegli(f, "DataCombo3", 1001)
                Dim box = Azienda.Controllo(Of TextBox)(f, CStr(riga(2)))
                box.Text = CStr(riga(3))
                ' Raising KeyPress with ChrW(13) posts the row, as Enter would. Yes answers the
                ' questions this raises.
                messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), DialogResult.Yes))
            Next
            ' The 22 VAT on 610 follows from 22% of 100, so transaction 1 balances: 122 against
            ' 100 plus 22.
            Assert.Equal({"1 400 V 122,00 0,00", "1 500 V 0,00 100,00", "1 610 V 0,00 22,00"}, Righe("partitadoppiaIntra"))
            ' The books' locked date: 31/12/2023 (the registration's counter row carries 31/12/2024).
            Dati("UPDATE contatorepd SET iddate = @p0", #12/31/2023#)
            Azienda.ModaliChiuse(Sub() f.Close())
            Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Command2").PerformClick())
            Dim m = Azienda.Maschera("I_Iva_Modifica")
            Dim tipo = Azienda.Controllo(Of ComboBox)(m, "Combo4")
            tipo.SelectedItem = "A"
            Azienda.ModaliChiuse(Sub() Azienda.Evento(tipo, "OnLeave", EventArgs.Empty))
            Scegli(m, "DCSezionale", 1)
            messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of TextBox)(m, "Numero_Ricerca"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
            Dim elenco = Azienda.Controllo(Of DataGridView)(m, "DataGrid1")
            ' A cell of the first result row is made current, because the double-click handler
            ' opens the row holding the current cell.
            elenco.CurrentCell = elenco.Rows(0).Cells(2)
            messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(elenco, "OnDoubleClick", EventArgs.Empty)))
            messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(m, "Command2").PerformClick()))
            Dim mm = Azienda.Maschera("I_Iva_ModificaModifica")
            ' Command1 saves the edit, and Yes confirms. The intra rows must come back unchanged
            ' after this save.
            messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(mm, "Command1").PerformClick(), DialogResult.Yes))
        End Using
        Assert.True({"1 400 V 122,00 0,00", "1 500 V 0,00 100,00", "1 610 V 0,00 22,00"}.SequenceEqual(Righe("partitadoppiaIntra")), String.Join(" | ", Righe("partitadoppiaIntra")) & " / " & String.Join(" | ", messaggi))
        ' Transaction 1 mirrors the intra rows with type A and takes the credit VAT on 600: 100
        ' plus 22 against 122. Transaction 2 moves the 22 between 610 and 400 with an empty
        ' TipoIva.
        Assert.Equal({"1 400 A 0,00 122,00", "1 500 A 100,00 0,00", "1 600 A 22,00 0,00", "2 400  22,00 0,00", "2 610  0,00 22,00"}, Righe("partitadoppia"))
    End Sub

    ''' <summary>In English the edit's invoice types are C, P, PD, S and PS, the letters its handlers
    ''' turn into A, AR, V and VR: PD picked lists the purchase credit notes (AR).</summary>
    <Fact>
    Public Sub InIngleseLaModificaOffreNoteDiCreditoDAcquistoEDiVendita()
        ' The client language is saved here and restored in Finally, so the English setting cannot
        ' reach the tests that run afterwards.
        Dim lingua = Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient")
        Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient") = "EN"
        Try
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_Iva", True))
            Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Command2").PerformClick())
            Dim tipo = Azienda.Controllo(Of ComboBox)(Azienda.Maschera("I_Iva_Modifica"), "Combo4")
            Assert.Equal({"C", "P", "PD", "S", "PS"}, tipo.Items.Cast(Of Object).Select(Function(x) CStr(x)).ToArray())
            tipo.SelectedItem = "PD"
            Azienda.ModaliChiuse(Sub() Azienda.Evento(tipo, "OnLeave", EventArgs.Empty))
            ' The edit's Leave handler stores the mapped type in VariabiliComuni.C_TipoIva. There
            ' PD becomes AR.
            Assert.Equal("AR", CStr(Azienda.Campo("VariabiliComuni", "C_TipoIva")))
        Finally
            Azienda.Campo("ModuleTraduzioni", "Id_LinguaClient") = lingua
        End Try
    End Sub
End Class
