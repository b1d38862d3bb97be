' Records one double entry in the partitadoppia table after checking the transaction and report
' dates against the project and the global site. Two rows are added through the shared recordset
' rrcd4 and share one transaction number taken from AggiornaProgressivoPrimaNota. The first row is
' a deposit on C_conto_2 with contact C_fornitore_2, and the second is a withdrawal of the same
' amount on C_Conto with contact C_Contatto. After both rows are written, P_AggiornaLoco and
' AggiornaScadenziari are called with that number, the number is shown in Nr_record, and the form
' is prepared for the next entry.
Imports ADODB

Partial Friend Class S_Partitadoppia_A
	Inherits System.Windows.Forms.Form

#Region "Controlla e aggiorna"
	''' <summary>
	''' Reads form-level state set elsewhere (C_progetto_2, C_SedeCompetenza, C_Valuta,
	''' C_descrizione, the account, contact and badge values) and signals failure through the shared
	''' Errore flag.
	''' </summary>
	Private Sub Aggiorna()
        'controllo date
        Dim I As Date
        Dim M As Date
        Dim SedeCompetenza As Double
        Dim NumeroTransazione As Double

        ' While this is in force, a failing statement is skipped and the next one runs, so the
        ' checks below can never reach E0.
        On Error Resume Next
        ' These two date checks set Errore and move focus but do not leave the method; the save is
        ' stopped only by the checks further down.
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Errore = True
        End If

        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Errore = True
        End If
        ' A missing sede di competenza stops the save silently, with focus on ComboSede and no
        ' message.
        If IsNt(C_SedeCompetenza) Then
            ComboSede.Focus()
            Exit Sub
        End If


        ' An invalid report date shows a plain message and writes nothing.
        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
        Else
            ' ControllaDate runs first with the transaction date as both arguments, then with the
            ' transaction date and the report date; either failure stops the save before any row
            ' exists.
            I = Data.Text
            M = Data.Text

            If Not ControllaDate(I, M, C_progetto_2, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            Else
                M = Data.Text
                I = Data_report.Text
                If Not ControllaDate(M, I, C_progetto_2, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data_report.Focus()
                    Exit Sub
                Else

                    ' Only projects above 10000001 take their site from Sede_progetto, which also
                    ' overwrites C_SedeCompetenza; project 10000001 keeps the site chosen in the
                    ' combo, and the rows below rely on that.
                    If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
                        SedeCompetenza = (Sede_progetto(C_progetto_2))
                        C_SedeCompetenza = SedeCompetenza
                    End If

                    ' With an amount and a currency set and Check3 unchecked, the euro amount is
                    ' recalculated at the report date and formatted to 2 decimals. "+ 0" makes the
                    ' text numeric. With Check3 checked, accountE is kept as typed.
                    If Not IsNt(account.Text) And Not IsNt(C_Valuta) And Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, Data_report.Text, DataCombo4.Text), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

                    ' From here a failing statement jumps to E0, which shows the message and
                    ' ends the save without going on to the following statements.
                    On Error GoTo E0
                    ' Both rows, the later calls and Nr_record use whatever NumeroTransazione
                    ' holds after this call.
                    AggiornaProgressivoPrimaNota(NumeroTransazione)

                    ' The query is only a way to get an updatable keyset recordset on
                    ' partitadoppia; both rows are appended with AddNew.
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                    rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rrcd4.AddNew()

                    rrcd4.Fields("IdSedeAmm").Value = Id_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Data.Text
                    rrcd4.Fields("Description").Value = C_descrizione
                    rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text

                    If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    rrcd4.Fields("IdValuta").Value = C_Valuta
                    rrcd4.Fields("dataFattura").Value = DataFattura.Text


                    'denaro
                    rrcd4.Fields("idconto").Value = C_conto_2
                    ' The linked project and the group both come from the account just set, so
                    ' idconto must be assigned first.
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("IdProgettoAdmin").Value = 0
                    rrcd4.Fields("idContatto").Value = C_fornitore_2


                    ' The first row carries the amount on the deposit side, in both the currency
                    ' and the euro columns.
                    rrcd4.Fields("importodepositi").Value = account.Text
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = accountE.Text
                    rrcd4.Fields("europrelievi").Value = 0


                    ' For accounts where F_UsaBadge is true, the row records P_BadgeOri and drops
                    ' the contact.
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = P_BadgeOri
                        rrcd4.Fields("idContatto").Value = 0
                    End If

                    ' A negative amount moves to the opposite column as a positive value, the euro
                    ' pair first and then the currency pair. For example, an amount of -50 leaves
                    ' importodepositi at -50, which the last check turns into importoprelievi 50
                    ' and importodepositi 0.
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If

                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If

                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If

                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                        rrcd4.Fields("importodepositi").Value = 0
                    End If


                    If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                    If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = DataFattura.Text

                    rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2
                    ' IdSedeCompetenza follows the same rule as above: the combo site for project
                    ' 10000001, otherwise the project's own site from F_SedeProgetto.
                    If C_progetto_2 = 10000001 Then
                        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    Else
                        rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                    End If

                    rrcd4.Fields("DataReport").Value = Data_report.Text

                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = NumeroTransazione
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = P_BadgeOri
                        rrcd4.Fields("idContatto").Value = 0
                    End If
                    ' Check3 decides both whether the euro amount was recalculated and whether the
                    ' row is stored as Definito.
                    If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
                        rrcd4.Fields("Definito").Value = 0
                    Else
                        rrcd4.Fields("Definito").Value = True
                    End If


                    rrcd4.Fields("Idpagamento").Value = 0
                    rrcd4.Fields("Correzione").Value = False

                    rrcd4.Fields("Spunta").Value = False

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    ' For IdValuta 1001, the currency amounts are overwritten with the euro
                    ' amounts, so both pairs hold the same figures.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If

                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


                    ' The report-side amounts are the currency amounts times the rate from
                    ' F_TassoRendiconto for the row's currency, report date and project. For
                    ' example, 100 at a rate of 1.1 gives Darerendiconto 110, and TassoCambio
                    ' stores 1 / 1.1 ≈ 0.909.
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

                    ' IsoValuta is the ISO code of the project's report currency, not of the row's
                    ' own currency.
                    rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
                    rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

                    ' The first row is stored here. If a later step fails, E0 cancels only the row
                    ' still being added, so this one stays.
                    rrcd4.Update()


                    ' The second row repeats the first one's fields on the counter account, with
                    ' the amount on the withdrawal side.
                    rrcd4.AddNew()

                    rrcd4.Fields("IdSedeAmm").Value = Id_SedeAmm
                    rrcd4.Fields("dataTransazione").Value = Data.Text
                    rrcd4.Fields("Description").Value = C_descrizione
                    rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
                    If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
                    rrcd4.Fields("IdValuta").Value = C_Valuta

                    rrcd4.Fields("dataFattura").Value = DataFattura.Text

                    'denaro
                    rrcd4.Fields("idconto").Value = C_Conto
                    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    rrcd4.Fields("IdProgettoAdmin").Value = 0
                    ' The contact of this row is C_Contatto, not the contact used on the first
                    ' row.
                    rrcd4.Fields("idContatto").Value = C_Contatto

                    rrcd4.Fields("importodepositi").Value = 0
                    ' The same account and accountE values fill the withdrawal columns, so the two
                    ' rows balance. For example, 100 gives deposit 100 on the first row and
                    ' withdrawal 100 on the second.
                    rrcd4.Fields("importoprelievi").Value = account.Text
                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = accountE.Text


                    ' This side records N_Badge, whereas the first row used P_BadgeOri.
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = N_Badge
                        rrcd4.Fields("idContatto").Value = 0
                    End If

                    ' The same sign normalisation as the first row: -50 ends up as importodepositi
                    ' 50 here.
                    If rrcd4.Fields("europrelievi").Value < 0 Then
                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If

                    If rrcd4.Fields("eurodepositi").Value < 0 Then
                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If

                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If

                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                        rrcd4.Fields("importodepositi").Value = 0
                    End If


                    If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                    If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = DataFattura.Text

                    rrcd4.Fields("idprogettorendiconto").Value = C_progetto_2

                    ' The same site rule as the first row, so both rows carry the same
                    ' IdSedeCompetenza.
                    If C_progetto_2 = 10000001 Then
                        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    Else
                        rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                    End If

                    rrcd4.Fields("DataReport").Value = Data_report.Text

                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = NumeroTransazione
                    If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
                        rrcd4.Fields("Definito").Value = 0
                    Else
                        rrcd4.Fields("Definito").Value = True
                    End If


                    rrcd4.Fields("Idpagamento").Value = 0
                    rrcd4.Fields("Correzione").Value = False

                    rrcd4.Fields("Spunta").Value = False

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0

                    ' The same overwrite for IdValuta 1001 as on the first row.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                    End If

                    rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                    rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                    ' Report amounts and the exchange rate are worked out exactly as for the first
                    ' row.
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

                    rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
                    rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

                    rrcd4.Update()
                    ' The recordset is closed only after both rows are stored; E0 checks its state
                    ' before closing.
                    rrcd4.Close()

                    ' These calls run only after both rows are stored, and both take the
                    ' transaction number and the global site.
                    P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)

                    AggiornaScadenziari(NumeroTransazione, Id_SedeGlobale, False)

                    ' The stored transaction number is shown, and NrPr is cleared for the next
                    ' entry.
                    Nr_record.Text = NumeroTransazione
                    NrPr.Text = ""
                    If Not IsNt(C_fornitore_2) Or Not IsNt(C_Contatto) Then
                    End If

                    'ultimo controllo , potrebe cambiare l'esercizio, 
                    I = Data.Text
                    ' The rows are already saved at this point, so a failure here only shows the
                    ' message and skips preparing the form for the next entry.
                    M = Data.Text
                    If Not ControllaDate(I, M, C_progetto_2, Id_SedeGlobale) Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Data_report.Focus()
                        Exit Sub
                    End If

                    ' Reached only when the final date check passes.
                    Prepara_inserimento()
                    VisualizzaTesta()

                End If
            End If
        End If
        ' Keeps the normal path from falling into the handler below.
        Exit Sub

' After the message, any pending row is cancelled, the recordset is closed and the save ends.
E0:
        MsgBox(Err.Description)
        Errore = True
        ' The state test covers errors raised before Open or after Close.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' CancelUpdate discards only a row still in add mode; a row already written by Update
            ' stays in the table.
            If rrcd4.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
	End Sub
#End Region
End Class
