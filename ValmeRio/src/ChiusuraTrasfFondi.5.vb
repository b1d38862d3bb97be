' For the project in the current row of DataGridC_Trasf, the code totals, per currency other than
' 1001, the entries dated before DataFine on the F_ContoInvii account. For each currency it writes
' two mirrored pairs to partitadoppia. The first pair moves the currency amount from that account
' to the F_IdContoTransitorioE account. The second pair moves the euro amount back in currency
' 1001. It then totals the euro balance of the F_ContoTransfersDaLoco account for C_Progetto and
' writes one more 1001 pair between that account and F_ContoInvii. rrcd1 reads the totals, rrcd4
' receives the new rows, and each pair shares a number from AggiornaProgressivoPrimaNotaserie that
' is then passed to P_AggiornaLoco.
Imports ADODB

Partial Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Preconditions: DataGridC_Trasf must have a current row, since CurrentRow.Index is read
    ''' without a check. DataFine.Text and DataTransazione.Text must hold usable dates, because
    ''' CDate throws otherwise. rrcd1 and rrcd4 must be closed on entry, since ADO refuses to Open a
    ''' recordset that is already open. C_rig, iii, sql, EuroInviatiC_Trasf and both recordsets are
    ''' declared outside this method and are overwritten here.
    ''' </summary>
    Private Sub Aggiorna_Lgg_TrasfDaLoco()
        ' idvalutaA is only read by the compensation rows at the end; inside the per-currency loop
        ' the currency comes from rrcd1 or the literal 1001.
        Dim idvalutaA As Integer
        ' The grid row index is captured once and used for most field writes, while the two
        ' queries read CurrentRow.Index directly; both agree only as long as the current row does
        ' not change during the method.
        C_rig = DataGridC_Trasf.CurrentRow.Index

        ' iii is reset before the first call to AggiornaProgressivoPrimaNotaserie, whose value for
        ' iii then becomes the numerotransazione shared by each pair of rows.
        iii = 0
        sql = "select sum(Eurodepositi-europrelievi) as Importo"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells.Item("idprogetto").Value
        ' The date filter is a strict less-than against the text that MinoreStringaData builds
        ' from DataFine, so only entries before that boundary count toward any total in this
        ' method.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        ' Starting at 0 means that when the query returns no row, or IsNt rejects the sum, the
        ' IsNt check below sees 0 rather than a value left over from an earlier call.
        EuroInviatiC_Trasf = 0
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(rrcd1.Fields.Item("importo").Value) Then
                    ' This euro total only gates the per-currency section; the loop writes amounts
                    ' taken from rrcd1 fields, not from EuroInviatiC_Trasf.
                    EuroInviatiC_Trasf = rrcd1.Fields.Item("importo").Value
                End If
            End If
            ' rrcd1 is closed here so the same recordset object can be reopened for the grouped
            ' query.
            .Close()
        End With
        ' The per-currency section runs only when IsNt reports false for the euro total; the empty
        ' Then branch skips straight to the compensation part.
        If IsNt(EuroInviatiC_Trasf) Then
        Else
            ' This query excludes currency 1001 and returns one row per currency with both the euro total and the currency
            ' total. The currency total feeds the importo columns and the euro total feeds the
            ' euro columns of the first pair.
            sql = "select sum(Eurodepositi-europrelievi) as Importo,sum(importodepositi-importoprelievi) as ImportoV,idValuta"
            sql = sql & vbCrLf & " from partitadoppia"
            sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ")" & " and not idValuta = 1001"
            sql = sql & vbCrLf & " and  idprogettorendiconto  = " & DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells.Item("idprogetto").Value
            sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
            sql = sql & vbCrLf & " group by idValuta"
            ' Each row of this recordset is one currency; when it returns no rows the loop body
            ' never runs and no currency pairs are written.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not rrcd1.EOF

                ' rrcd4 is reopened on every iteration because it is closed after each pair; the
                ' filter on idtransazione = 0 gives a recordset used only as a target for AddNew,
                ' and no existing row is read from it.
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                'RIGA SOLDI INVIATI

                idvalutaA = 1001
                ' Both rows of this first pair take numerotransazione from iii as it stands after
                ' this call.
                Call AggiornaProgressivoPrimaNotaserie(iii)
                'scrive riga quanto inviato
                rrcd4.AddNew()
                ' Every row written by this method uses the same constant idprogetto, while the
                ' grid's project goes into idprogettorendiconto and drives the sede lookups.
                rrcd4.Fields.Item("idprogetto").Value = 10000001
                rrcd4.Fields.Item("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
                rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields.Item("IdValuta").Value = rrcd1.Fields.Item("IdValuta").Value
                rrcd4.Fields.Item("Definito").Value = -1
                rrcd4.Fields.Item("idContatto").Value = 0
                rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
                rrcd4.Fields.Item("numerotransazione").Value = iii
                rrcd4.Fields.Item("eurodepositi").Value = 0
                rrcd4.Fields.Item("importodepositi").Value = 0
                ' Row one goes on the F_ContoInvii account as an outflow: the currency total goes
                ' to importoprelievi and the euro total to europrelievi. Example: ImportoV 1000
                ' and Importo 900 give importoprelievi 1000 and europrelievi 900.
                rrcd4.Fields.Item("importoprelievi").Value = rrcd1.Fields.Item("importov").Value
                rrcd4.Fields.Item("eurodepositi").Value = 0
                rrcd4.Fields.Item("europrelievi").Value = rrcd1.Fields.Item("importo").Value
                ' The four sign checks move a negative amount to the opposite column as a positive
                ' one, so no column stays negative. Example: Importo -250 gives europrelievi -250,
                ' which becomes eurodepositi 250 and europrelievi 0. The later check on
                ' eurodepositi then sees 250 and leaves it.
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields.Item("europrelievi").Value = 0
                End If
                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields.Item("eurodepositi").Value = 0
                End If
                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields.Item("importoprelievi").Value = 0
                End If
                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields.Item("importodepositi").Value = 0
                End If
                ' IdGruppo is derived from idconto through Conto_Collegato, so idconto must be set
                ' before this line.
                rrcd4.Fields.Item("idconto").Value = F_ContoInvii()
                rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
                ' On Error Resume Next stays in force from here until the On Error GoTo 0 below. Any
                ' statement in between that raises an error is skipped and the next one runs. The
                ' repeated statements further down do the same for their own rows.
                On Error Resume Next
                rrcd4.Fields.Item("DValuta").Value = 0
                rrcd4.Fields.Item("AValuta").Value = 0
                ' Rows from the grouped query never carry currency 1001, because the NOT condition
                ' also drops Null currencies. The copy from euro to currency columns therefore
                ' does not fire in this row; it matters in the rows written with IdValuta 1001.
                If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
                End If
                ' Multiplying by 0 leaves DValuta and AValuta at zero whenever the currency
                ' columns are numeric.
                rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
                On Error GoTo 0
                rrcd4.Fields.Item("Darerendiconto").Value = 0
                rrcd4.Fields.Item("AvereRendiconto").Value = 0
                ' Update commits row one before AddNew starts row two on the same recordset.
                rrcd4.Update()

                'RIGA SOLDI AL FONDO
                rrcd4.AddNew()
                rrcd4.Fields.Item("idprogetto").Value = 10000001
                rrcd4.Fields.Item("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
                rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields.Item("IdValuta").Value = rrcd1.Fields.Item("IdValuta").Value
                rrcd4.Fields.Item("Definito").Value = -1
                rrcd4.Fields.Item("idContatto").Value = 0
                rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
                rrcd4.Fields.Item("numerotransazione").Value = iii
                rrcd4.Fields.Item("eurodepositi").Value = 0

                ' Row two mirrors row one on the F_IdContoTransitorioE account: the currency and
                ' euro totals go to the deposit columns. With ImportoV 1000 and Importo 900 it
                ' shows importodepositi 1000 and eurodepositi 900.
                rrcd4.Fields.Item("importodepositi").Value = rrcd1.Fields.Item("importov").Value
                rrcd4.Fields.Item("importoprelievi").Value = 0
                rrcd4.Fields.Item("eurodepositi").Value = rrcd1.Fields.Item("importo").Value
                rrcd4.Fields.Item("europrelievi").Value = 0
                ' The europrelievi and importoprelievi checks cannot fire here, since both columns
                ' were just set to 0. A negative total is handled by the deposit checks. For
                ' example, Importo -900 becomes europrelievi 900, matching the eurodepositi 900 of
                ' row one.
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields.Item("europrelievi").Value = 0
                End If
                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields.Item("eurodepositi").Value = 0
                End If
                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields.Item("importoprelievi").Value = 0
                End If
                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields.Item("importodepositi").Value = 0
                End If
                rrcd4.Fields.Item("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
                On Error Resume Next
                rrcd4.Fields.Item("DValuta").Value = 0
                rrcd4.Fields.Item("AValuta").Value = 0
                If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
                End If
                rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
                On Error GoTo 0
                rrcd4.Fields.Item("Darerendiconto").Value = 0
                rrcd4.Fields.Item("AvereRendiconto").Value = 0
                rrcd4.Update()
                ' rrcd4 is closed and both rows are saved before P_AggiornaLoco receives the
                ' pair's number.
                rrcd4.Close()
                P_AggiornaLoco(iii, Id_SedeGlobale)

                'RIGA SOLDI INVIATI IN EURO
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' A fresh call gives this euro pair its own numerotransazione, separate from the
                ' currency pair above.
                Call AggiornaProgressivoPrimaNotaserie(iii)
                'scrive riga quanto inviato
                rrcd4.AddNew()
                rrcd4.Fields.Item("idprogetto").Value = 10000001
                rrcd4.Fields.Item("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
                rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields.Item("IdValuta").Value = 1001
                rrcd4.Fields.Item("Definito").Value = -1
                rrcd4.Fields.Item("idContatto").Value = 0
                rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
                rrcd4.Fields.Item("numerotransazione").Value = iii
                rrcd4.Fields.Item("eurodepositi").Value = 0
                rrcd4.Fields.Item("importodepositi").Value = 0
                rrcd4.Fields.Item("importoprelievi").Value = 0
                rrcd4.Fields.Item("eurodepositi").Value = 0
                ' Row three puts the euro total on the outflow side; the sign checks below flip it
                ' into eurodepositi when the total is negative.
                rrcd4.Fields.Item("europrelievi").Value = rrcd1.Fields.Item("importo").Value
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields.Item("europrelievi").Value = 0
                End If
                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields.Item("eurodepositi").Value = 0
                End If
                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields.Item("importoprelievi").Value = 0
                End If
                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields.Item("importodepositi").Value = 0
                End If
                rrcd4.Fields.Item("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
                On Error Resume Next
                rrcd4.Fields.Item("DValuta").Value = 0
                rrcd4.Fields.Item("AValuta").Value = 0
                ' The copy is unconditional here because IdValuta was fixed to 1001 above, so the
                ' currency columns end up equal to the euro columns.
                rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
                rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
                On Error GoTo 0
                rrcd4.Fields.Item("Darerendiconto").Value = 0
                rrcd4.Fields.Item("AvereRendiconto").Value = 0
                rrcd4.Update()

                'scrive riga quanto inviato
                rrcd4.AddNew()
                rrcd4.Fields.Item("idprogetto").Value = 10000001
                rrcd4.Fields.Item("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
                rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields.Item("IdValuta").Value = 1001
                rrcd4.Fields.Item("Definito").Value = -1
                rrcd4.Fields.Item("idContatto").Value = 0
                rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
                rrcd4.Fields.Item("numerotransazione").Value = iii
                rrcd4.Fields.Item("eurodepositi").Value = 0
                rrcd4.Fields.Item("importodepositi").Value = 0
                rrcd4.Fields.Item("importoprelievi").Value = 0
                ' Row four is the inflow side of the euro pair on F_ContoInvii. Example: Importo
                ' 900 gives eurodepositi 900 and importodepositi 900 after the copy below, while
                ' row three shows europrelievi 900 on the transitory account.
                rrcd4.Fields.Item("eurodepositi").Value = rrcd1.Fields.Item("importo").Value
                rrcd4.Fields.Item("europrelievi").Value = 0
                If rrcd4.Fields.Item("europrelievi").Value < 0 Then
                    rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
                    rrcd4.Fields.Item("europrelievi").Value = 0
                End If
                If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
                    rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
                    rrcd4.Fields.Item("eurodepositi").Value = 0
                End If
                If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
                    rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
                    rrcd4.Fields.Item("importoprelievi").Value = 0
                End If
                If rrcd4.Fields.Item("importodepositi").Value < 0 Then
                    rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
                    rrcd4.Fields.Item("importodepositi").Value = 0
                End If
                rrcd4.Fields.Item("idconto").Value = F_ContoInvii()
                rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
                On Error Resume Next
                rrcd4.Fields.Item("DValuta").Value = 0
                rrcd4.Fields.Item("AValuta").Value = 0
                rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
                rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
                rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
                rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
                On Error GoTo 0
                rrcd4.Fields.Item("Darerendiconto").Value = 0
                rrcd4.Fields.Item("AvereRendiconto").Value = 0
                rrcd4.Update()
                rrcd4.Close()

                ' P_AggiornaLoco runs once per pair, here with the number obtained for the euro
                ' pair.
                P_AggiornaLoco(iii, Id_SedeGlobale)

                ' This open and close writes nothing, and it leaves rrcd4 closed before the next
                ' iteration reopens it.
                sql = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd4.Close()
                ' Advancing rrcd1 moves to the next currency; the loop ends at EOF.
                rrcd1.MoveNext()
            Loop
            rrcd1.Close()
        End If
        'la scritture con euro iniziali
        'COMPENSAZIONE
        EuroInviatiC_Trasf = 0
        sql = "select sum(Eurodepositi-europrelievi) as Importo"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfersDaLoco() & ")"
        ' This total filters on C_Progetto, not on the grid row used by the per-currency section.
        sql = sql & vbCrLf & " and  idprogettorendiconto  = " & C_Progetto
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(rrcd1.Fields.Item("importo").Value) Then
                    EuroInviatiC_Trasf = rrcd1.Fields.Item("importo").Value
                End If
            End If
            .Close()
        End With
        ' When IsNt reports true for the total, nothing more is written and no further
        ' P_AggiornaLoco call is made.
        If IsNt(EuroInviatiC_Trasf) Then Exit Sub
        sql = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With idvalutaA at 1001, both compensation rows take the branch that copies the euro
        ' columns into the currency columns.
        idvalutaA = 1001
        Call AggiornaProgressivoPrimaNotaserie(iii)
        'scrive riga quanto inviato
        rrcd4.AddNew()
        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
        rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
        rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
        rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
        rrcd4.Fields.Item("IdValuta").Value = idvalutaA
        rrcd4.Fields.Item("Definito").Value = -1
        rrcd4.Fields.Item("idContatto").Value = 0
        rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
        rrcd4.Fields.Item("numerotransazione").Value = iii
        rrcd4.Fields.Item("eurodepositi").Value = 0
        rrcd4.Fields.Item("importodepositi").Value = 0
        rrcd4.Fields.Item("importoprelievi").Value = 0
        ' The first compensation row posts the total on the F_ContoTransfersDaLoco account.
        ' Example: a total of 400 gives eurodepositi 400, while -400 is flipped by the checks
        ' below into europrelievi 400.
        rrcd4.Fields.Item("eurodepositi").Value = EuroInviatiC_Trasf
        rrcd4.Fields.Item("europrelievi").Value = 0
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        rrcd4.Fields.Item("idconto").Value = F_ContoTransfersDaLoco()
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If
        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo 0
        rrcd4.Fields.Item("Darerendiconto").Value = 0
        rrcd4.Fields.Item("AvereRendiconto").Value = 0
        rrcd4.Update()

        'riga COMPENSAZIONE AL FONDO
        rrcd4.AddNew()
        ' The second compensation row mirrors the first on F_ContoInvii with the total as an
        ' outflow. With 400 it shows europrelievi 400; with -400 it becomes eurodepositi 400.
        rrcd4.Fields.Item("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
        rrcd4.Fields.Item("IdSedeAmm").Value = Sede_progetto(C_Progetto)
        rrcd4.Fields.Item("idContatto").Value = 0
        rrcd4.Fields.Item("idprogetto").Value = 10000001
        rrcd4.Fields.Item("idprogettorendiconto").Value = C_Progetto
        rrcd4.Fields.Item("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields.Item("dataFattura").Value = DataTransazione.Text
        rrcd4.Fields.Item("DataReport").Value = DataTransazione.Text
        rrcd4.Fields.Item("Description").Value = DescrizioneC_Trasf.Text
        rrcd4.Fields.Item("IdValuta").Value = idvalutaA
        rrcd4.Fields.Item("Definito").Value = -1
        rrcd4.Fields.Item("idContatto").Value = 0
        rrcd4.Fields.Item("idsede").Value = Id_SedeGlobale
        rrcd4.Fields.Item("numerotransazione").Value = iii
        rrcd4.Fields.Item("importodepositi").Value = 0
        rrcd4.Fields.Item("importoprelievi").Value = 0
        rrcd4.Fields.Item("eurodepositi").Value = 0
        rrcd4.Fields.Item("europrelievi").Value = 0
        rrcd4.Fields.Item("europrelievi").Value = EuroInviatiC_Trasf
        If rrcd4.Fields.Item("europrelievi").Value < 0 Then
            rrcd4.Fields.Item("eurodepositi").Value = rrcd4.Fields.Item("europrelievi").Value * -1
            rrcd4.Fields.Item("europrelievi").Value = 0
        End If
        If rrcd4.Fields.Item("eurodepositi").Value < 0 Then
            rrcd4.Fields.Item("europrelievi").Value = rrcd4.Fields.Item("eurodepositi").Value * -1
            rrcd4.Fields.Item("eurodepositi").Value = 0
        End If
        If rrcd4.Fields.Item("importoprelievi").Value < 0 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("importoprelievi").Value * -1
            rrcd4.Fields.Item("importoprelievi").Value = 0
        End If
        If rrcd4.Fields.Item("importodepositi").Value < 0 Then
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("importodepositi").Value * -1
            rrcd4.Fields.Item("importodepositi").Value = 0
        End If
        rrcd4.Fields.Item("idconto").Value = F_ContoInvii()
        rrcd4.Fields.Item("IdGruppo").Value = Conto_Collegato(rrcd4.Fields.Item("idconto").Value)
        On Error Resume Next
        rrcd4.Fields.Item("DValuta").Value = 0
        rrcd4.Fields.Item("AValuta").Value = 0
        If rrcd4.Fields.Item("IdValuta").Value = 1001 Then
            rrcd4.Fields.Item("importodepositi").Value = rrcd4.Fields.Item("eurodepositi").Value
            rrcd4.Fields.Item("importoprelievi").Value = rrcd4.Fields.Item("europrelievi").Value
        End If
        rrcd4.Fields.Item("DValuta").Value = rrcd4.Fields.Item("importodepositi").Value * 0
        rrcd4.Fields.Item("AValuta").Value = rrcd4.Fields.Item("importoprelievi").Value * 0
        On Error GoTo 0
        rrcd4.Fields.Item("Darerendiconto").Value = 0
        rrcd4.Fields.Item("AvereRendiconto").Value = 0
        ' Both compensation rows share the iii obtained before the first one and are committed
        ' before rrcd4 is closed.
        rrcd4.Update()
        rrcd4.Close()

        ' P_AggiornaLoco is called with the compensation pair's number after both rows are saved.
        P_AggiornaLoco(iii, Id_SedeGlobale)

        ' sql still holds the select on idtransazione = 0, so this reopens the same empty target
        ' and closes it again without writing anything.
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.Close()

    End Sub

End Class
