' Builds a payroll slip in a per-machine temporary table whose name is TempLggBusta followed by
' ApriDbSede.NomePc, and lets the user add or amend its lines. Button1_Click checks the header
' selections, then LoadBustaRigheSpeciali copies the Ordine=9 rows of the chosen transaction and
' branch from BUSTEPaga2024 into that table. Button1_Click then writes the state, transaction
' number and Quantita onto those rows. Button2_Click and the Enter key in Descrizione work on
' single lines using the shared C_Conto, C_riga, C_Creditore and C_Stato values, while
' VisualizzaTesta reads the header back from the temp table. The Ripartisci flag, set at the end
' of Button1_Click, makes Button2_Click stop at its first check.
Partial Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the rows with Ordine=9 for transaction N_transizione and branch Sede_Passaggio from
    ''' BUSTEPaga2024 into this machine's temp table in a single INSERT ... SELECT, then calls
    ''' BPNCalcolaPrezzo. Under On Error Resume Next a failure while building or running the
    ''' statement is skipped without any message, and BPNCalcolaPrezzo still runs.
    ''' </summary>
    Private Sub LoadBustaRigheSpeciali()
        On Error Resume Next

        ' The target table name is built by plain concatenation, so a NomePc of "PC01" gives
        ' TempLggBustaPC01 with no separator.
        VariabiliComuni.sql = "INSERT INTO TempLggBusta" & ApriDbSede.NomePc & " ("
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Ordine"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdSede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataReport"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataFattura"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDConto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDContoCp"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProgetto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDContatto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdValuta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProgettoRendiconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdSedeCompetenza"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idSedeAmm"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idPagamento"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Description"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", ImportoDepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", ImportoPrelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", EuroDepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", EuroPrelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Dare"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Avere"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", TassoCambio"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Spunta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Correzione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Definito"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", QuotaOng"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Quantita"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProg"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdTipoR"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdStato"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Acconti  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Pagamento  "
        ' The SELECT list below must keep the same order as this column list, because INSERT ...
        ' SELECT pairs columns by position, not by name.
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " )"


        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " SELECT"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " NumeroTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Ordine"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdSede"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataReport"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", DataFattura"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDConto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDContoCp"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProgetto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IDContatto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdValuta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProgettoRendiconto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idGruppo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdSedeCompetenza"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idSedeAmm"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", idPagamento"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Description"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", ImportoDepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", ImportoPrelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", EuroDepositi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", EuroPrelievi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Dare"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Avere"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", TassoCambio"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Spunta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Correzione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Definito"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", QuotaOng"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Quantita"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdProg"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdTipoR"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", IdStato"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Acconti  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & ", Pagamento  "

        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " FROM BUSTEPaga2024"
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & "WHERE"
        ' N_transizione and Sede_Passaggio are joined in unquoted, so they must hold numeric
        ' values; an empty value leaves "NumeroTransazione =" and the statement fails, and On
        ' Error Resume Next hides that failure.
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " NumeroTransazione =" & N_transizione
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " AND IdSede=" & Sede_Passaggio
        'Solo stipe
        VariabiliComuni.sql = VariabiliComuni.sql & vbNewLine & " AND Ordine=9"

        cn.Execute(sql)

        BPNCalcolaPrezzo()

    End Sub

    ''' <summary>
    ''' Description can only be edited when CheckFC is checked; otherwise entering the box moves
    ''' focus straight to Button2. When it is editable, the whole text is selected so that typing
    ''' replaces it.
    ''' </summary>
    Private Sub Descrizione_Enter(sender As Object, e As EventArgs) Handles Descrizione.Enter
        If CheckFC.CheckState <> CheckState.Checked Then
            Button2.Focus()
            Exit Sub
        End If

        With Descrizione
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Only Enter (character code 13) is handled; every other key passes through to the TextBox
    ''' unchanged.
    ''' </summary>
    Private Sub Descrizione_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Descrizione.KeyPress

        Dim K As Short = Asc(e.KeyChar)

        If K = 13 Then
            ' Like "Emol*" rejects any text that begins with Emol, for example "Emolumenti";
            ' whether letter case matters depends on the Option Compare setting.
            If Descrizione.Text Like "Emol*" Then
                MsgBox("Emol non è ammesso")
                Descrizione.Focus()
                Exit Sub
            End If
            ' When IsNt(C_riga) is false, an existing temp row is being edited, and its account
            ' and description are rewritten in place, keyed on IdTransazione. When it is true and
            ' an account is chosen, focus moves to Button2 so that the line is added there
            ' instead.
            If IsNt(C_riga) Then
            Else
                sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc & " "
                sql = sql & vbNewLine & " SET IdConto = " & C_Conto
                sql = sql & vbNewLine & " Where IdTransazione =" & C_riga

                cn.Execute(sql)

                sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc & " "
                ' Apostrofo is applied before the text goes inside the single-quoted SQL literal,
                ' and Trim drops surrounding spaces.
                sql = sql & vbNewLine & " SET Description = '" & Trim(Apostrofo(Descrizione.Text)) & "'"
                sql = sql & vbNewLine & " Where IdTransazione =" & C_riga

                cn.Execute(sql)

                ' After the two updates the lines are refreshed, and C_riga and C_Conto are reset
                ' to 0, so the next Enter no longer targets this row.
                AggiornaBLines()
                BPNAggiornariga()
                BPNControllaProgetto()
                C_riga = 0
                C_Conto = 0
                BPNDCBItem.Text = ""
                Descrizione.Text = ""

                BPNRidimensiona()
                Exit Sub
            End If

            If IsNt(C_Conto) Then

            Else
                Button2.Focus()
                Exit Sub
            End If


        End If


    End Sub

    ''' <summary>
    ''' Adds a line after a chain of checks; each failed check shows a message, moves focus to the
    ''' missing field where it names one, and stops. While Ripartisci is True, which Button1_Click
    ''' sets at its end, this handler only shows the S_InfoRcdDiverted message.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Select Case Ripartisci
            Case True
                MsgBox(S_InfoRcdDiverted())
                Exit Sub
        End Select

        If IsNt(C_Conto) Then
            MsgBox(S_MancaConto())
            Exit Sub
        End If

        If IsNt(C_Stato) Then
            MsgBox(S_MancaCampoObbl())
            DcStati.Focus()
            Exit Sub
        End If

        ' The description, creditor and Emol checks apply only when CheckFC is checked. VB's And
        ' does not short-circuit, so F_UsaContatto(C_Conto) in the next check is called even when
        ' CheckFC is unchecked.
        If CheckFC.CheckState = CheckState.Checked And IsNt(Descrizione.Text) Then
            MsgBox(S_MancaCampoObbl())
            Descrizione.Focus()
            Exit Sub
        End If

        If CheckFC.CheckState = CheckState.Checked And F_UsaContatto(C_Conto) And IsNt(C_Creditore) Then
            MsgBox(S_MancaDebitor())
            DcCreditore.Focus()
            Exit Sub
        End If

        If CheckFC.CheckState = CheckState.Checked And Descrizione.Text Like "Emol*" Then
            MsgBox("Emol non è ammesso")
            Descrizione.Focus()
            Exit Sub
        End If


        ' CaricaOneri, AggiornaBLines and BPNRidimensiona run in this order only after every check
        ' passes. The entry fields, C_Creditore and C_Conto are then cleared for the next line,
        ' while C_Stato is kept.
        CaricaOneri()
        AggiornaBLines()
        BPNRidimensiona()

        Descrizione.Text = ""
        DcCreditore.Text = ""
        BPNDCBItem.Text = ""
        C_Creditore = 0
        C_Conto = 0


    End Sub

    ''' <summary>
    ''' Starts a slip by filling NomeDip and calling InizializzaBusta before any check. It then
    ''' requires the contact, its record type, both dates, the project, both branches, the currency
    ''' and the state, in that order, and focuses the first missing control. Only when all of these
    ''' are set are the special rows loaded and updated.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        NomeDip = CaricaValore("Contatti", "NomeSocietà", "IdContatto", C_Contatto)
        NomeDip = Apostrofo(NomeDip)

        InizializzaBusta()

        If IsNt(C_Contatto) Then
            BPNDipendente.Focus()
            Exit Sub
        End If

        C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)
        C_TipoAnagraficaNew = F_IdTipoAnagrafica(C_Contatto)

        If IsNt(C_TipoAnagrafica) Then
            BPNDipendente.Focus()
            Exit Sub
        End If

        If IsNt(BPNData.Text) Then
            BPNData.Focus()
            Exit Sub
        ElseIf IsNt(BPNDataBusta.Text) Then
            BPNDataBusta.Focus()
            Exit Sub
        ElseIf IsNt(C_ProgettoRendiconto) Then
            BPNDcProgetto.Focus()
            Exit Sub
        ElseIf IsNt(C_SedeCompetenza) Then
            BPNComboSede.Focus()
            Exit Sub
        ElseIf IsNt(C_SedeAmm) Then
            BPNField.Focus()
            Exit Sub
        ElseIf IsNt(C_Valuta) Then
            BPNDcValuta.Focus()
            Exit Sub
        ElseIf IsNt(C_Stato) Then
            DcStati.Focus()
            Exit Sub
        End If

        LoadBustaRigheSpeciali()

        ' These two updates have no WHERE, so IdStato and NumeroTransazione are written onto every
        ' row of the temp table, not only the rows just inserted.
        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc
        sql = sql & vbNewLine & " SET IdStato=" & C_Stato
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc
        sql = sql & vbNewLine & "SET NumeroTransazione=" & N_transizione
        cn.Execute(sql)

        ' Quantita is set to 0 for each row whose IdConto has no match in conti with IdMastro = 4.
        ' A row with a NULL or unknown IdConto also has no match and is set to 0, while rows on
        ' IdMastro 4 accounts keep their quantity.
        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc & " "
        sql = sql & vbNewLine & " SET Quantita = 0"

        'niente conti 4 niente pagamento
        sql = sql & vbNewLine & "WHERE "
        sql = sql & vbNewLine & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & ApriDbSede.NomePc & ".IdConto and IdMastro =4)"

        cn.Execute(sql)

        BPNRidimensiona()

        ' Button2 becomes visible and the item box is enabled only at this point. Setting
        ' Ripartisci = True then makes Button2_Click refuse lines for as long as the flag stays
        ' True.
        Button2.Visible = True

        BPNDCBItem.Enabled = True
        BPNDCBItem.Focus()

        Ripartisci = True
    End Sub

    ''' <summary>
    ''' Loads the header fields from the first temp row with IdContatto &gt; 0 into the shared C_
    ''' values and the two date boxes. If no row matches, those values keep whatever they held
    ''' before, and the steps below still use them.
    ''' </summary>
    Private Sub VisualizzaTesta()
        On Error GoTo L0

        sql = "SELECT * FROM"
        sql = sql & vbNewLine & " TempLggBusta" & ApriDbSede.NomePc
        sql = sql & vbNewLine & " WHERE IdContatto > 0"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ' Badge is copied only when it is not NULL, so N_Badge otherwise keeps its previous
            ' value; the other fields have no NULL check, and a NULL among them raises an error
            ' that is handled at L0.
            If Not IsDBNull(rrcd0.Fields("Badge").Value) Then
                N_Badge = rrcd0.Fields("Badge").Value
            End If

            BPNData.Text = rrcd0.Fields("DataFattura").Value

            BPNDataBusta.Text = rrcd0.Fields("DataReport").Value

            C_Contatto = rrcd0.Fields("IDContatto").Value

            C_ProgettoRendiconto = rrcd0.Fields("IdProgettoRendiconto").Value

            C_SedeAmm = rrcd0.Fields("idSedeAmm").Value

            C_SedeCompetenza = rrcd0.Fields("IdSedeCompetenza").Value

            C_Valuta = rrcd0.Fields("IdValuta").Value

            C_Stato = rrcd0.Fields("IdStato").Value

        End If
        rrcd0.Close()

        C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)
        C_TipoAnagraficaNew = F_IdTipoAnagrafica(C_Contatto)

        CheckLoco.CheckState = CheckState.Unchecked


        ' CheckLoco follows the state: a C_Stato of 1 leaves it unchecked, and a C_Stato of 2 or
        ' higher checks it.
        If C_Stato > 1 Then
            CheckLoco.CheckState = CheckState.Checked
        End If


        DcStati.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        NomeDip = CaricaValore("Contatti", "NomeSocietà", "IdContatto", C_Contatto)
        NomeDip = Apostrofo(NomeDip)


        ' NomeDip ends up as the escaped contact name, a space, and the slip date text from
        ' BPNDataBusta.
        NomeDip = NomeDip & " " & BPNDataBusta.Text
        Exit Sub


' On any error the message is shown and the current SQL text is passed to SalvaInTxtComando.
' Resume Next then continues with the statement after the one that failed, so the remaining fields
' are still read.
L0:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next

    End Sub

End Class
