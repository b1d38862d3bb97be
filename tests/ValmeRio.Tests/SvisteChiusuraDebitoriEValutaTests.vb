Imports System.Data
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the automatic closing of the debtors (ChiusuraDebitoriCAuto, opened by the
''' accounting menu's Button18): the group of the receiving line that its closing posts; and in the
''' closing of a project's balances into another currency (ChiusuraPAtrimonialiACurr): a mistyped
''' registration date.
''' </summary>
Public Class SvisteChiusuraDebitoriEValutaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If Azienda.Sql(Ditta.Db, "select IdConto from conti where IdConto = 7410").Rows.Count = 0 Then
            Const Conti = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', @p3, 1)"
            ' The transit accounts the form asks for, and the debtors' account of the contact's type.
            Azienda.Sql(Ditta.Db, Conti, 350, "Transitorio patrimoniale", "Z.350", 2)
            Azienda.Sql(Ditta.Db, Conti, 360, "Transitorio economico", "Z.360", 1)
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtili (id, IDConto, Description) values (16, 350, @p0)", "Transitorio")
            Azienda.Sql(Ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 360, @p0)", "Transitorio")
            Azienda.Sql(Ditta.Db, Conti, 7410, "Debitori", "D.07.74", 2)
            Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) values (74, @p0, 7410)", "Debitori 74")
            Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) values (7401, @p0, 74)", "Debitore 7401")
            ' The contact owes 100 on the Kenyan project at Nairobi and 50 on the NGO at Rome, into
            ' the bank of Rome, against the donors' income (no contact).
            Const Riga = "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IDConto, IdGruppo, IDContatto, IdProgetto, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, DValuta, AValuta) values (@p0, 1, @p1, @p1, @p2, @p3, @p4, 10000001, @p5, @p6, @p6, 1001, @p7, @p8, @p7, @p8, 0, 0)"
            For Each r In {New Object() {10000002, 2, 100D}, New Object() {10000001, 1, 50D}}
                Azienda.Sql(Ditta.Db, Riga, 7400 + CInt(r(1)), New Date(2024, 5, 10), 100, 31, 7401, r(0), r(1), r(2), 0D)
                Azienda.Sql(Ditta.Db, Riga, 7400 + CInt(r(1)), New Date(2024, 5, 10), 250, 52, DBNull.Value, r(0), r(1), 0D, r(2))
            Next
        End If
    End Sub

    ''' <summary>Closing the contact's 100 at Nairobi moves it out of the bank and into the debtors'
    ''' account of the contact's type, whose line carries that account's own group, 52 (it took the
    ''' bank's group, 31).</summary>
    <Fact>
    Public Sub LaChiusuraDelDebitoreSpostaIlSaldoNelSuoConto()
        Clic(Apri("Avvio_contabilita"), "Button18")
        Dim f = Azienda.Maschera("ChiusuraDebitoriCAuto")
        Clic(f, "Command9")
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Controllo(f, "DataGrid1"), "OnKeyUp", New KeyEventArgs(Keys.Control Or Keys.Z)))
        Controllo(f, "Descrizione").Text = "Chiusura 74"
        Controllo(f, "DataReg").Text = "31/12/2024"
        Clic(f, "Command3")
        Dim t = Azienda.Sql(Ditta.Db, "select idconto, idgruppo, sum(eurodepositi - europrelievi) from partitadoppia where Description = @p0 and idconto in (100, 7410) group by idconto, idgruppo order by idconto", "Chiusura 74")
        Assert.Equal("100:31:-100 7410:52:100", String.Join(" ", t.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1) & ":" & CDec(r(2)).ToString("0"))))
    End Sub

    ''' <summary>Closing a project's balances with a registration date mistyped as 31/13/2024 shows
    ''' the wrong-date message (the date was only checked for being empty, and its conversion threw
    ''' out of the click).</summary>
    <Fact>
    Public Sub UnaDataDiRegistrazioneSbagliataVieneSegnalata()
        Dim f = Apri("ChiusuraPAtrimonialiACurr")
        Scegli(f, "DcProgettoL", 10000002)
        Scegli(f, "DCOr", 1002)
        Scegli(f, "DcDest", 1001)
        Controllo(f, "Descrizione").Text = "Chiusura 74"
        Controllo(f, "Data").Text = "31/12/2024"
        Controllo(f, "DataReg").Text = "31/13/2024"
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), Clic(f, "Command10"))
    End Sub
End Class
