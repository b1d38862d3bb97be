Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the currency forms: the Banca d'Italia rates (Cambi_ApplicaUic) and the
''' average InforEuro rates (Cambi_ApplicaMediaInforEuro) applied to a project.
''' </summary>
Public Class SvisteCambiApplicaUicInforEuroTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Currencies > apply the Banca d'Italia rates to the project Pozzi Kenya
    ''' (Cambi_ApplicaUic, Command1) with a KES rate of 130,5 for April: a KES 261 posting of April
    ''' stores the rate 130,5 beside its 2 euro (the rate was stored as 130).</summary>
    <Fact>
    Public Sub IlTassoApplicatoTieneLeDecimali()
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        Azienda.Sql(Ditta.Db, "insert into CambiUic (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 130.5)", "KES", New Date(2024, 4, 1), New Date(2024, 4, 30))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataFattura, DataReport, IdConto, IdValuta, IdProgetto, IdProgettoRendiconto, ImportoDepositi, ImportoPrelievi) values (9201, 2, @p0, @p0, @p0, 110, 1002, 10000002, 10000002, 261, 0)", New Date(2024, 4, 10))
        Dim f = Apri("Cambi_ApplicaUic")
        Scegli(f, "DcProgettoL1", 10000002)
        Clic(f, "Command1")
        Dim r = Azienda.Sql(Ditta.Db, "select TassoCambio, EuroDepositi from partitadoppia where NumeroTransazione = 9201").Rows(0)
        Assert.Equal("130.5 2", CDec(r(0)).ToString("0.0###", Globalization.CultureInfo.InvariantCulture) & " " & CDec(r(1)).ToString("0.##", Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>Currencies > apply the average InforEuro rates to the project Pozzi Kenya
    ''' (Cambi_ApplicaMediaInforEuro, Command1) with monthly reports, KES at 130 in June and 150 in
    ''' July: July's period takes 150, from 1 July, and a KES 150 posting of July becomes 1 euro
    ''' (June's rate was averaged in, from 1 June, giving 1,07).</summary>
    <Fact>
    Public Sub LaMediaDiLuglioNonPrendeIlCambioDiGiugno()
        Azienda.Sql(Ditta.Db, "update progetti set IdDateStart = @p0, IdDateEnd = @p1, IdDateProroga = @p1 where ID = 10000002", New Date(2024, 1, 1), New Date(2024, 12, 31))
        For mese = 1 To 11
            Azienda.Sql(Ditta.Db, "insert into datereport (ID, IdData, KindOfReport) values (10000002, @p0, 'report')", DateSerial(2024, mese + 1, 0))
        Next
        Azienda.Sql(Ditta.Db, "insert into valuteloco (Id, Descrizione, IdSede) values (1002, @p0, 2)", "KES")
        Azienda.Sql(Ditta.Db, "insert into CambiInfoEuro (IsoValuta, Inizio, Fine, Tasso) values (@p0, @p1, @p2, 130), (@p0, @p3, @p4, 150)", "KES", New Date(2024, 6, 1), New Date(2024, 6, 30), New Date(2024, 7, 1), New Date(2024, 7, 31))
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataFattura, DataReport, IdConto, IdValuta, IdProgetto, IdProgettoRendiconto, ImportoDepositi, ImportoPrelievi) values (9301, 2, @p0, @p0, @p0, 110, 1002, 10000002, 10000002, 150, 0)", New Date(2024, 7, 15))
        Dim f = Apri("Cambi_ApplicaMediaInforEuro")
        Scegli(f, "DcProgettoL1", 10000002)
        Clic(f, "Command1")
        Dim periodo = Azienda.Sql(Ditta.Db, "select Inizio, Tasso from cambi where idprogetto = 10000002 and IdValuta = 1002 and Fine = @p0", New Date(2024, 7, 31)).Rows(0)
        Dim euro = Azienda.Sql(Ditta.Db, "select EuroDepositi from partitadoppia where NumeroTransazione = 9301").Rows(0)(0)
        Assert.Equal("01/07/2024 150 1", CDate(periodo(0)).ToString("dd/MM/yyyy") & " " & CDec(periodo(1)).ToString("0.##") & " " & CDec(euro).ToString("0.##"))
    End Sub
End Class
