' Posts a withheld-tax entry and rebuilds the supplier schedules for the current payment batch.
' LggRegistraRitenuta reads the current payment from drc.rrcdPag and writes a debit row and a
' credit row through drc.rrcd4 inside one transaction on drc.cn. After the commit it calls
' P_AggiornaLoco. RiparaEC builds its query in the shared sql field. It selects the batch's
' suppliers whose ledger balance differs from their schedule balance, clears their payment, debt,
' instalment and closed-schedule rows, and calls CaricaDebitiScad for each one while advancing
' ProgressBar1.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ADODB
Imports System.Math
Imports cnt = ValmeRio.Funzioni_leggi_conto_fornitori
Imports dt = ValmeRio.VariabiliComuni
Imports drc = ValmeRio.ModuliUniversali
Imports fu = ValmeRio.Funzioni_base
Imports vls = ValmeRio.ValutaIdeale
Imports tcm = ValmeRio.Funzioni_Tassi_Di_cambio

Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Posts the withheld tax as one debit row and one credit row sharing transaction number dr.
    ''' Any error shows a message and the rows of the pair are not posted.
    ''' </summary>
    Private Sub LggRegistraRitenuta()
        ' The handler cancels any pending row and rolls back only when InTrans is set. InTrans
        ' becomes True just after BeginTrans, so an error raised before that point never rolls
        ' back a transaction that was not begun.
        On Error GoTo InsRit
        Dim aa As Double
        Dim dr As Long
        Dim i As Double
        Dim idc As Double
        Dim InTrans As Boolean
        ' Id_SedeGlobale fills idsede and IdSedeAmm on both rows, so it is loaded here if it is
        ' still empty.
        If IsNothing.IsNt(Identificasede.Id_SedeGlobale) Then
            IdSedeGlobal()
        End If
        ''INSERISCO LE SCRITTURE CONTABILI

        AggiornaProgressivoPrimaNota(dr)
        ' dr, as read after the progressive-number call, becomes the transaction number for both
        ' rows and is kept in NrRegRF.
        NrRegRF = dr


        ' NrInizio is set only while empty, so it keeps the first number of a run. NrNrFine always
        ' moves to the latest number.
        If IsNothing.IsNt(NrInizio) Then NrInizio = dr

        NrNrFine = dr

        Dim Descrizione As String
        Dim Nr_Ref As String


        ' aa is the payment's reporting project. It picks the competence site and, through
        ' F_ValutaReport, the reporting currency.
        aa = drc.rrcdPag("idprogettorendiconto").Value

        Dim s As Decimal
        Dim ss As Decimal

        Dim IdSede As Double

        IdSede = Sede_progetto(aa)

        ' For project 10000001 the global site replaces the site returned by Sede_progetto.
        If aa = 10000001 Then
            IdSede = Identificasede.Id_SedeGlobale
        End If

        Descrizione = drc.rrcdPag("Description").Value

        If IsNothing.IsNt(Descrizione) Then
            Descrizione = "Rit.Fis. Pag. del " & drc.rrcdPag("DataPresentazione").Value
        End If

        Nr_Ref = PGRefNr

        ' s fills the euro columns and ss fills the payment-currency columns of both rows.
        s = ImportoRitenuta()

        ss = ImportoRitenutaVal()

        'DARE MS
        drc.cn.BeginTrans()
        InTrans = True
        ' The filter on idtransazione = 0 opens a keyset, pessimistically locked recordset used
        ' only for AddNew.
        drc.rrcd4.Open("select * from partitadoppia where idtransazione =0", drc.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        drc.rrcd4.AddNew()
        drc.rrcd4("dataTransazione").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("dataFattura").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("DataReport").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("NumerofatturaAcquisto").Value = ""

        drc.rrcd4("idsede").Value = Identificasede.Id_SedeGlobale
        drc.rrcd4("idprogettorendiconto").Value = drc.rrcdPag("idprogettorendiconto").Value

        drc.rrcd4("IdSedeCompetenza").Value = IdSede
        drc.rrcd4("IdSedeAmm").Value = Identificasede.Id_SedeGlobale
        drc.rrcd4("numerotransazione").Value = dr

        drc.rrcd4("idContatto").Value = drc.rrcdPag("idFornitore").Value

        ' The debit account comes from IdContoRiLeggi, and its group comes from Conto_Collegato.
        idc = IdContoRiLeggi(i)

        drc.rrcd4("idconto").Value = idc
        drc.rrcd4("IdGruppo").Value = Conto_Collegato(idc)
        drc.rrcd4("idprogetto").Value = 10000001
        drc.rrcd4("idPagamento").Value = 0

        drc.rrcd4("IdValuta").Value = drc.rrcdPag("IdValuta").Value
        drc.rrcd4("Description").Value = Descrizione
        drc.rrcd4("Ref_Nr").Value = Nr_Ref
        drc.rrcd4("NrPr").Value = ""
        drc.rrcd4("Quantita").Value = 0
        drc.rrcd4("IdProgettoAdmin").Value = 0

        drc.rrcd4("importodepositi").Value = ss
        drc.rrcd4("importoprelievi").Value = 0

        drc.rrcd4("eurodepositi").Value = s
        drc.rrcd4("europrelievi").Value = 0

        ' A negative amount on one side is moved to the other side as a positive value. Example: s
        ' = -50 gives eurodepositi -50, which the next test turns into europrelievi 50 and
        ' eurodepositi 0.
        If drc.rrcd4("europrelievi").Value < 0 Then
            drc.rrcd4("eurodepositi").Value = drc.rrcd4("europrelievi").Value * -1

            drc.rrcd4("europrelievi").Value = 0
        End If

        If drc.rrcd4("eurodepositi").Value < 0 Then
            drc.rrcd4("europrelievi").Value = drc.rrcd4("eurodepositi").Value * -1

            drc.rrcd4("eurodepositi").Value = 0
        End If

        If drc.rrcd4("importoprelievi").Value < 0 Then
            drc.rrcd4("importodepositi").Value = drc.rrcd4("importoprelievi").Value * -1

            drc.rrcd4("importoprelievi").Value = 0
        End If

        If drc.rrcd4("importodepositi").Value < 0 Then
            drc.rrcd4("importoprelievi").Value = drc.rrcd4("importodepositi").Value * -1

            drc.rrcd4("importodepositi").Value = 0
        End If

        drc.rrcd4("Spunta").Value = 0
        drc.rrcd4("definito").Value = 0
        drc.rrcd4("Correzione").Value = 0
        drc.rrcd4("DValuta").Value = 0
        drc.rrcd4("AValuta").Value = 0


        ' When IdValuta is 1001, the currency columns are overwritten with the normalised euro
        ' columns.
        If drc.rrcd4("IdValuta").Value = 1001 Then
            drc.rrcd4("importodepositi").Value = drc.rrcd4("eurodepositi").Value
            drc.rrcd4("importoprelievi").Value = drc.rrcd4("europrelievi").Value
        End If


        drc.rrcd4("DValuta").Value = 0
        drc.rrcd4("AValuta").Value = 0

        Dim as1 As Double
        Dim IdValuta As String
        Dim valutastringa As String
        Dim tasso As Double
        Dim IdRendiconto As Double
        As1 = F_ValutaReport(aa)
        valutastringa = F_ValutaIso(As1)
        IdValuta = StringaValuta(drc.rrcd4("IdValuta").Value)
        IdRendiconto = drc.rrcd4("idprogettorendiconto").Value

        ' CDate on TextBox2.Text raises an error if the text is not a date, which sends control to
        ' the handler and rolls back.
        tasso = F_TassoRendiconto(IdValuta, CDate(TextBox2.Text), IdRendiconto)

        ' Reporting amounts are the currency amounts multiplied by tasso, and TassoCambio stores
        ' its inverse. Example: tasso 0.5 turns a debit of 100 into Darerendiconto 50 with
        ' TassoCambio 2.
        drc.rrcd4("Darerendiconto").Value = drc.rrcd4("importodepositi").Value * tasso
        drc.rrcd4("AvereRendiconto").Value = drc.rrcd4("importoprelievi").Value * tasso

        drc.rrcd4("IsoValuta").Value = valutastringa
        drc.rrcd4("TassoCambio").Value = 1 / tasso
        drc.rrcd4.Update()

        'AVERE MS
        drc.rrcd4.AddNew()

        drc.rrcd4("dataTransazione").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("dataFattura").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("DataReport").Value = drc.rrcdPag("DataPresentazione").Value
        drc.rrcd4("NumerofatturaAcquisto").Value = ""

        drc.rrcd4("idsede").Value = Identificasede.Id_SedeGlobale
        drc.rrcd4("idprogettorendiconto").Value = drc.rrcdPag("idprogettorendiconto").Value

        drc.rrcd4("IdSedeCompetenza").Value = IdSede
        drc.rrcd4("IdSedeAmm").Value = Identificasede.Id_SedeGlobale

        drc.rrcd4("numerotransazione").Value = dr

        drc.rrcd4("idContatto").Value = 0

        drc.rrcd4("idconto").Value = drc.rrcdPag("idContoRF").Value
        drc.rrcd4("IdGruppo").Value = Conto_Collegato(drc.rrcd4("idconto").Value)

        drc.rrcd4("idprogetto").Value = 10000001
        drc.rrcd4("idPagamento").Value = 0

        drc.rrcd4("IdValuta").Value = drc.rrcdPag("IdValuta").Value
        Descrizione = "Rit.Fisc."
        Descrizione = Descrizione & F_NomeAn(i)
        ' The description is "Rit.Fisc." followed by the name from F_NomeAn, cut to 60 characters.
        Descrizione = Strings.Left(Descrizione, 60)
        drc.rrcd4("Description").Value = Descrizione
        drc.rrcd4("Ref_Nr").Value = Nr_Ref
        drc.rrcd4("NrPr").Value = ""
        drc.rrcd4("Quantita").Value = 0
        drc.rrcd4("IdProgettoAdmin").Value = 0

        drc.rrcd4("importodepositi").Value = 0
        drc.rrcd4("importoprelievi").Value = ss

        drc.rrcd4("eurodepositi").Value = 0
        drc.rrcd4("europrelievi").Value = s

        ' For IdValuta 1001 the currency credit is taken from s rather than ss, the same as the
        ' debit row after its copy.
        If drc.rrcd4("IdValuta").Value = 1001 Then
            drc.rrcd4("importodepositi").Value = 0
            drc.rrcd4("importoprelievi").Value = s
        End If

        If drc.rrcd4("europrelievi").Value < 0 Then
            drc.rrcd4("eurodepositi").Value = drc.rrcd4("europrelievi").Value * -1

            drc.rrcd4("europrelievi").Value = 0
        End If

        If drc.rrcd4("eurodepositi").Value < 0 Then
            drc.rrcd4("europrelievi").Value = drc.rrcd4("eurodepositi").Value * -1

            drc.rrcd4("eurodepositi").Value = 0
        End If

        If drc.rrcd4("importoprelievi").Value < 0 Then
            drc.rrcd4("importodepositi").Value = drc.rrcd4("importoprelievi").Value * -1

            drc.rrcd4("importoprelievi").Value = 0
        End If

        If drc.rrcd4("importodepositi").Value < 0 Then
            drc.rrcd4("importoprelievi").Value = drc.rrcd4("importodepositi").Value * -1

            drc.rrcd4("importodepositi").Value = 0
        End If

        drc.rrcd4("Spunta").Value = 0
        drc.rrcd4("definito").Value = 0
        drc.rrcd4("Correzione").Value = 0
        drc.rrcd4("DValuta").Value = 0
        drc.rrcd4("AValuta").Value = 0


        If drc.rrcd4("IdValuta").Value = 1001 Then
            drc.rrcd4("importodepositi").Value = drc.rrcd4("eurodepositi").Value
            drc.rrcd4("importoprelievi").Value = drc.rrcd4("europrelievi").Value
        End If


        drc.rrcd4("DValuta").Value = 0
        drc.rrcd4("AValuta").Value = 0

        ' The credit row reuses the tasso computed for the debit row. With equal amounts on
        ' opposite sides, the pair therefore balances in the reporting currency.
        drc.rrcd4("Darerendiconto").Value = drc.rrcd4("importodepositi").Value * tasso
        drc.rrcd4("AvereRendiconto").Value = drc.rrcd4("importoprelievi").Value * tasso

        drc.rrcd4("IsoValuta").Value = valutastringa
        drc.rrcd4("TassoCambio").Value = 1 / tasso
        drc.rrcd4.Update()

        drc.rrcd4.Close()
        ' The recordset is closed before the commit, and InTrans is cleared right after it.
        drc.cn.CommitTrans()
        InTrans = False

        ' This call runs after the commit, so an error here reaches the handler but rolls nothing
        ' back.
        P_AggiornaLoco(dr, Identificasede.Id_SedeGlobale)


        Me.Cursor = Cursors.Default

        Exit Sub
InsRit:
        MsgBox(Err.Description)
        ' This logs whatever the shared sql field currently holds; this method does not set it.
        drc.SalvaInTxtComando(sql)
        If drc.rrcd4.State <> ObjectStateEnum.adStateClosed Then
            ' A row left open by AddNew is cancelled first so Close does not fail on it.
            If drc.rrcd4.EditMode <> EditModeEnum.adEditNone Then drc.rrcd4.CancelUpdate()
            drc.rrcd4.Close()
        End If
        If InTrans Then drc.cn.RollbackTrans()
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub RiparaEC()
        ' Lists the suppliers of batch Id_Distinta with SaldoContabile and Saldo, keeping only
        ' those where the two disagree.
        sql = "SELECT  "

        sql = sql & vbCrLf & " C.idcontatto, "
        ' SaldoContabile is the euro credits minus the euro debits across all of the contact's
        ' ledger rows.
        sql = sql & vbCrLf & " (SELECT     SUM(EUROPRELIEVI-EURODEPOSITI) AS Expr1"
        sql = sql & vbCrLf & "               FROM   PartitaDoppia As PD"
        sql = sql & vbCrLf & "               Where (idcontatto = C.idcontatto) "
        sql = sql & vbCrLf & "               ) as SaldoContabile,"
        ' Saldo is the total of the supplier's payments minus the paid instalments. It falls back
        ' to the payment total alone when there are no instalments.
        sql = sql & vbCrLf & "CASE WHEN "
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
        sql = sql & vbCrLf & "               FROM   fornitoriratepagamenti AS P"
        sql = sql & vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN"
        sql = sql & vbCrLf & " SUM(D.ImportoPagamento)"
        sql = sql & vbCrLf & " ELSE"
        sql = sql & vbCrLf & " (SUM(D.ImportoPagamento)-"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoPagato) AS Expr1"
        sql = sql & vbCrLf & "               FROM   fornitoriratepagamenti AS P"
        sql = sql & vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        sql = sql & vbCrLf & " )) END  as Saldo"
        sql = sql & vbCrLf & " FROM contatti C "
        sql = sql & vbCrLf & " INNER join fornitoripagamenti D"
        sql = sql & vbCrLf & " ON C.IdContatto = D.IDFornitore"
        sql = sql & vbCrLf & " where "
        ' EXISTS limits the list to suppliers present in the batch. Id_Distinta is concatenated
        ' directly into the text.
        sql = sql & vbCrLf & "       ( EXISTS"
        sql = sql & vbCrLf & "              (SELECT     idfornitore AS Expr1"
        sql = sql & vbCrLf & "              FROM  FornitoriEmettiPagamenti AS P"
        sql = sql & vbCrLf & "              Where (IdFornitore = C.idcontatto)"
        sql = sql & vbCrLf & "              AND (NumeroDistinta = " & Id_Distinta & ")"
        sql = sql & vbCrLf & "              ))"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " C.idcontatto "
        sql = sql & vbCrLf & ", C.NomeSocietà"
        ' A supplier with no paid instalments or no ledger rows counts those sums as zero, so the
        ' <>0 test still returns it when the balances differ.
        sql = sql & vbCrLf & " having "
        ' Example: ledger 500, payments 800 and paid 300 give 500 - (800 - 300) = 0, so the
        ' supplier is skipped. With paid 200 the result is -100, so the supplier is included.
        sql = sql & vbCrLf & " ISNULL((SELECT     SUM(EUROPRELIEVI-EURODEPOSITI) AS Expr1"
        sql = sql & vbCrLf & "               FROM   PartitaDoppia As PD"
        sql = sql & vbCrLf & "               Where (idcontatto = C.idcontatto) "
        sql = sql & vbCrLf & "               ),0) -"
        sql = sql & vbCrLf & " (SUM(D.ImportoPagamento)-"
        sql = sql & vbCrLf & " ISNULL((SELECT     SUM(ImportoPagato) AS Expr1"
        sql = sql & vbCrLf & "               FROM   fornitoriratepagamenti AS P"
        sql = sql & vbCrLf & "               Where (IdFornitore = C.idcontatto) "
        sql = sql & vbCrLf & "               ),0)) <>0"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.NomeSocietà"

        Dim rRs As Recordset = New Recordset

        rRs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' With no mismatching supplier, the method returns before changing the cursor or the
        ' progress bar.
        If rRs.EOF Then
            rRs.Close()
            Exit Sub
        End If
        ' Moving to the end and back makes the keyset recordset report its RecordCount.
        rRs.MoveLast()
        rRs.MoveFirst()

        P = 0
        PP = 0

        If Not IsNothing.IsNt(rRs.RecordCount) Then
            ' P is the bar step per supplier. Example: Maximum 100 with 4 suppliers gives 25.
            P = CDec(ProgressBar1.Maximum / rRs.RecordCount)
        Else
            P = 1000
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim ANAG As Boolean

        Dim IdC As Object

        Do Until rRs.EOF = True
            IdC = rRs("idcontatto").Value
            ' The supplier's four tables are cleared before CaricaDebitiScad runs for the same id.
            ' Each delete is its own command, outside any transaction.
            EseguiSqlComm("delete from fornitoripagamenti where  idfornitore= " & IdC)
            EseguiSqlComm("delete from fornitoridebiti  where idfornitore= " & IdC)
            EseguiSqlComm("delete from FornitoriRatePagamenti where idfornitore= " & IdC)
            EseguiSqlComm("delete from ScadenziarioChiuso where  idcontatto= " & IdC)

            ANAG = F_TipoAnagraficaDebito(IdC)

            CaricaDebitiScad(IdC)

            rRs.MoveNext()
            PP = PP + P
            ' PP restarts at P once it passes Maximum. Example: Maximum 100 with 3 suppliers gives
            ' steps of 33.33, which round to 33, 67 and 100.
            If PP > ProgressBar1.Maximum Then PP = P
            ProgressBar1.Value = PP
        Loop
        rRs.Close()
        Me.Cursor = Cursors.Default
    End Sub
End Class
