Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips in the manual transfers' payment form (PagamentiEmissione4), on the company
''' of Contabilita: the SEPA file of a batch and the load of a batch.
''' </summary>
Public Class SvisteBonificiManualiTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
    End Sub

    ''' <summary>The form with its own fields set, as the user's choices leave them.</summary>
    Private Shared Function Maschera(ParamArray campi As Object()) As Form
        Dim f = Azienda.Maschera("PagamentiEmissione4")
        For i = 0 To campi.Length - 1 Step 2
            Dim nome = CStr(campi(i))
            Dim c = f.Controls.Find(nome, True)
            If c.Length > 0 Then
                c(0).Text = CStr(campi(i + 1))
            Else
                f.GetType().GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, campi(i + 1))
            End If
        Next
        Return f
    End Function

    Private Shared Sub Esegui(f As Form, metodo As String, ParamArray argomenti As Object())
        Azienda.ModaliChiuse(Sub() f.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, argomenti))
    End Sub

    ''' <summary>The temporary SEPA file of a batch with a payment whose withholding equals its
    ''' amount (so the file leaves it out) gives in its header the total of the payments it
    ''' lists, 100, not 150 (the header's sum took the left-out row too).</summary>
    <Fact>
    Public Sub IlTotaleDellaTestataEQuelloDeiPagamentiScritti()
        For Each r In {New Object() {100D, 0D}, New Object() {50D, 50D}}
            Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, IDBanca, IdProgettoRendiconto, IdSedeCompetenza, IdValuta, PagInEuro, Sepa, Emetti, Presentata, Manuale, DataPresentazione, ImportoPagamento, ImportoPagamentoVal, ImportoRitenuta, Description) values (7701, 100, 10000001, 1, 1001, 1, 1, 1, 0, 2, @p0, @p1, @p1, @p2, @p3)", New Date(2024, 7, 15), r(0), r(1), "Invio fondi")
        Next
        Dim distinta = Azienda.Campo("VariabiliComuni", "Id_Distinta")
        Dim sepa = Azienda.Campo("VariabiliComuni", "P_Sepa")
        Azienda.Campo("VariabiliComuni", "Id_Distinta") = 7701.0
        Azienda.Campo("VariabiliComuni", "P_Sepa") = True
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Ditta.Db & "_SEPA.XML")
        Try
            Dim f = Maschera("C_ContoBanca", 100.0, "StringaDistinta", "SEPA_T.XML", "ImportoEmissione", "100", "TextBox2", "15/07/2024")
            Esegui(f, "EmissioneTemp", file)
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Distinta") = distinta
            Azienda.Campo("VariabiliComuni", "P_Sepa") = sepa
        End Try
        Dim testo = IO.File.ReadAllText(file)
        Dim somma = Text.RegularExpressions.Regex.Match(testo, "<CtrlSum>([^<]*)</CtrlSum>").Groups(1).Value
        Assert.Equal(100D, Decimal.Parse(somma, Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>Loading a batch part of which was already sent keeps the sent rows' own bank
    ''' coordinates: only the rows not yet presented take those of the chosen account.</summary>
    <Fact>
    Public Sub CaricandoLaDistintaLeRigheGiaPresentateTengonoLaBanca()
        Azienda.Sql(Ditta.Db, "insert into BancheSedi (IDConto, IBAN, IDProgetto, IDSede, IDValuta) values (100, @p0, 10000001, 1, 1001)", "IT60X0542811101000000123456")
        Azienda.Sql(Ditta.Db, "insert into PagamentiDistintaDefinitiva (NumeroDistinta, IDBanca, PagInEuro, Presentata, Emetti, Manuale, MioIBAN, ImportoPagamento) values (7703, 100, 1, 1, 1, 2, @p0, 10)", "IT02A0301503200000003517230")
        Dim distinta = Azienda.Campo("VariabiliComuni", "Id_Distinta")
        Azienda.Campo("VariabiliComuni", "Id_Distinta") = 7703.0
        Try
            Esegui(Maschera("C_ContoBanca", 100.0), "CaricaValoriDistinta")
        Finally
            Azienda.Campo("VariabiliComuni", "Id_Distinta") = distinta
        End Try
        Assert.Equal("IT02A0301503200000003517230", CStr(Azienda.Sql(Ditta.Db, "select MioIBAN from PagamentiDistintaDefinitiva where NumeroDistinta = 7703").Rows(0)(0)))
    End Sub
End Class
