' Works on a per-workstation temporary table named TempLggBusta plus NomePc, which holds the lines
' of the payslip being entered. Line kinds are told apart by Ordine (1, 2, 8 and 10). The handlers
' reload the lines when the employee list changes mode, assign accounts to each line kind, save an
' edited description on Enter, and open other forms. The helper routines recompute share, quantity
' and price and copy each line's project from Conti. Every statement is built in the shared sql
' field and run on cn, and the error handlers pass the last statement to SalvaInTxtComando before
' resuming at the next line.
Partial Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed sequence of UPDATEs whose order matters, because Prezzo is divided by the
    ''' Quantita set just before it. On error, the failing statement is saved and execution resumes,
    ''' so one failed update does not stop the rest.
    ''' </summary>
    Private Sub BPNCalcolaPrezzo()
        On Error GoTo ConclusioneCaricaTR
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        ' Each Ordine 1 row's PercOneri is its net (deposits minus withdrawals) over the net of
        ' all Ordine 1 rows. For example, nets of 300 and 100 give 0.75 and 0.25.
        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1  )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        ' When the Ordine 1 total is zero, no row is updated, so the division by zero is never
        ' reached and PercOneri keeps its old value.
        sql = sql & vbCrLf & "AND NOT  (SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"
        cn.Execute(sql)
        sql = sql & vbCrLf & ", Acconti Decimal(18,2)  Null "
        sql = sql & vbCrLf & ", Pagamento Decimal(18,2)  Null "


        sql = sql & vbCrLf & ", Acconti "
        sql = sql & vbCrLf & ", Pagamento  "
        ' Acconti and Pagamento are set from NULL to 0 so that every row holds a number in both
        ' columns.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Acconti =0"
        sql = sql & vbCrLf & "Where Acconti IS NULL "
        cn.Execute(sql)


        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Pagamento =0"
        sql = sql & vbCrLf & "Where Pagamento IS NULL"
        cn.Execute(sql)

        ' Rows of Ordine 1, 2 and 10 with a zero quantity get 1, so they can carry a price.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Quantita =1"
        sql = sql & vbCrLf & "Where ( Ordine Between 1 and 2 OR Ordine =10) and Quantita =0"
        cn.Execute(sql)



        ' Every other line kind is forced to quantity 0, so it gets price 0 two steps later.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Quantita =0"
        sql = sql & vbCrLf & "Where NOT Ordine Between 1 and 2 and NOT Ordine =10"
        cn.Execute(sql)

        ' Uses the sum of deposits and withdrawals, not the difference. For example, 500 and 0
        ' with quantity 1 give a price of 500.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Prezzo = (ImportoDepositi+ImportoPrelievi)/Quantita"
        sql = sql & vbCrLf & "Where NOT Quantita =0"
        cn.Execute(sql)


        ' Covers the rows skipped above, including NULL quantities, so that every row ends with a
        ' price.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Prezzo = 0"
        sql = sql & vbCrLf & "Where  Quantita =0 or Quantita IS NULL"
        cn.Execute(sql)

        ' Runs after pricing, so the price is kept while Quantita drops to 0 for rows whose
        ' account is missing from Conti or is not in mastro 4.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET Quantita = 0"
        sql = sql & vbCrLf & "WHERE "
        sql = sql & vbCrLf & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & NomePc & ".IdConto and IdMastro =4)"
        cn.Execute(sql)
        Exit Sub
ConclusioneCaricaTR:
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies each line's project from its account in Conti. A line whose IdConto matches no Conti
    ''' row gets NULL from the subquery.
    ''' </summary>
    Private Sub BPNControllaProgetto()
        On Error GoTo ConclusioneCaricaTR

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Lines whose project is above 10000001 but is not the current C_ProgettoRendiconto lose
        ' their account.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE  IdProgetto > 10000001 AND Not IdProgetto =" & C_ProgettoRendiconto
        cn.Execute(sql)


        ' Any line left with account 0, including one that already had it, gets project 0.
        ' F_CheckProgetto then looks for exactly that value.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = 0"
        sql = sql & vbCrLf & " WHERE IdConto =0"
        cn.Execute(sql)
        Exit Sub
ConclusioneCaricaTR:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Unless CheckFC is checked, focus jumps to Button2, so the box cannot be edited. Otherwise
    ''' the whole text is selected so that typing replaces it.
    ''' </summary>
    Private Sub Descrizione_Enter(sender As Object, e As EventArgs) Handles Descrizione.Enter
        If CheckFC.CheckState <> CheckState.Checked Then Button2.Focus() : Exit Sub
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        LoadForm("StrutturaBustaPaga", True)
        Hide()
    End Sub

    ''' <summary>
    ''' Refills the employee combo with contacts of type 7 when checked, or of types 4, 5, 19 and 20
    ''' otherwise, each labelled with company name plus badge. C_Stato comes from the competence
    ''' site when checked, or is 1 otherwise.
    ''' </summary>
    Private Sub CheckLoco_Click(sender As Object, e As EventArgs) Handles CheckLoco.Click
        Dim Idstatofase As Double
        ' Any failing step is skipped silently, and the handler carries on with the next
        ' statement.
        On Error Resume Next
        sql = "SELECT  "
        sql = sql & vbCrLf & "IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & "From "
        sql = sql & vbCrLf & "contatti "
        sql = sql & vbCrLf & "WHERE "
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "IdTipoAnagrafica = 7"

        Else
            sql = sql & vbCrLf & "IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
        End If

        sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"
        CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
        BPNDipendente.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        If CheckLoco.Checked = True Then
            C_Stato = F_StatoSede(C_SedeCompetenza)
        Else
            C_Stato = 1
        End If

        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        With rrcd1
            ' Reads IdStato from the first row only. If the table is empty, Idstatofase stays 0
            ' and neither rebuild branch below runs.
            sql = "select IdStato from TempLggBusta" & NomePc
            .Open(sql, cn, 1, 2)
            If rrcd1.EOF = False Then
                Idstatofase = .Fields("idstato").Value
            End If
            .Close()
        End With

        ' The lines are rebuilt only when the mode and the stored state disagree: checked with
        ' lines at state 1, or unchecked with lines above 1. A rebuild deletes every row except
        ' IdTipoR 99, reloads debit and payslip, stamps the new state, and skips the account
        ' assignment below.
        If CheckLoco.Checked = True Then
            If Idstatofase = 1 Then
                sql = "DELETE from TempLggBusta" & NomePc & " Where NOT IdTipoR  = 99"


                cn.Execute(sql)
                C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)
                CaricaDebito()
                CaricaBusta()
                sql = "UPDATE TempLggBusta" & NomePc
                sql = sql & vbCrLf & " SET IdStato=" & C_Stato
                cn.Execute(sql)
                BPNRidimensiona()
                Exit Sub
            End If
        ElseIf Idstatofase > 1 Then
            sql = "DELETE from TempLggBusta" & NomePc & " Where NOT IdTipoR  = 99"


            cn.Execute(sql)
            C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)
            CaricaDebito()
            CaricaBusta()
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & " SET IdStato=" & C_Stato
            cn.Execute(sql)
            BPNRidimensiona()
            Exit Sub
        End If


        'con conto x competenza ente
        If F_NBlines() = 1 And IsNt(C_Conto) = False And C_ProgettoRendiconto = 10000001 Then

            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
            cn.Execute(sql)

            'mette debito giusto su busta
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2"
            ' The Ordine 2 and Ordine 10 updates apply only while the highest project among Ordine
            ' 1 rows is exactly 10000001.
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)

            'conto rotondamento
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
            sql = sql & vbCrLf & "Where Ordine = 10"
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)

            'In qualsiasi caso rendi tutte le altre righe = al primo conto
        ElseIf F_NBlines() = 1 And IsNt(C_Conto) = False And C_ProgettoRendiconto > 10000001 And CheckFC.CheckState <> CheckState.Checked Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
            cn.Execute(sql)
            'In qualsiasi caso rendi tutte le altre righe = al primo conto
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto = " & C_Conto & ")"
            cn.Execute(sql)
        ElseIf F_NBlines() = 1 And IsNt(C_ContoPr) = False And C_ProgettoRendiconto > 10000001 And CheckFC.CheckState <> CheckState.Checked Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
            cn.Execute(sql)
            'In qualsiasi caso rendi tutte le altre righe = al primo conto
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto =TempLggBusta" & NomePc & ".IdConto )"
            cn.Execute(sql)

        End If
        BPNDipendente.Focus()
    End Sub

    ''' <summary>
    ''' Returns at once unless both the transaction and the site of the split are set. Opening
    ''' m_Ripartisci needs a Yes to the question first.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If IsNt(N_transizioneRipartita) Or IsNt(Sede_PassaggioRipartita) Then Exit Sub
        Errore = False

        If IsNt(N_transizioneRipartita) = False Then
            If MsgBox(S_AskDistr(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                LoadForm("m_Ripartisci", True)
            Else
                Exit Sub
            End If
        Else
            LoadForm("m_Ripartisci", True)
        End If

        ' Errore is cleared before LoadForm, so this form hides only if Errore is still False when
        ' LoadForm returns. It is cleared again afterwards for the next use.
        If Errore = False Then
            Me.Hide()

        End If
        Errore = False
    End Sub

    ''' <summary>
    ''' Checking selects BPNOption12 and unchecking selects BPNOption10. The item combo is reloaded
    ''' in both cases.
    ''' </summary>
    Private Sub CheckFC_CheckedChanged(sender As Object, e As EventArgs) Handles CheckFC.CheckedChanged
        If CheckFC.CheckState = CheckState.Checked Then
            BPNOption12.Checked = True
            BPNCaricaDcBitem()
        Else
            BPNOption10.Checked = True
            BPNCaricaDcBitem()
        End If

    End Sub

    Private Sub Descrizione_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim EventoAscii As Short = Asc(e.KeyChar)
        ' Only Enter (ASCII 13) commits the entry. Text beginning with "Emol" is refused and focus
        ' stays on the box.
        If EventoAscii = 13 Then
            If Descrizione.Text Like "Emol*" Then MsgBox("Emol non è ammesso") : Descrizione.Focus() : Exit Sub
            ' With a row selected, its account and description are saved, the latter passed
            ' through Apostrofo and trimmed. The lines and projects are then refreshed, and the
            ' row, account and inputs are cleared for the next entry.
            If IsNt(C_riga) = False Then
                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET IdConto = " & C_Conto
                sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                cn.Execute(sql)

                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET Description = '" & Trim(Apostrofo(Descrizione.Text)) & "'"
                sql = sql & vbCrLf & " Where IdTransazione =" & C_riga
                cn.Execute(sql)
                AggiornaBLines()
                BPNAggiornariga()
                BPNControllaProgetto()
                C_riga = 0
                C_Conto = 0
                BPNDCBItem.Text = ""
                Descrizione.Text = ""
                BPNRidimensiona()
            Else
                ' With no row selected, Enter moves focus to Button2 only if an account has been
                ' chosen.
                If IsNt(C_Conto) = False Then
                    Button2.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when, after BPNControllaProgetto, no row has IdProgetto = 0. Rows left
    ''' with a NULL project do not match that test. Otherwise it calls AggiornaBLinesONG and
    ''' BPNRidimensiona and returns False.
    ''' </summary>
    Private Function F_CheckProgetto() As Boolean
        F_CheckProgetto = False
        BPNControllaProgetto()

        ' The handler is set after BPNControllaProgetto, which has its own, so it covers only the
        ' query below.
        On Error GoTo ConclusioneF_CheckMenoQuattr
        With rrcd0
            sql = "Select * from  TempLggBusta" & NomePc & " Where IdProgetto = 0"
            .Open(sql, cn, 1, 2)
            If Not .EOF Then
                .Close()
                AggiornaBLinesONG()
                BPNRidimensiona()
                Exit Function
            End If
            .Close()
        End With
        F_CheckProgetto = True
        Exit Function

ConclusioneF_CheckMenoQuattr:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Function

End Class
