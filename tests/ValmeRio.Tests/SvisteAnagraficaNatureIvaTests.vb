' Three xUnit tests share one Azienda fixture for the class, so rows one test inserts stay in the
' same company database for the others. Each test seeds rows with Azienda.Sql, drives a form or
' module through Apri, Clic, Evento or Chiama, then reads the table back with plain SQL. It
' compares the result as one joined string. The contact tests work on ids in the 68xx range, and
' their checks filter on those ids.
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the contact form (Anagrafica), the restore of saved contacts
''' (AnagraficaRipristina) and the e-invoicing VAT natures (AgenziaDelleEntrateDati).
''' </summary>
Public Class SvisteAnagraficaNatureIvaTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Anagrafica: saving one contact leaves the name of every other contact as it is,
    ''' also of one without a badge.</summary>
    <Fact>
    Public Sub SalvareUnContattoLasciaIlNomeDegliAltri()
        Dim db = Ditta.Db
        Azienda.Sql(db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (68, @p0)", "Clienti 68")
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, IdSede, Badge) values (6801, @p0, 68, 1, 'CA6801')", "Cliente Alfa")
        ' Inserted with no Badge, so that column stays null for this second contact.
        Azienda.Sql(db, "insert into contatti (IdContatto, NomeSocietà, IdTipoAnagrafica, IdSede) values (6802, @p0, 68, 1)", "Cliente Beta")
        ' The global is set before Apri, so it is already in place when the form loads, and it
        ' names 6801, the contact being saved.
        Azienda.Campo("VariabiliComuni", "Id_Fornitore") = 6801
        Dim f = Apri("Anagrafica")
        Clic(f, "Command4")
        ' Convert.ToString turns a DBNull into an empty string, so a blanked name fails the
        ' equality check rather than raising a cast error.
        Assert.Equal("Cliente Beta", Convert.ToString(Azienda.Sql(db, "select NomeSocietà from contatti where IdContatto = 6802").Rows(0)(0)))
    End Sub

    ''' <summary>AnagraficaRipristina: a postal code edited in the list of saved contacts is stored
    ''' as typed, leading zero and all, on the row that was edited.</summary>
    <Fact>
    Public Sub UnCapModificatoNeiContattiSalvatiSiSalvaComeScrittoSullaSuaRiga()
        Dim db = Ditta.Db
        ' Created outright with no existence check, so this test expects ContattiSalva to be
        ' absent from the fixture's database. CAP is nvarchar, which keeps a leading zero when
        ' stored.
        Azienda.Sql(db, "CREATE TABLE ContattiSalva (IdAutoNumber int NOT NULL IDENTITY(1,1), IdContatto int NULL, Sel Bit NULL, NomeSocietà nvarchar(50) NULL, Indirizzo nvarchar(255) NULL" &
                        ", Città nvarchar(50) NULL, StatoOProvincia nvarchar(20) NULL, CAP nvarchar(20) NULL, IdStato int NULL, IdTipoAnagrafica int NULL, IdSede int NULL, idpagamento int NULL" &
                        ", TelefonoUfficio nvarchar(30) NULL, NumeroFax nvarchar(30) NULL, IndirizzoPostaElettronica nvarchar(50) NULL, Natoa nvarchar(35) NULL, ProvinciaNascita nvarchar(2) NULL" &
                        ", Il datetime NULL, Codicefiscale nvarchar(16) NULL, PartitaIva nvarchar(13) NULL, DataScaContr datetime NULL, cin varchar(5) NULL, Iban varchar(50) NULL, Bic varchar(12) NULL" &
                        ", ABI nvarChar(8) NULL, CAB nvarChar(6) NULL, CCORRENTE nvarchar(30) NULL, Banca varchar(100) NULL, Intestatario varchar(50) NULL, Mnemo nvarchar(50) NULL, Sesso nvarchar(1) NULL" &
                        ", Badge nvarchar(20) NULL, Sito nvarchar(255) NULL, Chiuso Bit NOT NULL DEFAULT '0', ID_Card nvarchar(20) NULL, ID_NSSF nvarchar(20) NULL, ID_WHI nvarchar(20) NULL, I_Proj Bit NULL)")
        ' Two rows with different CAPs make a write that lands on the wrong row show up as a
        ' change to 6812.
        Azienda.Sql(db, "insert into ContattiSalva (IdContatto, Sel, NomeSocietà, CAP) values (6811, 0, @p0, '10100')", "Salvato Uno")
        Azienda.Sql(db, "insert into ContattiSalva (IdContatto, Sel, NomeSocietà, CAP) values (6812, 0, @p0, '20100')", "Salvato Due")
        Dim f = Apri("AnagraficaRipristina")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        ' The grid's blank new row is skipped because it holds no saved contact.
        Dim riga = g.Rows.Cast(Of DataGridViewRow).First(Function(r) Not r.IsNewRow AndAlso CInt(r.Cells("IdContatto").Value) = 6811)
        g.CurrentCell = riga.Cells("CAP")
        ' The leading zero of "00185" is what a numeric conversion would lose.
        riga.Cells("CAP").Value = "00185"
        ' Only the end-edit event is raised, with the CAP column's index and the edited row's
        ' index. ModaliChiuse closes any dialog it opens.
        Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnCellEndEdit", New DataGridViewCellEventArgs(g.Columns("CAP").Index, riga.Index)))
        Dim cap = Azienda.Sql(db, "select IdContatto, CAP from ContattiSalva order by IdContatto")
        ' The expected 6811:00185 6812:20100 means the edited row holds the typed text and the
        ' other row keeps 20100.
        Assert.Equal("6811:00185 6812:20100", String.Join(" ", cap.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1))))
    End Sub

    ''' <summary>AgenziaDelleEntrateDati: each e-invoicing VAT nature code gets its own description,
    ''' N3.4 to N4 and N6.4 among them.</summary>
    <Fact>
    Public Sub OgniNaturaIvaHaLaSuaDescrizione()
        ' The table is created first, so the load that follows has a table to fill.
        Azienda.Chiama("AgenziaDelleEntrateBase", "CreaTabellaFE_Traiva")
        Azienda.Chiama("AgenziaDelleEntrateDati", "CaricaFE_Traiva")
        ' Ordering by Codice puts N3.4 to N3.6 before N4 and then N6.4, the order of the expected
        ' string.
        Dim t = Azienda.Sql(Ditta.Db, "select Codice, Descrizione from FE_Traiva where Codice in ('N3.4', 'N3.5', 'N3.6', 'N4', 'N6.4') order by Codice")
        ' Trim drops any padding around the stored code and description before they are joined
        ' with a colon.
        Assert.Equal("N3.4:non imponibili – operazioni assimilate alle cessioni all’esportazione" &
                     "|N3.5:non imponibili – a seguito di dichiarazioni d’intento" &
                     "|N3.6:non imponibili – altre operazioni che non concorrono alla formazione del plafond" &
                     "|N4:esenti|N6.4:inversione contabile – cessione di fabbricati",
                     String.Join("|", t.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim() & ":" & CStr(r(1)).Trim())))
    End Sub
End Class
