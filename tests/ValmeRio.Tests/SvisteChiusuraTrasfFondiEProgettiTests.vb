Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the closings: the list of ChiusuraTrasfFondi, which left out a project
''' with funds received and none sent and zeroed its totals when the ticks were cleared, and the
''' posting of ChiusuraProgettiiBilancio, which threw on a closing date that is not a date and left
''' the form disabled.
''' </summary>
Public Class SvisteChiusuraTrasfFondiEProgettiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ContiTransitori()
    End Sub

    ''' <summary>Nairobi's project received 500.00 on the transfers account and nothing was posted on
    ''' the funds sent: it is listed, unbalanced, for the closing of Nairobi (only projects with funds
    ''' sent got a row).</summary>
    <Fact>
    Public Sub UnProgettoConSoliFondiRicevutiSiElencaPerLaChiusura()
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, EuroDepositi, EuroPrelievi) values (7401, 2, @p0, @p0, 200, 10000001, 10000002, 2, 2, 1001, 0, 500)", New Date(2024, 3, 1))
        Dim f = Apri("ChiusuraTrasfFondi")
        Controllo(f, "DataFine").Text = "31/12/2024"
        Controllo(f, "DataTransazione").Text = "31/12/2024"
        Azienda.ModaliChiuse(Sub() Scegli(f, "DcSedi", 2))
        Dim griglia = CType(Controllo(f, "DataGridC_Trasf"), DataGridView)
        Dim righe = griglia.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("IdProgetto").Value) & ":" & CDec(r.Cells("Inviato").Value).ToString("0") & "-" & CDec(r.Cells("Ricevuto").Value).ToString("0"))
        Assert.Equal({"10000002:0-500"}, righe.ToArray())
        ' Clearing every tick keeps the totals of the list (they were set to 0.00).
        Clic(f, "Command2C_Trasf")
        Assert.Equal("500,00", Controllo(f, "TAvereC_Trasf").Text)
    End Sub

    ''' <summary>A closing date typed as 31/13/2024 posts nothing and leaves the form usable (CDate
    ''' threw after the form was disabled).</summary>
    <Fact>
    Public Sub UnaDataChiusuraNonValidaLasciaLaMascheraUsabile()
        Dim righe = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim f = Apri("ChiusuraProgettiiBilancio")
        Controllo(f, "DataChiusura").Text = "31/13/2024"
        Clic(f, "Command1")
        Assert.True(f.Enabled)
        Assert.Equal(righe, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub
End Class
