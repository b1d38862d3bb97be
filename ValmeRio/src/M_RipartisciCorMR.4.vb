' Manages a form that splits one accounting transaction across others, using a work table named
' TempLggMR followed by NomePc so that each workstation has its own copy. Command3 removes the
' selected split line from the work table and from partitadoppia. It then recomputes the origin
' totals, rebalances the reversal row and refreshes each row's percentage share before
' Calcola_balance updates the Dare, avere and saldoeuro boxes. Command2 commits through Aggiorna
' only when saldoeuro reads zero. Command1 empties the work table, prunes orphaned split links and
' closes the form.
Option Strict Off
Option Explicit On

Partial Friend Class M_RipartisciCorMR
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Holds the reversal percentage, which Command2 rejects when it is not numeric or is above
	''' 100.
	''' </summary>
	Public WithEvents PropStorno As System.Windows.Forms.TextBox

	''' <summary>
	''' Holds the last difference between summed deposits and summed withdrawals, which
	''' Calcola_balance writes into saldoeuro.
	''' </summary>
	Dim Totale As Double
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Clears this workstation's work table before the split links are pruned.
        EseguiSqlComm("delete  from TempLggMR" & NomePc)
        ' Removes split links whose origin transaction no longer exists in partitadoppia for the
        ' same sede.
        sql = "delete from partitadoppiaripartizioni where not exists( select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = partitadoppiaripartizioni.NumeroTransazioneOrigine"
        sql = sql & vbCrLf & " and P.idsede = partitadoppiaripartizioni.idsedeorigine)"
        EseguiSqlComm(sql)
        ' Runs the same pruning against the link's own transaction, so a link survives only if
        ' both of its sides still exist.
        sql = "delete from partitadoppiaripartizioni where not exists( select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = partitadoppiaripartizioni.NumeroTransazione"
        sql = sql & vbCrLf & " and P.idsede = partitadoppiaripartizioni.idsede)"
        EseguiSqlComm(sql)
        Close_rrcd()
        Me.Close()
    End Sub


    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' With errors suppressed, a non-numeric entry leaves PerctoCampo at zero instead of
        ' raising, so the IsNumeric test below is what rejects it.
        On Error Resume Next
        Dim PerctoCampo As Decimal
        PerctoCampo = CDec(PropStorno.Text)
        If Not IsNumeric(PropStorno.Text) OrElse PerctoCampo > 100 Then
            MsgBox(S_WarnNonConsentito)
            Exit Sub
        End If


        If IsNt(Dare.Text) And IsNt(avere.Text) Then Exit Sub
        ' Only an exact zero balance lets the split be saved. For example, deposits of 500 against
        ' withdrawals of 500 pass, while 500 against 450 shows the warning and returns to data
        ' entry.
        If IsNumeric(saldoeuro.Text) AndAlso CDbl(saldoeuro.Text) = 0 Then

        Else

            MsgBox(S_WrongBalance)
            Data.Focus()
            Prepara_inserimento()
            Exit Sub
        End If

        Ridimensiona()
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Aggiorna()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
    End Sub

    Private Sub Command3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Command3.Click
        ' Deletes the selected split line, so nothing happens on an empty grid.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        ' Records the scroll position and the current row, presumably so that Ridimensiona can
        ' restore them after the grid reloads.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Lines dated before the fiscal year start cannot be removed.
        If CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) < F_DataEsercizio() Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If

        ' Registrations that F_RegDef reports for this number and sede are also refused, with the
        ' same message.
        If F_RegDef(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
            MsgBox(S_WrongDate)
            Exit Sub

        End If
        Dim idTransazione As Double
        Dim NumeroTransazione As Double


        idTransazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDTransazione").Value
        NumeroTransazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        ' The reversal row, the transaction being split and rows without an ID are never deleted,
        ' because the rebalancing below depends on them.
        If N_transizioneStorno = NumeroTransazione Or NumeroTransazione = N_transizioneRipartita Or IsNt(idTransazione) Then

            Exit Sub
        End If
        If N_transizioneStorno = NumeroTransazione Then
        Else


            sql = "DELETE"
            sql = sql & vbCrLf & "FROM TempLggMR" & NomePc
            sql = sql & vbCrLf & "WHERE "
            sql = sql & vbCrLf & "(IDTransazione =" & idTransazione & ")"
            ' The row is removed from the work table before its postings are deleted from
            ' partitadoppia.
            cn.Execute(sql)
            sql = "DELETE"
            sql = sql & vbCrLf & " FROM " & "Partitadoppia"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " NumeroTransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            sql = sql & vbCrLf & " AND idSede=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            cn.Execute(sql)

            ' Every work row gets the net amount of the split transaction on accounts whose
            ' IdMastro is 1 or 4. The next statement repeats this for the euro columns.
            sql = "UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET  ImportoOrigine = (SELECT SUM(ImportoDepositi-ImportoPrelievi) "
            sql = sql & vbCrLf & " FROM  PARTITADOPPIA P"
            sql = sql & vbCrLf & " INNER JOIN Conti C on C.idconto=P.idconto"
            sql = sql & vbCrLf & " WHERE (C.IdMastro = 4 OR C.IDMastro=1)"
            sql = sql & vbCrLf & " AND NumeroTransazione = " & N_transizioneRipartita
            sql = sql & vbCrLf & " AND P.IdSede = " & Sede_PassaggioRipartita & ")"
            cn.Execute(sql)
            sql = "UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " Set  EuroOrigine = (Select SUM(EuroDepositi-EuroPrelievi) "
            sql = sql & vbCrLf & " FROM  PARTITADOPPIA P"
            sql = sql & vbCrLf & " INNER JOIN Conti C On C.idconto=P.idconto"
            sql = sql & vbCrLf & " WHERE (C.IdMastro = 4 Or C.IDMastro=1)"
            sql = sql & vbCrLf & " And NumeroTransazione = " & N_transizioneRipartita
            sql = sql & vbCrLf & " And P.IdSede = " & Sede_PassaggioRipartita & ")"
            cn.Execute(sql)

            ' The reversal row's deposits become the total withdrawals of all other rows, and the
            ' following statements mirror this for the other columns. For example, other rows
            ' withdrawing 300 give the reversal row 300 in deposits.
            sql = " UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET EuroDepositi = "
            sql = sql & vbCrLf & " (SELECT Sum(EuroPrelievi) FROM TempLggMR" & NomePc & " TT "
            sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
            sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"

            cn.Execute(sql)

            sql = " UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET EuroPrelievi  = "
            sql = sql & vbCrLf & " (SELECT Sum(EuroDepositi) FROM TempLggMR" & NomePc & " TT "
            sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
            sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
            cn.Execute(sql)

            sql = "  UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET ImportoDepositi = "
            sql = sql & vbCrLf & " (SELECT Sum(ImportoPrelievi) FROM TempLggMR" & NomePc & " TT "
            sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
            sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
            cn.Execute(sql)

            sql = "  UPDATE TempLggMR" & NomePc
            sql = sql & vbCrLf & " SET ImportoPrelievi  = "
            sql = sql & vbCrLf & " (SELECT Sum(ImportoDepositi) FROM TempLggMR" & NomePc & " TT "
            sql = sql & vbCrLf & " WHERE NOT NumeroTransazione= NumeroTransazioneStorno) "
            sql = sql & vbCrLf & " WHERE NumeroTransazione=NumeroTransazioneStorno"
            cn.Execute(sql)
            ' When C_Valuta is 1001 the shares use the euro columns, and otherwise they use the
            ' amount columns.
            If C_Valuta = 1001 Then
                sql = "UPDATE TempLggMR" & NomePc
                ' QuotaPR is the net as a percentage of the origin, rounded to 10 decimals. For
                ' example, 250 against an origin of 1000 gives 25, and NULLIF leaves it NULL when
                ' the origin is zero instead of dividing by zero.
                sql = sql & vbCrLf & " SET  QuotaPR = Round((EuroDepositi-EuroPrelievi)/NULLIF(EuroOrigine,0)*100,10) "
                cn.Execute(sql)
            Else
                sql = "UPDATE TempLggMR" & NomePc
                sql = sql & vbCrLf & " SET  QuotaPR = Round((importoDepositi-ImportoPrelievi)/NULLIF(ImportoOrigine,0)*100,10) "
                cn.Execute(sql)

            End If
            ' The totals are recalculated before the inputs are reset for the next entry.
            Calcola_balance()
            Azzera()
            Prepara_inserimento()
            On Error Resume Next
            Ridimensiona()

        End If


    End Sub
    ''' <summary>
    ''' Clears the entry fields and account selections, then restores the sede, administrative sede
    ''' and project combos to their defaults by name lookup.
    ''' </summary>
    Private Sub Azzera()

        DcBItem.Text = ""
        C_Conto = 0
        C_Contatto = 0
        C_Donor = 0

        Importo.Text = 0
        Perc.Text = ""
        Text1.Text = ""

        DataCombo2.Text = ""
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
    End Sub
    ''' <summary>
    ''' Recomputes the displayed totals from the work table and caps the origin amount at
    ''' ImportoDaRipartire.
    ''' </summary>
    Private Sub Calcola_balance()
        Dim Avendo As Double
        Dim Dando As Double

        avere.Text = FormatNumber(0, 2)
        Dare.Text = FormatNumber(0, 2)
        SedeDare = CDbl(DareOrigine) + 0
        SedeAvere = CDbl(AvereOrigine) + 0
        ' A negative amount to split is flipped positive only for the comparison with SedeDare and
        ' then restored. For example, -200 is checked as 200.
        If ImportoDaRipartire < 0 Then
            ImportoDaRipartire *= -1
            If CDbl(SedeDare) > ImportoDaRipartire Then
                MsgBox(S_WrongAmount)
                DareOrigine = FormatNumber(ImportoDaRipartire, 2)

            End If
            ImportoDaRipartire *= -1
        Else

            If CDbl(SedeAvere) > ImportoDaRipartire Then
                MsgBox(S_WrongAmount)
                AvereOrigine = FormatNumber(ImportoDaRipartire, 2)
            End If
        End If
        ' Keeps at most one of DareOrigine and AvereOrigine nonzero, with Dare taking priority.
        If Not IsNt(DareOrigine) Then
            AvereOrigine = FormatNumber(0, 2)
        End If
        If Not IsNt(AvereOrigine) Then
            DareOrigine = FormatNumber(0, 2)
        End If
        Dim rs As New ADODB.Recordset
        If Not IsNt(DareOrigine) Then
            avere.Text = FormatNumber(DareOrigine, 2)
        End If
        If Not IsNt(AvereOrigine) Then
            avere.Text = FormatNumber(AvereOrigine, 2)
        End If
        ' The choice of columns follows the same C_Valuta rule as Command3, but both branches
        ' return the same aliases, so the reads below are the same either way.
        If C_Valuta = 1001 Then

            rs.Open("SELECT Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM TempLggMR" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else
            rs.Open("SELECT Sum(importoDepositi) AS SommaDieuroDepositi, Sum(importoPrelievi) AS SommaDieuroPrelievi FROM TempLggMR" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        End If

        Dare.Text = "0,00"
        avere.Text = "0,00"
        ' Dare shows the summed deposits and avere the summed withdrawals. Both stay at zero when
        ' the table is empty and the sums come back null.
        If Not IsNt(rs.Fields(0).Value) Then
            Dando = CDbl(rs.Fields(0).Value)
            Dare.Text = FormatNumber(Dando, 2)
        End If
        If Not IsNt(rs.Fields(0).Value) Then
            Avendo = CDbl(rs.Fields(1).Value)
            avere.Text = FormatNumber(Avendo, 2)
        End If
        ' From here on, any error is shown in a message box and execution continues with the next
        ' statement.
        On Error GoTo Gestione
        rs.Close()
        Dando = CDbl(Dare.Text) + 0
        Avendo = CDbl(avere.Text) + 0
        ' This difference is what Command2 requires to be zero before it saves.
        Totale = CDbl(Dando - Avendo)
        saldoeuro.Text = FormatNumber(Totale, 2)
        VisualizzaProporzione()
        Exit Sub
Gestione:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
