' Aggiorna_Lgg posts a transfer as two balancing rows in partitadoppia inside one ADO transaction
' on cn. The first row is a withdrawal on the account from F_ProgettiDebiti_V_Ong and the second
' is a deposit on C_contobanca, each carrying the amounts from AmountInCurrency and NetTransferred
' plus report-currency values from F_TassoRendiconto. Before writing, the date and both
' exchange-rate boxes are checked, and a transaction number is reused from Numerotransazione_S or
' newly allocated. A successful save commits and sets salvataggio_pn to 1. Any error is shown at
' L_5, and L_4 then closes rrcd4 and rolls back whatever is still uncommitted.
Partial Friend Class TransfersProjToOngCor
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses the shared connection cn and the shared recordset rrcd4; rrcd4 must be closed on entry
    ''' because it is opened here, and it is closed again at L_4.
    ''' </summary>
    Private Sub Aggiorna_Lgg()

        Dim Rs As New ADODB.Recordset
        Dim N As Double
        Dim i As Double
        Dim InTrans As Boolean
        ' An error sends the routine to L_5, which shows it and abandons the save. Where Resume
        ' Next is set below, a failed field assignment leaves that field as it was.
        On Error GoTo L_5


            C_bank = 0

            ' The site of competence is looked up only for report projects above 10000001;
            ' otherwise C_SedeC keeps the value it already holds and is written as
            ' IdSedeCompetenza.
            If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

                C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)

            End If


            Id_Progetto = C_ProgettoRendiconto

		
		
        ' If Iddate holds text that is not a date, CDate raises an error that goes to L_5; no
        ' transaction is open yet, so nothing is rolled back.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) = False Then
            Iddate.Focus()
            Exit Sub
        End If


        ' A failed project-level date check shows S_WrongDate and returns focus to the date box
        ' before anything is written.
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub

        End If
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub

        End If
		
		
		' Both exchange-rate boxes must hold numbers, though this method reads neither value
		' afterwards; a non-numeric entry ends the save without a message.
		If Not IsNumeric(ExchangeRate.Text) Then Exit Sub
		If Not IsNumeric(ExchangeRate_C.Text) Then Exit Sub
		
		
        Do
            i = Sede_Passaggio
            ' With no number in the box, a new progressive number is taken and i becomes
            ' Id_SedeGlobale; with a number already there, it is reused and i stays
            ' Sede_Passaggio. The new number is written to the box before the transaction starts,
            ' so after a rolled-back save a second attempt reuses it under Sede_Passaggio.
            If IsNt(Numerotransazione_S.Text) Then
                AggiornaProgressivoPrimaNota(N)

                Numerotransazione_S.Text = N

                i = Id_SedeGlobale
            Else

                N = Numerotransazione_S.Text

            End If
            ' If N is still empty, the loop starts over and tries again.
            If IsNt(N) Then Continue Do

            ' This query is only a target for AddNew, and none of the rows it opens are read; the
            ' keyset cursor with pessimistic locking allows new rows to be added and updated.
            TblOutput = "select * from partitadoppia where idtransazione =0"
            ' The transaction opens before the first AddNew so that both rows commit or roll back
            ' together; InTrans tells L_4 whether a rollback is still owed.
            cn.BeginTrans()
            InTrans = True
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            rrcd4.AddNew()
            rrcd4("idprogetto").Value = 10000001
            rrcd4("dataTransazione").Value = CDate(Iddate.Text)
            rrcd4("dataFattura").Value = CDate(Iddate.Text)
            rrcd4("Description").Value = (Description.Text)

            rrcd4("Ref_Nr").Value = ""

            rrcd4("idconto").Value = (F_ProgettiDebiti_V_Ong)
            ' IdGruppo is derived from the account that was just stored, so it has to follow the
            ' idconto assignment.
            rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

            rrcd4("DataReport").Value = CDate(Iddate.Text)
            rrcd4("DataFattura").Value = CDate(Iddate.Text)

            rrcd4("idContatto").Value = 0
            rrcd4("importodepositi").Value = 0
            rrcd4("importoprelievi").Value = AmountInCurrency.Text
            rrcd4("eurodepositi").Value = 0
            rrcd4("europrelievi").Value = NetTransferred.Text
            ' A negative amount is moved to the opposite column as a positive value. For example,
            ' if AmountInCurrency is -50, importoprelievi becomes -50, the second check sets
            ' importodepositi to 50 and importoprelievi to 0, and the row turns into a deposit.
            If rrcd4("importodepositi").Value < 0 Then
                rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1

                rrcd4("importodepositi").Value = 0

            End If

            If rrcd4("importoprelievi").Value < 0 Then
                rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1

                rrcd4("importoprelievi").Value = 0

            End If

            If rrcd4("eurodepositi").Value < 0 Then
                rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1

                rrcd4("eurodepositi").Value = 0

            End If

            If rrcd4("europrelievi").Value < 0 Then
                rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1

                rrcd4("europrelievi").Value = 0

            End If


            rrcd4("IdValuta").Value = C_ValutaSC
            rrcd4("Spunta").Value = Check2.CheckState
            rrcd4("Definito").Value = 1
            rrcd4("Correzione").Value = 0
            rrcd4("idsede").Value = Sede_Passaggio
            rrcd4("numerotransazione").Value = N
            ' idsede is written twice, and the value that stays is i.
            rrcd4("idsede").Value = i
            rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4("IdSedeCompetenza").Value = C_SedeC
            ' An empty C_SedeAmm is filled from C_SedeC, and the field keeps that value after this
            ' method returns.
            If IsNt(C_SedeAmm) Then

                C_SedeAmm = C_SedeC

            End If
            rrcd4("IdSedeAmm").Value = C_SedeAmm
            On Error Resume Next

            On Error Resume Next

            rrcd4("DValuta").Value = 0
            rrcd4("AValuta").Value = 0

            ' When IdValuta equals 1001, the currency columns are overwritten with the euro
            ' columns, so both pairs match.
            If rrcd4("IdValuta").Value = 1001 Then
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
            End If
            ' Any amount multiplied by 0 gives 0, so DValuta and AValuta end at zero.
            rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
            rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0


            ' The report amounts use the rate for the row's currency, report date and project. For
            ' example, importoprelievi 100 at a rate of 1.25 gives AvereRendiconto 125 and
            ' Darerendiconto 0.
            rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

            rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

            rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

            ' TassoCambio stores the reciprocal of that rate: 1.25 gives 0.8.
            rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


            ' Error trapping is restored before Update, so a failed write goes to L_5 and the
            ' whole transaction is rolled back.
            On Error GoTo L_5
            rrcd4.Update()

            ' The second row mirrors the first on C_contobanca, on the deposit side. For example,
            ' AmountInCurrency 500 puts importoprelievi 500 on the first row and importodepositi
            ' 500 on this one, so the pair balances.
            rrcd4.AddNew()
            rrcd4("idprogetto").Value = 10000001
            rrcd4("dataTransazione").Value = CDate(Iddate.Text)
            rrcd4("dataFattura").Value = CDate(Iddate.Text)
            rrcd4("Description").Value = (Description.Text)

            rrcd4("Ref_Nr").Value = ""

            rrcd4("idconto").Value = (C_contobanca)
            rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
            rrcd4("DataReport").Value = CDate(Iddate.Text)
            rrcd4("DataFattura").Value = CDate(Iddate.Text)
            rrcd4("idContatto").Value = 0


            rrcd4("IdValuta").Value = C_ValutaSC
            rrcd4("Spunta").Value = Check2.CheckState
            rrcd4("Definito").Value = 1
            rrcd4("Correzione").Value = 0
            rrcd4("importodepositi").Value = AmountInCurrency.Text
            rrcd4("importoprelievi").Value = 0
            rrcd4("eurodepositi").Value = NetTransferred.Text
            rrcd4("europrelievi").Value = 0


            ' The same sign rule applies here: with AmountInCurrency at -500, this row becomes a
            ' 500 withdrawal while the first row became a 500 deposit, so the pair still balances.
            If rrcd4("importodepositi").Value < 0 Then
                rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1

                rrcd4("importodepositi").Value = 0

            End If

            If rrcd4("importoprelievi").Value < 0 Then
                rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1

                rrcd4("importoprelievi").Value = 0

            End If

            If rrcd4("eurodepositi").Value < 0 Then
                rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1

                rrcd4("eurodepositi").Value = 0

            End If

            If rrcd4("europrelievi").Value < 0 Then
                rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1

                rrcd4("europrelievi").Value = 0

            End If

            rrcd4("idsede").Value = Sede_Passaggio
            rrcd4("numerotransazione").Value = N
            rrcd4("idsede").Value = i
            rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4("IdSedeCompetenza").Value = C_SedeC
            If IsNt(C_SedeAmm) Then

                C_SedeAmm = C_SedeC

            End If
            rrcd4("IdSedeAmm").Value = C_SedeAmm
            On Error Resume Next
            rrcd4("DValuta").Value = 0
            rrcd4("AValuta").Value = 0

            If rrcd4("IdValuta").Value = 1001 Then
                rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
            End If
            rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
            rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

            rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

            rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

            rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

            rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


            On Error GoTo L_5
            rrcd4.Update()
            ' After the commit, InTrans is cleared so that L_4 does not roll back the saved rows.
            cn.CommitTrans()
            InTrans = False

            Numerotransazione_S.Text = N

            ' salvataggio_pn is set to 1 only after both rows are committed.
            salvataggio_pn = 1


            ' Leaves the loop for the cleanup at L_4, which closes rrcd4 and keeps the commit
            ' because InTrans is now False.
            GoTo L_4
            On Error GoTo L_5

            ' This query selects the rows stored under the transaction number and Sede_Passaggio,
            ' sorted by ImportoPrelievi. An empty result closes the recordset and repeats the
            ' loop; a non-empty one leaves the loop with those rows open for editing.
            TblOutput = "SELECT * FROM PartitaDoppia "
            TblOutput = TblOutput & " WHERE NumeroTransazione = " _
            & Val(Numerotransazione_S.Text)
            TblOutput = TblOutput & " and idsede = " & Sede_Passaggio
            TblOutput = TblOutput & " ORDER BY ImportoPrelievi"

            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd4.EOF = True Then

                rrcd4.Close()

            Else
                Exit Do
            End If

        Loop


        ' The first stored row is rewritten as the withdrawal on the debts account, following the
        ' same field rules as the new rows, with idsede set to Sede_Passaggio.
        rrcd4.MoveFirst()

        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = CDate(Iddate.Text)
        rrcd4("dataFattura").Value = CDate(Iddate.Text)
        rrcd4("Description").Value = (Description.Text)

        rrcd4("Ref_Nr").Value = ""

        rrcd4("idconto").Value = (F_ProgettiDebiti_V_Ong)
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)

        rrcd4("DataReport").Value = CDate(Iddate.Text)
        rrcd4("DataFattura").Value = CDate(Iddate.Text)

        rrcd4("idContatto").Value = 0


        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = 1
        rrcd4("Correzione").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = AmountInCurrency.Text
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = NetTransferred.Text
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1

            rrcd4("importodepositi").Value = 0

        End If

        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1

            rrcd4("importoprelievi").Value = 0

        End If

        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1

            rrcd4("eurodepositi").Value = 0

        End If

        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1

            rrcd4("europrelievi").Value = 0

        End If


        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd4("IdSedeCompetenza").Value = C_SedeC
        If IsNt(C_SedeAmm) Then

            C_SedeAmm = C_SedeC

        End If
        rrcd4("IdSedeAmm").Value = C_SedeAmm
        On Error Resume Next
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)


        rrcd4.Update()

        ' From here on, an error on the second row sends control to L_1, which appends a fresh row
        ' in place of the missing one.
        On Error GoTo L_1

        ' At end of file, control falls straight into L_1. Otherwise it moves to the next stored
        ' row, and if that move reaches the end, the first field write at L_0 fails into L_1.
        If rrcd4.EOF = True Then
        Else
            rrcd4.MoveNext()
            GoTo L_0
        End If

