Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in 005's VAT jobs: the final periodic settlement (I_IvaPreparaStampe's
''' Command9, which fills LiquidazioneIva) and the final register print (I_Iva_stamparegistri's
''' Command6, which moves the register's counters on), on purchase register 1 of a company made on
''' the stand-in.
''' </summary>
Public Class SvisteLiquidazioneStampaEIntraIvaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        For Each t In {"partitadoppia", "IvaSezionale", "IvaTrattamento", "IvaTipoTrattamento", "contatti", "LiquidazioneIva", "IvaMensile"}
            Dati("DELETE FROM " & t)
        Next
        ' Register 1, monthly, printed in final up to January 2024 with 5 invoices on 2 pages.
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimoProgressivoAcquisti, UltimoProgressivoVendite, UltimaPaginaAcquisti, UltimaPaginaVendite) VALUES (1, 1, @p0, 1, 0, @p1, @p1, @p1, @p1, 5, 0, 2, 0)", "Acquisti", #1/31/2024#)
        ' The treatments: 1 the invoice total, 2 the taxable amount at 22% (the standard one), 3 its VAT.
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES (1, 'TF', 1, NULL, @p0, NULL, NULL), (2, '22', 2, 22, @p1, 1, 100), (3, 'IVA', 99, 22, @p2, 1, 100); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura", "Imponibile 22%", "Iva")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva) VALUES ('TF', 1, @p0, 0), ('IMP', 2, @p1, 1), ('IVA', 99, @p2, 1)", "Totale", "Imponibile", "Iva")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà) VALUES (7, @p0)", "Fornitore Uno")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    ''' <summary>An invoice on register 1: the total on contact 7, the taxable amount and the VAT, each
    ''' in euro and in its own currency, on the side its type (A or V) takes.</summary>
    Private Sub Fattura(tipo As String, transazione As Integer, data As Date, euro As Decimal, valuta As Decimal)
        Dim riga = "INSERT INTO partitadoppia (NumeroTransazione, DataTransazione, IDContatto, SezIva, TipoIva, NumeroFattura, DataFattura, TraIva, Aliquota, QuotaDeduzione, EuroDepositi, EuroPrelievi, ImportoDepositi, ImportoPrelievi, IdSede) VALUES (@p0, @p1, @p2, 1, @p3, @p0, @p1, (SELECT IdAutoNumber FROM IvaTrattamento WHERE Tipo = @p4), @p5, 100, @p6, @p7, @p8, @p9, 1)"
        Dim a = tipo = "A"
        For Each r In {({1, 7, 0, 1.22D, -1}), ({2, 0, 22, 1D, 1}), ({99, 0, 22, 0.22D, 1})}
            Dim e = euro * r(3), v = valuta * r(3)
            Dim dare = (CInt(r(4)) > 0) = a
            Dati(riga, transazione, data, r(1), tipo, r(0), r(2), If(dare, e, 0D), If(dare, 0D, e), If(dare, v, 0D), If(dare, 0D, v))
        Next
    End Sub

    ''' <summary>The final settlement of March 2024: a purchase of 100 and a sale of 200 euro billed as
    ''' 300 in its currency, both at 22%, share one settlement row, which holds each side's taxable
    ''' amount in euro and in currency (no 1001 added to a new row, the sale's currency column filled
    ''' from the currency amounts).</summary>
    <Fact>
    Public Sub LaLiquidazioneDefinitivaTieneGliImponibiliInValutaDelMese()
        Fattura("A", 1, #3/10/2024#, 100D, 100D)
        Fattura("V", 2, #3/15/2024#, 200D, 300D)
        Dim f = Azienda.Maschera("I_IvaPreparaStampe")
        Azienda.ModaliChiuse(Sub() f.Show())
        Azienda.Controllo(Of TextBox)(f, "Mese").Text = "3"
        Azienda.Controllo(Of TextBox)(f, "Anno").Text = "2024"
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command9").PerformClick(), DialogResult.Yes)
        Dim riga = Azienda.Sql(Ditta.Db, "SELECT AImponibileValuta, AImponibileEuro, VImponibileValuta, VImponibileEuro FROM LiquidazioneIva WHERE Sigla = '22_22'")
        Assert.True(riga.Rows.Count = 1, String.Join("|", messaggi))
        Assert.Equal({100D, 100D, 300D, 200D}, riga.Rows(0).ItemArray.Select(Function(o) CDec(o)).ToArray())
    End Sub

    ''' <summary>The final print of February 2024, a month with no purchases: the register is closed up
    ''' to 29 February, so March can be printed in final next, and keeps its counters (5 invoices, page
    ''' 2) for March to go on from.</summary>
    <Fact>
    Public Sub LaStampaDefinitivaDiUnMeseVuotoChiudeIlMeseETieneIContatori()
        Fattura("A", 1, #3/10/2024#, 100D, 100D)
        Dim f = Azienda.Maschera("I_Iva_stamparegistri")
        Azienda.ModaliChiuse(Sub() f.Show())
        Azienda.Controllo(Of ComboBox)(f, "Combo4").SelectedItem = "A"
        Dim sezionale = Azienda.Controllo(Of ComboBox)(f, "DCSezionale")
        sezionale.SelectedValue = 1D
        Azienda.Evento(sezionale, "OnSelectionChangeCommitted", EventArgs.Empty)
        Azienda.Controllo(Of TextBox)(f, "Mese").Text = "2"
        Azienda.Controllo(Of TextBox)(f, "Anno").Text = "2024"
        Azienda.Controllo(Of CheckBox)(f, "Check1").Checked = True
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(f, "Command6").PerformClick())
        Dim r = Azienda.Sql(Ditta.Db, "SELECT UltimaDataAcquistiR, UltimoProgressivoAcquisti, UltimaPaginaAcquisti FROM IvaSezionale WHERE id = 1").Rows(0)
        Assert.True(#2/29/2024# = CDate(r(0)), CStr(r(0)) & " / " & String.Join("|", messaggi))
        Assert.Equal({5, 2}, {CInt(r(1)), CInt(r(2))})
    End Sub

    Private Shared Sub Scegli(f As Form, nome As String, valore As Integer)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty))
        c.SelectedIndex = Enumerable.Range(0, c.Items.Count).First(Function(k) CInt(CType(c.Items(k), DataRowView)(c.ValueMember)) = valore)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty))
    End Sub

    ''' <summary>An intra-EU purchase typed as IvaIntraTests types it, of 10,01 at 22%: its VAT is
    ''' 2,2022, so 2,20, and the invoice of 12,21 balances and is saved with 2,20 of VAT on both the
    ''' purchase and the self-invoice.</summary>
    <Fact>
    Public Sub LAcquistoIntraCalcolaLIvaArrotondataAlCentesimo()
        Dati("UPDATE IvaSezionale SET Intra = 1, UltimaFatturaAcquisti = 0, UltimaFatturaVendite = 0; UPDATE IvaTrattamento SET DetrazioneIva = 0 WHERE Tipo = 2; DELETE FROM ivaTabellaContiUtili; DELETE FROM tipoanagrafica")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0); INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p1)", "Euro", "Roma")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) VALUES (10000001, @p0, 1, 0, 1001)", "ONG")
        For Each c In {({400, "Fornitori UE", "D.7.1", 3}), ({500, "Acquisti", "B.7.1", 4}), ({600, "Iva a credito", "C.II.5", 2}), ({610, "Iva a debito", "D.12.1", 3})}
            Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (@p0, @p1, @p2, 10000001, @p3)", c)
        Next
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (10, @p0, 400); UPDATE contatti SET IdTipoAnagrafica = 10", "Fornitori UE")
        Dati("INSERT INTO ivaTabellaContiUtili (id, idconto, idconto1) VALUES (1, 600, 600), (2, 610, 610)")
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command14").PerformClick())
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Button2").PerformClick())
        Dim f = Azienda.Maschera("I_IvaIntra")
        Azienda.Controllo(Of ComboBox)(f, "Combo4").SelectedItem = "A"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "Combo4"), "OnLeave", EventArgs.Empty))
        Scegli(f, "DCSezionale", 1)
        For Each b In {"Data", "Data_report", "DataFattura"}
            Azienda.Controllo(Of TextBox)(f, b).Text = "15/03/2024"
        Next
        Scegli(f, "ComboSede", 1)
        Scegli(f, "DataCombo2", 7)
        Azienda.Controllo(Of TextBox)(f, "NumeroFattura").Text = "F-16"
        Dim messaggi As New List(Of String)
        Using New Threading.Timer(Sub()
                                      Console.Error.WriteLine("I_IvaIntra: the save did not end")
                                      Environment.Exit(1)
                                  End Sub, Nothing, 120000, Threading.Timeout.Infinite)
            For Each riga In {({1, 0, "Europrelievi", "12,21"}), ({2, 500, "Eurodepositi", "10,01"})}
                Scegli(f, "DCIvaTrattamento", CInt(riga(0)))
                Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCBItem"), "OnEnter", EventArgs.Empty))
                If CInt(riga(1)) > 0 Then Scegli(f, "DCBItem", CInt(riga(1)))
                Azienda.Controllo(Of TextBox)(f, "DescrizioneRiga").Text = "Fattura F-16"
                Scegli(f, "DataCombo3", 1001)
                Dim box = Azienda.Controllo(Of TextBox)(f, CStr(riga(2)))
                box.Text = CStr(riga(3))
                messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), DialogResult.Yes))
            Next
        End Using
        Dim iva = Function(t As String) Azienda.Sql(Ditta.Db, "SELECT EuroDepositi + EuroPrelievi FROM " & t & " WHERE NumeroTransazione = 1 AND IdConto IN (600, 610)").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))).ToArray()
        Assert.True({2.2D}.SequenceEqual(iva("partitadoppia")) AndAlso {2.2D}.SequenceEqual(iva("partitadoppiaIntra")), String.Join(" | ", messaggi))
    End Sub
End Class
