Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 50 in 005's VAT jobs: the final periodic settlement (I_IvaPreparaStampe's
''' Command9, which fills LiquidazioneIva) and the final register print (I_Iva_stamparegistri's
''' Command6, which moves the register's counters on), on purchase register 1 of a company made on
''' the stand-in.
''' </summary>
Public Class SvisteIssue50eTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
        For Each t In {"partitadoppia", "IvaSezionale", "IvaTrattamento", "IvaTipoTrattamento", "contatti", "LiquidazioneIva", "IvaMensile"}
            Dati("DELETE FROM " & t)
        Next
        ' Register 1, monthly, printed in final up to January 2024 with 5 invoices on 2 pages.
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimoProgressivoAcquisti, UltimoProgressivoVendite, UltimaPaginaAcquisti, UltimaPaginaVendite) VALUES (1, 1, @p0, 1, 0, @p1, @p1, @p1, @p1, 5, 0, 2, 0)", "Acquisti", #1/31/2024#)
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Descrizione) VALUES (1, 'TF', 1, @p0); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('22', 2, 22, @p0, 1, 100), ('IVA', 99, 22, @p1, 1, 100)", "Imponibile 22%", "Iva")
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
            Dim e = euro * CDec(r(3)), v = valuta * CDec(r(3))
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
End Class
