' Builds a per-contact closing worksheet in the table named by NomeTabella for the date typed in
' Data. CaricaChiusure sums partitadoppia lines from the first of that year up to the date,
' grouped by account, contact, currency, sites and project, and writes each non-zero balance as
' one row split into deposit and withdrawal columns. Each row also receives counts and minima per
' currency, project and site for its contact. Later SQL passes fill defaults, set the spunta flag
' and drop rows that need no closing. rrcd0, rrcd1, sql and DataComodo are not local and are
' reused across these steps.
Imports ADODB

Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole worksheet on each call, because the table is emptied before the new rows
    ''' go in; the user must confirm first, since earlier contents are lost.
    ''' </summary>
    Private Sub CaricaChiusure()

        ' With no date there is nothing to compute, so the method stops before asking or touching
        ' the table.
        If IsNt(Data.Text) = True Then
            Exit Sub
        End If

        If MsgBox(S_Ricalcolo, vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ' Prepares data starting on 1 January of the year after F_DataBilancio and ending on the
        ' chosen date; it runs before the main query is built.
        CreaViewConta(DateSerial(Year(F_DataBilancio) + 1, 1, 1), CDate(Data.Text), 0)

        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi)  AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro] "
        sql = sql & vbCrLf & ",0 AS [DValuta]"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        ' The period always starts on 1 January of the chosen date's year, e.g. 15/06/2023 gives
        ' 01/01/2023 to 15/06/2023, whatever F_DataBilancio is.
        DataComodo = DateSerial(Year(CDate(Data.Text)), 1, 1)
        sql = sql & vbCrLf & " datatransazione between " & StringaData(DataComodo)
        ' Rebuilding the date with DateSerial leaves only the day, month and year of the typed
        ' value.
        DataComodo = DateSerial(Year(CDate(Data.Text)),
                         Month(CDate(Data.Text)), Day(CDate(Data.Text)))
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        If IsNt(C_ProgettoComp) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_ProgettoComp
        End If
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If

        If IsNt(C_FiltraComp) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idsedecompetenza =" & C_FiltraComp
            sql = sql & vbCrLf & " ) "
        End If
        ' When Check1 is ticked, lines on rendiconto project 10000001 stay out of the balances.
        If Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If

        ' Lines with no contact or a contact of 0 or less are never summed.
        sql = sql & vbCrLf & " and idcontatto > 0 and not  idcontatto is null"

        ' Only for dates before F_DataBilancio, whole transactions that contain any line on either
        ' closing account are left out, so entries that already carry a closing posting are not
        ' summed again.
        If CDate(Data.Text) < F_DataBilancio Then
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "

        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' Groups whose currency total and euro total are both zero give no row.
        sql = sql & vbCrLf & " having "
        sql = sql & vbCrLf & " (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " order BY "
        sql = sql & vbCrLf & " partitadoppia.IDContatto "

        Cursor = Cursors.AppStarting

        ' Errors from closing recordsets that may already be closed are ignored here; later errors
        ' go to L0.
        On Error Resume Next
        Close_rrcd()
        On Error GoTo L0

        ' A keyset cursor is used so that RecordCount is known after MoveLast and the progress
        ' step can be computed.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

        EseguiSqlComm("delete from " & NomeTabella)

        rrcd1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' An empty result leaves the table empty; totals and layout are still refreshed before
        ' leaving.
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            ' Step per row, e.g. Maximum 100 with 25 rows gives 4 per row.
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()

            ProgressBar1.Visible = True
        Else
            Cursor = Cursors.Default
            CalcolaTotali()
            Ridimensiona()

            Close_rrcd()
            Exit Sub

        End If
        On Error GoTo L0

        Do While rrcd0.EOF = False

            Me.Label8.Text = rrcd0!idContatto.Value

            With rrcd1

                ' Every numeric column is set to 0 first, so columns the source row does not fill
                ' are 0 instead of null.
                .AddNew()
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0


                .Fields("IdGruppo").Value = rrcd0("IdGruppo").Value
                .Fields("idconto").Value = rrcd0!idconto.Value
                ' Badge is copied only for accounts F_UsaBadge accepts; otherwise it is not set
                ' here.
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0!Badge.Value
                .Fields("idContatto").Value = rrcd0!idContatto.Value
                .Fields("IdValuta").Value = rrcd0!IdValuta.Value

                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = rrcd0!idprogettorendiconto.Value
                .Fields("IdSedeCompetenza").Value = rrcd0!IdSedeCompetenza.Value
                .Fields("IdSedeAmm").Value = rrcd0!IdSedeAmm.Value


                ' Day after F_DataBilancio; DateSerial rolls over, so 31/12/2022 becomes
                ' 01/01/2023. The counts and minima below use this start, not the 1 January used
                ' by the main query.
                DataComodo = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)

                .Fields("C_Valuta").Value = F_CountidContattoValute(DataComodo, CDate(Data.Text), .Fields("IdValuta").Value, 0, .Fields("idContatto").Value)
                .Fields("min_Valuta").Value = F_MinValuteidContatto(DataComodo, CDate(Data.Text), .Fields("IdValuta").Value, 0, .Fields("idContatto").Value)
                .Fields("C_Progetto").Value = F_CountidContattoProgetti(DataComodo, CDate(Data.Text), .Fields("idprogettorendiconto").Value, 0, .Fields("idContatto").Value)
                .Fields("min_progetto").Value = F_MinProgettiIdContatto(DataComodo, CDate(Data.Text), .Fields("idprogettorendiconto").Value, 0, .Fields("idContatto").Value)
                .Fields("C_Comp").Value = F_CountidContattoComp(DataComodo, CDate(Data.Text), .Fields("IdSedeCompetenza").Value, 0, .Fields("idContatto").Value)
                .Fields("min_comp").Value = F_MinCompidContatto(DataComodo, CDate(Data.Text), .Fields("IdSedeCompetenza").Value, 0, .Fields("idContatto").Value)
                .Fields("C_Amm").Value = F_CountidContattoAmm(DataComodo, CDate(Data.Text), .Fields("IdSedeAmm").Value, 0, .Fields("idContatto").Value)
                .Fields("Min_Amm").Value = F_MinAmmidContatto(DataComodo, CDate(Data.Text), .Fields("IdSedeAmm").Value, 0, .Fields("idContatto").Value)

                ' A positive balance goes to deposits; zero or negative goes to withdrawals with
                ' the sign flipped, e.g. -150 becomes importoprelievi 150 and importodepositi
                ' stays 0.
                If rrcd0!saldoValuta.Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0!saldoValuta.Value
                Else
                    .Fields("importoprelievi").Value = rrcd0!saldoValuta.Value * -1
                End If

                If rrcd0!saldoeuro.Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0!saldoeuro.Value
                Else
                    .Fields("europrelievi").Value = rrcd0!saldoeuro.Value * -1
                End If

                ' The query returns DValuta as the constant 0, so here the Else branch runs and
                ' AValuta gets 0.
                If rrcd0!DValuta.Value > 0 Then
                    .Fields("DValuta").Value = rrcd0!DValuta.Value
                Else
                    .Fields("AValuta").Value = rrcd0!DValuta.Value * -1
                End If


                .Update()

            End With

            ' The bar restarts from 0 when the next step would reach Maximum, so Value never
            ' passes the limit.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop

        Close_rrcd()


        Me.Label8.Text = ""
        ProgressBar1.Visible = False

        ' sistemo gli idcontatto messi a null 

        ' IMPOSTO A CONTATTO VUOTO COME ZERO

        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        ' Null contacts become 0 so later comparisons on idcontatto see a value.
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' idem per min_comp , min_progetto, min_valuta
        sql = "update  " & NomeTabella & " set Min_Comp = 1 where Min_Comp = 0 or Min_Comp is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set Min_Progetto = 10000001 where Min_Progetto = 0 or Min_Progetto is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set Min_Valuta = 1001 where Min_Valuta = 0 or Min_Valuta is null"
        EseguiSqlComm(sql)

        ' porta a zero i DValuta messi a null
        sql = "update  " & NomeTabella & " set DValuta = 0 where DValuta  is null"
        EseguiSqlComm(sql)

        sql = "update  " & NomeTabella & " set AValuta = 0 where AValuta  is null"
        EseguiSqlComm(sql)

        ' spunta is cleared for every row, then set to 1 for each contact that has more than one
        ' row.
        sql = "update " & NomeTabella & " set spunta = 0 "
        EseguiSqlComm(sql)

        sql = "update " & NomeTabella & " set spunta = 1 "
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Count(idcontatto) as Conta from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idcontatto =" & NomeTabella & ".idcontatto "
        sql = sql & vbCrLf & " group by idcontatto"
        sql = sql & vbCrLf & " having Count(idcontatto)> 1 "
        sql = sql & vbCrLf & " ) "
        ' The duplicate check runs before the deletes below, so a contact that ends with one row
        ' after them still keeps spunta 1.
        EseguiSqlComm(sql)

        Me.ProgressBar1.Visible = False

        ' Rows whose contact shows a count of 1 for currency, project, competence site and
        ' administrative site together are removed.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  C_Valuta = 1"
        sql = sql & vbCrLf & " and  C_Progetto = 1"
        sql = sql & vbCrLf & " and  C_comp = 1"
        sql = sql & vbCrLf & " and  C_amm = 1"

        EseguiSqlComm(sql)

        ' Rows whose currency and euro net amounts are both zero are removed as well.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
        sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"

        EseguiSqlComm(sql)

        On Error GoTo L0
        ' Contacts whose remaining rows do not net to zero in euro lose the mark, e.g. rows of
        ' +100 and -40 give 60, so spunta becomes 0.
        sql = "Update " & NomeTabella
        sql = sql & vbCrLf & " set spunta = 0 "

        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & NomeTabella & ".idcontatto = p.idcontatto  "
        sql = sql & vbCrLf & " group by p.idcontatto"
        sql = sql & vbCrLf & " having not Sum(p.EuroDepositi - p.EuroPrelievi)=0 "

        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)


        ' Rows are marked again when Saldisedecontatti has a zero euro balance for the same
        ' contact and competence site; the next statement does the same by project through
        ' Saldiprogetticontatti.
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select Euro from Saldisedecontatti"
        sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)
        sql = "update " & NomeTabella & " set spunta = 1 where "
        sql = sql & vbCrLf & " exists (select Euro from Saldiprogetticontatti"
        sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " and euro = 0) "
        EseguiSqlComm(sql)

        Cursor = Cursors.Default
        Exit Sub
' Shows the error and resumes at the statement after the one that failed, so the remaining steps
' still run.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Class
