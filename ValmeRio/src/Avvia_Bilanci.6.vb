' Builds a two-sided balance table, BilancioSezioniContra, from the rows of EstrazioneBilancioRpt
' and then opens an Access report over it. After checking the form's dates, Command11_NoIdGroup
' runs four row-by-row passes over the extraction (idmacro 1, 2, 4 and 3). These passes put debit
' amounts in the D columns and sign-reversed credit amounts in the A columns of paired rows.
' Whenever the group key (and, in the later passes, the project or area) changes, a running
' subtotal is written onto the last row of the range just closed. Four aggregate passes then write
' totals per group initial and per area and project, and the form's filter values are stamped on
' every row. All passes share rrcd1, rrcd2, the Mem* break keys and the Importo* accumulators, so
' each pass relies on the resets placed between them.
Imports ADODB

Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns any value into text that can sit inside a quoted SQL literal. Concatenating with an
    ''' empty string first yields a string, then each single quote is doubled, so L'Aquila becomes
    ''' L''Aquila and the literal does not end early. Every IdGroup placed between quotes in the
    ''' queries below goes through here.
    ''' </summary>
    Private Shared Function TestoSql(ByVal valore As Object) As String
        Return Replace(CStr(valore & ""), "'", "''")
    End Function

    ''' <summary>
    ''' Entry point of the report run. It returns early, with focus on a date box, when either date
    ''' is empty or not a date. Otherwise it fills BilancioSezioniContra pass by pass and ends by
    ''' opening one of five Access reports. A failure to open any source recordset jumps to
    ''' ErrApertura, which shows the message and leaves the remaining passes undone.
    ''' </summary>
    Private Sub Command11_NoIdGroup()

        ' IsNt is checked first so an empty field shows the incomplete-data message; the IsDate
        ' tests below catch text that is filled in but not a date.
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If


        ' A filled but unparsable value such as abc only moves focus back to the box and returns,
        ' with no message shown.
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        ' Runs only once both dates have passed the checks above.
        CaricaBilancioCee()


        ' Empty sede and project filters become 0 before they are handed to
        ' StampaBilancioPdCAgenzia.
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If


        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If

        If Not Check3.CheckState = CheckState.Checked Then
            Check3.CheckState = CheckState.Unchecked

        End If


        ' Break keys and running totals are module-level state shared by every pass; they are
        ' cleared here so nothing carries over from an earlier run.
        MemOrdine = 0
        MemIdMacro = 0
        MemIdAreaBil = 0
        memIdPr = 0
        MemIdGruppi = ""

        ImportoD = 0
        ImportoSottocontoD = 0
        ImportoContoD = 0
        ImportoMastroD = 0

        ImportoA = 0
        ImportoSottocontoA = 0
        ImportoContoA = 0
        ImportoMastroA = 0


        ' Called before any read of EstrazioneBilancioRpt. It receives the period as the date
        ' boxes' text, the project, the currency text Euro, the sede, state and donor filters, and
        ' three check box states.
        StampaBilancioPdCAgenzia(DataInizio.Text, DataFine.Text, C_Progetto, "Euro", C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, -1, Check7.CheckState)

        ' First pass: extraction rows with idmacro 1 become the debit side of idmacro 1 rows in
        ' BilancioSezioniContra. The loop compares each row's IdGroup with the previous row's, so
        ' this ordering decides where group breaks fall.
        sql = "select * from EstrazioneBilancioRpt where idmacro = 1"
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " IsoValuta, Inizio, Fine, Ordine,   IDMacro, IdAreaBil, IdProgettoRendiconto,  IdGruppi,  Contoreport,  Saldo"
L0:
        ' If Open raises, ErrApertura shows the error and leaves the routine.
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here each failing statement is skipped and the next one runs, so a field error or a
        ' write on an empty recordset does not stop the pass.
        On Error Resume Next
        ' On an empty extraction the progress bar stays hidden, the Mem* keys keep their previous
        ' values and the loop body never runs.
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            ' One bar step per row: with Maximum 100 and 8 rows, Passi is 12.5. The count is read
            ' after MoveLast, and MoveFirst then rewinds so the loop starts at the first row.
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi


            rrcd2.MoveFirst()

            ' The break keys start from the first row, so that row does not trigger a subtotal
            ' write for an empty group.
            MemIdGruppi = rrcd2.Fields("IdGroup").Value

            memIdPr = rrcd2.Fields("idprogettorendiconto").Value
            MemIdAreaBil = rrcd2.Fields("idareabil").Value
            MemIdMacro = rrcd2.Fields("IdMacro").Value
            MemOrdine = rrcd2.Fields("ordine").Value
        End If

        With rrcd1


            Do Until rrcd2.EOF
                ' Group break: the previous group is complete, so its debit subtotal goes onto its
                ' last row before the accumulators are cleared for the new group.
                If Not MemIdGruppi = rrcd2.Fields("IdGroup").Value Then
                    sql = "select * from BilancioSezioniContra "

                    ' LIKE with a pattern holding no % or _ matches the exact value; an IdGroup
                    ' containing those characters would match more rows.
                    sql = sql & vbCrLf & " where idgroup like '" & TestoSql(MemIdGruppi) & "' "


                    sql = sql & vbCrLf & " and idmacro = 1"

                    sql = sql & vbCrLf & " order by id  "

                    ' Because the query orders by id, MoveLast lands on the group's row with the
                    ' highest id, which receives the subtotal.
                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If Not rrcd1.EOF Then
                        rrcd1.MoveLast()
                    End If

                    ' Worked example: a group with saldo 100 then 50 gets ImportoD 100 and 50 on
                    ' two rows, and ImportoSottocontoD 150 on the row with the higher id.
                    rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD

                    rrcd1.Update()
                    rrcd1.Close()


                    ' The key moves to the new group only after the subtotal is written, since the
                    ' query above needs the old value.
                    MemIdGruppi = rrcd2.Fields("IdGroup").Value


                    ' Both sides are cleared here even though this pass only adds to the D totals.
                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0
                End If

                ' Looks for a row of the same group whose ImportoD is still empty and reuses it;
                ' with none, a new row is added.
                sql = "select * from BilancioSezioniContra "

                sql = sql & vbCrLf & " where idgroup like '" & TestoSql(rrcd2.Fields("IdGroup").Value) & "'  and importod is null"

                sql = sql & vbCrLf & " and idmacro = 1"

                sql = sql & vbCrLf & " order by id  "

                ' Opening leaves the recordset on the first match, the lowest id, so free rows are
                ' filled in id order.
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1.Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                    ' A new row gets its group key and idmacro 1 here; a reused row already
                    ' carries them.
                    rrcd1.Fields("IdMacro").Value = 1
                End If


                ' Every D column is copied from the extraction row. On this side the amount keeps
                ' its sign, unlike the credit passes, which multiply saldo by -1.
                rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value
                rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                rrcd1.Fields("ordine").Value = 1
                rrcd1.Fields("IdMacro").Value = 1

                ' A non-empty Id_Area replaces the row's own area on every detail row written.
                If Not IsNt(Id_Area) Then
                    rrcd1.Fields("idareabil").Value = Id_Area
                Else
                    rrcd1.Fields("idareabil").Value = rrcd2.Fields("idareabil").Value
                End If
                rrcd1.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value

                rrcd1.Fields("IDMacroContiCogeD").Value = rrcd2.Fields("IdMacroCee").Value
                rrcd1.Fields("idgruppid").Value = rrcd2.Fields("IdGruppi").Value


                rrcd1.Fields("Naturad").Value = rrcd2.Fields("Natura").Value

                rrcd1.Fields("ContoReportD").Value = rrcd2.Fields("ContoReport").Value

                rrcd1.Fields("MastroD").Value = rrcd2.Fields("gruppi").Value

                rrcd1.Fields("ContoD").Value = rrcd2.Fields("sottogruppi").Value

                rrcd1.Fields("SottocontoD").Value = rrcd2.Fields("dettagli").Value
                rrcd1.Fields("ImportoD").Value = rrcd2.Fields("saldo").Value
                ' Attenzione qua
                ImportoSottocontoD += rrcd2.Fields("saldo").Value
                ' The three totals grow together, but this pass writes back only
                ' ImportoSottocontoD, at each group break and after the loop.
                ImportoContoD += rrcd2.Fields("saldo").Value
                ImportoMastroD += rrcd2.Fields("saldo").Value
                rrcd1.Update()
                rrcd1.Close()

                ' Bar advance: with Passi 12.5 the value goes 25, 37.5 and so on, reaching 112.5
                ' after the eighth row; that exceeds 100, so the bar wraps to 0.
                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


            ' The last group has no following row to cause a break, so its subtotal is written
            ' here, after the loop.
            sql = "select * from BilancioSezioniContra "

            sql = sql & vbCrLf & " where idgroup like '" & TestoSql(MemIdGruppi) & "' "


            sql = sql & vbCrLf & " and idmacro = 1"

            sql = sql & vbCrLf & " order by id  "

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                rrcd1.MoveLast()
            End If


            rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD

            rrcd1.Update()
            rrcd1.Close()

            ' Totals are cleared again so the credit pass starts from zero.
            ImportoD = 0
            ImportoSottocontoD = 0
            ImportoContoD = 0
            ImportoMastroD = 0

            ImportoA = 0
            ImportoSottocontoA = 0
            ImportoContoA = 0
            ImportoMastroA = 0


        End With
        Close_rrcd()


        ' Credit-side pass. Extraction rows with idmacro 2 fill the A columns of the idmacro 1
        ' rows.
        ' IdGruppi of the previous credit row, used to label the subtotal row of a closing group.
        Dim memIdGruppiA As Object = Nothing
        ' Each credit row fills the first row of its group whose ImportoA is still empty, so
        ' credit lines sit beside debit lines of the same group.
        sql = "select * from EstrazioneBilancioRpt where idmacro = 2"
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " IsoValuta, Inizio, Fine, Ordine,   IDMacro, IdAreaBil, IdProgettoRendiconto,  IdGruppi,  Contoreport,  Saldo"
L1:
        ' As in the first pass, only the Open is guarded by ErrApertura; a failure here ends the
        ' routine after the debit side has already been written.
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi

            rrcd2.MoveFirst()

            MemIdGruppi = rrcd2.Fields("IdGroup").Value
            memIdPr = rrcd2.Fields("idprogettorendiconto").Value
            MemIdAreaBil = rrcd2.Fields("idareabil").Value
            MemIdMacro = rrcd2.Fields("IdMacro").Value
            MemOrdine = rrcd2.Fields("ordine").Value
        End If

        With rrcd1


            Do Until rrcd2.EOF
                ' Credit group break: the subtotal goes on the last idmacro 1 row of the group
                ' just finished, whether or not that row holds a credit amount.
                If Not MemIdGruppi = rrcd2.Fields("IdGroup").Value Then
                    sql = "select * from BilancioSezioniContra "

                    sql = sql & vbCrLf & " where idgroup like '" & TestoSql(MemIdGruppi) & "' "


                    sql = sql & vbCrLf & " and idmacro = 1"

                    sql = sql & vbCrLf & " order by id  "

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    ' If the table has no row of the closing group, a subtotal row is added with
                    ' fixed values: the currency text Euro, the form's dates, project 10000001,
                    ' IDMacroContiCogeD 3, and area Id_Area or 0.
                    If rrcd1.EOF Then

                        rrcd1.AddNew()

                        rrcd1.Fields("IsoValuta").Value = "Euro"
                        rrcd1.Fields("DataInizio").Value = DataInizio.Text
                        rrcd1.Fields("DataFine").Value = DataFine.Text
                        rrcd1.Fields("ordine").Value = 1
                        rrcd1.Fields("IdMacro").Value = 1

                        If Not IsNt(Id_Area) Then
                            rrcd1.Fields("idareabil").Value = Id_Area
                        Else
                            rrcd1.Fields("idareabil").Value = 0
                        End If
                        rrcd1.Fields("idprogettorendiconto").Value = 10000001

                        rrcd1.Fields("IDMacroContiCogeD").Value = 3
                        rrcd1.Fields("idgruppia").Value = memIdGruppiA
                        rrcd1.Fields("IdGroup").Value = MemIdGruppi


                        rrcd1.Fields("Naturad").Value = "Patrimonio Attivo"
                        rrcd1.Fields("Naturaa").Value = "Patrimonio Passivo"

                    Else
                        rrcd1.MoveLast()
                    End If

                    ' Credit subtotal of the closing group, built from amounts whose sign was
                    ' reversed.
                    rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA

                    rrcd1.Update()
                    rrcd1.Close()


                    MemIdGruppi = rrcd2.Fields("IdGroup").Value


                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                End If

                sql = "select * from BilancioSezioniContra "

                ' This slot query has no ORDER BY, so which free row comes first is left to the
                ' database, whereas the debit pass orders by id.
                sql = sql & vbCrLf & " where idgroup like '" & TestoSql(rrcd2.Fields("IdGroup").Value) & "'  and importoa is null"

                sql = sql & vbCrLf & " and idmacro = 1"

                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' When a group has more credit rows than free rows, each extra credit row gets a
                ' new row. That row has the D-side defaults Naturad Oneri, IDMacroContiCogeD 3 and
                ' project 10000001, and no debit amount.
                If rrcd1.EOF Then
                    rrcd1.AddNew()

                    rrcd1.Fields("IsoValuta").Value = "Euro"
                    rrcd1.Fields("DataInizio").Value = DataInizio.Text
                    rrcd1.Fields("DataFine").Value = DataFine.Text
                    rrcd1.Fields("ordine").Value = 1
                    rrcd1.Fields("IdMacro").Value = 1

                    If Not IsNt(Id_Area) Then
                        rrcd1.Fields("idareabil").Value = Id_Area
                    Else
                        rrcd1.Fields("idareabil").Value = 0
                    End If
                    rrcd1.Fields("idprogettorendiconto").Value = 10000001

                    rrcd1.Fields("IDMacroContiCogeD").Value = 3
                    rrcd1.Fields("Naturad").Value = "Oneri"
                    rrcd1.Fields("idgruppia").Value = rrcd2.Fields("IdGruppi").Value
                    rrcd1.Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                End If

                ' The A columns are written whether the row was reused or added, so a reused debit
                ' row keeps its D columns and gains the credit ones.
                rrcd1.Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IdMacroCee").Value
                rrcd1.Fields("idgruppia").Value = rrcd2.Fields("IdGruppi").Value


                rrcd1.Fields("Naturaa").Value = rrcd2.Fields("Natura").Value

                rrcd1.Fields("contoreporta").Value = rrcd2.Fields("ContoReport").Value

                rrcd1.Fields("Mastroa").Value = rrcd2.Fields("gruppi").Value

                rrcd1.Fields("Contoa").Value = rrcd2.Fields("sottogruppi").Value

                rrcd1.Fields("Sottocontoa").Value = rrcd2.Fields("dettagli").Value
                ' Saldo is negated on the credit side: a saldo of -250 is stored as ImportoA 250
                ' and adds 250 to each A total.
                rrcd1.Fields("ImportoA").Value = rrcd2.Fields("saldo").Value * -1
                ImportoSottocontoA += rrcd2.Fields("saldo").Value * -1
                ImportoContoA += rrcd2.Fields("saldo").Value * -1
                ImportoMastroA += rrcd2.Fields("saldo").Value * -1
                ' Updated after each credit row so a later group break can label a new subtotal
                ' row with it.
                memIdGruppiA = rrcd2.Fields("IdGruppi").Value


                rrcd1.Update()
                rrcd1.Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


            ' If the idmacro 2 extraction was empty, MemIdGruppi still holds the first pass's last
            ' group and ImportoSottocontoA is 0, so that group's last row gets a credit subtotal
            ' of 0.
            sql = "select * from BilancioSezioniContra "

            ' The final credit subtotal is found by idgroup and idmacro 1, as inside the loop.
            sql = sql & vbCrLf & " where idgroup like '" & TestoSql(MemIdGruppi) & "' "

            sql = sql & vbCrLf & " and idmacro = 1 order by id "

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If Not rrcd1.EOF Then
                rrcd1.MoveLast()
            End If

            rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA

            rrcd1.Update()
            rrcd1.Close()

            ' Both sides start at zero for the third pass.
            ImportoD = 0
            ImportoSottocontoD = 0
            ImportoContoD = 0
            ImportoMastroD = 0

            ImportoA = 0
            ImportoSottocontoA = 0
            ImportoContoA = 0
            ImportoMastroA = 0


        End With
        Close_rrcd()

        '''     0perazioni Finanziarie
        sql = "select * from EstrazioneBilancioRpt where idmacro =4 "

        ' Third pass, idmacro 4 of the extraction: debit amounts go to rows with idmacro 2 and
        ' ordine 2, and a subtotal is kept per combination of group, project and area rather than
        ' per group alone.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " IsoValuta, Inizio, Fine, Ordine,   IDMacro, IdAreaBil, IdProgettoRendiconto,  IdGruppi,  Contoreport,  Saldo"
L2:
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        ' This replaces the Resume Next on the line before, so errors now jump to L4. A
        ' no-current-record error there adds a new row on rrcd1 and execution resumes after the
        ' failing statement; any other error just resumes.
        On Error GoTo L4
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi

            rrcd2.MoveFirst()

            MemIdGruppi = rrcd2.Fields("IdGroup").Value
            memIdPr = rrcd2.Fields("idprogettorendiconto").Value
            MemIdAreaBil = rrcd2.Fields("idareabil").Value
            MemIdMacro = rrcd2.Fields("IdMacro").Value
            MemOrdine = rrcd2.Fields("ordine").Value

        End If

        With rrcd1

            Do Until rrcd2.EOF


                ' A change of group closes the subtotal for the previous group, project and area;
                ' the Else branch below does the same when only the project changes. In both cases
                ' all Mem* keys are then reloaded from the current row.
                If Not MemIdGruppi = rrcd2.Fields("IdGroup").Value Then

                    sql = " select * from BilancioSezioniContra"
                    sql = sql & vbCrLf & " where "

                    ' Project and area go into the SQL as bare numbers. The lookup matches exactly
                    ' on group, project, area and idmacro 2.
                    sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                    sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                    sql = sql & vbCrLf & " and idmacro = 2"


                    sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    ' No row for that key yet, so a subtotal row is created. It carries the
                    ' previous keys, IDMacroContiCogeD 4 and Naturad Oneri, plus the currency and
                    ' dates of the current extraction row.
                    If rrcd1.EOF Then
                        'sottoconto

                        rrcd1.AddNew()


                        rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                        rrcd1.Fields("idareabil").Value = MemIdAreaBil
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("ordine").Value = 2

                        rrcd1.Fields("IdGroup").Value = MemIdGruppi

                        rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                        rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                        rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                        rrcd1.Fields("ordine").Value = 2
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("IDMacroContiCogeD").Value = 4
                        rrcd1.Fields("Naturad").Value = "Oneri"


                    Else
                        rrcd1.MoveLast()
                    End If
                    ' Written on the key's last row, or on the row just added.
                    rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD
                    rrcd1.Update()
                    rrcd1.Close()

                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdGruppi = rrcd2.Fields("IdGroup").Value



                    ' All break keys now come from the current row, which opens a new subtotal
                    ' range.
                    MemIdGruppi = rrcd2.Fields("IdGroup").Value
                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value
                    MemIdMacro = rrcd2.Fields("IdMacro").Value
                    MemOrdine = rrcd2.Fields("ordine").Value

                Else

                    ' Same group but a new project: the previous project's subtotal is closed with
                    ' the same lookup and defaults as a group change.
                    If Not memIdPr = rrcd2.Fields("idprogettorendiconto").Value Then

                        sql = " select * from BilancioSezioniContra"
                        sql = sql & vbCrLf & " where "

                        sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                        sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                        sql = sql & vbCrLf & " and idmacro = 2"


                        sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If rrcd1.EOF Then
                            rrcd1.AddNew()


                            rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                            rrcd1.Fields("idareabil").Value = MemIdAreaBil
                            rrcd1.Fields("IdMacro").Value = 2
                            rrcd1.Fields("ordine").Value = 2

                            rrcd1.Fields("IdGroup").Value = MemIdGruppi

                            rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                            rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                            rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                            rrcd1.Fields("ordine").Value = 2
                            rrcd1.Fields("IdMacro").Value = 2
                            rrcd1.Fields("IDMacroContiCogeD").Value = 4
                            rrcd1.Fields("Naturad").Value = "Oneri"
                        Else
                            rrcd1.MoveLast()
                        End If

                        rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD

                        rrcd1.Update()
                        rrcd1.Close()

                        ImportoD = 0
                        ImportoSottocontoD = 0
                        ImportoContoD = 0
                        ImportoMastroD = 0

                        ImportoA = 0
                        ImportoSottocontoA = 0
                        ImportoContoA = 0
                        ImportoMastroA = 0


                        memIdPr = rrcd2.Fields("idprogettorendiconto").Value


                        MemIdGruppi = rrcd2.Fields("IdGroup").Value
                        memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                        MemIdAreaBil = rrcd2.Fields("idareabil").Value
                        MemIdMacro = rrcd2.Fields("IdMacro").Value
                        MemOrdine = rrcd2.Fields("ordine").Value

                    End If

                End If

                ' Checked for every row, but it fires only when group and project match the
                ' previous keys and the area differs. After the branches above, the keys were
                ' reloaded from this row.
                If Not MemIdAreaBil = rrcd2.Fields("idareabil").Value Then
                    sql = " select * from BilancioSezioniContra"
                    sql = sql & vbCrLf & " where "

                    sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                    sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                    sql = sql & vbCrLf & " and idmacro = 2"

                    sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If rrcd1.EOF Then
                        rrcd1.AddNew()


                        rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                        rrcd1.Fields("idareabil").Value = MemIdAreaBil
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("ordine").Value = 2

                        rrcd1.Fields("IdGroup").Value = MemIdGruppi

                        rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                        rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                        rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                        rrcd1.Fields("ordine").Value = 2
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("IDMacroContiCogeD").Value = 4
                        rrcd1.Fields("Naturad").Value = "Oneri"
                    Else
                        rrcd1.MoveLast()
                    End If

                    rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD

                    rrcd1.Update()
                    rrcd1.Close()
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value

                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    MemIdGruppi = rrcd2.Fields("IdGroup").Value


                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value
                    MemIdMacro = rrcd2.Fields("IdMacro").Value
                    MemOrdine = rrcd2.Fields("ordine").Value

                End If


                ' Detail slot: a row of the same group, project and area with an empty ImportoD,
                ' lowest id first; otherwise a new row. At this point the break keys equal the
                ' current row's project and area.
                sql = "select * from BilancioSezioniContra "
                sql = sql & vbCrLf & " where idgroup like '" & TestoSql(rrcd2.Fields("IdGroup").Value) & "'  and importod is null"

                sql = sql & vbCrLf & " and idprogettorendiconto = " & memIdPr
                sql = sql & vbCrLf & " and idmacro = 2"
                sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                sql = sql & vbCrLf & " order by id  "

                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' A new row here gets its IdGroup from the assignment below, together with every
                ' other column.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If


                rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value
                rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                rrcd1.Fields("ordine").Value = 2
                rrcd1.Fields("IdMacro").Value = 2
                If Not IsNt(Id_Area) Then
                    rrcd1.Fields("idareabil").Value = Id_Area
                Else
                    rrcd1.Fields("idareabil").Value = rrcd2.Fields("idareabil").Value
                End If
                rrcd1.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value

                rrcd1.Fields("IDMacroContiCogeD").Value = rrcd2.Fields("IdMacroCee").Value
                rrcd1.Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value
                rrcd1.Fields("idgruppid").Value = rrcd2.Fields("IdGruppi").Value


                rrcd1.Fields("Naturad").Value = rrcd2.Fields("Natura").Value

                rrcd1.Fields("ContoReportD").Value = rrcd2.Fields("ContoReport").Value

                rrcd1.Fields("MastroD").Value = rrcd2.Fields("gruppi").Value

                rrcd1.Fields("ContoD").Value = rrcd2.Fields("sottogruppi").Value

                rrcd1.Fields("SottocontoD").Value = rrcd2.Fields("dettagli").Value
                rrcd1.Fields("ImportoD").Value = rrcd2.Fields("saldo").Value
                ' Attenzione qua
                ImportoSottocontoD += rrcd2.Fields("saldo").Value
                ' Debit amounts keep their sign, as in the first pass.
                ImportoContoD += rrcd2.Fields("saldo").Value
                ImportoMastroD += rrcd2.Fields("saldo").Value
                rrcd1.Update()
                rrcd1.Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


            ' Closes the last group, project and area range after the loop, with the same lookup
            ' and defaults as inside it.
            sql = " select * from BilancioSezioniContra"
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

            sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

            sql = sql & vbCrLf & " and idmacro = 2"

            sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()


                rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                rrcd1.Fields("idareabil").Value = MemIdAreaBil
                rrcd1.Fields("IdMacro").Value = 2
                rrcd1.Fields("ordine").Value = 2

                rrcd1.Fields("IdGroup").Value = MemIdGruppi

                rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                rrcd1.Fields("ordine").Value = 2
                rrcd1.Fields("IdMacro").Value = 2
                rrcd1.Fields("IDMacroContiCogeD").Value = 4
                rrcd1.Fields("Naturad").Value = "Oneri"

            Else
                rrcd1.MoveLast()
            End If

            rrcd1.Fields("ImportoSottocontoD").Value = ImportoSottocontoD

            rrcd1.Update()
            rrcd1.Close()

            ImportoD = 0
            ImportoSottocontoD = 0
            ImportoContoD = 0
            ImportoMastroD = 0

            ImportoA = 0
            ImportoSottocontoA = 0
            ImportoContoA = 0
            ImportoMastroA = 0


            rrcd1.Close()


        End With
        Close_rrcd()

        ' 5) Dati Sotto Contra 

        sql = "select * from EstrazioneBilancioRpt where idmacro = 3"
        ' Fourth pass, idmacro 3: credit amounts go onto idmacro 2 rows, pairing with the debit
        ' rows the third pass wrote under the same group, project and area.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " IsoValuta, Inizio, Fine, Ordine,   IDMacro, IdAreaBil, IdProgettoRendiconto,  IdGruppi,  Contoreport,  Saldo"
L3:
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Errors in the Open go to ErrApertura; inside the loop, each row switches handling to L4.
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi

            rrcd2.MoveFirst()

            MemIdGruppi = rrcd2.Fields("IdGroup").Value
            memIdPr = rrcd2.Fields("idprogettorendiconto").Value
            MemIdAreaBil = rrcd2.Fields("idareabil").Value
            MemIdMacro = rrcd2.Fields("IdMacro").Value
            MemOrdine = rrcd2.Fields("ordine").Value

        End If

        With rrcd1

            Do Until rrcd2.EOF
                ' Set again on every row, so a no-current-record error inside the loop adds a new
                ' row on rrcd1 and continues.
                On Error GoTo L4

                ' Credit breaks follow the third pass (group, then project, then area) but write
                ' ImportoSottocontoA. New subtotal rows still take the D-side defaults
                ' IDMacroContiCogeD 4 and Naturad Oneri.
                If Not MemIdGruppi = rrcd2.Fields("IdGroup").Value Then

                    sql = " select * from BilancioSezioniContra"
                    sql = sql & vbCrLf & " where "

                    sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                    sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                    sql = sql & vbCrLf & " and idmacro = 2"

                    sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If rrcd1.EOF Then
                        'sottoconto

                        rrcd1.AddNew()


                        rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                        rrcd1.Fields("idareabil").Value = MemIdAreaBil
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("ordine").Value = 2

                        rrcd1.Fields("IdGroup").Value = MemIdGruppi

                        rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                        rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                        rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                        rrcd1.Fields("ordine").Value = 2
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("IDMacroContiCogeD").Value = 4
                        rrcd1.Fields("Naturad").Value = "Oneri"


                    Else
                        rrcd1.MoveLast()
                    End If
                    rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA
                    rrcd1.Update()
                    rrcd1.Close()

                    MemIdGruppi = rrcd2.Fields("IdGroup").Value

                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    MemIdGruppi = rrcd2.Fields("IdGroup").Value
                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value
                    MemIdMacro = rrcd2.Fields("IdMacro").Value
                    MemOrdine = rrcd2.Fields("ordine").Value

                End If

                ' Separate from the group test above; a group break reloads memIdPr, so this fires
                ' only for a project change within the same group.
                If Not memIdPr = rrcd2.Fields("idprogettorendiconto").Value Then


                    sql = " select * from BilancioSezioniContra"
                    sql = sql & vbCrLf & " where "

                    sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                    sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                    sql = sql & vbCrLf & " and idmacro = 2"

                    sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If rrcd1.EOF Then
                        'sottoconto

                        rrcd1.AddNew()


                        rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                        rrcd1.Fields("idareabil").Value = MemIdAreaBil
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("ordine").Value = 2

                        rrcd1.Fields("IdGroup").Value = MemIdGruppi

                        rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                        rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                        rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                        rrcd1.Fields("ordine").Value = 2
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("IDMacroContiCogeD").Value = 4
                        rrcd1.Fields("Naturad").Value = "Oneri"

                    Else
                        rrcd1.MoveLast()
                    End If
                    rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA
                    rrcd1.Update()
                    rrcd1.Close()


                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    MemIdGruppi = rrcd2.Fields("IdGroup").Value
                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value
                    MemIdMacro = rrcd2.Fields("IdMacro").Value
                    MemOrdine = rrcd2.Fields("ordine").Value
                End If
                ' Fires only when group and project match the previous keys and the area differs.
                If Not MemIdAreaBil = rrcd2.Fields("idareabil").Value Then

                    sql = " select * from BilancioSezioniContra"
                    sql = sql & vbCrLf & " where "

                    sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

                    sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

                    sql = sql & vbCrLf & " and idmacro = 2"

                    sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

                    rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                    If rrcd1.EOF Then
                        rrcd1.AddNew()


                        rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                        rrcd1.Fields("idareabil").Value = MemIdAreaBil
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("ordine").Value = 2

                        rrcd1.Fields("IdGroup").Value = MemIdGruppi

                        rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                        rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                        rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                        rrcd1.Fields("ordine").Value = 2
                        rrcd1.Fields("IdMacro").Value = 2
                        rrcd1.Fields("IDMacroContiCogeD").Value = 4
                        rrcd1.Fields("Naturad").Value = "Oneri"

                    Else
                        rrcd1.MoveLast()
                    End If
                    rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA
                    rrcd1.Update()
                    rrcd1.Close()
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value

                    ImportoD = 0
                    ImportoSottocontoD = 0
                    ImportoContoD = 0
                    ImportoMastroD = 0

                    ImportoA = 0
                    ImportoSottocontoA = 0
                    ImportoContoA = 0
                    ImportoMastroA = 0

                    MemIdGruppi = rrcd2.Fields("IdGroup").Value
                    memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                    MemIdAreaBil = rrcd2.Fields("idareabil").Value
                    MemIdMacro = rrcd2.Fields("IdMacro").Value
                    MemOrdine = rrcd2.Fields("ordine").Value
                End If

                ' Keys are reloaded for every row, so the next row's break tests compare against
                ' this one.
                MemIdGruppi = rrcd2.Fields("IdGroup").Value
                memIdPr = rrcd2.Fields("idprogettorendiconto").Value
                MemIdAreaBil = rrcd2.Fields("idareabil").Value
                MemIdMacro = rrcd2.Fields("IdMacro").Value
                MemOrdine = rrcd2.Fields("ordine").Value

                ' Credit slot: a row of this group, project and area whose ImportoA is empty or
                ' zero, so a row holding a zero credit amount counts as free. The filter values
                ' come straight from the extraction row.
                sql = " select * from BilancioSezioniContra"
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " idprogettorendiconto = " & rrcd2.Fields("idprogettorendiconto").Value

                sql = sql & vbCrLf & " and idgroup = '" & TestoSql(rrcd2.Fields("IdGroup").Value) & "'"

                sql = sql & vbCrLf & " and idmacro = 2"

                sql = sql & vbCrLf & " and idareabil = " & rrcd2.Fields("idareabil").Value

                sql = sql & vbCrLf & " and (importoA is null or importoA =0)"
                rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' With no free slot, a new row with D-side defaults is added; its area follows
                ' Id_Area when that is set.
                If rrcd1.EOF Then
                    rrcd1.AddNew()

                    rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                    rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                    rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                    rrcd1.Fields("ordine").Value = 2
                    rrcd1.Fields("IdMacro").Value = 2
                    If Not IsNt(Id_Area) Then
                        rrcd1.Fields("idareabil").Value = Id_Area
                    Else
                        rrcd1.Fields("idareabil").Value = rrcd2.Fields("idareabil").Value
                    End If
                    rrcd1.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogettorendiconto").Value

                    rrcd1.Fields("IDMacroContiCogeD").Value = 4
                    rrcd1.Fields("Naturad").Value = "Oneri"
                    rrcd1.Fields("IdGroup").Value = rrcd2.Fields("IdGroup").Value




                End If


                rrcd1.Fields("IDMacroContiCogeA").Value = rrcd2.Fields("IdMacroCee").Value
                rrcd1.Fields("idgruppia").Value = rrcd2.Fields("IdGruppi").Value


                rrcd1.Fields("Naturaa").Value = rrcd2.Fields("Natura").Value

                rrcd1.Fields("contoreporta").Value = rrcd2.Fields("ContoReport").Value

                rrcd1.Fields("Mastroa").Value = rrcd2.Fields("gruppi").Value

                rrcd1.Fields("Contoa").Value = rrcd2.Fields("sottogruppi").Value

                rrcd1.Fields("Sottocontoa").Value = rrcd2.Fields("dettagli").Value
                ' Negated as in the second pass: a saldo of -40 gives ImportoA 40.
                rrcd1.Fields("ImportoA").Value = rrcd2.Fields("saldo").Value * -1
                ImportoSottocontoA += rrcd2.Fields("saldo").Value * -1
                ImportoContoA += rrcd2.Fields("saldo").Value * -1
                ImportoMastroA += rrcd2.Fields("saldo").Value * -1

                rrcd1.Update()
                rrcd1.Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop

            ' Final credit subtotal for the last key range of this pass, with the same lookup and
            ' defaults as inside the loop.
            sql = " select * from BilancioSezioniContra"
            sql = sql & vbCrLf & " where "

            sql = sql & vbCrLf & " idprogettorendiconto = " & memIdPr

            sql = sql & vbCrLf & " and idgroup = '" & TestoSql(MemIdGruppi) & "'"

            sql = sql & vbCrLf & " and idmacro = 2"

            sql = sql & vbCrLf & " and idareabil = " & MemIdAreaBil

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()


                rrcd1.Fields("idprogettorendiconto").Value = memIdPr
                rrcd1.Fields("idareabil").Value = MemIdAreaBil
                rrcd1.Fields("IdMacro").Value = 2
                rrcd1.Fields("ordine").Value = 2

                rrcd1.Fields("IdGroup").Value = MemIdGruppi

                rrcd1.Fields("IsoValuta").Value = rrcd2.Fields("IsoValuta").Value

                rrcd1.Fields("DataInizio").Value = rrcd2.Fields("Inizio").Value
                rrcd1.Fields("DataFine").Value = rrcd2.Fields("Fine").Value
                rrcd1.Fields("ordine").Value = 2
                rrcd1.Fields("IdMacro").Value = 2
                rrcd1.Fields("IDMacroContiCogeD").Value = 4
                rrcd1.Fields("Naturad").Value = "Oneri"

            Else
                rrcd1.MoveLast()
            End If

            rrcd1.Fields("ImportoSottocontoA").Value = ImportoSottocontoA

            rrcd1.Update()
            rrcd1.Close()
            ImportoD = 0
            ImportoSottocontoD = 0
            ImportoContoD = 0
            ImportoMastroD = 0

            ImportoA = 0
            ImportoSottocontoA = 0
            ImportoContoA = 0
            ImportoMastroA = 0

        End With
        Close_rrcd()


        ' The aggregate passes start here. The first two write one total row per first character
        ' of the group code, named by that character plus T: for example, IdGruppiD A12 sums under
        ' A into the row whose idgruppiD is AT.
        On Error GoTo L4
        ' TOP (100) PERCENT keeps every row. Rows are grouped by IDMacroContiCogeD, area, project
        ' and the first character of IdGruppiD. HAVING keeps IDMacroContiCogeD 3 and only groups
        ' with at least one non-null ImportoD.
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " IDMacroContiCogeD,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        sql = sql & vbCrLf & " LEFT(IdGruppiD, 1) AS IdGruppi,"
        ' SUM skips nulls, so only rows holding an ImportoSottocontoD value contribute.
        sql = sql & vbCrLf & " SUM(ImportoSottocontoD) As Saldo"

        sql = sql & vbCrLf & " From BilancioSezioniContra"
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDMacroContiCogeD,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        sql = sql & vbCrLf & " LEFT(IdGruppiD, 1)"
        sql = sql & vbCrLf & " HAVING      (IDMacroContiCogeD = 3) AND (NOT (SUM(ImportoD) IS NULL))"

        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next


        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
        End If

        With rrcd1

            Do Until rrcd2.EOF


                ' The total row is found by idgruppiD alone, with no area or project filter. A
                ' missing one is added with only idgruppiD set before the amount is written.
                sql = "select * from BilancioSezioniContra where idgruppiD like '" & TestoSql(rrcd2.Fields("IdGruppi").Value) & "T' "

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("idgruppiD").Value = rrcd2.Fields("IdGruppi").Value & "T"
                End If

                ' ImportoContoD receives the summed subtotals: with subtotals 150 and 70 under A,
                ' the AT row gets 220.
                .Fields("ImportoContoD").Value = rrcd2.Fields("saldo").Value

                .Update()
                .Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


        End With
        Close_rrcd()
        'Attenzione 


        sql = "SELECT     TOP (100) PERCENT"
        ' Credit counterpart: for IDMacroContiCogeA 2, it sums ImportoSottocontoA per first
        ' character and writes the result to ImportoContoA of the matching T row.
        sql = sql & vbCrLf & " IDMacroContiCogeA,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        ' The grouping key comes from IdGruppiA, the column the write below matches it against.
        sql = sql & vbCrLf & " LEFT(IdGruppiA, 1) AS IdGruppi,"
        sql = sql & vbCrLf & " SUM(ImportoSottocontoA) As Saldo"

        sql = sql & vbCrLf & " From BilancioSezioniContra"
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDMacroContiCogeA,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        sql = sql & vbCrLf & " LEFT(IdGruppiA, 1)"
        sql = sql & vbCrLf & " HAVING      (IDMacroContiCogeA = 2) AND (NOT (SUM(ImportoA) IS NULL))"

        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next

        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
        End If

        With rrcd1

            Do Until rrcd2.EOF


                ' Matched on idgruppia; a new total row gets only idgruppiA set before
                ' ImportoContoA.
                sql = "select * from BilancioSezioniContra where idgruppia like '" & TestoSql(rrcd2.Fields("IdGruppi").Value) & "T' "

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("idgruppiA").Value = rrcd2.Fields("IdGruppi").Value & "T"
                End If

                .Fields("ImportoContoA").Value = rrcd2.Fields("saldo").Value

                .Update()
                .Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


        End With
        Close_rrcd()


        'Attenzione 


        sql = "SELECT     TOP (100) PERCENT"
        ' Per-area, per-project debit total: sums ImportoD over rows with IDMacroContiCogeD 4,
        ' keeping only groups with at least one non-null amount.
        sql = sql & vbCrLf & " IDMacroContiCogeD,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        sql = sql & vbCrLf & " SUM(ImportoD) As Saldo"

        sql = sql & vbCrLf & " From BilancioSezioniContra"
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDMacroContiCogeD,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto"
        sql = sql & vbCrLf & " HAVING      (IDMacroContiCogeD = 4) AND (NOT (SUM(ImportoD) IS NULL))"
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next

        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
        End If
        With rrcd1

            Do Until rrcd2.EOF


                ' The total goes on the row with the highest id among all rows of that area and
                ' project, whatever their idmacro.
                sql = "select * from BilancioSezioniContra where idareabil= " & rrcd2.Fields("idareabil").Value & " and idprogettorendiconto =" & rrcd2.Fields("idprogettorendiconto").Value & " order by id"

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Resume Next is in force here, so on an empty result MoveLast and the writes fail
                ' silently and that total is not stored.
                .MoveLast()

                .Fields("ImportoContoD").Value = rrcd2.Fields("saldo").Value

                .Update()
                .Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop

        End With
        Close_rrcd()

        ' Credit counterpart: sums ImportoA for IDMacroContiCogeA 1 per area and project, and
        ' writes the result to ImportoContoA.
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql & vbCrLf & " IDMacroContiCogeA,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto,"
        sql = sql & vbCrLf & " SUM(ImportoA) As Saldo"

        sql = sql & vbCrLf & " From BilancioSezioniContra"
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDMacroContiCogeA,"
        sql = sql & vbCrLf & " IdAreaBil,"
        sql = sql & vbCrLf & " IdProgettoRendiconto"
        sql = sql & vbCrLf & " HAVING      (IDMacroContiCogeA = 1) AND (NOT (SUM(ImportoA) IS NULL))"
        On Error GoTo ErrApertura
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        If Not rrcd2.EOF Then
            ProgressBar1.Visible = True
            rrcd2.MoveLast()
            Passi = ProgressBar1.Maximum / rrcd2.RecordCount
            Passo_attuale = Passi
            ProgressBar1.Value = Passi
            rrcd2.MoveFirst()
        End If

        With rrcd1

            Do Until rrcd2.EOF


                sql = "select * from BilancioSezioniContra where idareabil= " & rrcd2.Fields("idareabil").Value & " and idprogettorendiconto =" & rrcd2.Fields("idprogettorendiconto").Value & " order by id"

                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Set after the Open. If no row matches, MoveLast raises a no-current-record
                ' error, L4 adds a new row, and the amount and Update below apply to it.
                On Error GoTo L4
                .MoveLast()

                .Fields("ImportoContoA").Value = rrcd2.Fields("saldo").Value

                .Update()
                .Close()

                Passo_attuale = Passo_attuale + Passi

                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                ProgressBar1.Value = Passo_attuale

                rrcd2.MoveNext()
            Loop


        End With
        Close_rrcd()


        ' These updates have no WHERE clause, so every row of BilancioSezioniContra is stamped.
        ' Val turns the filter text into a number: 12 gives 12, and text without a leading number
        ' gives 0.
        If Not IsNt(C_Sede) Then
            EseguiSqlComm("update BilancioSezioniContra set  idSedeCompetenza=" & Val(C_Sede))
        End If


        If Not IsNt(C_Coord) Then
            ' Runs after the sede update, so when both filters are set every row ends with the
            ' C_Coord value in idSedeCompetenza.
            EseguiSqlComm("update BilancioSezioniContra set  idSedeCompetenza=" & Val(C_Coord))
        End If


        If Not IsNt(C_Donor) Then
            ' Quotes in the donor text are doubled, as TestoSql does, before it is placed in the
            ' literal.
            EseguiSqlComm("update BilancioSezioniContra set Donor ='" & Replace(C_Donor, "'", "''") & "'")
        End If


        If Not IsNt(C_Stato) Then
            EseguiSqlComm("update BilancioSezioniContra set IdStato =" & Val(C_Stato))
        End If


        Close_rrcd()
        ProgressBar1.Visible = False


        ' The report is chosen by precedence: sede, then state, then donor, then Id_Area, else the
        ' unfiltered report. Only the first non-empty filter decides the name.
        If Not IsNt(C_Sede) Then
            AccessReport(Percorso_db, "BilancioSezioniContraHq", 2)
        Else
            If Not IsNt(C_Stato) Then
                AccessReport(Percorso_db, "BilancioSezioniContraSt", 2)

            Else

                If Not IsNt(C_Donor) Then
                    AccessReport(Percorso_db, "BilancioSezioniContraDo", 2)
                Else
                    If Not IsNt(Id_Area) Then
                        AccessReport(Percorso_db, "BilancioSezioniContraIA", 2)
                    Else
                        AccessReport(Percorso_db, "BilancioSezioniContra", 2)
                    End If
                End If
            End If
        End If

        Close_rrcd()


        Exit Sub
' Reached only from a failed Open. It shows the error text and leaves, so the later passes, the
' filter updates and the report are skipped.
ErrApertura:
        MsgBox(Err.Description)
        Exit Sub
L4:
        ' 3021 is ADO's no-current-record error, raised when a field is read or written with the
        ' recordset at BOF or EOF.
        If Err.Number = 3021 Then
            'con riferimento a bilancio
            rrcd1.AddNew()

            ' Resume Next continues with the statement after the failing one, so the remaining
            ' field writes and the Update go to the new row.
            Resume Next
        End If


        ' Any other error is ignored and the run continues with the next statement.
        Resume Next

    End Sub
End Class
