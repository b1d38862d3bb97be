Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A company made as run.sh makes a new one: its database from Files\Azienda.sql, batch by batch,
''' with its head office (the suite's schema builder's tables and the settings rows).
''' </summary>
Public Class AziendaDaSchema
    Inherits Azienda

    Public Sub New()
        ' The database the fixture made with Sp_CreaTabelle is made again from the file.
        Sql("master", "DROP DATABASE [" & Db & "]")
        Sql("master", "CREATE DATABASE [" & Db & "]")
        For Each lotto In Text.RegularExpressions.Regex.Split(File.ReadAllText("C:/coge/Files/Azienda.sql"), "^GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
            If lotto.Trim() <> "" Then Sql(Db, lotto)
        Next
        Sql(Db, "insert into sede (IdSede, Città, IdStato) values (1, @p0, 1)", "Roma")
    End Sub
End Class

''' <summary>The e-invoice import of Contabilità (Avvio_contabilita > Button20, ImportaFE) on a company
''' made from Azienda.sql.</summary>
Public Class FattureElettronicheTests
    Implements IClassFixture(Of AziendaDaSchema), IDisposable

    Private ReadOnly Ditta As AziendaDaSchema

    Public Sub New(ditta As AziendaDaSchema)
        Me.Ditta = ditta
        ditta.Apri()
        ' The start's update (Avvio runs UpdateTables), which makes the e-invoices' code tables, and
        ' the views the login makes (About runs CreaTutte).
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

    ''' <summary>Picks a combo's row by its value, as a click in its list does.</summary>
    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        c.SelectedValue = valore
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>Clicks a button as the user does, its tab pages brought forward first.</summary>
    Private Shared Function Clic(f As Form, bottone As String, Optional risposta As DialogResult = DialogResult.OK) As List(Of String)
        Dim b = Azienda.Controllo(Of Button)(f, bottone)
        Avanti(b)
        Return Azienda.ModaliChiuse(Sub() b.PerformClick(), risposta)
    End Function

    ''' <summary>Brings forward the tab pages a control is on, as the user does to reach it.</summary>
    Private Shared Sub Avanti(controllo As Control)
        Dim c = controllo.Parent
        While c IsNot Nothing
            If TypeOf c Is TabPage Then CType(c.Parent, TabControl).SelectedTab = CType(c, TabPage)
            c = c.Parent
        End While
    End Sub

    ''' <summary>Supplier 7's purchase invoice 15 of 15/03/2024 for water, 100 + 22% VAT, imported
    ''' (Import, Yes, the file typed in the Open dialog), given its project, office, dates and the
    ''' cost account of its line (utilities), and registered (Command8): the books get the invoice and FattureElettroniche keeps
    ''' the e-invoice's rows.</summary>
    <Fact>
    Public Sub LaFatturaElettronicaRegistrataSiConserva()
        Dati("INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p0)", "Roma")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDataBilancio) VALUES (10000001, @p0, 1, 0, 1001, @p1)", "ONG", New Date(2023, 12, 31))
        Dim conto = Sub(id As Integer, nome As String, report As String, mastro As Integer) Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro, IdGruppoCoge) VALUES (@p0, @p1, @p2, 10000001, @p3, 0)", id, nome, report, mastro)
        conto(400, "Fornitori Italia", "D.7.1", 2)
        conto(500, "Acquisti", "B.7.1", 4)
        conto(510, "Utenze", "B.7.2", 4)
        ' The suppliers' account set on their registry type, as Sitgen sets it.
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
            "</DettaglioPagamento>", "</DatiPagamento>", "</FatturaElettronicaBody>", "</p:FatturaElettronica>"})
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "Avvio_contabilita", True))
        Clic(Azienda.Maschera("Avvio_contabilita"), "Button20")
        Assert.True(Azienda.Visibile("ImportaFE"))
        Dim f = Azienda.Maschera("ImportaFE")
        ' The Open dialog starts in the invoice's folder; the file's name is typed in it.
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
        Assert.Equal("122,00", Azienda.Controllo(Of TextBox)(f, "TFatt").Text)
        Scegli(f, "DCProgetti", 10000001)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCProgetti"), "OnLeave", EventArgs.Empty))
        Scegli(f, "ComboSede", 1)
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "15/03/2024"
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = "15/03/2024"
        ' The line's cost account, picked in the grid's account column.
        Dim righe = Azienda.Controllo(Of DataGridView)(f, "DataGrid3")
        Dim riga = righe.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow)
        Avanti(righe)
        righe.CurrentCell = riga.Cells("BLine")
        righe.BeginEdit(True)
        CType(righe.EditingControl, ComboBox).SelectedValue = 510
        righe.EndEdit()
        Dim messaggi = Clic(f, "Command8")
        Assert.True(CInt(Azienda.Sql(Ditta.Db, "SELECT COUNT(*) FROM partitadoppia WHERE NumeroFatturaAcquisto = '15'").Rows(0)(0)) > 0, String.Join("|", messaggi))
        Dim fe = Azienda.Sql(Ditta.Db, "SELECT IdContatto, Numero, ImportoTotaleDocumento FROM FattureElettroniche WHERE Id = 1")
        Assert.Equal("7 15 122,00", String.Join(" ", CType(Assert.Single(fe.Rows), DataRow).ItemArray.Select(Function(o) CStr(o))))
    End Sub

    Private Shared Iterator Function Controlli(c As Control) As IEnumerable(Of Control)
        For Each x As Control In c.Controls
            Yield x
            For Each y In Controlli(x)
                Yield y
            Next
        Next
    End Function
End Class
