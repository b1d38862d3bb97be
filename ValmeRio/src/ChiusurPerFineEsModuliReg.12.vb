' Records a year-end closing by writing up to three double-entry rows to partitadoppia: a donor
' debt on the deposit side, then an NGO credit and a donor contribution income on the withdrawal
' side. Amounts and the base description come from the current row of rrcd0. Every row shares
' transaction number iii, the date typed on the ChiusurPerFineEs form, and the branch, project and
' currency passed in. All inserts go through the keyset recordset rrcd4 inside one connection
' transaction, so they are committed together or rolled back together.
Partial Module ChiusurPerFineEsModuliReg

    Sub RegistraChiusuraEvdarex(C_Comp As Double, C_Amm As Double, C_progetto As Double, C_Valuta1 As Double)
        Dim Importo As Decimal, Descrizione As String, CPart As Double
        Dim TransAperta As Boolean = False
        ' An error shows its message, the pending row is cancelled, the recordset is closed, the
        ' rows already written are rolled back and the error is passed on to the caller.
        On Error GoTo errori

        ' iii is called here before it is stamped into N_TransRR2 and into every row's
        ' numerotransazione.
        AggiornaProgressivoPrimaNota(iii)
        Sede_Passaggio = Id_SedeGlobale
        'apro  prima nota rrcd4
        If IsNt(N_TransRR1) Then N_TransRR1 = iii
        N_TransRR2 = iii
        ' The recordset is used only to append rows with AddNew; it is opened inside the
        ' transaction so the inserts share its commit or rollback.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        cn.BeginTrans()
        ' The flag is set only after BeginTrans succeeds, so the error handler never rolls back a
        ' transaction that was not started.
        TransAperta = True
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        '2) 	DEBITO VERSO DONOR 	
        Importo = 0

        Descrizione = rrcd0!Description
        Descrizione = Descrizione & " " & CaricaValore("Progetti", "Titolobreve", "ID", C_progetto)
        ' The base text is cut to 60 characters. The debt and income rows append " App.Donor" and
        ' cut to 60 again, so the suffix is lost in part or in full when the base is already near
        ' the limit.
        Descrizione = Left(Descrizione, 60)

        ' Importo starts at 0 and keeps that value when DebitoDonor is null. The debt row is then
        ' skipped only if IsNt treats 0 that way.
        If Not IsDBNull(rrcd0!DebitoDonor) Then Importo = rrcd0!DebitoDonor
        CPart = F_DebitoVDonor
        If Not IsNt(Importo) Then
            With rrcd4
                .AddNew()

                !ImportoDepositi = Importo
                !eurodepositi = Importo
                !importoprelievi = 0
                !europrelievi = 0
                !idsede = Id_SedeGlobale
                !numerotransazione = iii
                !dataTransazione = ChiusurPerFineEs.DataTransazione.Text
                !DataReport = ChiusurPerFineEs.DataTransazione.Text
                !DataFattura = ChiusurPerFineEs.DataTransazione.Text
                !Description = Left(Descrizione & " App.Donor", 60)
                !Ref_Nr = ""
                !IdSedeCompetenza = C_Comp
                !IdSedeAmm = C_Amm
                !Loco = 1
                !idprogettorendiconto = C_progetto
                !IdValuta = C_Valuta1
                !idconto = CPart
                !IdGruppo = Conto_Collegato(CPart)
                !idContatto = 0
                !idprogetto = 10000001
                !Spunta = 0
                !correzione = 0
                !Definito = 1
                !DValuta = 0
                !AValuta = 0
                !Darerendiconto = 0
                !AvereRendiconto = 0


                ' A negative amount is moved to the opposite side as a positive value. For
                ' example, Importo -150 gives EuroDepositi 150 and EuroPrelievi 0. Each side is
                ' tested once, and after a move the other side is 0, so the second test of the
                ' pair never fires again.
                If !EuroPrelievi < 0 Then
                    !EuroDepositi = !EuroPrelievi * (-1)
                    !EuroPrelievi = 0
                End If
                If !EuroDepositi < 0 Then
                    !Europrelievi = !EuroDepositi * (-1)
                    !EuroDepositi = 0
                End If
                If !ImportoPrelievi < 0 Then
                    !ImportoDepositi = !ImportoPrelievi * (-1)
                    !ImportoPrelievi = 0
                End If
                If !ImportoDepositi < 0 Then
                    !ImportoPrelievi = !ImportoDepositi * (-1)
                    !ImportoDepositi = 0
                End If
                ' For currency id 1001 the Importo columns are overwritten with the euro columns
                ' after the sign moves.
                If !IdValuta = 1001 Then
                    !ImportoDepositi = !eurodepositi
                    !ImportoPrelievi = !europrelievi
                End If


                !TassoCambio = 1
                !IsoValuta = ""

                !Darerendiconto = 0
                !AvereRendiconto = 0
            End With
            ' Each row is saved here before the next AddNew, so only one row is pending in rrcd4
            ' at any time.
            Cn_rcd1Update(rrcd4)
        End If
        '3) 	CREDITO VERSO ONG-PVS 	
        If Not IsDBNull(rrcd0!CreditoOng) Then Importo = rrcd0!CreditoOng
        CPart = F_CreditoVONG
        ' The IsDBNull test is repeated in the condition because Importo still holds the previous
        ' section's value when CreditoOng is null. Without it, the donor amount would be posted a
        ' second time on this account.
        If Not IsNt(Importo) And Not IsDBNull(rrcd0!CreditoOng) Then
            With rrcd4
                .AddNew()
                !ImportoDepositi = 0
                !eurodepositi = 0
                !importoprelievi = Importo
                !europrelievi = Importo
                !idsede = Id_SedeGlobale
                !numerotransazione = iii
                !dataTransazione = ChiusurPerFineEs.DataTransazione.Text
                !DataReport = ChiusurPerFineEs.DataTransazione.Text
                !DataFattura = ChiusurPerFineEs.DataTransazione.Text
                !Description = Descrizione
                !Ref_Nr = ""
                !IdSedeCompetenza = C_Comp
                !IdSedeAmm = C_Amm
                !Loco = 1
                !idprogettorendiconto = C_progetto
                !IdValuta = C_Valuta1
                !idconto = CPart
                !IdGruppo = Conto_Collegato(CPart)
                !idContatto = 0
                !idprogetto = 10000001
                !Spunta = 0
                !correzione = 0
                !Definito = 1
                !DValuta = 0
                !AValuta = 0
                !Darerendiconto = 0
                !AvereRendiconto = 0

                If !EuroPrelievi < 0 Then
                    !EuroDepositi = !EuroPrelievi * (-1)
                    !EuroPrelievi = 0
                End If
                If !EuroDepositi < 0 Then
                    !Europrelievi = !EuroDepositi * (-1)
                    !EuroDepositi = 0
                End If
                If !ImportoPrelievi < 0 Then
                    !ImportoDepositi = !ImportoPrelievi * (-1)
                    !ImportoPrelievi = 0
                End If
                If !ImportoDepositi < 0 Then
                    !ImportoPrelievi = !ImportoDepositi * (-1)
                    !ImportoDepositi = 0
                End If
                If !IdValuta = 1001 Then
                    !ImportoDepositi = !eurodepositi
                    !ImportoPrelievi = !europrelievi
                End If


                !TassoCambio = 1
                !IsoValuta = ""

                !Darerendiconto = 0
                !AvereRendiconto = 0
            End With
            Cn_rcd1Update(rrcd4)
        End If
        '	8) 	PROVENTI DA APPORTO DONOR	=+descrizione in prima nota	
        If Not IsDBNull(rrcd0!ProventiDonor) Then Importo = rrcd0!ProventiDonor
        CPart = F_ProventiApportoDonor
        ' The same guard keeps a null ProventiDonor from reposting the credit amount left in
        ' Importo.
        If Not IsNt(Importo) And Not IsDBNull(rrcd0!ProventiDonor) Then
            With rrcd4
                .AddNew()

                !ImportoDepositi = 0
                !eurodepositi = 0
                !importoprelievi = Importo
                !europrelievi = Importo
                !idsede = Id_SedeGlobale
                !numerotransazione = iii
                !dataTransazione = ChiusurPerFineEs.DataTransazione.Text
                !DataReport = ChiusurPerFineEs.DataTransazione.Text
                !DataFattura = ChiusurPerFineEs.DataTransazione.Text
                !Description = Left(Descrizione & " App.Donor", 60)
                !Ref_Nr = ""
                !IdSedeCompetenza = C_Comp
                !IdSedeAmm = C_Amm
                !Loco = 1
                !idprogettorendiconto = C_progetto
                !IdValuta = C_Valuta1
                !idconto = CPart
                !IdGruppo = Conto_Collegato(CPart)
                !idContatto = 0
                !idprogetto = 10000001
                !Spunta = 0
                !correzione = 0
                !Definito = 1
                !DValuta = 0
                !AValuta = 0
                !Darerendiconto = 0
                !AvereRendiconto = 0
                If !EuroPrelievi < 0 Then
                    !EuroDepositi = !EuroPrelievi * (-1)
                    !EuroPrelievi = 0
                End If
                If !EuroDepositi < 0 Then
                    !Europrelievi = !EuroDepositi * (-1)
                    !EuroDepositi = 0
                End If
                If !ImportoPrelievi < 0 Then
                    !ImportoDepositi = !ImportoPrelievi * (-1)
                    !ImportoPrelievi = 0
                End If
                If !ImportoDepositi < 0 Then
                    !ImportoPrelievi = !ImportoDepositi * (-1)
                    !ImportoDepositi = 0
                End If
                If !IdValuta = 1001 Then
                    !ImportoDepositi = !eurodepositi
                    !ImportoPrelievi = !europrelievi
                End If


                !TassoCambio = 1
                !IsoValuta = ""

                !Darerendiconto = 0
                !AvereRendiconto = 0
            End With
            Cn_rcd1Update(rrcd4)
        End If

        ' The recordset is closed before the commit, so no row is left pending when the
        ' transaction ends.
        rrcd4.Close()
        cn.CommitTrans()
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' The error values are copied first, so the error raised again at the end carries the
        ' original number, source and text even after the cleanup calls run.
        Dim ErrNum As Integer = Err.Number, ErrSrc As String = Err.Source, ErrDesc As String = Err.Description
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' A row started with AddNew but not yet saved is cancelled before Close, so closing
            ' does not try to write it.
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' The rollback also discards rows already saved through Cn_rcd1Update, because they were
        ' written inside the open transaction.
        If TransAperta Then cn.RollbackTrans()
        Err.Raise(ErrNum, ErrSrc, ErrDesc)

    End Sub


End Module
