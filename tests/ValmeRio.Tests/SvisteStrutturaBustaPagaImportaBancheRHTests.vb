Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips: the payroll rules of a branch's country, and the bank statement import
''' (ImportaBancheRH) of a CBI RH list.
''' </summary>
Public Class SvisteStrutturaBustaPagaImportaBancheRHTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>A 120-character CBI record: a blank, then each text at its 1-based position.</summary>
    Private Shared Function Record(ParamArray campi() As Object) As String
        Dim r = New String(" "c, 120).ToCharArray()
        For i = 0 To campi.Length - 1 Step 2
            CStr(campi(i + 1)).CopyTo(0, r, CInt(campi(i)) - 1, CStr(campi(i + 1)).Length)
        Next
        Return New String(r)
    End Function

    Private Shared ReadOnly Testa As String = Record(2, "RH", 4, "03069", 9, "AB123", 14, "010324", 20, "ESTRATTO")
    Private Shared Function Saldo(n As String) As String
        Return Record(2, "61", 4, n, 34, "CONTO CORRENTE", 52, "IT60X054281110100000012", 75, "EUR", 78, "010324", 84, "C", 85, "000000001000,00", 102, "60")
    End Function
    Private Shared ReadOnly Movimento As String = Record(2, "62", 4, "0000001", 11, "001", 14, "010324", 20, "010324", 26, "C", 27, "000000000100,00", 42, "48", 44, "AB", 87, "BONIFICO")
    Private Shared ReadOnly Coda As String = Record(2, "EF", 4, "03069", 9, "AB123", 14, "010324", 46, "0000001", 83, "0000006")

    ''' <summary>Imports the lines as a file through the form's import, as Button2 does after the
    ''' file dialog; returns the rows of the work table RH_ plus the computer's name.</summary>
    Private Function Importa(ParamArray righe() As String) As DataTable
        Dim f = Apri("ImportaBancheRH")
        Dim nome = Path.GetTempFileName()
        File.WriteAllLines(nome, righe)
        Try
            Azienda.ModaliChiuse(Sub() f.GetType().GetMethod("ImportaFileRH").Invoke(f, New Object() {nome}))
        Finally
            File.Delete(nome)
        End Try
        Return Azienda.Sql(Ditta.Db, "select NumeroProgr, Importo, DataOrdine, CFiscOrdinante, Beneficiaro, WhyPag from RH_" & CStr(Azienda.Campo("ApriDbSede", "NomePc")))
    End Function

    ''' <summary>The last statement of a list, closed by the EF record, is kept (the EF record saved
    ''' nothing, so a list of one statement imported no row).</summary>
    <Fact>
    Public Sub LUltimoEstrattoDellaListaSiImporta()
        Dim r = Importa(Testa, Saldo("0000001"), Movimento, Coda)
        Assert.Equal(100D, CDec(r.Rows.Cast(Of DataRow).Single()("Importo")))
    End Sub

    ''' <summary>A 63 YYY record (order date 15032024, then the fiscal code from 25) and a 63 ZZ3
    ''' record (beneficiary from 17, reason from 67) give the order date, fiscal code and reason
    ''' (the date took fiscal code characters and stopped the import; the reason repeated the
    ''' beneficiary).</summary>
    <Fact>
    Public Sub DataOrdineECausaleDelMovimentoSonoLette()
        Dim r = Importa(Testa, Saldo("0000001"), Movimento,
                        Record(2, "63", 4, "0000001", 11, "001", 14, "YYY", 17, "15032024", 25, "RSSMRA80A01H501U", 41, "MARIO ROSSI", 81, "ROMA"),
                        Record(2, "63", 4, "0000001", 11, "001", 14, "ZZ3", 17, "ONG ESEMPIO", 67, "QUOTA PROGETTO"),
                        Saldo("0000002"), Coda)
        Dim riga = r.Rows.Cast(Of DataRow).Single()
        Assert.Equal(New Date(2024, 3, 15), CDate(riga("DataOrdine")))
        Assert.Equal("RSSMRA80A01H501U", CStr(riga("CFiscOrdinante")).Trim())
        Assert.Equal("QUOTA PROGETTO", CStr(riga("WhyPag")).Trim())
    End Sub

    ''' <summary>Payroll rules (StrutturaBustaPaga) in a branch whose own country is not the head
    ''' office's: the form starts on that country, and a rule saved with Command9 is that country's
    ''' (the form started on country 1 and saved nothing, or a head-office rule).</summary>
    <Fact>
    Public Sub LaRegolaDellaBustaPagaDiUnaSedeEsteraEDelSuoStato()
        Const Conto = "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, @p3, 1)"
        Azienda.Sql(Ditta.Db, Conto, 700, "Stipendi", "B.9.700", 4)
        Azienda.Sql(Ditta.Db, Conto, 710, "Debiti verso il personale", "D.9.710", 2)
        Azienda.Sql(Ditta.Db, "insert into stati (DescStato) values (@p0), (@p1)", "Italia", "Kenya")
        Dim stato = CInt(Azienda.Sql(Ditta.Db, "select max(IdStato) from stati").Rows(0)(0))
        Azienda.Sql(Ditta.Db, "update elencosedi set IdStato = @p0 where Città = @p1", stato, "Nairobi")
        Azienda.Campo("Identificasede", "Id_StatoGlobale") = CDbl(stato)
        Try
            Dim f = Apri("StrutturaBustaPaga")
            Controllo(f, "Titolo").Text = "Stipendio"
            Scegli(f, "DcCombo0", 700)
            Scegli(f, "DcCombo1", 710)
            Clic(f, "Command9")
        Finally
            Azienda.Campo("Identificasede", "Id_StatoGlobale") = 1.0
        End Try
        Dim r = Azienda.Sql(Ditta.Db, "select IdStato, IdHq from BustePagaStd2024 where Description = @p0", "Stipendio")
        Assert.Equal({stato, 0}, r.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) CInt(v)))
    End Sub
End Class
