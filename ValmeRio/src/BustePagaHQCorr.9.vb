' Fills the account picker, shows the budget and spent balance of the chosen account, and copies
' one pay-slip transaction into a working table. Every step works on shared module state: the sql
' string, the ADODB connection cn, the recordset rrcd0, and the current selections C_Conto,
' C_Contatto, C_ProgettoRendiconto, N_transizione and Sede_Passaggio. BPNCaricaDcBitem builds a
' query from the form's check box and option buttons and loads BPNDCBItem from it. BPNCaricaSaldo
' reads the account row and then asks Speso_budget for the spent amount. LoadBusta drops and
' recreates a table named after NomePc, fills it from BUSTEPaga2024, and only then calls
' BPNCalcolaPrezzo and passes the transaction to Controlla_correzione_Buste.
Imports ADODB
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks one of eight SELECT texts from CheckFC and the three option buttons, then binds
    ''' BPNDCBItem with NomeC as the shown text and Idconto as the value. Only BPNOption10 puts
    ''' ContoReport before NomeConto, both in the label and in the sort. BPNOption10 and BPNOption11
    ''' limit the list to one project. BPNOption12 and the fallback branch accept 10000001 and also
    ''' C_ProgettoRendiconto when it is set.
    ''' </summary>
    Private Sub BPNCaricaDcBitem()
        ' With the check box cleared, only accounts with IdMastro 4 are listed.
        If CheckFC.CheckState = CheckState.Unchecked Then
            If BPNOption12.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                ' When IsNt reports C_ProgettoRendiconto as unset, the OR clause is left out and
                ' only 10000001 remains. For example, C_ProgettoRendiconto = 25 gives where (
                ' (idprogetto = 10000001) or (idprogetto = 25) ).
                If Not IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            ElseIf BPNOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                ' This is the single-project filter: C_ProgettoRendiconto when it is set,
                ' otherwise 10000001, never both.
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    ' The value is appended right after "idprogetto =  " with no line break. The
                    ' trailing spaces in that literal keep the value separated from the operator.
                    sql = sql & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            ElseIf BPNOption11.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            Else
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                If Not IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and IdMastro = 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            End If
        Else ''Conto Finanziario
            If BPNOption12.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport AS NomeC "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                If Not IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql & vbCrLf & " )"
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
                If IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " )"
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
                If IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_ProgettoRendiconto
                End If
                sql = sql & vbCrLf & " )"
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
                If Not IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " or "
                    sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " AND NOT IdGruppi LIKE 'C.IV.%'"
                sql = sql & vbCrLf & " AND idMastro between 2 and 4"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
            End If
        End If

        ' Whichever branch ran, sql now holds exactly one complete query. CaricaCB2 uses NomeC as
        ' the display column and Idconto as the key, so every branch must alias its label as
        ' NomeC.
        CaricaValoriControlli.CaricaCB2(BPNDCBItem, sql, "NomeC", "Idconto")

        ' Any error from here to the end of the method is skipped. If the lookup fails, the combo
        ' text simply is not assigned.
        On Error Resume Next
        ' Fetches the label of the current C_Conto with the expression nomeconto + ' ' +
        ' contoreport and puts it in the combo text.
        BPNDCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub


    ''' <summary>
    ''' Updates BPNS_budget from the account row and BPNSaldo1 from Speso_budget. It does nothing
    ''' when IsNt reports C_Conto as unset.
    ''' </summary>
    Private Sub BPNCaricaSaldo()
        If IsNt(C_Conto) = True Then
            Exit Sub
        End If
        ' C_Conto is concatenated straight into the filter, so the query returns at most the rows
        ' whose idconto equals that value.
        TblInput = "select * from Conti where idconto = " & C_Conto
        On Error GoTo ErrGestione
        ' rrcd0 is a shared recordset. It is closed again below so the next caller can reopen it.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ' The budget box is reset to 0 for every account found. Accounts whose Idmastro is not
            ' 4 therefore show 0.
            BPNS_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                ' The budget is FirstBudget plus Revisions, and a NULL in either column counts as
                ' 0. For example, 1000 and NULL give 1000, and 1000 and 250.5 give 1250.5.
                ' FormatNumber then shows it with two decimals. Because IncludeLeadingDigit is
                ' False, 0.5 is shown as .50.
                Dim sm As Double
                sm = 0
                If IsDBNull(rrcd0.Fields("FirstBudget").Value) = False Then
                    sm = rrcd0.Fields("FirstBudget").Value
                End If

                If IsDBNull(rrcd0.Fields("Revisions").Value) = False Then
                    sm = sm + rrcd0.Fields("Revisions").Value
                End If
                BPNS_budget.Text = FormatNumber(sm, 2, TriState.False)
            End If
        End If
        rrcd0.Close()
        ' A contact takes precedence: when C_Contatto is set, the spent amount is computed from
        ' the contact alone. Otherwise it uses the account and C_ProgettoRendiconto. When neither
        ' is set, BPNSaldo1 keeps its previous text.
        If IsNt(C_Contatto) = False Then
            BPNSaldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2, TriState.False)
        ElseIf IsNt(C_ProgettoRendiconto) = False Then
            BPNSaldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_ProgettoRendiconto, 0, 0), 2, TriState.False)
        End If
        ' Leaving here keeps the normal path from falling into the error handler.
        Exit Sub
ErrGestione:
        ' The handler shows the error text, and Resume Next continues with the statement after the
        ' one that failed, so the later steps still run.
        MsgBox(Err().Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Rebuilds a working copy of one transaction's pay-slip rows. It then prices them and hands
    ''' the transaction number to the split screen.
    ''' </summary>
    Private Sub LoadBusta()
        ' Errors are ignored for the whole method. This lets the DROP pass when the table does not
        ' exist yet, but it also hides failures in the CREATE and INSERT.
        On Error Resume Next
        ' The table name carries the NomePc suffix, so each distinct NomePc value works on its own
        ' table.
        sql = "DROP TABLE [TempLggBusta" & NomePc & "] "
        cn.Execute(sql)
        sql = "CREATE TABLE [TempLggBusta" & NomePc & "] ("
        ' IDTransazione is an identity that restarts at 1 on each rebuild. It is not copied from
        ' the source rows.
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
        ' The four amount columns and PercOneri are NOT NULL with a default of 0. Badge, Ref_Nr,
        ' NrRes, Prezzo, NrPr, PercOneri and Differenza are not in the INSERT, so after the copy
        ' they hold NULL, or 0 for PercOneri.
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
        sql = sql & vbCrLf & ", QuotaOng Bit Not Null Default 0"
        sql = sql & vbCrLf & ", NrRes INT NULL"
        sql = sql & vbCrLf & ", Quantita Decimal(12, 2) NULL"
        sql = sql & vbCrLf & ", Prezzo Decimal(18, 2) NULL"
        sql = sql & vbCrLf & ", NrPr nvarchar(20) NULL"
        sql = sql & vbCrLf & ", Acconti Decimal(18,2)  Null "
        sql = sql & vbCrLf & ", Pagamento Decimal(18,2)  Null "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' The INSERT column list is matched to the SELECT list by position, not by name. Adding or
        ' reordering a column in one list requires the same change in the other.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg"
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Acconti  "
        sql = sql & vbCrLf & ", Pagamento  "

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg"
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Acconti  "
        sql = sql & vbCrLf & ", Pagamento  "

        ' Only rows of the source table that match both N_transizione and Sede_Passaggio are
        ' copied.
        sql = sql & vbCrLf & " FROM BUSTEPaga2024"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio

        cn.Execute(sql)

        ' This runs after the INSERT, so it sees the rows that were just copied.
        BPNCalcolaPrezzo()

        ' The handoff happens only when a transaction number is set. It stores
        ' Identificasede.Id_SedeGlobale as the site, not Sede_Passaggio, which was used for the
        ' copy.
        If IsNt(N_transizione) = False Then
            Controlla_correzione_Buste.Sede_PassaggioRipartita = Identificasede.Id_SedeGlobale
            Controlla_correzione_Buste.N_transizioneRipartita = N_transizione
        End If
        ' The button caption always shows the current transaction number, whether or not the
        ' handoff above happened.
        Button3.Text = "Ripartisci " & N_transizione
    End Sub

End Class
