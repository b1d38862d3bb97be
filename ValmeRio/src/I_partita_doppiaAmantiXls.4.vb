' Records one double-entry journal transaction from the form and then resets the form for the next
' entry. Salvataggio validates the amount, accounts, project, description, date and currency, and
' asks for a supplier on linked accounts that need one. It then writes two mirrored rows into
' PartitaDoppia through the shared recordset rrcd4, one for C_Conto and one for the counterpart
' C_contoCp, with the amount on opposite sides. The shared flag Errore reports the outcome, and
' Prepara_inserimento does nothing while it is set, so a failed save keeps the user's entries.
' Both methods read and reset module-level state such as N_transizione, Sede_Passaggio, N_riga and
' the supplier and badge ids.
Imports System.Data.SqlClient
Imports System.Object
Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the transaction number that Salvataggio assigns or reuses, written back after both
    ''' rows are saved.
    ''' </summary>
    Public WithEvents Nr_Record As System.Windows.Forms.TextBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the amount text: a positive value goes on the deposit side of the first row, a
    ''' negative one on the withdrawal side.
    ''' </summary>
    Public WithEvents Account As System.Windows.Forms.TextBox
    Public WithEvents Ref_nr As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Supplier picker for the counterpart account, made visible only when that account needs a
    ''' supplier and C_fornitoreCp is missing; DataCombo2 does the same for the main account.
    ''' </summary>
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label15 As System.Windows.Forms.Label


    ''' <summary>
    ''' Validates inputs, then writes the two rows in order, main account first and counterpart
    ''' second; every early exit sets Errore so callers can tell a save was refused.
    ''' </summary>
    Private Sub Salvataggio()
        Dim importo As Decimal

        Dim dat As Date
        Dim dat1 As Date

        Dim dat2 As Date
        Dim dat_1 As Date

        ' Cleared first so that only a failure in this run leaves it set.
        Errore = False
        If Not IsNumeric(Account.Text) Then
            Errore = True
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            Errore = True
            MsgBox(ModuleTraduzioni.S_ScegliConto())
            Exit Sub
        End If
        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(ModuleTraduzioni.S_SelProj())
            Exit Sub
        End If
        If IsNt(Description.Text) Then
            Errore = True
            MsgBox(ModuleTraduzioni.S_NonCompleto())
            Exit Sub
        End If
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(ModuleTraduzioni.S_WrongDate())
            Data.Focus()
            Exit Sub
        End If
        Id_Progetto = C_Progetto

        ' The date must pass ControllaDate twice, once for the administrative site C_SedeAmm and
        ' once with 0 in its place; failing either returns focus to the date box.
        dat = Data.Text
        dat1 = Data.Text
        If ControllaDate(dat, dat1, Id_Progetto, C_SedeAmm) = False Then
            Errore = True
            Data.Focus()
            Exit Sub
        End If
        dat2 = Data.Text
        dat_1 = Data.Text
        '
        If ControllaDate(dat2, dat_1, Id_Progetto, 0) = False Then
            Errore = True
            Data.Focus()
            Exit Sub
        End If
        If IsNt(C_valuta) Then
            Errore = True
            MsgBox(ModuleTraduzioni.S_SelCurr())
            Exit Sub
        End If
        ' Linked group ids for both accounts decide below whether a supplier must be chosen.
        C_IdGruppo = Conto_Collegato(C_Conto)
        C_IdgruppoCp = Conto_Collegato(C_contoCp)
        ' se è un conto supplier   '***IMPORTANTE
        If (Not IsNt(C_Conto)) And (Not IsNt(C_IdGruppo)) Then

            ' With CoFin set, or on a badge account, the main account never asks for a supplier;
            ' the counterpart check below has no CoFin condition.
            If (Not CoFin) And (Not ValutaIdeale.F_UsaBadge(C_Conto)) Then
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    If IsNt(C_fornitore) Then
                        Errore = True
                        Label15.Visible = True
                        Label15.Text = "Supplier"
                        DataCombo2.Visible = True
                        DataCombo2.Focus()
                        Exit Sub
                    End If
                Else
                    ' No supplier is needed, so 0 is stored as the contact and the picker's
                    ' background changes colour.
                    C_fornitore = 0
                    DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                End If
            End If
        End If
        If (Not IsNt(C_contoCp)) And (Not IsNt(C_IdgruppoCp)) And (Not ValutaIdeale.F_UsaBadge(C_contoCp)) Then
            Variabile_passaggio = C_contoCp
            Variabile_passaggio1 = C_IdgruppoCp
            If (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then

                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                If IsNt(C_fornitoreCp) Then
                    Errore = True
                    DataCombo1.Visible = True
                    DataCombo1.Focus()
                    Exit Sub
                End If
            Else
                C_fornitoreCp = 0
                DataCombo1.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            End If
        End If
        ' Without a transaction number or site this is a new transaction: the next progressive
        ' number goes into iii and the whole table is opened for AddNew, with the site taken from
        ' Id_SedeGlobale.
        If IsNt(N_transizione) Or IsNt(Sede_Passaggio) Then
            AggiornaProgressivoPrimaNota(iii)

            Nr_Record.Text = iii

            Tbloutput1 = ("PartitaDoppia")
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            'SEDE
            Sede_Passaggio = Id_SedeGlobale
        Else
            ' Otherwise the existing rows of that transaction and site are opened for editing and
            ' keep their number.
            sql = "select *  from partitadoppia where numerotransazione =" & N_transizione & " and idsede = " & Sede_Passaggio
            rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            iii = N_transizione
        End If
        If (Not IsNt(C_Progetto)) And C_Progetto > 10000001 Then C_Sede = Sede_progetto(C_Progetto)

        ' Parsed once and reused for both rows, so the two sides always carry the same magnitude.
        importo = CDbl(Account.Text) + 0

        With rrcd4

            ' When N_riga is not set or no row exists, a new row is added; otherwise the first
            ' existing row is overwritten.
            If IsNt(N_riga) Or .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = iii
                .Fields("idsede").Value = Sede_Passaggio
            Else
                .MoveFirst()
            End If
            '    
            On Error GoTo ErrSalvataggio
            ' From here, any failing field write jumps to ErrSalvataggio, which cancels the
            ' pending row.
            .Fields("idsedeamm").Value = C_SedeAmm
            If Not IsNt(Data.Text) Then .Fields("dataTransazione").Value = Data.Text
            If Not IsNt(Data.Text) Then .Fields("datareport").Value = Data.Text
            If Not IsNt(DataFattura.Text) Then .Fields("DataFattura").Value = DataFattura.Text
            .Fields("Description").Value = Trim(Description.Text)
            .Fields("ref_nr").Value = Ref_nr.Text
            '    
            .Fields("idconto").Value = C_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            '  
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettoadmin").Value = 0
            .Fields("idContatto").Value = C_fornitore

            If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
                .Fields("idContatto").Value = 0
            End If
            ' A project linked to the account and above 10000001 replaces C_Progetto, and that
            ' value also carries into the counterpart row.
            If .Fields("idprogetto").Value > 10000001 Then
                C_Progetto = .Fields("idprogetto").Value
            End If
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("numerotransazione").Value = iii

            If C_Progetto > 10000001 Then C_Sede = Sede_progetto(.Fields("idprogettorendiconto").Value)
            .Fields("idsedecompetenza").Value = C_Sede

            .Fields("IdValuta").Value = C_valuta

            ' With currency 1001 only the euro fields carry the amount; for example 150 gives
            ' eurodepositi 150, and -150 gives europrelievi 150. Other currencies put the amount
            ' in the importo fields and the euro figure from Cambio in the matching euro field.
            If C_valuta = 1001 Then
                If importo > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = FormatNumber(importo, 2)
                    .Fields("europrelievi").Value = 0

                Else

                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = FormatNumber(importo * -1, 2)
                End If
            Else
                If importo > 0 Then
                    .Fields("importodepositi").Value = FormatNumber(importo, 2)
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = Cambio()
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = FormatNumber(importo * -1, 2)
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = Cambio() * -1
                End If
            End If
            '  
            rrcd4.Fields("DValuta").Value = 0

            rrcd4.Fields("AValuta").Value = 0
            ' For currency 1001 the importo fields are copied from the euro fields, so both pairs
            ' match.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Multiplying by 0 always leaves DValuta and AValuta at zero, whatever the amount.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0

            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            ' Read back from the row so the counterpart row and AggiornaScadenziari use the site
            ' actually stored.
            Sede_Passaggio = .Fields("idsede").Value

        End With
        ' The first row is committed before the recordset moves, so it is saved even if the
        ' counterpart row later fails.
        Cn_rcd1Update(rrcd4)


        With rrcd4

            ' In edit mode MoveNext reaches the second row of the transaction; a new transaction
            ' adds a fresh row.
            If IsNt(N_riga) Or .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = iii
                .Fields("idsede").Value = Sede_Passaggio
            Else
                .MoveNext()
            End If
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("dataTransazione").Value = Data.Text
            .Fields("datareport").Value = Data.Text

            .Fields("Description").Value = Trim(Description.Text)
            .Fields("ref_nr").Value = Ref_nr.Text
            .Fields("idContatto").Value = C_fornitoreCp
            .Fields("idconto").Value = C_contoCp
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            If .Fields("idprogetto").Value > 10000001 Then
                C_Progetto = .Fields("idprogetto").Value
            End If
            .Fields("idprogettorendiconto").Value = C_Progetto
            .Fields("numerotransazione").Value = iii

            If C_Progetto > 10000001 Then C_Sede = Sede_progetto(.Fields("idprogettorendiconto").Value)
            .Fields("idsedecompetenza").Value = C_Sede
            .Fields("IdValuta").Value = C_valuta
            ' Mirrors the first row: 150 in currency 1001 becomes europrelievi 150 here, and -150
            ' becomes eurodepositi 150, so the two rows balance.
            If C_valuta = 1001 Then
                If importo > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = FormatNumber(importo, 2)

                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = FormatNumber(importo * -1, 2)
                    .Fields("europrelievi").Value = 0
                End If
            Else
                If importo > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = FormatNumber(importo, 2)
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = Cambio()
                Else
                    .Fields("importodepositi").Value = FormatNumber(importo * -1, 2)
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = Cambio() * -1
                    .Fields("europrelievi").Value = 0
                End If
            End If

            On Error GoTo ErrSalvataggio
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0

            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            ' Runs after idContatto was set, so a badge counterpart stores N_BadgeCp and overrides
            ' the supplier with 0.
            If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_BadgeCp
                .Fields("idContatto").Value = 0
            End If
        End With
        Cn_rcd1Update(rrcd4)
        ' Runs only after both rows are committed, using the final transaction number and site.
        AggiornaScadenziari(iii, Sede_Passaggio, False)
        Close_rrcd()
        Nr_Record.Text = iii

        ' SalvaRiga is called after the recordset is closed, only on success.
        SalvaRiga()
        Exit Sub
' Any trapped error marks the save as failed and shows the message; Resume clears the error state
' before cleanup.
ErrSalvataggio:
        Errore = True
        MsgBox(Err.Description)
        Resume ChiudiSalvataggio
ChiudiSalvataggio:
        ' Resume Next lets CancelUpdate and Close_rrcd run even if the recordset is not editing or
        ' is already closed.
        On Error Resume Next
        rrcd4.CancelUpdate()
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Clears the entry fields after a successful save; while Errore is set it returns at once, so
    ''' the user can correct the rejected entry.
    ''' </summary>
    Private Sub Prepara_inserimento()

        If Errore = True Then Exit Sub
        DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        DataFattura.Text = ""
        Ref_nr.Text = ""

        Account.Text = "0,00"
        Id_BadgeCp = 0
        Id_Badge = 0
        N_Badge = ""
        N_BadgeCp = ""

        Description.Text = ""
        N_riga = 0
        ' In CoFin mode the transaction number and site are kept, so the next save edits the same
        ' transaction instead of starting a new one.
        If Not CoFin Then
            N_transizione = 0
            Sede_Passaggio = 0
            Nr_Record.Text = 0
        End If

        LeggiTabella()

        C_SedeAmm = 0
        ' The administrative site goes back to 0, and the combo shows whatever CaricaValore
        ' returns for that id.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)


        ' Both supplier pickers are hidden and their ids reset to 0 until Salvataggio asks for
        ' them again.
        DataCombo1.Visible = False
        DataCombo2.Visible = False
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        Label15.Text = "Supplier"
        Label15.Visible = False
        C_fornitore = 0
        C_fornitoreCp = 0

    End Sub

End Class
