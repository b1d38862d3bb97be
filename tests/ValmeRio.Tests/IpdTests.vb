' Drives the diversion and counterpart entry forms through the program's own calls and checks what
' they write to partitadoppia and to this computer's working table. The constructor opens the
' fixture company, sets the user's rights and, only on an empty company, seeds one project,
' office, currency, group and four accounts with the transit accounts the diversion reads.
' Giroconto fills I_GiroConto and saves it, Movimenti turns a transaction into one comparable
' string, and Contropartita hands a ledger row to a counterpart form through the program's shared
' variables. Every call that can show a message box goes through ModaliChiuse, so boxes are closed
' and their texts can be asserted.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The journal-entry forms of 007 on a company made on the stand-in: an account diversion
''' (I_Giroconto, as I_partita_doppia_ConValuta's "Account diversion" opens it) and its correction
''' (I_GirocontoCorr, as Correggi_Contabilità opens it for a ledger row).
''' </summary>
Public Class IpdTests
    Implements IClassFixture(Of Azienda), IDisposable

    ''' <summary>
    ''' The shared fixture company; every query of the class runs on its Db.
    ''' </summary>
    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ' The short machine name, cut at the first dot, is the name RigaDiLavoro later builds the
        ' working table's name from.
        Azienda.Campo("ApriDbSede", "NomeUserNpw") = ""
        Azienda.Campo("ApriDbSede", "NomePc") = Environment.MachineName.Split("."c)(0)
        ' Message boxes shown while the company opens are closed and dropped, so opening never
        ' blocks a test.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ApriDbSede", "Apri_Sede", ditta.Id))
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        ' A user without the right to post before the fiscal-year close, whatever an earlier test left.
        Azienda.Campo("AbilitazioneUtente", "AB_DataBilancio") = False
        ' Seeding runs only while conti is empty, so the class fixture is filled once and later
        ' tests add ledger rows to it; that is why tests read max(numerotransazione) instead of
        ' fixed numbers.
        If Azienda.Sql(ditta.Db, "select * from conti").Rows.Count = 0 Then
            ' IdDataBilancio 31/12/2023 is the close that UnGirocontoNelPeriodoChiusoNonSiRegistra
            ' posts before (15/06/2023), with AB_DataBilancio False.
            Azienda.Sql(ditta.Db, "insert into progetti (ID, TitoloBreve, Chiuso, IdSede, IdDataBilancio) values (10000001, @p0, 0, 1, @p1)", "Sede", New Date(2023, 12, 31))
            Azienda.Sql(ditta.Db, "insert into elencosedi (IdSede, Città) values (1, @p0)", "Roma")
            Azienda.Sql(ditta.Db, "insert into valute (Id, Descrizione, IdSede) values (1001, @p0, 1)", "EUR")
            Azienda.Sql(ditta.Db, "insert into gruppicoge (category, BudgetItem, Dettagli) values (@p0, @p1, @p2)", "A", "01.01", "Banche")
            ' IdGruppo is not given in the insert, so max reads the group just made and the
            ' accounts hang under it.
            Dim gruppo = Azienda.Sql(ditta.Db, "select max(IdGruppo) from gruppicoge").Rows(0)(0)
            For Each conto In {New Object() {101, "Banca"}, New Object() {102, "Cassa"}, New Object() {900, "Transitorio"}, New Object() {901, "Transitorio euro"}}
                ' ContoReport is the account with a leading zero, e.g. 101 becomes "0101".
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdProgetto, IdGruppoCoge, IdMastro) values (@p0, @p1, @p2, 10000001, @p3, 1)", conto(0), conto(1), "0" & conto(0), gruppo)
            Next
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 900, @p0)", "Transitorio")
            ' Account 901 under id 10 is the one the diversion tests expect on both sides, e.g.
            ' "101:100-0 901:0-100".
            Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (10, 901, @p0)", "Transitorio euro")
            ' The views that the schedules' update reads.
            Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms left open by a test are closed so the next test finds only the ones it opens.
        Azienda.ChiudiForm()
    End Sub

    Private Shared Sub Scegli(f As Form, nome As String, valore As Object)
        ' Find searches nested controls and takes the first match; an absent name throws on (0).
        Dim combo = CType(f.Controls.Find(nome, True)(0), ComboBox)
        combo.SelectedValue = valore
        ' Setting SelectedValue in code does not raise SelectionChangeCommitted, so the handler a
        ' user's choice runs is raised by hand.
        Azienda.Evento(combo, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    Private Shared Function Clic(f As Form, pulsante As String) As List(Of String)
        ' The texts of the message boxes closed during the click are returned for assertions.
        Return Azienda.ModaliChiuse(Sub() CType(f.Controls.Find(pulsante, True)(0), Button).PerformClick())
    End Function

    ''' <summary>The euro amount typed and confirmed with Enter (in euro it is the currency amount too).</summary>
    Private Shared Sub Importo(f As Form, euro As String)
        Dim campo = f.Controls.Find("V_Euro", True)(0)
        campo.Text = euro
        ' The form acts on the amount only when Enter is pressed in the field.
        Azienda.Evento(campo, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>The rows of a transaction as "conto:dare-avere", by account.</summary>
    Private Function Movimenti(numero As Integer) As String
        ' Rows sorted by account and amounts shown whole, e.g. account 101 with a deposit of 100
        ' gives "101:100-0".
        Return String.Join(" ", Azienda.Sql(Ditta.Db, "select idconto, eurodepositi, europrelievi from partitadoppia where numerotransazione = @p0 order by idconto", numero).Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & CDec(r(1)).ToString("0") & "-" & CDec(r(2)).ToString("0")))
    End Function

    ''' <summary>A diversion of 100 euro from the bank to the cash, entered on I_Giroconto.</summary>
    Private Function Giroconto(Optional data As String = "15/03/2024", Optional euro As String = "100", Optional prima As Action(Of Form) = Nothing) As List(Of String)
        ' The form is loaded by name through TreatForms, as the program opens it, and must be
        ' visible before its controls are used.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "I_Giroconto", True))
        Assert.True(Azienda.Visibile("I_GiroConto"))
        Dim f = Azienda.Maschera("I_GiroConto")
        f.Controls.Find("Iddate", True)(0).Text = data
        Scegli(f, "DcProgetto", 10000001)
        Scegli(f, "ComboSede", 1)
        Scegli(f, "DCDebito", 101)
        Scegli(f, "DcProgetto1", 10000001)
        Scegli(f, "ComboSede1", 1)
        Scegli(f, "DcCredito", 102)
        Scegli(f, "DC_Valuta", 1001)
        Importo(f, euro)
        f.Controls.Find("Descrizione", True)(0).Text = "Giroconto cassa"
        ' Runs after every field is filled and before the save, so a test can change one control,
        ' e.g. the credit side's office.
        If prima IsNot Nothing Then prima(f)
        Return Clic(f, "Command1")
    End Function

    <Fact>
    Public Sub UnGirocontoSiRegistraESiCorreggeDallaSuaMaschera()
        Dim messaggi = Giroconto()
        ' The link table pairs the debit transaction (numerotransazione) with the credit one
        ' (numerotransazione1); descending order puts the latest diversion first.
        Dim legame = Azienda.Sql(Ditta.Db, "select numerotransazione, numerotransazione1, form from partitadoppiaCollegate order by numerotransazione desc")
        ' The collected messages become the failure text, showing why nothing was linked.
        Assert.True(legame.Rows.Count > 0, String.Join("|", messaggi))
        Dim debito = CInt(legame.Rows(0)(0)), credito = CInt(legame.Rows(0)(1))
        ' Each side books its own account against 901: the bank gets the deposit of 100, 901 the
        ' withdrawal, and the cash side mirrors it.
        Assert.Equal("101:100-0 901:0-100", Movimenti(debito))
        Assert.Equal("102:0-100 901:100-0", Movimenti(credito))
        ' The ledger row of the diversion chosen for correction.
        Azienda.Campo("VariabiliComuni", "N_transizione") = debito
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        ' The correction reads which transaction to open from N_transizione and Sede_Passaggio set
        ' just above.
        messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile("I_GiroContoCorr"), String.Join("|", messaggi))
        Dim f = Azienda.Maschera("I_GiroContoCorr")
        Assert.Equal("Giroconto cassa", f.Controls.Find("Descrizione", True)(0).Text)
        ' Changing the amount to 80 rewrites both linked transactions under their same numbers, as
        ' the next asserts read them again by debit and credit.
        Importo(f, "80")
        Clic(f, "Command1")
        Assert.Equal("101:80-0 901:0-80", Movimenti(debito))
        Assert.Equal("102:0-80 901:80-0", Movimenti(credito))
        Assert.False(Azienda.Visibile("I_GiroContoCorr"))
    End Sub

    ''' <summary>The row that I_Giroconto keeps of one side of a diversion in this computer's working
    ''' table (InserimentoProgetto and the computer's name).</summary>
    Private Function RigaDiLavoro(numero As Integer) As DataRow
        ' The table name is InserimentoProgetto followed by the machine name as Controlla_stringa
        ' returns it.
        Dim tabella = "InserimentoProgetto" & CStr(Azienda.Chiama("ModuliUniversali", "Controlla_stringa", CStr(Azienda.Campo("ApriDbSede", "NomePc"))))
        ' Rows(0) throws when the working table has no row for that transaction.
        Return Azienda.Sql(Ditta.Db, "select * from " & tabella & " where numerotransazione = @p0 and idsede = 1", numero).Rows(0)
    End Function

    ''' <summary>A diversion of -100 euro: the working row of its debit side turns the sign round and
    ''' takes a deposit of 100, as the credit side's row does (it kept a withdrawal of -100).</summary>
    <Fact>
    Public Sub UnGirocontoNegativoVaInDareNellaRigaDiLavoroDelDebito()
        Giroconto(euro:="-100")
        Dim debito = CInt(Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppiaCollegate").Rows(0)(0))
        ' With -100 the debit side's account takes the withdrawal, 101:0-100, while the working
        ' row asserted below holds a deposit of 100.
        Assert.Equal("101:0-100 901:100-0", Movimenti(debito))
        Dim riga = RigaDiLavoro(debito)
        Assert.Equal("100-0", CDec(riga("eurodepositi")).ToString("0") & "-" & CDec(riga("europrelievi")).ToString("0"))
    End Sub

    ''' <summary>A diversion whose credit side has its own administrative office (Milano): the working
    ''' row of the credit side takes that office, as its ledger rows do (it took the debit side's).</summary>
    <Fact>
    Public Sub LaRigaDiLavoroDelCreditoHaLaSedeAmministrativaDelCredito()
        ' Office 2 is added only if absent, since the fixture outlives each test.
        If CInt(Azienda.Sql(Ditta.Db, "select count(*) from elencosedi where IdSede = 2").Rows(0)(0)) = 0 Then Azienda.Sql(Ditta.Db, "insert into elencosedi (IdSede, Città) values (2, @p0)", "Milano")
        Giroconto(prima:=Sub(f) Scegli(f, "ComboSedeAmm1", 2))
        Dim credito = CInt(Azienda.Sql(Ditta.Db, "select max(numerotransazione1) from partitadoppiaCollegate").Rows(0)(0))
        ' Every ledger row of the credit transaction carries office 2, so max(idsedeamm) is 2.
        Assert.Equal(2, CInt(Azienda.Sql(Ditta.Db, "select max(idsedeamm) from partitadoppia where numerotransazione = @p0", credito).Rows(0)(0)))
        Assert.Equal(2, CInt(RigaDiLavoro(credito)("idsedeamm")))
    End Sub

    <Fact>
    Public Sub UnGirocontoNelPeriodoChiusoNonSiRegistra()
        ' The row count before the attempt, compared after it to prove nothing was written.
        Dim prima = Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0)
        Dim messaggi = Giroconto("15/06/2023")
        ' The expected text is read from the translations at run time, so the check holds whatever
        ' language they hold.
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_WrongDate")), messaggi)
        Assert.Equal(prima, Azienda.Sql(Ditta.Db, "select count(*) from partitadoppia").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SenzaIlDirittoDiInserireIlGirocontoNonSiCorregge()
        Giroconto()
        Dim debito = CInt(Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppiaCollegate").Rows(0)(0))
        Azienda.ChiudiForm()
        Azienda.Campo("VariabiliComuni", "N_transizione") = debito
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        ' The right is removed only after the diversion is saved; the constructor sets it back for
        ' the next test.
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = False
        Dim messaggi = Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.Contains(CStr(Azienda.Chiama("ModuleTraduzioni", "S_NonAutorizzato")), messaggi)
        Assert.False(Azienda.Visibile("I_GiroContoCorr"))
        ' A refused correction leaves the program's error flag set.
        Assert.True(CBool(Azienda.Campo("ApriDbSede", "Errore")))
    End Sub

    ''' <summary>A ledger row of transaction 500 (account, debit, credit) handed on as the ledger view
    ''' does to the counterpart form, which books it against account <paramref name="conto"/>.</summary>
    Private Function Contropartita(maschera As String, numero As Integer, riga As Integer, dare As Integer, avere As Integer, conto As Integer) As String
        ' The ledger row is written by SQL on 20/03/2024 with the same amounts in currency and
        ' euro, so the form's description and amount checks have known values.
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, 10000001, 10000001, 1001, @p3, @p4, @p3, @p4, @p5, 1, 1)", numero, New Date(2024, 3, 20), riga, dare, avere, "Versamento")
        Azienda.Campo("Variabili", "C_conto_2") = riga
        Azienda.Campo("Variabili", "C_progetto_2") = 10000001
        Azienda.Campo("VariabiliComuni", "C_fornitore_2") = 0
        Azienda.Campo("VariabiliComuni", "C_SedeCompetenza") = 1
        Azienda.Campo("VariabiliComuni", "Id_Valuta") = 1001
        Azienda.Campo("VariabiliComuni", "N_transizione") = numero
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", maschera, True))
        Assert.True(Azienda.Visibile(maschera))
        Dim f = Azienda.Maschera(maschera)
        Assert.Equal("Versamento", f.Controls.Find("Description", True)(0).Text)
        ' One of dare and avere is zero, so the sum is the row's amount, e.g. 100 shown with two
        ' decimals in the current culture.
        f.Controls.Find("account", True)(0).Text = FormatNumber(dare + avere, 2)
        f.Controls.Find("accountE", True)(0).Text = FormatNumber(dare + avere, 2)
        ' The account combo is entered first, as a user tabbing into it would, before an account
        ' is chosen.
        Azienda.Evento(f.Controls.Find("DCBItem", True)(0), "OnEnter", EventArgs.Empty)
        Scegli(f, "DCBItem", conto)
        Scegli(f, "DataCombo4", 1001)
        Dim messaggi = Clic(f, "Command1")
        Dim nuova = CInt(Azienda.Sql(Ditta.Db, "select max(numerotransazione) from partitadoppia").Rows(0)(0))
        ' A new transaction above the seeded number proves the save wrote one; the messages
        ' explain a failure.
        Assert.True(nuova > numero, String.Join("|", messaggi))
        Return Movimenti(nuova)
    End Function

    <Fact>
    Public Sub DaUnaRigaDelMastroLaContropartitaInDareSiRegistra()
        ' The bank's deposit of 100 in transaction 500 is answered by a new transaction taking it
        ' out of 101 and putting 100 into 102.
        Assert.Equal("101:0-100 102:100-0", Contropartita("S_Partita_doppia_dd", 500, 101, 100, 0, 102))
    End Sub

    <Fact>
    Public Sub DaUnaRigaDelMastroLaContropartitaInAvereSiRegistra()
        ' The mirror case: a withdrawal of 100 on 101 gives a new deposit on 101 and a withdrawal
        ' on 102.
        Assert.Equal("101:100-0 102:0-100", Contropartita("S_Partita_doppia_aa", 600, 101, 0, 100, 102))
    End Sub
End Class
