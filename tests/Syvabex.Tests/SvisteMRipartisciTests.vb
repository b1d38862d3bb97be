Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the split of a cost to other projects (M_Ripartisci, as the import of the
''' purchase invoices opens it), on a company with a cost account, a bank and the transit account
''' of the splits.
''' </summary>
Public Class SvisteMRipartisciTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda
    Private Shared ReadOnly Preparate As New HashSet(Of String)

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        Dim db = ditta.Db
        If Preparate.Add(db) Then
            Azienda.Sql(db, "insert into elencosedi (Città) values (@p0)", "Roma")
            Azienda.Sql(db, "insert into elencosedi (Città) values (@p0)", "Nairobi")
            Azienda.Sql(db, "insert into valute (Id, Descrizione) values (1001, @p0)", "Euro")
            Azienda.Sql(db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDataBilancio, IdDateProroga) values (10000001, @p0, 1, 0, 1001, @p1, @p2)", "ONG", New Date(2023, 12, 31), New Date(2030, 12, 31))
            Azienda.Sql(db, "insert into progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport, IdDateProroga) values (10000002, @p0, 2, 0, 1001, @p1)", "Pozzi Kenya", New Date(2030, 12, 31))
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (31, 'C.IV.1', @p0, 'A', 3)", "Banche")
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category) values (52, 'D.07', @p0, 'P')", "Trasferimenti")
            Azienda.Sql(db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro) values (60, 'B.7', @p0, 'C', 1)", "Servizi")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (100, @p0, 'C.IV.1.1', 'C.IV.1.1', 10000001, 31, 'C.IV.1', 3, 1)", "Banca Roma")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (400, @p0, 'B.7.1', 'B.7.1', 10000001, 60, 'B.7', 1, 1)", "Cancelleria")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (410, @p0, 'B.7.1', 'B.7.1.K', 10000002, 60, 'B.7', 1, 1)", "Cancelleria Kenya")
            Azienda.Sql(db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (500, @p0, 'D.7.9', 'D.7.9', 10000001, 52, 'D.07', 2, 1)", "Transitorio")
            Azienda.Sql(db, "insert into TabellaContiUtili (ID, IDConto, Description) values (16, 500, @p0)", "Transitorio")
        End If
        ditta.Apri()
        Azienda.Chiama("Identificasede", "IdSedeGlobal")
        For Each diritto In {"AB_Inserisci", "AB_Cancella", "AB_Bilancio", "AB_DataBilancio", "Amministratore"}
            Azienda.Campo("AbilitazioneUtente", diritto) = True
        Next
        Azienda.Campo("Funzioni_datadefinitiva", "Id_DataBilancio") = New Date(2023, 12, 31)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    ''' <summary>A cost of 100 on account 400 paid from the bank, entry <paramref name="numero"/>.</summary>
    Private Sub Spesa(numero As Integer)
        For Each riga In {New Object() {400, 60, 100D, 0D}, New Object() {100, 31, 0D, 100D}}
            Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, Description, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p3, 10000001, 10000001, 1001, @p4, @p5, @p4, @p5, @p6, 1, 1)", numero, New Date(2024, 5, 10), riga(0), riga(1), riga(2), riga(3), "Cancelleria")
        Next
    End Sub

    ''' <summary>Opens M_Ripartisci on an entry, as the import of the purchase invoices does.</summary>
    Private Shared Function Ripartizione(numero As Integer) As Form
        Azienda.Campo("Controlla_correzione_Buste", "N_transizioneRipartita") = CDbl(numero)
        Azienda.Campo("Controlla_correzione_Buste", "Sede_PassaggioRipartita") = 1.0
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "m_Ripartisci", True))
        Return Azienda.Maschera("M_Ripartisci")
    End Function

    ''' <summary>Picks the list entry whose value is given, as a user's choice in the combo does.</summary>
    Private Shared Sub Scegli(f As Form, combo As String, valore As Object)
        Dim c = Azienda.Controllo(Of ComboBox)(f, combo)
        c.SelectedValue = valore
        Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    ''' <summary>A share of 40 for the Kenya project, its account chosen, the summary of the splits
    ''' (Command13) looked at, then its amount confirmed with Enter, lands in the work table (the
    ''' summary left its recordset open, and the share's save failed opening it again).</summary>
    <Fact>
    Public Sub DopoIlRiepilogoUnaQuotaSiInserisce()
        Spesa(980)
        Dim f = Ripartizione(980)
        Scegli(f, "DcProgetto", 10000002)
        Scegli(f, "ComboSede", 2)
        Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "ComboSede"), "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Scegli(f, "DcBItem", 410)
        Azienda.ModaliChiuse(Sub() CType(Azienda.Controllo(Of Control)(f, "Command13"), Button).PerformClick())
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "10/05/2024"
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = "10/05/2024"
        Azienda.Controllo(Of TextBox)(f, "Importo").Text = "40"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of TextBox)(f, "Importo"), "OnKeyPress", New KeyPressEventArgs(ChrW(13))))
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim r = Azienda.Sql(Ditta.Db, "select idconto, eurodepositi - europrelievi from templgg" & pc)
        Assert.Equal("410:40", String.Join(" ", r.Rows.Cast(Of DataRow).Select(Function(x) x(0) & ":" & CDec(x(1)).ToString("0"))))
    End Sub

    ''' <summary>A percentage typed as words leaves the amount as it was when the amount box is
    ''' entered (its conversion raised out of the Enter handler).</summary>
    <Fact>
    Public Sub UnaPercentualeInLettereNonFermaLImporto()
        Spesa(990)
        Dim f = Ripartizione(990)
        Azienda.Controllo(Of TextBox)(f, "Data").Text = "10/05/2024"
        Azienda.Controllo(Of TextBox)(f, "Data_report").Text = "10/05/2024"
        Azienda.Controllo(Of TextBox)(f, "Perc").Text = "dieci"
        Azienda.Controllo(Of TextBox)(f, "Importo").Text = "0"
        Azienda.Evento(Azienda.Controllo(Of TextBox)(f, "Importo"), "OnEnter", EventArgs.Empty)
        Assert.Equal("0", Azienda.Controllo(Of TextBox)(f, "Importo").Text)
    End Sub

    ''' <summary>Enter on the office of a share, with no administrative office in use, moves on to
    ''' the budget account (the focus went back to the office).</summary>
    <Fact>
    Public Sub InvioSullaSedePassaAlConto()
        Spesa(995)
        Dim f = Ripartizione(995)
        Scegli(f, "DcProgetto", 10000001)
        Dim sede = Azienda.Controllo(Of ComboBox)(f, "ComboSede")
        sede.Focus()
        Azienda.Evento(sede, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Application.DoEvents()
        Assert.Equal("DcBItem", f.ActiveControl?.Name)
    End Sub
End Class
