' Posts a transfer of an amount through a transit account as two linked double-entry transactions
' and records the link between them. Each transaction takes its number from the shared variable
' iii after a call to AggiornaProgressivoPrimaNota, and writes a debit row and a credit row into
' the already open recordset rrcd4. Most account, project, branch and currency values are copied
' from the current record of rrcd0. The routine then closes rrcd4 and uses rrcd1 to write one row
' in partitadoppiaCollegate that pairs the two transaction numbers. It also updates shared state
' (N_Trans1, N_Trans2, Sede_Passaggio) and the caller's ByRef counters.
Partial Module GestioneBilanci

    ''' <summary>
    ''' Before calling, rrcd4 must be open for adding, rrcd0 must be positioned on the source
    ''' record, and the connection cn must be open. Check2 chooses which transit account is used.
    ''' Inizio, Fine and nr_record are handed back to the caller by reference. C_Sede, C_SedeAmm,
    ''' C_valDes and C_impDes only affect the second transaction.
    ''' </summary>
    Public Sub ChiudiACurr(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double, ByRef C_valDes As Double, ByRef importo As Double, ByRef C_impDes As Double, ByRef Euro As Double, ByRef DValuta As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean, ByRef Inizio As Integer, ByRef Fine As Integer)
        ' Holds the account id of the row being built, so that F_UsaBadge and F_Anagrafica can
        ' decide whether to copy Badge and idContatto from rrcd0.
        Dim valConto As Double
        ' Any runtime error jumps to the handler at the end, which shows the message and resumes
        ' at the following statement, so the later rows and the link row are still attempted.
        On Error GoTo errore

        ' The transaction number for the first pair of rows is whatever iii holds after this call.
        Call AggiornaProgressivoPrimaNota(iii)

        nr_record = iii


        ' Both are set to the first number here; N_Trans2 is overwritten with the second
        ' transaction's number once it is obtained.
        N_Trans1 = iii
        N_Trans2 = iii


        ' Inizio is filled only while it is still empty, so across repeated calls it keeps the
        ' first number of the range, while Fine always moves to the latest one.
        If IsNt(Inizio) = True Then
            Inizio = iii
        End If
        Fine = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) = True Then
            Inizio = iii
        End If
        Fine = iii
        ' First row of the first transaction: a deposit of importo/Euro on the source account from
        ' rrcd0, under rrcd0's branches and currency.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""

            ' Account and group are taken straight from the source record, so the group stays
            ' consistent with rrcd0 rather than being looked up again.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

            ' The contact defaults to 0 and is replaced only when rrcd0 has a non-empty contact
            ' and F_Anagrafica accepts the account.
            .Fields("idContatto").Value = 0
            valConto = .Fields("idconto").Value
            If F_UsaBadge(valConto) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            If (IsNt(rrcd0.Fields("idContatto").Value) = False) And (F_Anagrafica(valConto) = True) Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' The project is derived from the account through Progetto_Collegato, while the
            ' reporting project is copied from rrcd0.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            ' The first row debits DValuta, matching the credit on the second row.
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            ' These paired checks move a negative amount to the opposite column as a positive
            ' value. For example, DValuta = -50 passes the AValuta check (0 is not negative), then
            ' the DValuta check sets AValuta = 50 and DValuta = 0. The same swap is applied to the
            ' euro columns and to the importo columns.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            ' For IdValuta 1001 the local-currency columns are overwritten with the euro columns,
            ' after the sign swap, so importo is ignored on such rows.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            ' The ISO code comes from the report currency of the reporting project, not from the
            ' row's IdValuta, and the exchange rate is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Update()

        End With

        ' Second row of the first transaction: the same importo, Euro and DValuta on the
        ' withdrawal side of a transit account, so that this transaction balances against the
        ' first row.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0

            ' Check2 False (0) selects F_IdContoTransitorio; any True value selects
            ' F_IdContoTransitorioE. The same choice is repeated for the third row, so both
            ' transactions use the same transit account.
            If Check2 = 0 Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()

            End If


            ' The account here is not rrcd0's, so the group and project are looked up from the
            ' transit account instead of being copied.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            valConto = .Fields("idconto").Value
            If F_UsaBadge(valConto) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta
            ' The same negative-to-opposite-column swap as on the first row. With importo = -200,
            ' importoprelievi starts at -200 and ends up as importodepositi = 200, which turns
            ' this row into a deposit.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Update()
        End With

        ' A second transaction number is obtained. N_Trans1 keeps the first number unless it is
        ' empty, and N_Trans2 takes the new one, so the link row can pair them.
        Call AggiornaProgressivoPrimaNota(iii)
        If IsNt(N_Trans1) = True Then
            N_Trans1 = iii
        End If
        N_Trans2 = iii
        If IsNt(Inizio) = True Then
            Inizio = iii
        End If
        Fine = iii
        ' nr_record ends up holding the second transaction's number, not the first.
        nr_record = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) = True Then
            Inizio = iii
        End If
        Fine = iii

        ' First row of the second transaction: a deposit on the same transit account, now in
        ' currency C_valDes for amount C_impDes, under branches C_Sede/C_SedeAmm. Euro and DValuta
        ' are the same as in the first transaction, so the transit account nets to zero in euro
        ' across both transactions.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""
            If Check2 = 0 Then
                .Fields("idconto").Value = F_IdContoTransitorio()
            Else
                .Fields("idconto").Value = F_IdContoTransitorioE()

            End If

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = 0
            valConto = .Fields("idconto").Value
            If F_UsaBadge(valConto) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            ' Unlike the first transaction, the competence and administrative branches come from
            ' the parameters rather than from rrcd0.
            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm


            .Fields("IdValuta").Value = C_valDes
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("importodepositi").Value = C_impDes
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            ' When C_valDes is 1001, C_impDes is replaced by the euro amount.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If


            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Update()
        End With

        ' Closing row: a withdrawal of C_impDes/Euro from rrcd0's account under C_Sede, C_SedeAmm
        ' and C_valDes. This mirrors the first row's deposit, which used rrcd0's own branches and
        ' currency.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg
            .Fields("dataFattura").Value = DataReg
            .Fields("DataReport").Value = DataReg
            .Fields("Description").Value = descrizione
            .Fields("Ref_Nr").Value = ""


            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value


            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


            .Fields("IdSedeCompetenza").Value = C_Sede
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idContatto").Value = 0
            valConto = .Fields("idconto").Value
            If F_UsaBadge(valConto) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            ' As on the first row, the contact is copied only for accounts that F_Anagrafica
            ' accepts, and only when rrcd0 has one.
            If (IsNt(rrcd0.Fields("idContatto").Value) = False) And (F_Anagrafica(valConto) = True) Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            .Fields("IdValuta").Value = C_valDes
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = C_impDes
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = DValuta
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If

            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If

            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If

            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If


            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Update()
        End With

        ' rrcd4 is closed here, so any caller that adds more rows afterwards has to reopen it
        ' first.
        rrcd4.Close()


        ' C_rrcd1 refers to the same recordset object as rrcd1, so opening and closing it also
        ' opens and closes rrcd1.
        Dim C_rrcd1 As ADODB.Recordset = rrcd1

        ' Looks up the existing link row for the first transaction number in the current branch.
        ' The numbers are concatenated directly into the SQL text.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
        sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

        ' A keyset cursor with pessimistic locking lets the found row be edited in place. If no
        ' row is found, a new one is added, with Form set to at most the first 100 characters of
        ' nome.
        C_rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If C_rrcd1.EOF = True Then
            C_rrcd1.AddNew()
            C_rrcd1.Fields("idsede").Value = Id_SedeGlobale
            C_rrcd1.Fields("Form").Value = Left(nome, 100)
        End If
        ' All four number columns are reset first, so an existing row loses any earlier
        ' NumeroTransazione2/3 values and keeps 0 wherever a number is empty.
        C_rrcd1.Fields("numerotransazione").Value = 0
        C_rrcd1.Fields("NumeroTransazione1").Value = 0
        C_rrcd1.Fields("NumeroTransazione2").Value = 0
        C_rrcd1.Fields("NumeroTransazione3").Value = 0
        ' Example: if the two transactions were numbered 120 and 121, the row ends with
        ' numerotransazione = 120 and NumeroTransazione1 = 121.
        If IsNt(N_Trans1) = False Then
            C_rrcd1.Fields("numerotransazione").Value = N_Trans1
        End If
        If IsNt(N_Trans2) = False Then
            C_rrcd1.Fields("NumeroTransazione1").Value = N_Trans2
        End If
        C_rrcd1.Update()
        C_rrcd1.Close()
        ' This only clears the local variable; rrcd1 still refers to the now closed recordset.
        C_rrcd1 = Nothing
        ' -----------------------------------------------------------------

        Exit Sub
errore:
        ' Resume Next continues after the failing statement, so one error can produce a message
        ' box and still let the rest of the routine run.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
