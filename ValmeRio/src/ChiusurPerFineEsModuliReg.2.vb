' Posts a balancing pair of journal lines that share one transaction number, using the amounts in
' the shared Euro and Importo variables. The first line goes to an exchange-difference account and
' the second to the account of the current rrcd0 row, on the opposite side. The caller must
' already have rrcd4 open, because each line is added with AddNew and saved through Cn_rcd1Update.
' iii is filled by AggiornaProgressivoPrimaNota and then used as the transaction number for both
' lines and for P_AggiornaLoco. Both the normal path and the error path close rrcd4 if it is open.
Partial Module ChiusurPerFineEsModuliReg

    Public Sub DGAChiudiSaldiDcReal(ByRef C_Progetto1 As Double, ByRef C_Comp1 As Double, ByRef C_SedeAmm1 As Double, ByRef C_Valuta1 As Double)
        ' If IsNt holds for both amounts there is nothing to post, so the recordset is closed here
        ' and the caller finds it closed on every exit.
        If IsNt(Euro) And IsNt(Importo) Then
            rrcd4.Close()
            Exit Sub
        End If
        On Error GoTo ERR_ID1
        ' iii is set by this call, and every later use of iii depends on it, so it has to come
        ' first.
        AggiornaProgressivoPrimaNota(iii)
        ChiusurPerFineEs.DGANr_Record1.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        'Valuta del conto di P/D
        If IsNt(N_Trans1) Then
            ' N_Trans1 keeps the first number taken while it is still empty, and N_Trans2 always
            ' gets the most recent one, so together they mark the start and end of the numbers
            ' used.
            N_Trans1 = iii
        End If
        N_Trans2 = iii
        ' The first line books the amounts as deposits on the exchange-difference account.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("Description").Value = ChiusurPerFineEs.DGADescrizione1.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            Dim ID_Conto_Coll As Double
            ' A positive Euro selects the account from Id_contoDiffCambioP, while zero or a
            ' negative Euro selects the one from Id_contoDiffCambioA.
            If Euro > 0 Then
                ID_Conto_Coll = Id_contoDiffCambioP()
            Else
                ID_Conto_Coll = Id_contoDiffCambioA()
            End If
            .Fields("idconto").Value = ID_Conto_Coll
            .Fields("IdGruppo").Value = Conto_Collegato(ID_Conto_Coll)
            ' The badge is always read from rrcd0, even though this line's account is the exchange
            ' account and not the rrcd0 account.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("idprogettorendiconto").Value = C_Progetto1
            .Fields("IdSedeCompetenza").Value = C_Comp1
            .Fields("IdValuta").Value = C_Valuta1
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = Importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' Negative values are moved into the other column as positive values. For example,
            ' Euro = -50 leaves eurodepositi = 0 and europrelievi = 50. On this line the prelievi
            ' checks can never fire, because those fields were just set to 0.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If
            ' For currency 1001 the currency amounts are overwritten with the euro amounts, after
            ' the sign swap has been applied.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' The ISO code comes from the report currency of the reporting project, and the rate
            ' is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' The first line has to be saved before the next AddNew, or the pending row would be lost.
        Cn_rcd1Update(rrcd4)
        'Valuta Locale - Conto Cessato
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("DataReport").Value = ChiusurPerFineEs.DataTransazione.Text
            .Fields("Description").Value = ChiusurPerFineEs.DGADescrizione1.Text
            .Fields("Ref_Nr").Value = ""
            ' The second line copies its account and group from rrcd0, so it books against that
            ' account.
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            ' A contact is copied only when rrcd0 has one and F_Anagrafica accepts the account.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("idprogettorendiconto").Value = C_Progetto1
            .Fields("IdSedeCompetenza").Value = C_Comp1
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("IdValuta").Value = C_Valuta1
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = 0
            ' The same amounts go into the withdrawal columns, so the pair balances. For Euro = 50
            ' the first line has eurodepositi 50 and this line has europrelievi 50; for Euro = -50
            ' the two sides swap.
            .Fields("importoprelievi").Value = Importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("eurodepositi").Value = 0
            End If
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
            End If
            .Fields("AValuta").Value = 0
            .Fields("DValuta").Value = 0
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        Cn_rcd1Update(rrcd4)
        ' Closing here matches the early-exit path, so the caller can reopen rrcd4 for the next
        ' row.
        rrcd4.Close()
        ' This runs only after both lines are saved, and it receives the shared transaction number
        ' iii.
        P_AggiornaLoco(iii, Id_SedeGlobale)
        Exit Sub
' After the message the routine stops. The remaining saves and P_AggiornaLoco do not run; a line
' not yet saved is dropped and rrcd4 is closed, so the caller can open it again for the next row.
ERR_ID1:
        MsgBox(Err.Description)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Exit Sub
    End Sub
End Module
