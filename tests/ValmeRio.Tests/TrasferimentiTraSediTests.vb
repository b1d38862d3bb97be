' Saves each kind of transfer through its own form and checks the journal entries the save
' produced, using the account pairs that Movimenti reports for each announced journal number.
' Compila drives a form the way a user does, Numeri reads the journal numbers out of the messages
' a save shows, and Correggi reopens a saved transaction in its correction form. The three are
' Friend Shared so other test classes can reuse them. Each correction test first saves a transfer
' with Registra or Rientro, then opens the correction on the first number and expects the same
' numbers to carry the corrected amounts.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The transfer forms between head office, branches and projects: a donor's income at head office,
''' a currency change, a project's return to the NGO, a compensation between offices, funds back
''' from and sent to the field, and their corrections. Each form is opened as its hubs open it
''' (TreatForms.LoadForm), filled as a user does and saved with its Command1.
''' </summary>
Public Class TrasferimentiTraSediTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        ' Account 120 stands for the whole seed: if it already exists, the shilling and the three
        ' Sitgen accounts are assumed to exist too, so the block runs only once per database.
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where idconto = 120").Rows(0)(0)) = 0 Then
            ' An Italian bank of head office (C.IV.x.1), the shilling used by Nairobi, and the Sitgen
            ' accounts of NGO credits (5), project debts (6) and compensations (11).
            Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (120, @p0, 'C.IV.1.1', 'C.IV.1.1', 10000001, 31, 'C.IV.1.1', 3, 1)", "Banca Italia")
            ' Currency 1002 belongs to office 2, which is the currency Cambio buys for Nairobi
            ' through DataCombo2.
            Azienda.Sql(ditta.Db, "insert into valuteloco (id, idsede) values (1002, 2)")
            For Each conto In {New Object() {260, "Crediti Ong v/progetti", 5}, New Object() {270, "Debiti progetti v/Ong", 6}, New Object() {280, "Compensazioni", 11}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07." & CStr(conto(2)))
                ' The TabellaContiUtiliTransfersHq id is the third element (5, 6 or 11), and the
                ' report code is built from it, so account 280 gets D.07.11; the test that blanks
                ' id 5 relies on id 5 pointing to 260.
                Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
            Next
        End If
        ' xUnit builds a new instance for every test, so the project variable is reset to 0 before
        ' each test.
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>Fills a form as the user does: "X=v" types a text or picks a list entry by its
    ''' value, "X!" leaves the control, "X^" presses Enter in it, "X?" enters it.</summary>
    Friend Shared Function Compila(f As Form, ParamArray campi() As String) As List(Of String)
        ' Only the leave, Enter and enter actions collect messages; typing a value or picking an
        ' entry returns nothing here.
        Dim messaggi As New List(Of String)
        For Each campo In campi
            ' The action marks are trimmed before splitting, so "AmountInCurrency^" gives
            ' "AmountInCurrency" and "grossbirr=13000" gives "grossbirr".
            Dim nome = campo.TrimEnd("!"c, "^"c, "?"c).Split("="c)(0)
            Dim c = Controllo(f, nome)
            ' The action is chosen by the last character, so "Bankcharges=" ends in "=" and falls
            ' to Case Else, which clears the box.
            Select Case campo.Last()
                Case "!"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnLeave", EventArgs.Empty)))
                Case "^"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
                Case "?"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty)))
                Case Else
                    ' List controls are picked by value, so their text after "=" must be an
                    ' integer, such as "DCBanca1=110".
                    If TypeOf c Is ComboBox Then Scegli(f, nome, CInt(campo.Split("="c)(1))) Else c.Text = campo.Split("="c)(1)
            End Select
        Next
        Return messaggi
    End Function

    ''' <summary>The journal numbers that a save announced ("Registrazione Numero n").</summary>
    Friend Shared Function Numeri(messaggi As List(Of String)) As List(Of Integer)
        ' The announcement prefix comes from the program's own translations, so the test follows
        ' whatever wording the save message uses.
        Dim avviso = CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr"))
        ' Messages without the prefix are dropped and the order is kept, so n(0) is the first
        ' journal number the save announced.
        Return messaggi.Where(Function(m) m.StartsWith(avviso)).Select(Function(m) CInt(m.Substring(avviso.Length))).ToList()
    End Function

    ''' <summary>
    ''' Counts every journal row; the tests that expect a rejected save compare this count before
    ''' and after.
    ''' </summary>
    Private Function Righe() As Integer
        Return CInt(Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Function

    ''' <summary>
    ''' Opens the form as its hub does, fills it, saves it with Command1 and returns the journal
    ''' numbers that were announced.
    ''' </summary>
    Private Function Registra(maschera As String, ParamArray campi() As String) As List(Of Integer)
        Dim f = Apri(maschera)
        Compila(f, campi)
        Return Numeri(Clic(f, "Command1"))
    End Function

    ''' <summary>Opens the correction of a transaction as the ledgers hand it on.</summary>
    Friend Shared Function Correggi(numero As Integer, maschera As String) As Form
        ' The open form is closed first, so the correction opened from the two variables below is
        ' the only form on screen.
        Azienda.ChiudiForm()
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        ' Correggi_Contabilità reads N_transizione and Sede_Passaggio to choose the correction
        ' form; the assertion shows the messages of any dialog it raised when the expected form
        ' did not appear.
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile(maschera), String.Join("|", messaggi))
        Return Azienda.Maschera(maschera)
    End Function

    ''' <summary>
    ''' Buys shillings (DataCombo2=1002) with 100 euro at a rate of 130, so grossbirr and received
    ''' are 100 × 130 = 13000.
    ''' </summary>
    Friend Shared ReadOnly Cambio As String() = {"Iddate=20/03/2024", "DcProgetto=10000001", "DcProgetto1=10000002", "DcProgetto1!", "DCBanca1=100", "DcBanca2=110", "DataCombo1=1001", "DataCombo2=1002", "Descrizione=Cambio", "AmountInCurrency=100", "NetTransferred=100", "grossbirr=13000", "received=13000", "Bankcharges=0", "CambiatiInforEuro=100", "DiffCambioCambiati=0", "ExchangeRate=1", "ExchangeRate_C=130"}

    ''' <summary>
    ''' Same compensation as the slips test, but with bank charges given as 0.
    ''' </summary>
    Private Shared Function Compensazione(data As String) As String()
        Return {"Iddate=" & data, "DcProgetto=10000001", "DcProgetto!", "DcProgetto1=10000002", "DcProgetto1!", "DCBanca1=100", "DcBanca2=110", "DataCombo1=1001", "DataCombo2=1001", "Descrizione=Compensazione", "AmountInCurrency=50", "AmountInCurrency^", "NetTransferred=50", "Grossbirr=50", "received=50", "Bankcharges=0", "CambiatiInforEuro=50", "DiffCambioCambiati=0", "ExchangeRate=1", "ExchangeRate_C=1"}
    End Function

    ''' <summary>Nairobi's project gives 150 euro back to the NGO, from Nairobi's bank to Roma's.</summary>
    Friend Shared Function Restituzione(data As String) As String()
        ' The amounts are typed before the project and banks are picked, and Enter on
        ' AmountInCurrency comes only after the banks.
        Return {"Iddate=" & data, "AmountInCurrency=150", "NetTransferred=150", "grossbirr=150", "received=150", "Bankcharges=0", "CambiatiInforEuro=150", "DiffCambioCambiati=0",
                "DcProgetto=10000002", "DcProgetto!", "DCBanca1=110", "DcBanca2=100", "DataCombo1=1001", "DataCombo2=1001", "AmountInCurrency^", "Description=Restituzione", "ExchangeRate=1", "ExchangeRate_C=1"}
    End Function

    <Fact>
    Public Sub UnIncassoDaDonatoreInSedeVaInBancaEIntroiti()
        Dim n = Registra("TransferhqIncassoDonor", "Iddate=19/03/2024", "DcProgetto=10000002", "DCBItem2=120", "DataCombo3=1001", "NetTransferred=500", "grossbirr=500", "Description=Donazione")
        Assert.Equal("120:500-0 250:0-500", Movimenti(Assert.Single(n)))
    End Sub

    <Fact>
    Public Sub UnCambioDiValutaEsceDallaSedeEEntraNelProgettoInScellini()
        Dim n = Registra("TransfersHQCambiaValutaIE", Cambio)
        Assert.Equal(2, n.Count)
        ' Roma's bank gives 100 euro; Nairobi's bank takes the 13000 shillings they bought.
        Assert.Equal("100:0-100 200:100-0", Movimenti(n(0)))
        Assert.Equal("110:100-0 200:0-100", Movimenti(n(1)))
        ' The shilling amount is read directly in currency 1002 on bank 110 to confirm the 13000
        ' that the rate produces.
        Assert.Equal(13000D, CDec(Azienda.Sql(Ditta.Db, "select importodepositi from partitadoppia where numerotransazione = @p0 and idconto = 110 and idvaluta = 1002", n(1)).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub UnaRestituzioneDelProgettoAllOngMuoveLeDueBanche()
        Dim n = Registra("TransfersProjToOng", Restituzione("23/03/2024"))
        Assert.Equal(2, n.Count)
        ' Nairobi's bank pays against the project's debt to the NGO; Roma's bank takes it against the NGO's credit.
        Assert.Equal("110:0-150 200:150-0 210:0-150 270:150-0", Movimenti(n(0)))
        Assert.Equal("100:150-0 200:0-150 210:150-0 260:0-150", Movimenti(n(1)))
    End Sub

    <Fact>
    Public Sub UnaCompensazioneTraSediPassaPerIlContoDiCompensazione()
        ' Two journal numbers are announced, for the outgoing side and the incoming side.
        Dim n = Registra("TransfersHQCompensazioni", Compensazione("24/03/2024"))
        Assert.Equal(2, n.Count)
        Assert.Equal("100:0-50 200:50-0", Movimenti(n(0)))
        Assert.Equal("110:50-0 200:0-50", Movimenti(n(1)))
        ' The compensation account is charged and discharged in two further entries.
        Assert.Equal("210:50-0 280:0-50", Movimenti(Ultima() - 1))
        Assert.Equal("210:0-50 280:50-0", Movimenti(Ultima()))
    End Sub

    ''' <summary>300 euro come back from Nairobi's project to Nairobi's bank, as the menu opens the form.</summary>
    Private Function Rientro(data As String) As List(Of Integer)
        ' The office variable is cleared before opening, as the menu does; the office box is then
        ' entered with "ComboSede?" before the bank is picked.
        Azienda.Campo("VariabiliComuni", "Id_sede") = 0
        Dim f = Apri("Transferhq_IE")
        Compila(f, "Iddate=" & data, "IdDataBilancio=" & data, "DcProgetto=10000002", "ComboSede?", "DCBanca1=110", "DataCombo3=1001", "Description=Rientro", "NetTransferred=300", "grossbirr=300", "received=300", "CambiatiInforEuro=300", "ExchangeRate=1")
        Return Numeri(Clic(f, "Command1"))
    End Function

    <Fact>
    Public Sub UnRientroDalCampoVaNellaBancaDellaSede()
        Assert.Equal("110:300-0 200:0-300", Movimenti(Assert.Single(Rientro("21/03/2024"))))
    End Sub

    <Fact>
    Public Sub UnInvioAlCampoEsceDallaBancaDelCampo()
        ' This form's save is not checked through Numeri; instead the test expects two new rows
        ' and finds the last transaction's number among the messages.
        Dim prima = Righe()
        Dim f = Apri("TransfersALocoCorrezione")
        Dim messaggi = Compila(f, "Iddate=22/03/2024", "DcProgetto=10000002", "DCBanca1=110", "DataCombo2=1001", "Descrizione=Al campo", "AmountInCurrency=200", "NetTransferred=200", "grossTransferred=200", "ExchangeRate=1")
        messaggi.AddRange(Clic(f, "Command1"))
        Assert.Equal(prima + 2, Righe())
        Assert.Contains(CStr(Ultima()), messaggi)
        Assert.Equal("110:0-200 210:200-0", Movimenti(Ultima()))
    End Sub

    <Fact>
    Public Sub UnaCompensazioneSiCorreggeDallaSuaMaschera()
        ' The correction keeps both journal numbers of the original save, so n(0) and n(1) show
        ' the corrected 40.
        Dim n = Registra("TransfersHQCompensazioni", Compensazione("25/03/2024"))
        Dim f = Correggi(n(0), "TransfersHQCompensazioniCorr")
        Assert.Equal("Compensazione", Controllo(f, "Descrizione").Text)
        ' The amount typed and confirmed with Enter is formatted by the form.
        Compila(f, "AmountInCurrency=40", "AmountInCurrency^")
        Assert.Equal("40,00", Controllo(f, "AmountInCurrency").Text)
        Compila(f, "NetTransferred=40", "grossbirr=40", "received=40", "CambiatiInforEuro=40", "grossbirr!", "DcSpese?")
        Clic(f, "Command1")
        Assert.Equal("100:0-40 200:40-0", Movimenti(n(0)))
        Assert.Equal("110:40-0 200:0-40", Movimenti(n(1)))
    End Sub

    <Fact>
    Public Sub UnCambioDiValutaSiCorreggeDallaSuaMaschera()
        Dim n = Registra("TransfersHQCambiaValutaIE", Cambio)
        Dim f = Correggi(n(0), "TransfersHQCambiaValutaIECorr")
        ' After the correction, 80 euro at 130 gives 10400 shillings, against 13000 before.
        Compila(f, "AmountInCurrency=80", "AmountInCurrency^", "NetTransferred=80", "CambiatiInforEuro=80", "grossbirr=10400", "received=10400", "grossbirr!", "DcSpese?")
        Clic(f, "Command1")
        Assert.Equal("100:0-80 200:80-0", Movimenti(n(0)))
        Assert.Equal("110:80-0 200:0-80", Movimenti(n(1)))
    End Sub

    <Fact>
    Public Sub UnaRestituzioneAllOngSiCorreggeDallaSuaMaschera()
        Dim n = Registra("TransfersProjToOng", Restituzione("26/03/2024"))
        Dim f = Correggi(n(0), "TransfersProjToOngCor")
        Compila(f, "AmountInCurrency=120", "AmountInCurrency^", "NetTransferred=120", "CambiatiInforEuro=120", "grossbirr=120", "received=120", "grossbirr!", "DcSpese?")
        Clic(f, "Command1")
        Assert.Equal("110:0-120 200:120-0 210:0-120 270:120-0", Movimenti(n(0)))
        Assert.Equal("100:120-0 200:0-120 210:120-0 260:0-120", Movimenti(n(1)))
    End Sub

    <Fact>
    Public Sub UnaCompensazioneNelPeriodoChiusoNonSiRegistra()
        Dim prima = Righe()
        Dim f = Apri("TransfersHQCompensazioni")
        Compila(f, Compensazione("15/06/2023"))
        Dim messaggi = Clic(f, "Command1")
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(prima, Righe())
    End Sub

    <Fact>
    Public Sub SenzaIlContoDeiCreditiOngLaRestituzioneNonSiRegistra()
        Dim prima = Righe()
        ' Blanking the account of id 5 (NGO credits) is expected to stop the save; Finally puts
        ' 260 back so later tests that share the database still find it.
        Azienda.Sql(Ditta.Db, "update TabellaContiUtiliTransfersHq set IDConto = null where id = 5")
        Try
            Dim f = Apri("TransfersProjToOng")
            Compila(f, "Iddate=28/03/2024", "AmountInCurrency=150", "NetTransferred=150", "DcProgetto=10000002", "DCBanca1=110", "DcBanca2=100", "Description=Restituzione")
            Dim messaggi = Clic(f, "Command1")
            Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WarnAccNgosCredits")), messaggi)
            Assert.Equal(prima, Righe())
        Finally
            Azienda.Sql(Ditta.Db, "update TabellaContiUtiliTransfersHq set IDConto = 260 where id = 5")
        End Try
    End Sub
    <Fact>
    Public Sub UnIncassoDaDonatoreAlCampoSiCorreggeDallaSuaMaschera()
        Dim n = Registra("TransferhqLocoIncassoDonor", "Iddate=29/03/2024", "DcProgetto=10000002", "DCBanca1=110", "DataCombo3=1001", "NetTransferred=500", "grossbirr=500", "ExchangeRate=1", "Description=Donazione")
        Dim f = Correggi(n(0), "TransferhqLocoIncassoDonorCorr")
        ' Confirming the project opens the amounts; choosing the bank enables the save.
        Compila(f, "DcProgetto^", "DCBanca1=110", "NetTransferred=450", "Grossbirr=450")
        Clic(f, "Command1")
        Assert.Equal("110:450-0 250:0-450", Movimenti(n(0)))
        Assert.Equal("200:0-450 210:450-0", Movimenti(n(1)))
    End Sub

    <Fact>
    Public Sub UnIncassoDaDonatoreInSedeSiCorreggeDallaSuaMaschera()
        Dim n = Registra("TransferhqIncassoDonor", "Iddate=27/03/2024", "DcProgetto=10000002", "DCBItem2=120", "DataCombo3=1001", "NetTransferred=500", "grossbirr=500", "Description=Donazione")
        Dim f = Correggi(n(0), "TransferhqIncassoDonorCor")
        Compila(f, "DcProgetto=10000002", "DCBanca1=120", "DataCombo3=1001", "NetTransferred=400", "Grossbirr=400")
        Clic(f, "Command1")
        Assert.Equal("120:400-0 250:0-400", Movimenti(n(0)))
    End Sub
    <Fact>
    Public Sub UnRientroDalCampoSiCorreggeDallaSuaMaschera()
        Dim n = Rientro("31/03/2024")
        Dim f = Correggi(n(0), "Transferhq_IE")
        ' The correction form shows the number of the transaction it reopened.
        Assert.Equal(CStr(n(0)), Controllo(f, "Numerotransazione").Text)
        Compila(f, "NetTransferred=250", "grossbirr=250", "received=250", "CambiatiInforEuro=250")
        Clic(f, "Command1")
        Assert.Equal("110:250-0 200:0-250", Movimenti(n(0)))
    End Sub
End Class
