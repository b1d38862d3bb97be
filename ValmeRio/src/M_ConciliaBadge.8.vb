' Posts a balancing adjustment to the partitadoppia table as two double-entry pairs. Each row is
' built from the current record of the shared recordset rrcd0 and appended through rrcd4. Each
' pair draws a fresh transaction number into iii and N_Storno from
' ErrorHandling.AggiornaProgressivoPrimaNota, repeating while IsNt accepts the value, and both
' rows of a pair carry that number. The first pair mirrors the source amounts onto the account
' from F_ProgettiDebiti_V_Ong and copies them unchanged onto Id_conto; the second mirrors them
' onto the source row's own account and copies them onto the account from F_ProgettiCreditiOng.
' Both exits close rrcd3 as well as rrcd4, and a failed Update cancels the pending row and
' re-raises its error.
Imports ADODB
Partial Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Takes no parameters: it reads rrcd0, cn, Id_conto, Id_SedeGlobale, P_Badge and C_SedeC from
    ''' the form's shared state, and leaves the second pair's transaction number in iii and
    ''' N_Storno.
    ''' </summary>
    Private Sub MemorizzaSopravvenienza()
        Dim rm As Recordset

        ' Runs before any error trap is set, so an error while fetching the number reaches the
        ' caller directly, before rrcd4 is opened.
        Do
            ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        Loop While IsNt(iii)


        ' Overwritten further down with the second pair's number, so after the call N_Storno holds
        ' only that one.
        N_Storno = iii


        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' A keyset cursor with pessimistic locking gives an updatable recordset, so AddNew and
        ' Update can append rows; this one open recordset is reused for all four rows.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' rm is just a second reference to rrcd0, so every copied field comes from rrcd0's current
        ' record, which must stay on the same row for the whole call.
        rm = rrcd0


        rrcd4.AddNew()


        rrcd4.Fields("idsedeamm").Value = rm.Fields("idsedeamm").Value
        rrcd4.Fields("dataTransazione").Value = rm.Fields("dataTransazione").Value
        rrcd4.Fields("dataFattura").Value = rm.Fields("dataFattura").Value
        rrcd4.Fields("Description").Value = rm.Fields("Description").Value
        rrcd4.Fields("idconto").Value = F_ProgettiDebiti_V_Ong()


        ' Must follow the idconto assignment, because the group is looked up from the account just
        ' stored in the new row.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idContatto").Value = 0


        'Modifica N° 29 - Progetto - sede - conto in sede delle attività realizzate----------------
        rrcd4.Fields("idprogettorendiconto").Value = rm.Fields("idprogettorendiconto").Value
        ' The competence site is derived from the project copied on the line above, so these two
        ' assignments must keep this order.
        rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        '-------------------------------------------------------------------
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Deposit and withdrawal are swapped so this row reverses the source: with source
        ' eurodepositi 100 and europrelievi 0, this row gets eurodepositi 0 and europrelievi 100,
        ' while the second row keeps 100 as a deposit, so the pair balances.
        rrcd4.Fields("eurodepositi").Value = rm.Fields("europrelievi").Value
        rrcd4.Fields("europrelievi").Value = rm.Fields("eurodepositi").Value


        ' Moves a negative amount to the opposite column as a positive value: europrelievi -40
        ' with eurodepositi 0 becomes eurodepositi 40 and europrelievi 0; the withdrawal check
        ' runs first, so the deposit check then sees the moved value.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = 1001


        rrcd4.Fields("DataReport").Value = rm.Fields("DataReport").Value


        '-----GESTIONE DELLA SEDE-----
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        '--------------------


        rrcd4.Fields("IdProgetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = rm.Fields("Ref_Nr").Value
        ' This is the only badge lookup that runs before the error trap, so a failure inside
        ' F_UsaBadge here stops the procedure; when it returns anything but True the new row keeps
        ' the field's default.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = P_Badge
        End If


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0


        rrcd4.Fields("QuotaDeduzione").Value = 0
        ' From here to the end of the procedure any runtime error moves on to the next statement,
        ' except that each Update is checked and a failed row stops the procedure with its error.
        On Error Resume Next
        ' From here on, an assignment that fails, such as a missing DValuta or AValuta column, is
        ' skipped silently under the Resume Next set above.
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        ' IdValuta was set to 1001 above, so this branch runs and the importo columns end up equal
        ' to the already sign-normalised euro columns.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' Clears any error left by the skipped assignments, so the check after Update reacts only
        ' to a failure of the Update itself.
        Err.Clear()
        rrcd4.Update()
        ' ScritturaFallita cancels the pending row and re-raises the error.
        If Err.Number <> 0 Then GoTo ScritturaFallita


        ' Second row of the first pair, booked on the form-level account Id_conto with the same
        ' transaction number as the first row.
        rrcd4.AddNew()


        rrcd4.Fields("idsedeamm").Value = rm.Fields("idsedeamm").Value
        rrcd4.Fields("dataTransazione").Value = rm.Fields("dataTransazione").Value
        rrcd4.Fields("dataFattura").Value = rm.Fields("dataFattura").Value
        rrcd4.Fields("Description").Value = rm.Fields("Description").Value
        rrcd4.Fields("idconto").Value = Id_conto


        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idContatto").Value = 0


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Copied without the swap, the opposite direction of the first row, so the two rows of the
        ' pair offset each other.
        rrcd4.Fields("eurodepositi").Value = rm.Fields("eurodepositi").Value
        rrcd4.Fields("europrelievi").Value = rm.Fields("europrelievi").Value


        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = 1001


        rrcd4.Fields("DataReport").Value = rm.Fields("DataReport").Value


        '-----GESTIONE DELLA SEDE-----
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        '--------------------


        rrcd4.Fields("IdProgetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


        ' idprogettoadmin is copied only on the second and fourth rows; the mirrored rows leave it
        ' at the column default.
        rrcd4.Fields("idprogettoadmin").Value = rm.Fields("idprogettoadmin").Value


        'Modifica N° 29 - Progetto - sede - conto in sede delle attività realizzate----------------
        rrcd4.Fields("idprogettorendiconto").Value = rm.Fields("idprogettorendiconto").Value
        rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        '-------------------------------------------------------------------


        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = rm.Fields("Ref_Nr").Value


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        On Error Resume Next
        ' The repeated On Error Resume Next statements change nothing, because the mode set before
        ' the first Update stays in force, so errors in this badge lookup are skipped.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = P_Badge
        End If
        rrcd4.Fields("QuotaDeduzione").Value = 0
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then GoTo ScritturaFallita
        ' Releases only this local reference; rrcd0 itself stays open and positioned.
        rm = Nothing


        ' Points rm back at rrcd0 so that the second pair reads the same source record as the
        ' first.
        rm = rrcd0


' Same numbering rule as the first loop: fetch again while IsNt accepts iii, then use the value
' for both rows of the second pair.
TrovaSalto1:


        ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        If IsNt(iii) Then GoTo TrovaSalto1


        ' Replaces the first pair's number stored at the start.
        N_Storno = iii


        rrcd4.AddNew()


        rrcd4.Fields("idsedeamm").Value = rm.Fields("idsedeamm").Value
        rrcd4.Fields("dataTransazione").Value = rm.Fields("dataTransazione").Value
        rrcd4.Fields("dataFattura").Value = rm.Fields("dataFattura").Value
        rrcd4.Fields("Description").Value = rm.Fields("Description").Value
        ' Unlike the first pair, the mirrored row here is booked on the source row's own account.
        rrcd4.Fields("idconto").Value = rm.Fields("idconto").Value


        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idContatto").Value = 0


        ' The third and fourth rows use the fixed project id 10000001 and C_SedeC, instead of
        ' copying the project and deriving the site from it as the first two rows do.
        rrcd4.Fields("idprogettorendiconto").Value = 10000001
        rrcd4.Fields("idsedecompetenza").Value = C_SedeC


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Swapped as in the first row, so this row reverses the source amounts on the source
        ' account.
        rrcd4.Fields("eurodepositi").Value = rm.Fields("europrelievi").Value
        rrcd4.Fields("europrelievi").Value = rm.Fields("eurodepositi").Value


        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = 1001


        rrcd4.Fields("DataReport").Value = rm.Fields("DataReport").Value


        '-----GESTIONE DELLA SEDE-----
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        '--------------------


        rrcd4.Fields("IdProgetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = rm.Fields("Ref_Nr").Value
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = P_Badge
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("QuotaDeduzione").Value = 0
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        Err.Clear()
        ' The error trap is still active here, so the same Clear-then-check pattern applies to
        ' this Update.
        rrcd4.Update()
        If Err.Number <> 0 Then GoTo ScritturaFallita


        rrcd4.AddNew()


        rrcd4.Fields("idsedeamm").Value = rm.Fields("idsedeamm").Value
        rrcd4.Fields("dataTransazione").Value = rm.Fields("dataTransazione").Value
        rrcd4.Fields("dataFattura").Value = rm.Fields("dataFattura").Value
        rrcd4.Fields("Description").Value = rm.Fields("Description").Value

        ' The fourth row books the unswapped amounts on the account from F_ProgettiCreditiOng,
        ' balancing the third row.
        rrcd4.Fields("idconto").Value = F_ProgettiCreditiOng()

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idContatto").Value = 0


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = rm.Fields("eurodepositi").Value
        rrcd4.Fields("europrelievi").Value = rm.Fields("europrelievi").Value


        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = 1001


        rrcd4.Fields("DataReport").Value = rm.Fields("DataReport").Value


        '-----GESTIONE DELLA SEDE-----
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        '--------------------


        rrcd4.Fields("IdProgetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("idprogettoadmin").Value = rm.Fields("idprogettoadmin").Value


        rrcd4.Fields("idprogettorendiconto").Value = 10000001
        rrcd4.Fields("idsedecompetenza").Value = C_SedeC


        ' Same number as the third row, which pairs the two.
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = rm.Fields("Ref_Nr").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        On Error Resume Next
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = P_Badge
        End If


        rrcd4.Fields("QuotaDeduzione").Value = 0
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0


        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        Err.Clear()
        rrcd4.Update()
        If Err.Number <> 0 Then GoTo ScritturaFallita
        rm = Nothing


' Normal exit; under the still-active Resume Next, a failure to close either recordset is ignored.
LeggixErrore:
        rrcd3.Close()
        rrcd4.Close()


        Exit Sub


ScritturaFallita:
        ' Err is copied first, because CancelUpdate and Close run under Resume Next and could
        ' replace it.
        Dim nErrore As Integer = Err.Number
        Dim sFonte As String = Err.Source
        Dim sDescrizione As String = Err.Description
        ' Discards only the pending AddNew row; rows whose Update already succeeded stay in the
        ' table, so a failure on a later row leaves the earlier rows written.
        rrcd4.CancelUpdate()
        rrcd3.Close()
        rrcd4.Close()
        ' Turns the trap off so the raise below reaches the caller instead of being skipped.
        On Error GoTo 0
        Err.Raise(nErrore, sFonte, sDescrizione)


RigeneraTabellaPrimaNota:


        Resume LeggixErrore


        Command1_Click(Command1, New System.EventArgs())


    End Sub

End Class
