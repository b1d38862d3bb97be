' Posts a closing entry to the partitadoppia table: up to three rows, all under transaction number
' iii, built from the balances and account ids of the current rrcd0 record. The sub first reserves
' the number. It then opens the table on the shared connection cn inside a database transaction.
' It appends a row for the IdContoCrHq account, one for IdContoCrLoco and one for IdContoPr, each
' only when its balances pass the IsNt checks. Finally it commits and calls P_AggiornaLoco. Dates
' and the description are read from controls on the ChiusurPerFineEs form, and rrcd0 must be
' positioned on a record before the call.
Imports ADODB

Partial Module ChiusurPerFineEsModuliReg

    ''' <summary>
    ''' C_Comp sets IdSedeCompetenza and, unless Loco is 0, IdSedeAmm. C_progetto sets
    ''' idprogettorendiconto and C_valuta1 sets IdValuta on every row. CheckIntroiti is late bound
    ''' and only its CheckState is read: when checked, every row takes its posted amounts from the
    ''' overall Saldo and SaldoE columns of rrcd0 instead of the per-account balances.
    ''' </summary>
    Public Sub RegistraEstCrIntroiti(ByVal C_Comp As Double, ByVal C_progetto As Double, ByVal C_valuta1 As Double, ByVal CheckIntroiti As Object)
        ' Set only once BeginTrans has run, so the handler rolls back only a transaction this call
        ' opened; an error from the numbering step, or from P_AggiornaLoco after the commit, finds
        ' it False.
        Dim TransAperta As Boolean = False
        On Error GoTo lbl_errore
        ' The value of iii after this call becomes the numerotransazione of every row written here
        ' and is shown in NumRegRisc.
        ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        ChiusurPerFineEs.NumRegRisc.Text = iii

        Sede_Passaggio = Id_SedeGlobale


        ' N_TransRR1 is filled only while IsNt holds for it, so across repeated calls it keeps the
        ' first number; N_TransRR2 is overwritten each time and ends with the latest one.
        If IsNothing.IsNt(N_TransRR1) Then
            N_TransRR1 = iii
        End If

        N_TransRR2 = iii

        ' The recordset is only used to append rows with AddNew, and nothing is read from it; the
        ' keyset cursor with pessimistic locking opens it for updates.
        Tbloutput1 = "select * from partitadoppia where " & "idtransazione " & "=0"
        cn.BeginTrans()
        TransAperta = True
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim Saldoo, SaldoE, Saldo, Saldoe2 As Double


        ' Saldoo and SaldoE are the currency and euro amounts that get posted; Saldo and Saldoe2
        ' only feed the test below. With the box unchecked, Saldoo and Saldo read the same column,
        ' as do SaldoE and Saldoe2.
        If CheckIntroiti.CheckState = Windows.Forms.CheckState.Checked Then
            Saldoo = rrcd0("Saldo").Value
            SaldoE = rrcd0("SaldoE").Value
            Saldo = rrcd0("SaldoCrItalia").Value
            Saldoe2 = rrcd0("SaldoCrItaliaE").Value
        Else
            Saldoo = rrcd0("SaldoCrItalia").Value

            SaldoE = rrcd0("SaldoCrItaliaE").Value
            Saldo = rrcd0("SaldoCrItalia").Value
            Saldoe2 = rrcd0("SaldoCrItaliaE").Value
        End If


        ' A row is added only if IsNt is false for SaldoE and for at least one of Saldo and
        ' Saldoe2. VB's And and Or evaluate every IsNt call here without short-circuiting.
        If Not IsNothing.IsNt(SaldoE) And (Not IsNothing.IsNt(Saldo) Or Not IsNothing.IsNt(Saldoe2)) Then
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale

                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = ChiusurPerFineEs.DescrizioneChiusuraCPr_Cr.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = rrcd0("Loco").Value
                ' A Loco of 0 sets the administrative seat to 1, overriding C_Comp; the same rule
                ' is repeated in all three rows.
                If .Fields("Loco").Value = 0 Then
                    .Fields("IdSedeAmm").Value = 1
                End If
                .Fields("idprogettorendiconto").Value = C_progetto

                .Fields("IdValuta").Value = C_valuta1

                .Fields("idconto").Value = rrcd0("IdContoCrHq").Value

                ' Group and project are looked up from the chosen account, so idconto must be set
                ' before these calls.
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                ' idContatto stays 0 unless the account uses contacts, and Badge is left untouched
                ' when the account does not use badges.
                If F_UsaContatto(.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0("IdContattoCrHq").Value
                End If


                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0("BadgeCrI").Value
                End If

                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0


                ' This row posts the balance on the withdrawal side; the checks below move a
                ' negative value to the deposit side as its opposite.
                .Fields("importoprelievi").Value = Saldoo
                .Fields("europrelievi").Value = SaldoE



                ' Example: a SaldoE of -250 gives eurodepositi 250 and europrelievi 0. The deposit
                ' check that follows then finds a positive value and changes nothing.
                If .Fields("EuroPrelievi").Value < 0 Then
                    .Fields("EuroDepositi").Value = .Fields("EuroPrelievi").Value * (-1)
                    .Fields("EuroPrelievi").Value = 0
                End If
                If .Fields("EuroDepositi").Value < 0 Then
                    .Fields("Europrelievi").Value = .Fields("EuroDepositi").Value * (-1)
                    .Fields("EuroDepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                ' With IdValuta 1001 the currency columns are replaced by the euro columns, so
                ' both pairs hold the same numbers; TassoCambio is stored as 1 on every row
                ' regardless.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("TassoCambio").Value = 1
            End With

            ' Each row is handed to Cn_rcd1Update right after it is filled, before the next AddNew
            ' starts another.
            Cn_rcd1Update(rrcd4)
        End If
        Saldoo = 0
        SaldoE = 0
        Saldo = 0
        Saldoe2 = 0

        ' Second row: the same pattern for the local account IdContoCrLoco, using the SaldoCrLoco
        ' balances, BadgeCrL and IdContattoCrLoco; unlike the first row it stores Correzione as 1.
        If CheckIntroiti.CheckState = Windows.Forms.CheckState.Checked Then
            Saldoo = rrcd0("Saldo").Value
            SaldoE = rrcd0("SaldoE").Value
            Saldo = rrcd0("SaldoCrLoco").Value
            Saldoe2 = rrcd0("SaldoCrLocoE").Value
        Else
            Saldoo = rrcd0("SaldoCrLoco").Value

            SaldoE = rrcd0("SaldoCrLocoE").Value
            Saldo = rrcd0("SaldoCrLoco").Value
            Saldoe2 = rrcd0("SaldoCrLocoE").Value
        End If


        If Not IsNothing.IsNt(SaldoE) And (Not IsNothing.IsNt(Saldo) Or Not IsNothing.IsNt(Saldoe2)) Then
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale

                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = ChiusurPerFineEs.DescrizioneChiusuraCPr_Cr.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = rrcd0("Loco").Value
                If .Fields("Loco").Value = 0 Then
                    .Fields("IdSedeAmm").Value = 1
                End If
                .Fields("idprogettorendiconto").Value = C_progetto

                .Fields("IdValuta").Value = C_valuta1
                .Fields("idconto").Value = rrcd0("IdContoCrLoco").Value
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                If F_UsaContatto(.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0("IdContattoCrLoco").Value
                End If
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0("BadgeCrL").Value
                End If

                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 1
                .Fields("Definito").Value = 1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                ' With the box checked, this row posts the same Saldo and SaldoE totals as the
                ' first row, on the same side.
                .Fields("importoprelievi").Value = Saldoo
                .Fields("europrelievi").Value = SaldoE
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("TassoCambio").Value = 1

            End With
            Cn_rcd1Update(rrcd4)
        End If
        ' Third row, for the IdContoPr account: only Saldoo and SaldoE are reloaded here, and the
        ' row is added when IsNt is false for either of them.
        If CheckIntroiti.CheckState = Windows.Forms.CheckState.Checked Then

            Saldoo = rrcd0("Saldo").Value
            SaldoE = rrcd0("SaldoE").Value
        Else
            Saldoo = rrcd0("SaldoProventi").Value
            SaldoE = rrcd0("SaldoProventiE").Value


        End If


        If Not IsNothing.IsNt(Saldoo) Or Not IsNothing.IsNt(SaldoE) Then
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("DataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                .Fields("Description").Value = ChiusurPerFineEs.DescrizioneChiusuraCPr_Cr.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("IdSedeCompetenza").Value = C_Comp
                .Fields("IdSedeAmm").Value = C_Comp
                .Fields("Loco").Value = rrcd0("Loco").Value
                If .Fields("Loco").Value = 0 Then
                    .Fields("IdSedeAmm").Value = 1
                End If
                .Fields("idprogettorendiconto").Value = C_progetto

                .Fields("IdValuta").Value = C_valuta1

                .Fields("idconto").Value = rrcd0("IdContoPr").Value

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                If F_UsaContatto(.Fields("idconto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0("IdContattoPr").Value
                End If

                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0("BadgeD").Value
                End If

                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 1
                .Fields("Definito").Value = 1
                .Fields("importoprelievi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                ' Unlike the first two rows, the balance goes to the deposit side. Example: a
                ' SaldoE of -80 is moved by the eurodepositi check to europrelievi 80 with
                ' eurodepositi 0; the europrelievi check before it sees 0 and does nothing.
                .Fields("importodepositi").Value = Saldoo
                .Fields("eurodepositi").Value = SaldoE
                If .Fields("europrelievi").Value < 0 Then
                    .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                    .Fields("europrelievi").Value = 0
                End If
                If .Fields("eurodepositi").Value < 0 Then
                    .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                    .Fields("eurodepositi").Value = 0
                End If
                If .Fields("ImportoPrelievi").Value < 0 Then
                    .Fields("ImportoDepositi").Value = .Fields("ImportoPrelievi").Value * (-1)
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If .Fields("ImportoDepositi").Value < 0 Then
                    .Fields("importoprelievi").Value = .Fields("ImportoDepositi").Value * (-1)
                    .Fields("ImportoDepositi").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("ImportoDepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("TassoCambio").Value = 1
            End With
            Cn_rcd1Update(rrcd4)
        End If
        ' The recordset is closed before the commit, so the handler's State check finds it closed
        ' if a later step fails. P_AggiornaLoco runs after the commit and outside the transaction,
        ' so an error there leaves the written rows in place.
        rrcd4.Close()
        cn.CommitTrans()
        TransAperta = False
        P_AggiornaLoco(iii, Id_SedeGlobale)
        Exit Sub
' On any failure the message is shown, the pending row is cancelled and every row written by this
' call is rolled back, so no partial transaction is left.
lbl_errore: MsgBox(Err.Description)
        If rrcd4.State = ObjectStateEnum.adStateOpen Then
            ' CancelUpdate discards a row begun with AddNew but not yet saved, so that Close runs
            ' without a pending edit.
            If rrcd4.EditMode = EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If TransAperta Then cn.RollbackTrans()
        Exit Sub

    End Sub

End Module
