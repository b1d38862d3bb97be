' Builds the account picker, validates the slip header and line entries, and shows budget and
' spent figures for the chosen account, all through form-level state such as sql, cn, C_Conto,
' C_Contatto and C_ProgettoRendiconto. Button1_Click first recreates the per-NomePc table
' TempLggBusta through InizializzaBusta, then checks the header selections in a fixed order and
' stops at the first one missing. When every check passes, it runs CaricaDebito and CaricaBusta,
' stamps the chosen state on the table's rows, and only then enables the account combo.
' Button2_Click checks the chosen account and description before calling CaricaOneri and
' AggiornaBLines, then clears the line fields.
Imports ADODB

Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks one of eight queries on two switches. CheckFC decides the account range: unchecked
    ''' allows IdMastro 4 only, while checked allows IdMastro 2 to 4 but drops any IdGruppi starting
    ''' with C.IV. The option buttons decide the project filter and the label order. Option 12 and
    ''' the fallback branch match project 10000001 plus C_ProgettoRendiconto when it is set. Options
    ''' 10 and 11 match a single project.
    ''' </summary>
    Private Sub BPNCaricaDcBitem()
        ' CheckState 0 is Unchecked, so this half uses the narrower IdMastro = 4 range.
        If CheckFC.CheckState = 0 Then
            If BPNOption12.Checked = True Then

                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                ' If C_ProgettoRendiconto is empty the filter is just (idprogetto = 10000001). If
                ' it is 25, the filter becomes (idprogetto = 10000001) or (idprogetto = 25).
                If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            ElseIf BPNOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                ' Option 10 is the only branch that puts ContoReport before NomeConto, both in the
                ' label and in the sort.
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                ' The project is either C_ProgettoRendiconto or, when that is empty, 10000001, but
                ' never both. The value is appended straight after "idprogetto =  ", so the spaces
                ' already in the string separate the two.
                If IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & "" & C_ProgettoRendiconto
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            ElseIf BPNOption11.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & "" & C_ProgettoRendiconto
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            Else
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            End If
        Else
            If BPNOption12.Checked = True Then

                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql + vbCrLf + " )"
                ' NOT LIKE 'C.IV.%' removes every account whose IdGruppi begins with C.IV. BETWEEN
                ' is inclusive, so masters 2, 3 and 4 are kept.
                sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            ElseIf BPNOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & "" & C_ProgettoRendiconto
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            ElseIf BPNOption11.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & "" & C_ProgettoRendiconto
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            Else
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql + vbCrLf + " )"
                sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            End If
        End If

        ' Fills BPNDCBItem with the NomeC text of each row and its Idconto as the value.
        CaricaValoriControlli.CaricaCB2(BPNDCBItem, sql, "NomeC", "Idconto")


        ' Errors from restoring the selection are ignored, so an unset or unknown C_Conto leaves
        ' the combo text as it is.
        On Error Resume Next
        BPNDCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub

    ''' <summary>
    ''' Validates the header, then builds the working table in the order shown; the account combo
    ''' stays disabled until every check passes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Runs before validation, so an exit on a missing field still leaves a freshly recreated,
        ' empty TempLggBusta table.
        InizializzaBusta()

        ' Each check moves focus to the control that must be filled and stops. The order of these
        ' checks decides which control the user is sent to first.
        If IsNothing.IsNt(C_Contatto) Then
            BPNDipendente.Focus()
            Exit Sub
        End If
        ' The type is derived from the selected contact. If no type is found, the user is sent
        ' back to the employee field.
        C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)

        If IsNothing.IsNt(C_TipoAnagrafica) Then
            BPNDipendente.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(BPNData.Text) Then
            BPNData.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(BPNDataBusta.Text) Then
            BPNDataBusta.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_ProgettoRendiconto) Then
            BPNDcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeCompetenza) Then
            BPNComboSede.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Stato) Then
            DcStati.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_SedeAmm) Then
            BPNField.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Valuta) Then
            BPNDcValuta.Focus()
            Exit Sub
        End If
        NomeDip = Apostrofo(NomeDip)
        CaricaDebito()
        CaricaBusta()

        ' No WHERE clause, so every row currently in the table gets the chosen state.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdStato=" & C_Stato
        cn.Execute(sql)

        BPNRidimensiona()

        BPNDCBItem.Enabled = True
        BPNDCBItem.Focus()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Adds one line to the slip. The extra rules apply only when CheckFC is checked (CheckState
    ''' 1).
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsNothing.IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            Exit Sub
        End If
        ' Accounts for which F_UsaContatto returns True also need a contact.
        If F_UsaContatto(C_Conto) = True Then
            If IsNothing.IsNt(C_Contatto) Then
                DcCreditore.Focus()
                Exit Sub
            End If
        End If

        ' With CheckFC checked, a description is required. Contact accounts also need C_Creditore,
        ' and descriptions matching the pattern "Emol*" are refused.
        If CheckFC.CheckState = 1 And IsNothing.IsNt(Descrizione.Text) Then
            MsgBox(S_MancaCampoObbl)
            Descrizione.Focus()
            Exit Sub
        End If
        If CheckFC.CheckState = 1 And F_UsaContatto(C_Conto) = True And IsNothing.IsNt(C_Creditore) Then
            MsgBox(S_MancaDebitor)
            DcCreditore.Focus()
            Exit Sub
        End If
        If CheckFC.CheckState = 1 And Descrizione.Text Like "Emol*" Then
            MsgBox("Emol non è ammesso")
            Descrizione.Focus()
            Exit Sub
        End If

        ' CaricaOneri runs before AggiornaBLines, and the form is resized last.
        CaricaOneri()
        AggiornaBLines()
        BPNRidimensiona()

        ' Clears the line inputs and zeroes C_Creditore and C_Conto, so the next line starts with
        ' no account or creditor carried over.
        Descrizione.Text = ""
        DcCreditore.Text = ""
        BPNDCBItem.Text = ""
        C_Creditore = 0
        C_Conto = 0

    End Sub

    ''' <summary>
    ''' Shows two figures for C_Conto. The budget is shown only for IdMastro 4 accounts and is
    ''' FirstBudget plus Revisions, with a null counting as 0. For example, 1000 and null give
    ''' 1000.00, while any other master shows 0. The spent figure uses the contact when one is set,
    ''' otherwise the account and project. If neither is set, BPNSaldo1 keeps its previous text.
    ''' </summary>
    Private Sub BPNCaricaSaldo()
        If IsNothing.IsNt(C_Conto) Then Exit Sub

        Dim Ris As Double

        TblInput = "select * from Conti where idconto = " & C_Conto

        ' On any error the message is shown and Resume Next continues with the following
        ' statement.
        On Error GoTo problema

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' Reset first, so an account outside IdMastro 4 does not keep the previous account's
            ' budget.
            BPNS_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                Ris = 0
                If Not IsDBNull(rrcd0.Fields("FirstBudget").Value) Then Ris = rrcd0.Fields("FirstBudget").Value
                If Not IsDBNull(rrcd0.Fields("Revisions").Value) Then Ris = Ris + rrcd0.Fields("Revisions").Value
                ' Two decimals, with TriState.False dropping the leading zero, so 0.5 shows as
                ' ".50".
                BPNS_budget.Text = FormatNumber(Ris, 2, TriState.False)
            End If
        End If

        ' rrcd0 is closed here so that it can be opened again on the next call.
        rrcd0.Close()

        If Not IsNothing.IsNt(C_Contatto) Then
            BPNSaldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2, TriState.False)

        Else
            If Not IsNothing.IsNt(C_ProgettoRendiconto) Then

                BPNSaldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_ProgettoRendiconto, 0, 0), 2, TriState.False)
            End If


        End If

        Exit Sub
problema:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' On Error Resume Next lets the DROP fail when the table does not exist yet, for example on
    ''' the first run, without stopping the CREATE. The NomePc suffix gives each value of NomePc its
    ''' own table.
    ''' </summary>
    Private Sub InizializzaBusta()
        On Error Resume Next
        sql = "DROP TABLE [TempLggBusta" & NomePc & "] "
        cn.Execute(sql)
        sql = "CREATE TABLE [TempLggBusta" & NomePc & "] ("
        ' IDENTITY(1,1) numbers rows from 1 upward, in steps of 1, as they are inserted.
        sql = sql & vbCrLf & " IDTransazione int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", NumeroTransazione int NULL"
        sql = sql & vbCrLf & ", IdSede int NULL"
        sql = sql & vbCrLf & ", IdProg int NULL"
        sql = sql & vbCrLf & ", IdTipoR int NULL"
        sql = sql & vbCrLf & ", IdStato Int Null"
        sql = sql & vbCrLf & ", Ordine int NULL"
        sql = sql & vbCrLf & ", DataTransazione smalldatetime NULL"
        sql = sql & vbCrLf & ", DataReport smalldatetime NULL"
        sql = sql & vbCrLf & ", DataFattura smalldatetime NULL"
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContoCp int NULL"
        sql = sql & vbCrLf & ", IdProgetto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", IdProgettoRendiconto int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", idGruppo int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", idSedeAmm int NULL"
        sql = sql & vbCrLf & ", idPagamento int NULL"
        sql = sql & vbCrLf & ", Description nvarchar(255) NULL"
        sql = sql & vbCrLf & ", Ref_Nr nvarchar(255) NULL"
        ' The four amount columns and PercOneri are NOT NULL DEFAULT 0, so inserts that leave them
        ' out store 0 rather than null. PercOneri keeps 10 decimal places.
        sql = sql & vbCrLf & ", ImportoDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", ImportoPrelievi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", EuroDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", EuroPrelievi decimal(18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ", PercOneri decimal(18, 10) NOT NULL Default 0"
        sql = sql & vbCrLf & ", Dare decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Avere decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Differenza decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", TassoCambio decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", Spunta smallint NULL"
        sql = sql & vbCrLf & ", Correzione smallint NULL"
        sql = sql & vbCrLf & ", Definito smallint NULL"

        ' QuotaOng is a bit column and defaults to 0 when not given.
        sql = sql & vbCrLf & ", QuotaOng Bit Not Null Default 0"
        sql = sql & vbCrLf & ", NrRes INT NULL"
        sql = sql & vbCrLf & ", Quantita Decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo Decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Acconti Decimal(18,2)  Null "
        sql = sql & vbCrLf & ", Pagamento Decimal(18,2)  Null "

        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

    End Sub

End Class
