' Two regression tests drive the application's own forms against a company database built by the
' AziendaDaSchema fixture. The first imports an e-invoice that has a withholding and two VAT rates
' through ImportaFE, then reads back the per-PC work table FE_Temp plus NomePc. The second opens
' the receipts' VAT treatment form from the VAT menu and reads the text its list shows. xUnit
' makes a new instance for each test, so the constructor's schema update, view creation and rights
' are applied before every test on the one shared fixture. Dispose calls Azienda.ChiudiForm after
' each test, so the next test starts from its own LoadForm calls.
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>Mends of the e-invoice import (ImportaFE) and of the receipts' VAT
''' treatment (TraivaCorrispettivi), through the forms' own code on a company made from
''' Azienda.sql.</summary>
Public Class SvisteImportaFERitenuteECorrispettiviTests
    Implements IClassFixture(Of AziendaDaSchema), IDisposable

    ''' <summary>
    ''' The fixture is shared by both tests. Its Db names the database that Dati writes to and the
    ''' temp folder that holds the XML file.
    ''' </summary>
    Private ReadOnly Ditta As AziendaDaSchema

    Public Sub New(ditta As AziendaDaSchema)
        Me.Ditta = ditta
        ditta.Apri()
        ' UpdateTables runs before CreaTutte, so the views are built over the updated tables. Both
        ' run inside ModaliChiuse, so a dialog either one raises is handled by the helper instead
        ' of stopping the test.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ModUpdateDb", "UpdateTables"))
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first and yields each control before its descendants. The timer
    ''' uses it to reach the Open dialog's file-name box in whatever container holds it.
    ''' </summary>
    Private Shared Iterator Function Controlli(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Controlli(x)
                Yield y
            Next
        Next
    End Function

    ''' <summary>A professional's invoice 16 of 15/03/2024, imported (Import, Yes, the file typed in
    ''' the Open dialog): a withholding of 4% (4,80, payment reason A), line 1 at 22% and line 2 at
    ''' 10%, the summaries 10% then 22%. The work table keeps the withholding's amount, rate and
    ''' reason, and line 2 keeps its own 10% (the body closes at its closing tag, so the summary's
    ''' rates are not taken for it).</summary>
    <Fact>
    Public Sub LaFatturaConRitenutaEDueAliquoteSiLeggeIntera()
        Dati("INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p0)", "Roma")
        Dati("DELETE FROM Valute")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        ' The file goes in a temp folder named after the database. The Open dialog is then pointed
        ' at that folder through InitialDirectory.
        Dim xml = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Ditta.Db)).FullName, "IT12345678901_FPR16.xml")
        File.WriteAllLines(xml, {"<?xml version=""1.0"" encoding=""UTF-8""?>", "<p:FatturaElettronica versione=""FPR12"">",
            "<FatturaElettronicaHeader>", "<CedentePrestatore>", "<DatiAnagrafici>", "<IdFiscaleIVA>", "<IdPaese>IT</IdPaese>",
            "<IdCodice>12345678901</IdCodice>", "</IdFiscaleIVA>", "<Anagrafica>", "<Denominazione>Studio Rossi</Denominazione>",
            "</Anagrafica>", "</DatiAnagrafici>", "</CedentePrestatore>", "</FatturaElettronicaHeader>", "<FatturaElettronicaBody>",
            "<DatiGenerali>", "<DatiGeneraliDocumento>", "<TipoDocumento>TD01</TipoDocumento>", "<Divisa>EUR</Divisa>",
            "<Data>2024-03-15</Data>", "<Numero>16</Numero>", "<DatiRitenuta>", "<TipoRitenuta>RT01</TipoRitenuta>",
            "<ImportoRitenuta>4.80</ImportoRitenuta>", "<AliquotaRitenuta>4.00</AliquotaRitenuta>",
            "<CausalePagamento>A</CausalePagamento>", "</DatiRitenuta>", "<ImportoTotaleDocumento>144.00</ImportoTotaleDocumento>",
            "</DatiGeneraliDocumento>", "</DatiGenerali>", "<DatiBeniServizi>",
            "<DettaglioLinee>", "<NumeroLinea>1</NumeroLinea>", "<Descrizione>Consulenza</Descrizione>", "<Quantita>1.00</Quantita>",
            "<PrezzoUnitario>100.00</PrezzoUnitario>", "<PrezzoTotale>100.00</PrezzoTotale>", "<AliquotaIVA>22.00</AliquotaIVA>",
            "<Ritenuta>SI</Ritenuta>", "</DettaglioLinee>",
            "<DettaglioLinee>", "<NumeroLinea>2</NumeroLinea>", "<Descrizione>Libri</Descrizione>", "<Quantita>1.00</Quantita>",
            "<PrezzoUnitario>20.00</PrezzoUnitario>", "<PrezzoTotale>20.00</PrezzoTotale>", "<AliquotaIVA>10.00</AliquotaIVA>",
            "<Ritenuta>SI</Ritenuta>", "</DettaglioLinee>",
            "<DatiRiepilogo>", "<AliquotaIVA>10.00</AliquotaIVA>", "<ImponibileImporto>20.00</ImponibileImporto>",
            "<Imposta>2.00</Imposta>", "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>",
            "<DatiRiepilogo>", "<AliquotaIVA>22.00</AliquotaIVA>", "<ImponibileImporto>100.00</ImponibileImporto>",
            "<Imposta>22.00</Imposta>", "<EsigibilitaIVA>I</EsigibilitaIVA>", "</DatiRiepilogo>", "</DatiBeniServizi>",
            "<DatiPagamento>", "<CondizioniPagamento>TP02</CondizioniPagamento>", "<DettaglioPagamento>",
            "<ModalitaPagamento>MP05</ModalitaPagamento>", "<DataScadenzaPagamento>2024-04-14</DataScadenzaPagamento>",
            "<ImportoPagamento>139.20</ImportoPagamento>", "</DettaglioPagamento>", "</DatiPagamento>",
            "</FatturaElettronicaBody>", "</p:FatturaElettronica>"})
        Dim f = Azienda.Maschera("ImportaFE")
        Azienda.ModaliChiuse(Sub() f.Show())
        ' _CommonDialog1Open is a non-public field of the form, so it is reached by reflection. It
        ' must be set before Button2 is clicked, because the dialog opens during that click.
        CType(f.GetType().GetField("_CommonDialog1Open", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog).InitialDirectory = Path.GetDirectoryName(xml)
        ' This is a WinForms timer, so its Tick runs on the UI thread while the modal dialog's
        ' message loop is running. That lets it fill in and accept the dialog that the blocked
        ' PerformClick is waiting on.
        Dim apri As New Timer With {.Interval = 1000}
        AddHandler apri.Tick, Sub()
                                  For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                      ' Message boxes and forms without an AcceptButton are
                                      ' skipped; message boxes are left to ModaliChiuse. The box
                                      ' still showing the "*.xml" filter text gets the full path,
                                      ' then the dialog is accepted.
                                      If d.Modal AndAlso d.AcceptButton IsNot Nothing AndAlso d.GetType().Name <> "MessageBoxForm" Then
                                          For Each c In Controlli(d).Where(Function(x) x.Text = "*.xml")
                                              c.Text = xml
                                          Next
                                          d.AcceptButton.PerformClick()
                                      End If
                                  Next
                              End Sub
        apri.Start()
        Dim messaggi As List(Of String)
        Try
            ' DialogResult.Yes answers the question asked before the Open dialog. The Finally
            ' disposes the timer, so it cannot keep clicking dialogs of later tests.
            messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Button2").PerformClick(), DialogResult.Yes)
        Finally
            apri.Dispose()
        End Try
        Dim righe = Azienda.Sql(Ditta.Db, "SELECT Id, AliquotaIVA, RitFisc, AlRitFisc, CausaleRF FROM FE_Temp" & CStr(Azienda.Campo("ApriDbSede", "NomePc")) & " ORDER BY Id").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) Convert.ToString(o)))).ToArray()
        Dim atteso = {"1 22,00 4,80 4,00 A", "2 10,00   "}
        Assert.True(atteso.SequenceEqual(righe), String.Join(" | ", righe) & " / " & String.Join(" | ", messaggi))
    End Sub

    ''' <summary>The receipts' VAT treatment set to 5 (IvaTraCorrispettivi), its form opened from the
    ''' VAT menu (Avvio_Iva > Command9): the list shows treatment 5, not an empty text.</summary>
    <Fact>
    Public Sub IlTrattamentoDeiCorrispettiviMostraQuelloImpostato()
        ' Both tables are emptied, so the three treatments below and the single receipts setting
        ' are the only rows.
        Dati("DELETE FROM IvaTrattamento; DELETE FROM IvaTraCorrispettivi")
        ' IDENTITY_INSERT lets the test fix IdAutoNumber. That makes idtipo 5 in
        ' IvaTraCorrispettivi point at "Corrispettivi 22%".
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Descrizione) VALUES (1, 'TF', 1, @p0), (2, 'ES', 2, @p1), (5, '22', 3, @p2); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura", "Esente", "Corrispettivi 22%")
        Dati("INSERT INTO IvaTraCorrispettivi (idtipo) VALUES (5)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_Iva", True))
        ' Command9 on the VAT menu opens TraivaCorrispettivi. The check reads Text, which is what
        ' the user sees, rather than SelectedValue.
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Command9").PerformClick())
        Assert.Equal("Corrispettivi 22%", Azienda.Controllo(Of ComboBox)(Azienda.Maschera("TraivaCorrispettivi"), "DCTraiva").Text)
    End Sub
End Class
