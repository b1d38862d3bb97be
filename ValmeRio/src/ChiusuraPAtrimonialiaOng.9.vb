' Partial form for closing a project's balances. Double-clicking a grid row flips the row's
' "spunta" flag in the NomeTabellaCPO table with an SQL update, then calls RidimensionaCPO. It
' then re-reads the table through the rrcd1 recordset on the shared connection cn. The sums of
' Eurodepositi and europrelievi over flagged rows fill the debit, credit and difference boxes, and
' the sums over every row fill BalanceCPO. A separate routine sets button and label captions from
' Id_LinguaClient and falls back to Italian for any unmatched code.
Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label

    ''' <summary>
    ''' Sequence: guard checks, toggle the flag for the row's idtransazione, refresh, then recompute
    ''' both sets of totals from the database rather than from the grid.
    ''' </summary>
    Private Sub DataGridCPO_DoubleClick(eventSender As Object, eventArgs As System.EventArgs) Handles DataGridCPO.DoubleClick

        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub

        ' The first visible row and the current row index are stored in form-level fields before
        ' the table is rewritten and reloaded.
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index


        ' Without a selected project the handler sets Errore, shows S_SelProj and stops before
        ' anything is written.
        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If


        ' The row is addressed through C_rig, not through CurrentRow; its idtransazione value is
        ' concatenated straight into the update statement.
        N_rigaCPO = DataGridCPO.Rows(C_rig).Cells("idtransazione").Value

        ' When IsNt holds for the Spunta cell the row is set to 1, otherwise to 0, so each
        ' double-click alternates the flag.
        If IsNt(DataGridCPO.Rows(C_rig).Cells("Spunta").Value) Then
            'non spuntata --- spunto
            sql = "update " & NomeTabellaCPO & " set spunta = 1 where idtransazione = " & N_rigaCPO

            EseguiSqlComm(sql)

            RidimensionaCPO()
        Else
            'spuntata----- tolgo la spunta
            sql = "update " & NomeTabellaCPO & " set spunta = 0 where idtransazione = " & N_rigaCPO
            EseguiSqlComm(sql)
            RidimensionaCPO()
        End If

        ' All four boxes are reset to 0.00 first. They therefore show zero when a sum comes back
        ' null, for example when no row is flagged and SUM over no rows yields NULL.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)

        BalanceCPO.Text = FormatNumber(0, 2)

        Dim rscpo As ADODB.Recordset = rrcd1

        ' "not spunta = 0" treats any non-zero flag value as checked, not only 1.
        rscpo.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere" &
                   " from " & NomeTabellaCPO &
                   " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rscpo.EOF Then
            If Not IsNt(rscpo.Fields("dare").Value) Then
                TDareCPO.Text = FormatNumber(rscpo.Fields("dare").Value, 2)
            End If

            If Not IsNt(rscpo.Fields("avere").Value) Then
                TAvereCPO.Text = FormatNumber(rscpo.Fields("avere").Value, 2)
            End If

            ' Adding 0 makes VB convert the formatted texts back to numbers. A debit of 1,500.00
            ' and a credit of 400.00 give a difference of 1,100.00. A null sum leaves its box at
            ' 0.00, so it counts as zero here.
            SaldoCPO.Text = FormatNumber((TDareCPO.Text + 0) - (TAvereCPO.Text + 0), 2)

        End If
        rscpo.Close()
        rscpo = Nothing
        '-----------------------------------------------------------------------------
        'aggiorno balance progetto
        Dim rscpo1 As ADODB.Recordset = rrcd1

        ' Same sums as above but over the whole table, ignoring the flag, to give the project's
        ' overall balance.
        rscpo1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere" &
                   " from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rscpo1.EOF Then
            If Not IsNt(rscpo1.Fields("dare").Value) Then
                BalanceCPO.Text = FormatNumber(rscpo1.Fields("dare").Value, 2)
            End If

            If Not IsNt(rscpo1.Fields("avere").Value) Then
                ' The balance is debit minus credit. If the debit sum is null, BalanceCPO is still
                ' 0.00, so a credit of 250 gives -250.00.
                BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - rscpo1.Fields("avere").Value, 2)
            End If

        End If
        rscpo1.Close()
        rscpo1 = Nothing

    End Sub

    ''' <summary>
    ''' Sets the visible captions for the client language. On Error Resume Next makes a failing
    ''' assignment skip to the next line instead of aborting the rest.
    ''' </summary>
    Private Sub TraduciFormChiusuraPAtrimonialiaOng()
        On Error Resume Next
        ' The recognised codes are EN, ES, PO and FR. Any other value, including an empty one,
        ' gets the Italian captions in Case Else.
        Select Case Id_LinguaClient
            Case "EN" 'inglese
                ButCPO3.Text = "Closing Funds Transf."
                ButCPO4.Text = "Closing Temp account"
                ButCPO9.Text = "Closing Pay/Receivebles to NGO"
                DescrizioneCPO.Text = "Closing Project"
                Label1.Text = "Record Date"
                Label10.Text = "Project"
                Label11.Text = "Use P and L C/Account"
                Label12.Text = "Amount"
                Label2.Text = "Description"
                Label21.Text = "Divert Balances to HQ"
                Label3.Text = "Total Credit"
                Label4.Text = "Total debit"
                Label5.Text = "Difference"
                Label6.Text = "Summary"
                Label7.Text = "Date"
                Label8.Text = "Branch"
                Label9.Text = "Last Rcd. Number"


            ' Captions here are spelled exactly as the ES branch assigns them, including text that
            ' matches the PO branch.
            Case "ES" 'spagnolo
                ButCPO3.Text = "Cierre Transferencia"
                ButCPO4.Text = "Cuenta Temperatura de cierre"
                ButCPO9.Text = "Fechando Pagamentos/Recebimentos v ONG"
                DescrizioneCPO.Text = "Fechando Projeto"
                Label1.Text = "Fecha de Registro"
                Label10.Text = "Proyecto"
                Label11.Text = "Utilice C/transitoria Económico"
                Label12.Text = "Importe"
                Label2.Text = "Descripción"
                Label21.Text = "Cierre de cuentas del Balance General"
                Label3.Text = "Haber totales"
                Label4.Text = "Total débito"
                Label5.Text = "Diferencia"
                Label6.Text = "Balance"
                Label7.Text = "Fecha"
                Label8.Text = "Rama"
                Label9.Text = "Último Número de inscripción. Inserted"

            Case "PO" 'portoghese
                ButCPO3.Text = "Fechando Transferências"
                ButCPO4.Text = "Fechando C.Appoggio"
                ButCPO9.Text = "Pago de cierre/Cuentas por cobrar contra ONG"
                DescrizioneCPO.Text = "Cierre de Proyecto"
                Label1.Text = "Data de Entrada"
                Label10.Text = "Projeto"
                Label11.Text = "Use C/transitória Economic"
                Label12.Text = "Valor"
                Label2.Text = "Descrição"
                Label21.Text = "Fechando contas de ativos ONGs"
                Label3.Text = "Have total"
                Label4.Text = "Total débito"
                Label5.Text = "Diferença"
                Label6.Text = "Balanço"
                Label7.Text = "Data"
                Label8.Text = "Filial"
                Label9.Text = "Último Número Reg. Inserida"

            Case "FR" 'francese
                ButCPO3.Text = "Fermeture des fonds"
                ButCPO4.Text = "Clôture C.Appoggio"
                ButCPO9.Text = "Clôture des paies/créances contre ONG"
                DescrizioneCPO.Text = "Clôture de Projet"
                Label1.Text = "Date d'inscription"
                Label10.Text = "Projet"
                Label11.Text = "Utilisez C/transitoire économique"
                Label12.Text = "Montant"
                Label2.Text = "Description"
                Label21.Text = "La Clôture des comptes des ONG"
                Label3.Text = "Avoir total"
                Label4.Text = "Total débit"
                Label5.Text = "Différence"
                Label6.Text = "Bilan"
                Label7.Text = "Date"
                Label8.Text = "Branche"
                Label9.Text = "Dernière Nombre Reg. Inséré"

            ' Italian default; note that here Label3 reads total credit and Label4 total debit,
            ' the same order as the other branches.
            Case Else
                'IT
                ButCPO3.Text = "Chiusura Fondi Valuta"
                ButCPO4.Text = "Chiusura C.Appoggio"
                ButCPO9.Text = "Chiusura  Crediti / Debiti vs. ONG"
                DescrizioneCPO.Text = "Chiusura Progetto"
                Label1.Text = "Data Registrazione"
                Label10.Text = "Progetto"
                Label11.Text = "Usa C/transitorio Economico"
                Label12.Text = "Importo"
                Label2.Text = "Descrizione"
                Label21.Text = "Chiusura Conti Patrimoniali a ONG"
                Label3.Text = "Totale Avere"
                Label4.Text = "Totale Dare"
                Label5.Text = "Differenza"
                Label6.Text = "Bilancio"
                Label7.Text = "Data"
                Label8.Text = "Sede"
                Label9.Text = "Ultimo Numero Reg. inserito"

        End Select
    End Sub

End Class
