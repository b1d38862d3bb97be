Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the local balance loader (ProcedureBilanci, the table StampaBilLocale of
''' 2024) and in the last-statement form of the projects (ProgettiRendiconto).
''' </summary>
Public Class SvisteProcedureBilanciProgettiRendicontoTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        Dim db = ditta.Db
        For Each m In {New Object() {2, "Patrimonio Passivo", 2}, New Object() {3, "Patrimonio Attivo", 1}, New Object() {4, "Oneri", 3}}
            Azienda.Sql(db, "insert into OrdineBilancio (Natura, IDMacroContiCoge, Ordine) select @p1, @p0, @p2 where not exists (select 1 from OrdineBilancio where IDMacroContiCoge = @p0)", m(0), m(1), m(2))
        Next
    End Sub

    ''' <summary>Loads StampaBilLocale for 2024 from the books as the balance forms do (in euro, areas
    ''' reported, of the area chosen or of all) and gives back the euro total of a group, with the
    ''' messages shown.</summary>
    Private Function Carica(gruppo As Integer, Optional sede As Double = 0, Optional area As Double = 0) As String
        Azienda.Campo("VariabiliComuni", "NomeContabilità") = "Partitadoppia"
        Azienda.Campo("VariabiliComuni", "Id_Area") = area
        Dim messaggi = Azienda.ModaliChiuse(
            Sub()
                Azienda.Chiama("ProcedureBilanci", "CreaTabellaBilanci")
                Azienda.Chiama("ProcedureBilanci", "CaricaValoriBilanci", "Euro", "01/01/2024", "31/12/2024", False, False, False, 0.0, 0.0, sede, 0.0, 0.0, True)
            End Sub)
        Dim t = Azienda.Sql(Ditta.Db, "select count(*), sum(Saldo) from StampaBilLocale where IdGruppo = @p0", gruppo)
        Return CInt(t.Rows(0)(0)) & " " & If(IsDBNull(t.Rows(0)(1)), "-", CDec(t.Rows(0)(1)).ToString("0")) & String.Concat(messaggi.Select(Function(m) " " & m))
    End Function

    Private Sub Conto(id As Integer, mastro As Integer, gruppo As String, Optional bexcl As Object = Nothing)
        Azienda.Sql(Ditta.Db, "insert into gruppicoge (IDGruppo, IdGruppi, Gruppi, category, IDMacro, BExcl) values (@p0, @p1, @p2, 'A', @p3, @p4)", id, gruppo, "Gruppo " & id, mastro, If(bexcl, DBNull.Value))
        Azienda.Sql(Ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, @p0, @p2, @p3, 1)", id, "Conto " & id, gruppo, mastro)
    End Sub

    Private Sub Movimento(numero As Integer, conto As Integer, euro As Decimal)
        Azienda.Sql(Ditta.Db, "insert into partitadoppia (NumeroTransazione, IdSede, DataTransazione, DataReport, IdConto, IdGruppo, IdProgetto, IdProgettoRendiconto, IdValuta, ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi, IdSedeCompetenza, IdSedeAmm) values (@p0, 1, @p1, @p1, @p2, @p2, 10000002, 10000002, 1001, @p3, 0, @p3, 0, 2, 2)", numero, New Date(2024, 3, 5), conto, euro)
    End Sub

    ''' <summary>A liabilities account (mastro 2) that AreaBilOng lists under area 4: its 70 is
    ''' loaded once, by the balance-sheet pass, not also by the pass of area 4 and 5.</summary>
    <Fact>
    Public Sub UnContoPatrimonialeDellAreaQuattroSiContaUnaVolta()
        Conto(961, 2, "B.61")
        Azienda.Sql(Ditta.Db, "insert into AreaBilOng (IdConto, IdAreaBil) values (961, 4)")
        Movimento(961, 961, 70)
        Assert.Equal("1 70", Carica(961))
    End Sub

    ''' <summary>A load for the office Roma: the bank group without movements still gets its row
    ''' of 0, of that office.</summary>
    <Fact>
    Public Sub LaBancaSenzaMovimentiHaLaSuaRigaAncheConLaSede()
        Conto(962, 3, "C.IV.62", False)
        Assert.Equal("1 0", Carica(962, 1.0))
        Assert.Equal(1, CInt(Azienda.Sql(Ditta.Db, "select IdSedeCompetenza from StampaBilLocale where IdGruppo = 962").Rows(0)(0)))
    End Sub

    ''' <summary>A load of area 7 only, the project being listed under areas 7 and 8: its cost of
    ''' 50 is loaded (the SELECT and its GROUP BY agree on the area) and once, under area 7.</summary>
    <Fact>
    Public Sub ConUnAreaSceltaIlProgettoDiDueAreeSiContaUnaVolta()
        Conto(963, 4, "4.63")
        Azienda.Sql(Ditta.Db, "insert into AreaBilProgetti (Idprogetto, IdAreaBil) values (10000002, 7), (10000002, 8)")
        Movimento(963, 963, 50)
        Dim risultato As String
        Try
            risultato = Carica(963, area:=7.0)
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Area") = 0.0
            Azienda.Sql(Ditta.Db, "delete from AreaBilProgetti where Idprogetto = 10000002")
        End Try
        Assert.Equal("1 50", risultato)
        Assert.Equal(7, CInt(Azienda.Sql(Ditta.Db, "select IdAreaBil from StampaBilLocale where IdGruppo = 963").Rows(0)(0)))
    End Sub

    ''' <summary>Last statements of the projects: after the project ONG (statement of 30/06/2024,
    ''' 500), double-clicking Pozzi Kenya, which has none, empties the date and the amount.</summary>
    <Fact>
    Public Sub UnProgettoSenzaRendicontoSvuotaDataEImporto()
        Azienda.Sql(Ditta.Db, "insert into progettitermine (ID, UltimoReport, dataRendiconto) values (10000001, 500, @p0)", New Date(2024, 6, 30))
        Dim f = Apri("ProgettiRendiconto")
        Dim g = CType(Controllo(f, "DataGrid1"), DataGridView)
        For Each titolo In {"ONG", "Pozzi Kenya"}
            g.CurrentCell = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("titolobreve").Value) = titolo).Cells("titolobreve")
            Azienda.ModaliChiuse(Sub() Azienda.Evento(g, "OnDoubleClick", EventArgs.Empty))
            If titolo = "ONG" Then Assert.Equal("30/06/2024", Controllo(f, "Data").Text)
        Next
        Assert.Equal("Pozzi Kenya||", Controllo(f, "progetto").Text & "|" & Controllo(f, "Data").Text & "|" & Controllo(f, "Number").Text)
    End Sub
End Class
