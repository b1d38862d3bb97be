' Posts closing entries for one project row of a grid. The entries move the net balances of the
' project's transfers account into a sends account, capped at the amount held in
' EuroInviatiC_Trasf. The project's movements in the period are read grouped by currency and
' seats, then walked one group at a time. Each group produces two linked transactions. The first
' moves the amount from the transfers account to a transitory account in the group's currency and
' seats. The second moves it from the transitory account to the sends account at the project's
' seat, with IdValuta 1001. The module-level totals EuroRicevutiC_Trasf and EuroGiratiC_Trasf stop
' the walk once the cap is reached.
Partial Module ChiusurPerFineEsModuliReg

    ''' <summary>
    ''' Before the call, EuroInviatiC_Trasf must hold the amount to match, and the ChiusurPerFineEs
    ''' form must carry DataFine, DataTransazione and DescrizioneC_Trasf. C_rig selects the grid row
    ''' whose "idprogetto" cell names the project. Every row this method inserts takes its date and
    ''' description from that form.
    ''' </summary>
    Public Sub AggiornaLggRicevuti(ByVal DataGridC_Trasf As Object, ByVal C_rig As Integer, ByVal C_valuta1 As Double)


        ' The method returns before any query runs, and posts nothing, when IsNt reports true for
        ' the amount sent.
        If IsNt(EuroInviatiC_Trasf) Then Exit Sub

        ' iii is read after each AggiornaProgressivoPrimaNotaserie call and written as
        ' numerotransazione on every row that follows, until the next call.
        iii = 0
        ' Any error from here on goes to errori, which shows the message and jumps to uscita. Rows
        ' whose Update already ran are not undone anywhere in this method.
        On Error GoTo errori

        ' Importo is the euro net of deposits minus withdrawals and ImportoV the same net in the
        ' row's own currency. A negative Importo therefore means more was taken out of the account
        ' than put in.
        sql = "Select sum(Eurodepositi-europrelievi) As Importo,sum(importodepositi-importoprelievi) As ImportoV, idValuta,idsedecompetenza,idsedeamm"

        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " And  idprogettorendiconto  = " & DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
        ' BETWEEN includes both ends, so movements dated exactly on the fiscal-year start or on
        ' DataFine are counted. CDate fails on a DataFine text that is not a date, and errori then
        ' reports it.
        sql = sql & vbCrLf & " And datatransazione between " & StringaData(Id_DataEsercizio) & " And " & StringaData(CDate(ChiusurPerFineEs.DataFine.Text))

        ' Each result row is one currency plus competence seat plus administrative seat
        ' combination. All postings in one loop pass copy these three values from the current row.
        sql = sql & vbCrLf & " GROUP BY idValuta,idsedecompetenza,idsedeamm"


        ' Both totals start from zero on every call, so the cap applies to this project only.
        EuroGiratiC_Trasf = 0
        EuroRicevutiC_Trasf = 0
        ' ADODB cursor type 1 is keyset and lock type 2 is pessimistic.
        rrcd2.Open(sql, cn, 1, 2)
        ' A sent amount of zero or more uses the loop below, which counts upwards. A negative sent
        ' amount uses the mirrored loop in the Else branch, which counts downwards.
        If EuroInviatiC_Trasf >= 0 Then
            ' With EuroInviatiC_Trasf = 0 the condition is already true, because 0 >= 0, so
            ' nothing is posted. Otherwise the loop stops at the end of the groups or once the
            ' moved total reaches the amount sent.
            Do Until (rrcd2.EOF Or EuroGiratiC_Trasf >= EuroInviatiC_Trasf)
                N_Trans1 = 0

                ' The rows this query returns are never read. The recordset is opened only to
                ' provide AddNew for the first transaction's two rows.
                sql = "Select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, 1, 2)

                ' The first transaction number of this pass is taken here and stored in both
                ' N_Trans1 and N_Trans2. N_Trans2 is overwritten later by the second transaction's
                ' number.
                AggiornaProgressivoPrimaNotaserie(iii)

                N_Trans1 = iii
                N_Trans2 = iii

                EuroDaGirareC_TRasf = 0
                ' The sign is flipped so that a net withdrawal counts as received. For example,
                ' Importo -300 adds 300 to EuroRicevutiC_Trasf.
                EuroRicevutiC_Trasf = EuroRicevutiC_Trasf + Math.Round(rrcd2("importo").Value * -1, 2)
                ' The last group is trimmed so that no more than the sent amount is moved.
                ' Example: sent 500, moved 300, group Importo -400 gives received 700, which
                ' exceeds 500. The amount to move becomes 300 - 500 = -200, the currency amount is
                ' -200 times ImportoV/Importo, and the moved total is set to 500, which ends the
                ' loop.
                If EuroRicevutiC_Trasf > EuroInviatiC_Trasf Then
                    EuroDaGirareC_TRasf = Math.Round(EuroGiratiC_Trasf - EuroInviatiC_Trasf, 2)
                    ValutaDaGirareC_Trasf = Math.Round(EuroDaGirareC_TRasf * (rrcd2("importov").Value / rrcd2("importo").Value), 2)
                    EuroGiratiC_Trasf = EuroInviatiC_Trasf
                Else
                    ' A group that fits under the cap moves whole. With Importo -300, the moved
                    ' total grows by 300 and the amount to move keeps the group's sign, -300.
                    EuroGiratiC_Trasf = EuroGiratiC_Trasf + Math.Round(rrcd2("importo").Value * -1, 2)
                    EuroDaGirareC_TRasf = Math.Round(rrcd2("importo").Value, 2)
                    ValutaDaGirareC_Trasf = Math.Round(rrcd2("importov").Value, 2)
                End If


                ' First row of the first transaction: the transfers account, in the group's
                ' currency and seats.
                rrcd4.AddNew()

                ' Every inserted row gets this same fixed idprogetto. The project from the grid
                ' goes into idprogettorendiconto instead.
                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                rrcd4("IdSedeCompetenza").Value = rrcd2("IdSedeCompetenza").Value
                rrcd4("IdSedeAmm").Value = rrcd2("IdSedeAmm").Value

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = rrcd2("IdValuta").Value
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = ValutaDaGirareC_Trasf
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = EuroDaGirareC_TRasf
                ' These four checks keep every stored amount non-negative by moving a negative
                ' value to the other column as a positive one. With a move amount of -300,
                ' europrelievi -300 becomes eurodepositi 300, the side opposite the group's net
                ' balance.
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' This is the same account the query summed, so the row posts against the balance
                ' just read.
                rrcd4("idconto").Value = F_ContoTransfers()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre99:
                ' On Error Resume Next covers only the field assignments below. The errori handler
                ' is set again before each Update, so later Open and Update calls still report
                ' their errors.
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0


                ' Only when the row's currency is 1001 are the native amounts replaced by the euro
                ' amounts. Other currencies keep the value computed from ImportoV.
                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If

                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0

                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                ' The first row must be committed before AddNew on the same recordset starts the
                ' second row.
                rrcd4.Update()

                ' Second row of the same transaction, with the same number iii. Its deposit and
                ' withdrawal columns are the reverse of the first row's, so the pair balances.
                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                rrcd4("IdSedeCompetenza").Value = rrcd2("IdSedeCompetenza").Value
                rrcd4("IdSedeAmm").Value = rrcd2("IdSedeAmm").Value

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = rrcd2("IdValuta").Value
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                ' Here the amounts are assigned to the deposit columns. After the sign checks, a
                ' move amount of -300 ends up as europrelievi 300, against eurodepositi 300 on the
                ' first row.
                rrcd4("importodepositi").Value = ValutaDaGirareC_Trasf
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("europrelievi").Value = 0
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' The counterpart of the first row is the transitory account, so the moved amount
                ' sits there between the two transactions.
                rrcd4("idconto").Value = F_IdContoTransitorioE()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre991:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0

                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If

                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0

                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()


                ' The recordset is closed before P_AggiornaLoco runs for the finished transaction
                ' number and seat. It is opened again below for the second transaction.
                rrcd4.Close()
                P_AggiornaLoco(iii, Id_SedeGlobale)


                sql = "Select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, 1, 2)


                ' The second transaction gets its own number, which is kept in N_Trans2 for the
                ' link record.
                AggiornaProgressivoPrimaNotaserie(iii)
                rrcd4.AddNew()

                ' N_Trans1 keeps the first transaction's number and is replaced only when IsNt
                ' reports true for it.
                If IsNt(N_Trans1) Then N_Trans1 = iii
                N_Trans2 = iii

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                ' Unlike the first transaction, both seats here come from the project through
                ' Sede_progetto, not from the group.
                rrcd4("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                ' The second transaction is always written with currency 1001, whatever the
                ' group's currency was.
                rrcd4("IdValuta").Value = 1001
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = 0
                ' The native column receives the euro amount, not ValutaDaGirareC_Trasf. Lines
                ' further down copy the euro values into it again in any case.
                rrcd4("importoprelievi").Value = EuroDaGirareC_TRasf
                rrcd4("eurodepositi").Value = 0
                ' With a move amount of -300 this row ends as eurodepositi 300 on the transitory
                ' account, which balances the europrelievi 300 posted there by the first
                ' transaction.
                rrcd4("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                rrcd4("idconto").Value = F_IdContoTransitorioE()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre992:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0
                ' Here the copy is unconditional, because IdValuta was just set to 1001.
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value

                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0

                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()

                ' Last row of this pass: the counterpart on the sends account, with the same
                ' transaction number.
                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                rrcd4("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = 1001
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("importoprelievi").Value = 0
                ' After the sign checks, a move amount of -300 becomes europrelievi 300 on the
                ' sends account, matching the eurodepositi 300 on the transitory row above.
                rrcd4("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("europrelievi").Value = 0
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' The sends account receives the side opposite the transfers account, so the
                ' group's amount ends up moved between those two accounts.
                rrcd4("idconto").Value = F_ContoInvii()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre993:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()

                ' The group cursor advances before the link record is written. The loop test then
                ' checks the next group or the end of the groups.
                rrcd2.MoveNext()

                rrcd4.Close()
                ' Same bookkeeping call as after the first transaction, now for the second
                ' transaction's number.
                P_AggiornaLoco(iii, Id_SedeGlobale)


                ' rrct refers to the module's rrcd10 recordset. The cancel and close of rrcd10 at
                ' uscita therefore also cover an error raised while rrct is open.
                Dim rrct As ADODB.Recordset = rrcd10


                ' The link row is found by the first transaction's number together with the global
                ' seat.
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
                sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

                rrct.Open(sql, cn, 1, 2)

                ' A link row is created only if none exists. An existing row is reused and
                ' overwritten below.
                If rrct.EOF Then
                    rrct.AddNew()
                    rrct("idsede").Value = Id_SedeGlobale
                    ' The form name is shorter than 100 characters, so Left leaves it unchanged.
                    rrct("Form").Value = Left("ChiusurPerFineEs", 100)
                End If

                ' All four numbers are cleared first, so a reused row keeps no earlier
                ' NumeroTransazione2 or NumeroTransazione3.
                rrct("numerotransazione").Value = 0
                rrct("NumeroTransazione1").Value = 0
                rrct("NumeroTransazione2").Value = 0
                rrct("NumeroTransazione3").Value = 0

                ' Only the first two slots are filled: the first and the second transaction of
                ' this pass.
                If Not IsNt(N_Trans1) Then
                    rrct("numerotransazione").Value = N_Trans1
                End If
                If Not IsNt(N_Trans2) Then
                    rrct("NumeroTransazione1").Value = N_Trans2
                End If


                ' One link row is written per group, after both of the group's transactions.
                rrct.Update()
                rrct.Close()
                rrct = Nothing

            Loop
        Else
            ' Mirrored path for a negative sent amount: totals move downwards, and the cap is
            ' reached when the moved total falls to or below the amount sent.
            On Error GoTo errori
            ' With a negative sent amount, the starting moved total 0 is above it, so the loop
            ' runs at least once unless there are no groups.
            Do Until (rrcd2.EOF Or EuroGiratiC_Trasf <= EuroInviatiC_Trasf)
                N_Trans1 = 0

                sql = "Select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, 1, 2)

                EuroDaGirareC_TRasf = 0
                ' Same accumulation as the positive path: Importo 400 subtracts 400 from
                ' EuroRicevutiC_Trasf.
                EuroRicevutiC_Trasf = EuroRicevutiC_Trasf + Math.Round(rrcd2("importo").Value * -1, 2)
                ' Overshoot trim in the other direction. Example: sent -500, moved -300, group
                ' Importo 400 gives received -700, which is below -500. The amount to move becomes
                ' (-500 - (-300)) * -1 = 200, and the moved total is set to -500.
                If EuroRicevutiC_Trasf < EuroInviatiC_Trasf Then
                    EuroDaGirareC_TRasf = Math.Round((EuroInviatiC_Trasf - EuroGiratiC_Trasf) * (-1), 2)


                    ValutaDaGirareC_Trasf = Math.Round(EuroDaGirareC_TRasf * (rrcd2("importov").Value / rrcd2("importo").Value), 2)
                    EuroGiratiC_Trasf = EuroInviatiC_Trasf
                Else
                    ' A group that fits moves whole. With Importo 400, the moved total falls by
                    ' 400 and the amount to move stays 400.
                    EuroGiratiC_Trasf = EuroGiratiC_Trasf + Math.Round(rrcd2("importo").Value * (-1), 2)
                    EuroDaGirareC_TRasf = Math.Round(rrcd2("importo").Value, 2)
                    ValutaDaGirareC_Trasf = Math.Round(rrcd2("importov").Value, 2)
                End If

                ' In this path the first transaction number is taken after the amounts are worked
                ' out. The rows written afterwards are the same as in the positive path.
                AggiornaProgressivoPrimaNotaserie(iii)
                N_Trans1 = iii
                N_Trans2 = iii

                ' With a positive move amount, such as 400, the sign checks leave europrelievi 400
                ' on the transfers account, the opposite side of a net deposit.
                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

                rrcd4("IdSedeCompetenza").Value = rrcd2("IdSedeCompetenza").Value
                rrcd4("IdSedeAmm").Value = rrcd2("IdSedeAmm").Value

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = rrcd2("IdValuta").Value
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = ValutaDaGirareC_Trasf
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' As in the positive path, the first row posts against the transfers account that
                ' the query summed.
                rrcd4("idconto").Value = F_ContoTransfers()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre4:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0

                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If
                'Chiusurper fine es
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                'Chiusurper fine es
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                ' The first row is committed before AddNew on the same recordset starts the
                ' transitory row.
                rrcd4.Update()

                ' Transitory row of the first transaction, with reversed columns. A move amount of
                ' 400 stays eurodepositi 400.
                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                rrcd4("IdSedeCompetenza").Value = rrcd2("IdSedeCompetenza").Value
                rrcd4("IdSedeAmm").Value = rrcd2("IdSedeAmm").Value

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = rrcd2("IdValuta").Value
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = ValutaDaGirareC_Trasf
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("europrelievi").Value = 0
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' The moved amount is parked on the transitory account until the second
                ' transaction takes it out.
                rrcd4("idconto").Value = F_IdContoTransitorioE()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre5:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0
                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If
                'Chiusurper fine es
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                'Chiusurper fine es
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()

                rrcd4.Close()
                P_AggiornaLoco(iii, Id_SedeGlobale)

                ' The recordset is opened again only to provide AddNew for the second
                ' transaction's rows.
                sql = "Select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, 1, 2)

                ' Second transaction number. N_Trans1 keeps the first one unless IsNt reports true
                ' for it.
                AggiornaProgressivoPrimaNotaserie(iii)
                If IsNt(N_Trans1) Then N_Trans1 = iii
                N_Trans2 = iii

                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                ' Project seat via Sede_progetto, with currency 1001, as in the positive path.
                rrcd4("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = 1001
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = EuroDaGirareC_TRasf
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = EuroDaGirareC_TRasf
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' A move amount of 400 becomes europrelievi 400 here, taking out of the transitory
                ' account what the first transaction put in.
                rrcd4("idconto").Value = F_IdContoTransitorioE()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre6:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                'Chiusurper fine es
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                'Chiusurper fine es
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()

                rrcd4.AddNew()

                rrcd4("idprogetto").Value = 10000001
                rrcd4("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value


                rrcd4("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
                rrcd4("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)

                rrcd4("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("dataFattura").Value = ChiusurPerFineEs.DataTransazione.Text
                rrcd4("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text

                rrcd4("Description").Value = ChiusurPerFineEs.DescrizioneC_Trasf.Text
                rrcd4("IdValuta").Value = 1001
                rrcd4("Definito").Value = -1
                rrcd4("idContatto").Value = 0
                rrcd4("idsede").Value = Id_SedeGlobale
                rrcd4("numerotransazione").Value = iii
                rrcd4("eurodepositi").Value = 0
                rrcd4("importodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = EuroDaGirareC_TRasf
                rrcd4("europrelievi").Value = 0
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If

                ' The sends-account row gets eurodepositi 400, the side opposite the transfers
                ' row.
                rrcd4("idconto").Value = F_ContoInvii()

                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
erre7:
                On Error Resume Next
                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                'Chiusurper fine es
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                'Chiusurper fine es
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
                rrcd4("Darerendiconto").Value = 0
                rrcd4("AvereRendiconto").Value = 0

                On Error GoTo errori
                rrcd4.Update()

                ' The group cursor advances before the link record, as in the positive path.
                rrcd2.MoveNext()

                rrcd4.Close()
                P_AggiornaLoco(iii, Id_SedeGlobale)

                ' Same shared rrcd10 recordset as the positive path, so the cleanup at uscita
                ' covers it.
                Dim rrct As ADODB.Recordset = rrcd10


                ' The link row is looked up by the first transaction number and the global seat,
                ' then created or reused.
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
                sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

                rrct.Open(sql, cn, 1, 2)

                If rrct.EOF Then
                    rrct.AddNew()
                    rrct("idsede").Value = Id_SedeGlobale
                    rrct("Form").Value = Left("ChiusurPerFineEs", 100)
                End If

                ' Stale slots are cleared, then only the two transaction numbers of this pass are
                ' written.
                rrct("numerotransazione").Value = 0
                rrct("NumeroTransazione1").Value = 0
                rrct("NumeroTransazione2").Value = 0
                rrct("NumeroTransazione3").Value = 0


                If Not IsNt(N_Trans1) Then
                    rrct("numerotransazione").Value = N_Trans1
                End If
                If Not IsNt(N_Trans2) Then
                    rrct("NumeroTransazione1").Value = N_Trans2
                End If

                ' One link row per group, written after both of the group's transactions.
                rrct.Update()
                rrct.Close()
                rrct = Nothing

            Loop
        End If

' Reached both at normal completion and from errori. Errors are ignored here, so every cleanup
' step runs even on a recordset that is already closed.
uscita:
        On Error Resume Next
        ' The group cursor is closed whether the loop ended by the cap or by running out of
        ' groups.
        rrcd2.Close()
        ' A row left pending by an error is dropped first, because Close refuses a pending row
        ' and the next project's call could not open the recordset again.
        rrcd4.CancelUpdate()
        rrcd4.Close()
        ' The link recordset is handled the same way, so an unfinished link row does not block the
        ' next call.
        rrcd10.CancelUpdate()
        rrcd10.Close()
        ' Exit Sub keeps normal completion from falling into the error handler below.
        Exit Sub
' The handler shows the message, and Resume uscita goes to the closing steps above, so posting
' stops after an error reported here.
errori:
        MsgBox(Err.Description)
        Resume uscita
    End Sub

End Module
