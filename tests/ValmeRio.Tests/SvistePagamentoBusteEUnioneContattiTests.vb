Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the accounting menu's list of payslips to pay (Avvio_contabilita, Command1)
''' and in the merge of contacts (Anagrafica_unisci_14).
''' </summary>
Public Class SvistePagamentoBusteEUnioneContattiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>Payslip payments (Command1): a payslip of net 500 with no detail rows, unpaid, is
    ''' listed with a balance of 500 (its balance was looked up by the detail rows' IdBusta, which
    ''' such a payslip leaves empty: none).</summary>
    <Fact>
    Public Sub UnaBustaSenzaRigheHaIlSuoSaldo()
        Azienda.Campo("AbilitazioneUtente", "AB_Personale") = True
        Azienda.Campo("AbilitazioneUtente", "AB_Progetta") = True
        Azienda.Sql(Ditta.Db, "insert into bustetesta (IdBusta, IDContatto, Debito_Credito, DataBusta, DataReport, IdValuta, NumeroTransazione, NettoInBusta, AltreTrattenute) values (7001, 4003, 'Debito', @p0, @p0, 1001, 7001, 500, 0)", New Date(2024, 3, 15))
        Clic(Apri("Avvio_contabilita"), "Command1")
        Assert.True(Azienda.Visibile("BusteRegistrazionePagamenti"))
        Dim pc = CStr(Azienda.Campo("ApriDbSede", "NomePc"))
        Dim saldo = Azienda.Sql(Ditta.Db, "select SaldoBustaEuro from [tmpStampaBuste" & pc & "] where BusteTesta_IdBusta = 7001").Rows(0)(0)
        Assert.Equal("500", If(IsDBNull(saldo), "", CDec(saldo).ToString("0")))
    End Sub

    ''' <summary>Merge of contacts: a contact ticked to be merged into one whose type has no account
    ''' is not merged, and stays (it was deleted though no merge was recorded for it).</summary>
    <Fact>
    Public Sub UnContattoNonUnitoResta()
        Azienda.Sql(Ditta.Db, "insert into tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe) values (70, @p0)", "Sostenitori")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (7021, @p0, 'S7021', 70)", "Associazione Aurora")
        Azienda.Sql(Ditta.Db, "insert into contatti (IdContatto, NomeSocietà, Badge, IdTipoAnagrafica) values (7022, @p0, 'S7022', 70)", "Associazione Aurora onlus")
        Clic(Apri("Avvio_1"), "Command1")
        Clic(Azienda.Maschera("avvio_anagrafica"), "ComAnagr9")
        Clic(Azienda.Maschera("Ric_anagrafica"), "Command6")
        Dim f = Azienda.Maschera("Anagrafica_unisci_14")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        Dim riga = g.Rows.Cast(Of DataGridViewRow).Single(Function(x) CInt(x.Cells("idContatto").Value) = 7022)
        g.CurrentCell = riga.Cells("Sel")
        Azienda.Evento(g, "OnCellMouseClick", New DataGridViewCellMouseEventArgs(g.CurrentCell.ColumnIndex, riga.Index, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
        Scegli(f, "DCContatti", 7021)
        Clic(f, "Command1")
        Assert.Equal(0, Azienda.Sql(Ditta.Db, "select * from ContattiRaggruppa where idCancella = 7022").Rows.Count)
        Assert.Equal(1, Azienda.Sql(Ditta.Db, "select * from contatti where IdContatto = 7022").Rows.Count)
    End Sub
End Class
