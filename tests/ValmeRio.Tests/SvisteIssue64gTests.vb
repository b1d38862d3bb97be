Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Slips of issue 64 in the correction of a project's return to the NGO (TransfersProjToOngCor),
''' opened as the ledgers open it and saved with Command1.
''' </summary>
Public Class SvisteIssue64gTests
    Inherits Contabilita
    Implements IClassFixture(Of Azienda)

    Public Sub New(ditta As Azienda)
        MyBase.New(ditta)
        If CInt(Azienda.Sql(ditta.Db, "select count(*) from conti where idconto = 260").Rows(0)(0)) = 0 Then
            ' The Sitgen accounts of NGO credits (5) and project debts (6).
            For Each conto In {New Object() {260, "Crediti Ong v/progetti", 5}, New Object() {270, "Debiti progetti v/Ong", 6}}
                Azienda.Sql(ditta.Db, "insert into conti (IdConto, NomeConto, ContoReport, IdChiave, IdProgetto, IdGruppoCoge, idgruppi, IdMastro, IDTipoConto) values (@p0, @p1, @p2, @p2, 10000001, 52, 'D.07', 2, 1)", conto(0), conto(1), "D.07." & CStr(conto(2)))
                Azienda.Sql(ditta.Db, "insert into TabellaContiUtiliTransfersHq (id, IDConto, Description) values (@p0, @p1, @p2)", conto(2), conto(0), conto(1))
            Next
        End If
        Azienda.Campo("VariabiliComuni", "Id_Progetto") = 0
    End Sub

    ''' <summary>Fills a form as the user does: "X=v" types a text or picks a list entry by its
    ''' value, "X!" leaves the control, "X^" presses Enter in it, "X?" enters it.</summary>
    Private Shared Function Compila(f As Form, ParamArray campi() As String) As List(Of String)
        Dim messaggi As New List(Of String)
        For Each campo In campi
            Dim nome = campo.TrimEnd("!"c, "^"c, "?"c).Split("="c)(0)
            Dim c = Controllo(f, nome)
            Select Case campo.Last()
                Case "!"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnLeave", EventArgs.Empty)))
                Case "^"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))))
                Case "?"c : messaggi.AddRange(Azienda.ModaliChiuse(Sub() Azienda.Evento(c, "OnEnter", EventArgs.Empty)))
                Case Else
                    If TypeOf c Is ComboBox Then Scegli(f, nome, CInt(campo.Split("="c)(1))) Else c.Text = campo.Split("="c)(1)
            End Select
        Next
        Return messaggi
    End Function

    ''' <summary>Nairobi's project gives 150 euro back to the NGO, from Nairobi's bank to Roma's; the
    ''' correction of it is opened as the ledgers hand it on. Returns the form and the receiving
    ''' side's journal number.</summary>
    Private Function Correzione(data As String, ByRef ricevente As Integer) As Form
        Dim f = Apri("TransfersProjToOng")
        Compila(f, "Iddate=" & data, "AmountInCurrency=150", "NetTransferred=150", "grossbirr=150", "received=150", "Bankcharges=0", "CambiatiInforEuro=150", "DiffCambioCambiati=0",
                "DcProgetto=10000002", "DcProgetto!", "DCBanca1=110", "DcBanca2=100", "DataCombo1=1001", "DataCombo2=1001", "AmountInCurrency^", "Description=Restituzione", "ExchangeRate=1", "ExchangeRate_C=1")
        Dim avviso = CStr(Azienda.Chiama("ModuleTraduzioni", "S_InfoRcdNr"))
        Dim n = Clic(f, "Command1").Where(Function(m) m.StartsWith(avviso)).Select(Function(m) CInt(m.Substring(avviso.Length))).ToList()
        Assert.Equal(2, n.Count)
        ricevente = n(1)
        Azienda.ChiudiForm()
        Azienda.Campo("VariabiliComuni", "N_transizione") = n(0)
        Azienda.Campo("VariabiliComuni", "Sede_Passaggio") = 1
        Azienda.ModaliChiuse(Sub() Azienda.Chiama("ChiamaCorrezioneContabilità", "Correggi_Contabilità"))
        Assert.True(Azienda.Visibile("TransfersProjToOngCor"))
        Return Azienda.Maschera("TransfersProjToOngCor")
    End Function

    ''' <summary>A correction saved with the bank charges box cleared still books the receiving bank
    ''' against the NGO's credit (the empty charges were added to a number and the receiving side was
    ''' never written).</summary>
    <Fact>
    Public Sub SenzaSpeseBancarieLaCorrezioneRegistraLaBancaRicevente()
        Dim c As Integer
        Dim f = Correzione("26/03/2024", c)
        Compila(f, "AmountInCurrency=120", "AmountInCurrency^", "NetTransferred=120", "CambiatiInforEuro=120", "grossbirr=120", "received=120", "grossbirr!", "DcSpese?", "Bankcharges=")
        Clic(f, "Command1")
        Assert.Equal("100:120-0 200:0-120 210:120-0 260:0-120", Movimenti(c))
    End Sub
End Class
