Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Issue 50's mends of the e-invoice import (ImportaFE), through the form's own code on a
''' company made from Azienda.sql.</summary>
Public Class SvisteIssue50fTests
    Implements IClassFixture(Of AziendaDaSchema), IDisposable

    Private ReadOnly Ditta As AziendaDaSchema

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

    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        c.SelectedValue = valore
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    Private Shared Sub Avanti(controllo As Control)
        Dim c = controllo.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
    End Sub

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
        Dim conto = Sub(id As Integer, nome As String, report As String, mastro As Integer) Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro, IdGruppoCoge) VALUES (@p0, @p1, @p2, 10000001, @p3, 0)", id, nome, report, mastro)
        conto(300, "Banca", "C.IV.1.1", 3)
        conto(400, "Fornitori Italia", "D.7.1", 2)
        conto(500, "Acquisti", "B.7.1", 4)
        conto(510, "Utenze", "B.7.2", 4)
        ' The bank account, as the payment's list (DCBItem) takes it.
        Dati("UPDATE conti SET IdGruppi = 'C.IV.1.1' WHERE IdConto = 300")
        Dati("UPDATE tipoanagrafica SET IDConto = 400 WHERE IdTipoAnagrafica = 10")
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
        Clic(Azienda.Maschera("Avvio_contabilita"), "Button20")
        Dim f = Azienda.Maschera("ImportaFE")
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
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCProgetti"), "OnLeave", EventArgs.Empty))
        Scegli(f, "ComboSede", 1)
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "15/03/2024"
        Dim dataReport = Azienda.Controllo(Of TextBox)(f, "Data_report")
        dataReport.Text = "31/03/2024"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(dataReport, "OnEnter", EventArgs.Empty))
        Assert.Equal("31/03/2024", dataReport.Text)
        Dim righe = Azienda.Controllo(Of DataGridView)(f, "DataGrid3")
        Dim riga = righe.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow)
        Avanti(righe)
        righe.CurrentCell = riga.Cells("BLine")
        righe.BeginEdit(True)
        CType(righe.EditingControl, ComboBox).SelectedValue = 510
        righe.EndEdit()
        ' The supplier's page, looked at.
        Dim anagrafica = Azienda.Controllo(Of TabPage)(f, "TabPage2")
        CType(anagrafica.Parent, TabControl).SelectedTab = anagrafica
        Azienda.ModaliChiuse(Sub() Azienda.Evento(anagrafica, "OnEnter", EventArgs.Empty))
        Dim pag = Azienda.Controllo(Of TextBox)(f, "DataPag")
        Avanti(pag)
        pag.Text = "15/04/2024"
        Azienda.ModaliChiuse(Sub() Scegli(f, "DCBItem", 300))
        Dim messaggi = Clic(f, "Command8")
        Dim libro = Azienda.Sql(Ditta.Db, "SELECT IdConto, CONVERT(varchar(10), DataReport, 103), EuroDepositi, EuroPrelievi FROM partitadoppia WHERE NumeroFatturaAcquisto = '15' ORDER BY NumeroTransazione, IdConto").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) Convert.ToString(o)))).ToArray()
        Assert.True({"400 31/03/2024 0,00 122,00", "510 31/03/2024 122,00 0,00", "300 15/04/2024 0,00 122,00", "400 15/04/2024 122,00 0,00"}.SequenceEqual(libro), String.Join(" | ", libro) & " / " & String.Join(" | ", messaggi))
        Dim banca = Azienda.Sql(Ditta.Db, "SELECT Abi, Cab, CCorrente FROM contatti WHERE IdContatto = 7")
        Assert.Equal("05428 11101 000000123456", String.Join(" ", CType(Assert.Single(banca.Rows), DataRow).ItemArray.Select(Function(o) Convert.ToString(o))))
    End Sub
End Class