L_1:
        ' A newly added row has no key yet, so its transaction number and site are set before the
        ' fields shared with an existing row.
        rrcd4.AddNew()

        rrcd4("numerotransazione").Value = Numerotransazione_S.Text

        rrcd4("idsede").Value = Sede_Passaggio
L_0:
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = CDate(Iddate.Text)
        rrcd4("dataFattura").Value = CDate(Iddate.Text)
        rrcd4("Description").Value = (Description.Text)

        rrcd4("Ref_Nr").Value = ""

        rrcd4("idconto").Value = (C_contobanca)
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = CDate(Iddate.Text)
        rrcd4("DataFattura").Value = CDate(Iddate.Text)
        rrcd4("idContatto").Value = 0


        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = 1
        rrcd4("Correzione").Value = 0
        rrcd4("importodepositi").Value = AmountInCurrency.Text
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = NetTransferred.Text
        rrcd4("europrelievi").Value = 0


        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1

            rrcd4("importodepositi").Value = 0

        End If

        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1

            rrcd4("importoprelievi").Value = 0

        End If

        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1

            rrcd4("eurodepositi").Value = 0

        End If

        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1

            rrcd4("europrelievi").Value = 0

        End If


        ' The transaction number is taken from the text box again, so it matches the number on the
        ' first row.
        rrcd4("numerotransazione").Value = Numerotransazione_S.Text
        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4("IdSedeCompetenza").Value = C_SedeC
        If IsNt(C_SedeAmm) Then

            C_SedeAmm = C_SedeC

        End If
        rrcd4("IdSedeAmm").Value = C_SedeAmm
        On Error Resume Next
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0

        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))

        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()

        On Error GoTo L_4

        ' Every row after the bank row is deleted, so only the withdrawal and the deposit remain
        ' under this number. Once MoveNext passes the last row, Delete fails and the resulting
        ' error goes to L_4.
        Do Until rrcd4.EOF = True
            rrcd4.MoveNext()
            rrcd4.Delete()
        Loop
L_4:

        ' Errors are ignored during cleanup because rrcd4 may be closed or have no pending edit.
        ' CancelUpdate discards a row left half-filled by an error.
        On Error Resume Next

        rrcd4.CancelUpdate()
        rrcd4.Close()
        ' A rollback happens only when the transaction is still open, which is the case when an
        ' error occurs between BeginTrans and CommitTrans.
        If InTrans Then cn.RollbackTrans()

        Exit Sub
L_5:
        ' Resume L_4 clears the error state and runs the cleanup, so a failed save shows its
        ' message and leaves nothing partly written.
        MsgBox(Err.Description)
        Resume L_4

    End Sub
End Class
