Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in 005's VAT entry (I_Iva, typed as IvaTests types an invoice, through its own
''' setup and steps reached by name) and in the VAT treatments (I_TrattamentoIva).
''' </summary>
Public Class SvisteIIvaETrattamentiIvaTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda
    Private ReadOnly Iva As IvaTests

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Iva = New IvaTests(ditta)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Iva.Dispose()
    End Sub

    Private Function Passo(nome As String, ParamArray argomenti() As Object) As Object
        Return GetType(IvaTests).GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).Invoke(Iva, argomenti)
    End Function

    Private Function Tr(nome As String) As Integer
        Return CInt(GetType(IvaTests).GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Iva))
    End Function

    ''' <summary>One line of the open invoice, as IvaTests.Registra types it: treatment, account,
    ''' description, currency, the deposit amount and Enter (Yes to saving the invoice, which the
    ''' VAT line CaricaIva adds to a taxable line balances).</summary>
    Private Sub Riga(f As Form, trattamento As Integer, conto As Integer, importo As String)
        Passo("Scegli", f, "DCIvaTrattamento", trattamento)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCBItem"), "OnEnter", EventArgs.Empty))
        Passo("Scegli", f, "DCBItem", conto)
        Azienda.Controllo(Of TextBox)(f, "DescrizioneRiga").Text = "Fattura F-15"
        Passo("Scegli", f, "DataCombo3", 1001)
        Dim box = Azienda.Controllo(Of TextBox)(f, "Eurodepositi")
        box.Text = importo
        Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), DialogResult.Yes)
    End Sub

    ''' <summary>A purchase posts each journal row with the report currency's name (Euro, the
    ''' default), not blank.</summary>
    <Fact>
    Public Sub LaFatturaRegistrataPortaLaValutaDelReport()
        Passo("ImpostaRegistrazione")
        Passo("Registra", "A", 7, New Object()() {New Object() {Tr("TrTotale"), Nothing, "Europrelievi", "122"}, New Object() {Tr("TrImponibile"), 500, "Eurodepositi", "100"}})
        Assert.Equal({"Euro", "Euro", "Euro"}, Azienda.Sql(Ditta.Db, "SELECT IsoValuta FROM partitadoppia").Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))).ToArray())
    End Sub

    ''' <summary>A line whose save fails (its exchange-rate box left empty) leaves no row pending on
    ''' the shared recordset: with the rate typed again the line saves and the invoice posts.</summary>
    <Fact>
    Public Sub DopoUnaRigaNonSalvataLaFatturaSiRegistra()
        Passo("ImpostaRegistrazione")
        Passo("Registra", "A", 7, New Object()() {New Object() {Tr("TrTotale"), Nothing, "Europrelievi", "122"}})
        Dim f = Azienda.Maschera("I_Iva")
        Azienda.Controllo(Of TextBox)(f, "TassoCambio").Text = ""
        Try
            Riga(f, Tr("TrImponibile"), 500, "100")
        Catch ex As TargetInvocationException
        End Try
        Azienda.Controllo(Of TextBox)(f, "TassoCambio").Text = "1,00"
        Riga(f, Tr("TrImponibile"), 500, "100")
        Assert.Equal(3, Azienda.Sql(Ditta.Db, "SELECT IdConto FROM partitadoppia").Rows.Count)
    End Sub

    ''' <summary>A treatment whose save fails (its deduction box left empty) leaves no row pending
    ''' on the shared recordset: with the deduction typed the same treatment saves.</summary>
    <Fact>
    Public Sub DopoUnTrattamentoNonSalvatoIlSuccessivoSiSalva()
        Azienda.Sql(Ditta.Db, "DELETE FROM IvaTipoTrattamento; INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione, DetrazioneIva) VALUES ('E', 3, @p0, 0)", "Esente")
        Dim f = Azienda.Maschera("I_TrattamentoIva")
        Azienda.ModaliChiuse(Sub() f.Show())
        Passo("Scegli", f, "Combo4", 3)
        Azienda.Controllo(Of TextBox)(f, "Aliquota").Text = "10"
        Azienda.Controllo(Of TextBox)(f, "Sigla").Text = "E_10"
        Azienda.Controllo(Of TextBox)(f, "Descrizione").Text = "Esente art. 10"
        Dim detrazione = Azienda.Controllo(Of TextBox)(f, "Detrazione")
        detrazione.Text = ""
        Dim lascia = Sub() Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of TextBox)(f, "Descrizione"), "OnLeave", EventArgs.Empty))
        Try
            lascia()
        Catch ex As TargetInvocationException
        End Try
        detrazione.Text = "0,00"
        lascia()
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "SELECT * FROM IvaTrattamento WHERE Sigla = 'E_10'").Rows.Count)
    End Sub
End Class
