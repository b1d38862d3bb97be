' Rebuilds a working table, named by NomeTabellaCPO, with one row per group of double-entry
' postings dated from the fiscal-year start to the end date on the form. The groups are filtered
' by project, by seat when one is set, and by account master, and only groups whose euro balance
' is not zero are kept. Each signed balance is split into a depositi/prelievi or DValuta/AValuta
' pair. The table is then tidied, and the euro debit minus credit total is shown in BalanceCPO.
' The query text, connection and both recordsets are form-level state shared with other routines,
' and the sub finishes by calling RidimensionaCPO.
Imports ADODB

Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    Private Sub CaricaChiusureCPOOLD()

        Dim Salvataggio As Date

        ' Because of this check, the project filter further down is reached only with a project
        ' set.
        If IsNothing.IsNt(C_Progetto) Then Exit Sub

        If IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' DateSerial rebuilds the typed date from its parts, which drops any time of day. Parse
        ' errors here, and in the query below, happen before the local handler is armed, so they
        ' go to the caller.
        Salvataggio = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        Cursor = Cursors.AppStarting

        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "

        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " SUM(partitadoppia.DValuta - partitadoppia.AValuta) AS [SaldoReport]"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        sql = sql & vbCrLf & " where "
        Val_Data = DateSerial(Year(Salvataggio), Month(Salvataggio), Day(Salvataggio))
        ' BETWEEN includes both ends, so postings on the end date itself are counted.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " and " & StringaData(Salvataggio)
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede
        End If
        sql = sql & vbCrLf & " and "
        ' Masters 2 and 3 and every master above 4 are included, which leaves out 1 and 4.
        sql = sql & vbCrLf & " ( conti.idmastro between 2 and 3 "
        sql = sql & vbCrLf & " or conti.idmastro > 4"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' A group whose euro movements cancel out is dropped even if its currency or report
        ' balance is not zero.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"


        Cursor = Cursors.AppStarting

        ' A keyset cursor is used so that RecordCount is valid after MoveLast for the progress
        ' step.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        'Svuoto la tabella di appoggio
        EseguiSqlComm("delete from " & NomeTabellaCPO)

        rrcd1.Open(NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ProgressBar1.Visible = True
        ' Step per row example: Maximum 100 and 40 groups give 2.5. With no rows, the layout is
        ' refreshed and the sub leaves without resetting the totals boxes.
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        Else
            Cursor = Cursors.Default
            RidimensionaCPO()
            Close_rrcd()
            Exit Sub
        End If
        On Error GoTo ErroreCaricamento

        While rrcd0.EOF = False
            With rrcd1
                .AddNew()
                ' Every field is set to 0 first, so columns that are not copied below hold 0
                ' rather than null.
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("SaldoOngValuta").Value = 0
                .Fields("SaldoOng").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0

                ' The contact is kept only for accounts where F_Anagrafica returns true, and
                ' otherwise stays 0. Because And does not short-circuit, F_Anagrafica runs even
                ' when the contact is null.
                If Not IsNothing.IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

                ' The sign picks the column. For example, -150 puts 150 in importoprelievi and
                ' leaves importodepositi at 0, and a zero balance also lands in prelievi as 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * (-1)
                End If

                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * (-1)
                End If

                If rrcd0.Fields("saldoReport").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("saldoReport").Value
                Else
                    .Fields("AValuta").Value = rrcd0.Fields("saldoReport").Value * (-1)
                End If

                ' These are called once per row, after the amounts above are set and before
                ' Update.
                .Fields("SaldoOngValuta").Value = F_SaldoOngCPOValutaCPO()
                .Fields("SaldoOng").Value = F_SaldoOngCPO()


                .Update()
            End With

            ' The bar wraps back to 0 when the next step would reach Maximum, instead of
            ' overflowing it.
            If Convert.ToDouble(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = Convert.ToDouble(PosizioneBarra) + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()

        End While
        ' Both recordsets are closed before the table is changed through separate commands.
        rrcd1.Close()
        rrcd0.Close()

        ProgressBar1.Visible = False

        'alla fine faccio la riclassificazione
        sql = "update  " & NomeTabellaCPO & " set idcontatto = 0 where"
        ' Contacts that are still null become 0, so every row has a numeric contact.
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Rows with no currency and no euro amount are removed, and DValuta/AValuta are not
        ' considered here.
        sql = "delete from " & NomeTabellaCPO & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        ' All four boxes are reset, but only BalanceCPO is recalculated below.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)


        With rrcd1
            ' The sums cover the whole working table after the cleanup.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                If IsNothing.IsNt(.Fields("dare").Value) = False Then
                    BalanceCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                End If
                If IsNothing.IsNt(.Fields("avere").Value) = False Then
                    ' Example: dare 500 and avere 120 give 380.00. If dare is null, the reset 0.00
                    ' is used, so the result is minus avere.
                    BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - .Fields("avere").Value, 2)
                End If
            End If
            .Close()
        End With

        Cursor = Cursors.Default

        RidimensionaCPO()
        Exit Sub

ErroreCaricamento:
        ' The description is taken before On Error Resume Next, because that statement clears Err.
        Dim MessaggioErrore As String = Err.Description
        On Error Resume Next
        ProgressBar1.Visible = False
        Close_rrcd()
        Cursor = Cursors.Default
        MsgBox(MessaggioErrore, MsgBoxStyle.Critical)

    End Sub

End Class
