' Drives the intra-EU purchase entry form through its own event handlers on a fixture company,
' then checks the double-entry rows it writes. The constructor opens the company, sets the VAT and
' insert rights and loads the main menu. The test seeds a register, treatments, accounts and a
' supplier, reaches I_IvaIntra through the menus and types one invoice field by field. Events that
' may open message boxes are raised inside Azienda.ModaliChiuse, whose second argument gives the
' answer, such as Yes for the save prompt.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' 005's intra-EU purchase (main menu > VAT menu Avvio_Iva > Button2, I_IvaIntra) on a company made
''' on the stand-in, through the form's own code.
''' </summary>
Public Class IvaIntraTests
    Implements IClassFixture(Of Azienda), IDisposable

    Private ReadOnly Ditta As Azienda

    Public Sub New(ditta As Azienda)
        Me.Ditta = ditta
        ditta.Apri()
        ' The rights are set in the shared AbilitazioneUtente fields before any form of the
        ' program is loaded.
        Azienda.Campo("AbilitazioneUtente", "AB_Iva") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Inserisci") = True
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("TreatForms", "LoadForm", "avvio_1", True))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Azienda.ChiudiForm()
    End Sub

    Private Sub Dati(testo As String, ParamArray valori() As Object)
        Azienda.Sql(Ditta.Db, testo, valori)
    End Sub

    Private Shared Sub Scegli(f As Form, nome As String, valore As Integer)
        Dim c = Azienda.Controllo(Of ComboBox)(f, nome)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty))
        ' OnEnter is raised first, which may fill the list. Then the index whose row's ValueMember
        ' column equals valore is picked; for example, 1001 on DataCombo3 picks the Euro row.
        ' First throws when no row matches, so missing seed data fails the test here.
        c.SelectedIndex = Enumerable.Range(0, c.Items.Count).First(Function(k) CInt(CType(c.Items(k), DataRowView)(c.ValueMember)) = valore)
        Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnSelectionChangeCommitted", EventArgs.Empty))
    End Sub

    ''' <summary>Invoice F-15 of 15/03/2024 from an EU supplier (7), 100 of goods at 22%, typed as
    ''' the user does: type A, the intra register, dates, supplier, number, the invoice's total (122
    ''' on the supplier's account) and the taxable line (100 on purchases), whose Enter adds the VAT
    ''' and, the invoice balanced, asks to save it: Yes. The purchase goes into partitadoppia and,
    ''' turned into the self-invoice (V), into partitadoppiaIntra; a second transaction charges its
    ''' VAT. A save that does not end ends the run (its loops run under On Error).</summary>
    <Fact>
    Public Sub LAcquistoIntraSiRegistraConLAutofattura()
        ' The new company's VAT accounts and registry types carry no account.
        Dati("DELETE FROM ivaTabellaContiUtili; DELETE FROM tipoanagrafica")
        ' Register 1 is marked Intra, and its last dates are all 31/12/2023, before the 15/03/2024
        ' entry. Its invoice counters start at 0.
        Dati("INSERT INTO IvaSezionale (id, idSede, descrizione, Liquidazione, Intra, UltimaDataAcquisti, UltimaDataAcquistiR, UltimaDataVendite, UltimaDataVenditeR, UltimaFatturaAcquisti, UltimaFatturaVendite) VALUES (1, 1, @p0, 1, 1, @p1, @p1, @p1, @p1, 0, 0)", "Intra", #12/31/2023#)
        ' IDENTITY_INSERT fixes the invoice-total treatment at id 1, the value the line loop picks
        ' for its first row.
        Dati("SET IDENTITY_INSERT IvaTrattamento ON; INSERT INTO IvaTrattamento (IdAutoNumber, Sigla, Tipo, Descrizione) VALUES (1, 'TF', 1, @p0); SET IDENTITY_INSERT IvaTrattamento OFF", "Totale fattura")
        Dati("INSERT INTO IvaTrattamento (Sigla, Tipo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione) VALUES ('22', 2, 22, @p0, 0, 100), ('IVA', 99, 22, @p1, 1, 100)", "Imponibile 22%", "Iva detraibile")
        Dati("INSERT INTO IvaTipoTrattamento (Sigla, Tipo, Descrizione) VALUES ('TF', 1, @p0), ('IMP', 2, @p1), ('IVA', 99, @p2)", "Totale", "Imponibile", "Iva")
        Dati("INSERT INTO Valute (ID, Descrizione) VALUES (1001, @p0)", "Euro")
        Dati("INSERT INTO elencosedi (IdSede, Città) VALUES (1, @p0)", "Roma")
        Dati("INSERT INTO progetti (ID, TitoloBreve, IdSede, Chiuso, IdValutaReport) VALUES (10000001, @p0, 1, 0, 1001)", "ONG")
        ' Each element is an Object array passed whole as the ParamArray, so {400, "Fornitori UE",
        ' "D.7.1", 3} fills @p0 to @p3.
        For Each c In {({400, "Fornitori UE", "D.7.1", 3}), ({500, "Acquisti", "B.7.1", 4}), ({600, "Iva a credito", "C.II.5", 2}), ({610, "Iva a debito", "D.12.1", 3})}
            Dati("INSERT INTO conti (IdConto, NomeConto, ContoReport, IdProgetto, IdMastro) VALUES (@p0, @p1, @p2, 10000001, @p3)", c)
        Next
        ' Registry type 10 carries account 400, so supplier 7's total is posted on 400.
        Dati("INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto) VALUES (10, @p0, 400)", "Fornitori UE")
        Dati("INSERT INTO contatti (IdContatto, NomeSocietà, IdTipoAnagrafica) VALUES (7, @p0, 10)", "Fornitore UE")
        ' Row 1 holds the purchase VAT account 600 and row 2 the sales VAT account 610; both
        ' appear in the expected rows.
        Dati("INSERT INTO ivaTabellaContiUtili (id, idconto, idconto1) VALUES (1, 600, 600), (2, 610, 610)")
        ' The views are built only after the seed rows exist, as the login builds them.
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("CreaViewes_14", "CreaTutte"))

        ' Command14 opens the VAT menu Avvio_Iva, whose Button2 opens I_IvaIntra.
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_1"), "Command14").PerformClick())
        Azienda.ModaliChiuse(Sub() Azienda.Controllo(Of Button)(Azienda.Maschera("Avvio_Iva"), "Button2").PerformClick())
        Dim f = Azienda.Maschera("I_IvaIntra")
        Dim tipi = Azienda.Controllo(Of ComboBox)(f, "Combo4")
        tipi.SelectedItem = "A"
        Azienda.ModaliChiuse(Sub() Azienda.Evento(tipi, "OnLeave", EventArgs.Empty))
        Scegli(f, "DCSezionale", 1)
        For Each b In {"Data", "Data_report", "DataFattura"}
            Azienda.Controllo(Of TextBox)(f, b).Text = "15/03/2024"
        Next
        Scegli(f, "ComboSede", 1)
        Scegli(f, "DataCombo2", 7)
        Azienda.Controllo(Of TextBox)(f, "NumeroFattura").Text = "F-15"
        Dim messaggi As New List(Of String)
        ' The timer fires once, after 120000 ms, because its period is Infinite, and it ends the
        ' process with code 1. Leaving the Using block disposes the timer, so a save that finishes
        ' in time cancels it.
        Using New Threading.Timer(Sub()
                                      Console.Error.WriteLine("I_IvaIntra: the save did not end")
                                      Environment.Exit(1)
                                  End Sub, Nothing, 120000, Threading.Timeout.Infinite)
            ' Each row holds the treatment, the account (0 means none is picked), the amount box
            ' and the amount: 122 of total in Europrelievi, then 100 of taxable on 500 in
            ' Eurodepositi.
            For Each riga In {({1, 0, "Europrelievi", "122"}), ({2, 500, "Eurodepositi", "100"})}
                Scegli(f, "DCIvaTrattamento", CInt(riga(0)))
                Azienda.ModaliChiuse(Sub() Azienda.Evento(Azienda.Controllo(Of ComboBox)(f, "DCBItem"), "OnEnter", EventArgs.Empty))
                If CInt(riga(1)) > 0 Then Scegli(f, "DCBItem", CInt(riga(1)))
                Azienda.Controllo(Of TextBox)(f, "DescrizioneRiga").Text = "Fattura F-15"
                Scegli(f, "DataCombo3", 1001)
                Dim box = Azienda.Controllo(Of TextBox)(f, CStr(riga(2)))
                box.Text = CStr(riga(3))
                ' The messages are kept only for the failure text of the first assertion.
                messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13))), DialogResult.Yes))
            Next
        End Using
        ' The rows are ordered by transaction, then account, and each is joined with spaces;
        ' amounts read as 22,00 in the culture's format.
        Dim righe = Function(t As String) Azienda.Sql(Ditta.Db, "SELECT NumeroTransazione, IdConto, TipoIva, EuroDepositi, EuroPrelievi FROM " & t & " ORDER BY NumeroTransazione, IdConto").Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(o) CStr(o)))).ToArray()
        ' Transaction 1 is the purchase: 122 credited to supplier 400, 100 debited to 500 and 100
        ' × 22% = 22 debited to 600. Transaction 2 charges the 22 of VAT between 400 and 610.
        Assert.True({"1 400 A 0,00 122,00", "1 500 A 100,00 0,00", "1 600 A 22,00 0,00", "2 400  22,00 0,00", "2 610  0,00 22,00"}.SequenceEqual(righe("partitadoppia")), String.Join(" | ", righe("partitadoppia")) & " / " & String.Join(" | ", messaggi))
        ' The self-invoice (V) reverses the sides: 122 debited to 400, 100 credited to 500 and 22
        ' credited to the sales VAT account 610.
        Assert.Equal({"1 400 V 122,00 0,00", "1 500 V 0,00 100,00", "1 610 V 0,00 22,00"}, righe("partitadoppiaIntra"))
    End Sub
End Class
