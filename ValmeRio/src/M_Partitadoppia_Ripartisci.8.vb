' Records a redistribution of an existing transaction as two new double-entry rows and a link
' record, for the amount typed in either the Dare or the Avere box. Aggiorna checks the two dates
' and reads a new progressive number. It then adds one partitadoppia row on the transitory account
' and a second row with the columns swapped on C_ContoOrigine, both under that number. Next it
' makes sure a PartitaDoppiaRipartizioni row ties the new number to N_transizioneRipartita and
' Sede_PassaggioRipartita, and hands over to MemorizzaContabilità. Each exit runs through the fine
' label and Close_rrcd.
Imports ADODB

Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "

    Public WithEvents Nrmov As System.Windows.Forms.TextBox
#End Region

    Public Sub Aggiorna()

        '03/02/2015 modificati tutti gli innval leggi conto... in base al flag della cassa economica

        ReDim ArrReg(0)
        ' ArrReg and NumArr are reset before any check, so even an early exit for a bad date
        ' leaves them empty.
        NumArr = 0

        ' Both dates are validated first, so no row is written when either text is not a date.
        If Not IsDate(DataOrigine.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            GoTo fine
        End If
        If Not IsDate(DatareportOrigine.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            GoTo fine
        End If

        If IsNt(Id_SedeGlobale) Then IdSedeGlobal()

        ' With both amount boxes empty there is nothing to post and the routine leaves before
        ' touching the database.
        If IsNt(DareOrigine.Text) And IsNt(AvereOrigine.Text) Then GoTo fine

        ' The transitory account comes from a different lookup depending on F_UsaCaEconomico, and
        ' every later step uses C_contoTransitorio.
        If F_UsaCaEconomico() Then
            C_contoTransitorio = F_IdContoTransitorioE()
        Else
            C_contoTransitorio = F_IdContoTransitorio()
        End If


        C_IdGruppoTransitorio = Conto_Collegato(C_contoTransitorio)

        rrcd0.Open("Select * from templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' An empty per-machine templgg table ends the routine without writing any accounting rows.
        If rrcd0.EOF Then GoTo fine
        Passi = 0
        Absolute_Positione = 0
        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            ' Passi is the share of the bar for one record, e.g. Maximum 100 and 4 records give
            ' 25; a keyset cursor is used so RecordCount is available after MoveLast.
            Passi = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        ' After this call, iii is shown to the user, kept in N_Origine and written as
        ' numerotransazione on both new rows and on the link row, so all three share one number.
        AggiornaProgressivoPrimaNota(iii)
        MsgBox(S_InfoRcdNr() & iii)
        N_Origine = iii

        'Prima parte: Registro il passaggio da origine a Transitorio

        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' The recordset is opened only to add a new row; the rows it selects are not read.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine

        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaOrigine
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine

        rrcd4.Fields("dataTransazione").Value = DataOrigine.Text

        rrcd4.Fields("DataReport").Value = DatareportOrigine.Text

        rrcd4.Fields("Description").Value = C_descrizione
        rrcd4.Fields("Ref_Nr").Value = ""

        ' Avere is checked before Dare, so when both are filled only the Avere amount is posted,
        ' here as depositi on the transitory account.
        If Not IsNt(AvereOrigine.Text) Then

            If C_ValutaOrigine = 1001 Then
                rrcd4.Fields("importodepositi").Value = AvereOrigine.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = AvereOrigine.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = AvereOrigine.Text

                rrcd4.Fields("importoprelievi").Value = 0
                ' For any currency other than 1001, the euro columns are obtained through
                ' F_CambioInforEuro at the report date and the ValutaOrigine text; the zero side
                ' is converted too.
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
            End If

        ElseIf Not IsNt(DareOrigine.Text) Then

            If C_ValutaOrigine = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = DareOrigine.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = DareOrigine.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = DareOrigine.Text
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)

                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("DataReport").Value, ValutaOrigine.Text)

            End If
        Else
            GoTo fine
        End If


        ' A negative amount is moved to the opposite column as a positive value, e.g.
        ' importoprelievi -50 becomes importodepositi 50 with importoprelievi 0; the euro and the
        ' original-currency pairs are handled separately.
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

        ' IdValuta is taken from C_Valuta, while the conversion above is chosen from
        ' C_ValutaOrigine.
        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogettoadmin").Value = 0

        ' The group and project are looked up from the transitory account, so they follow
        ' whichever transitory account was chosen above.
        rrcd4.Fields("idconto").Value = C_contoTransitorio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_contoTransitorio)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_contoTransitorio)
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii


        rrcd4.Fields("Ref_Nr").Value = Nrmov.Text

        rrcd4.Fields("idprogettorendiconto").Value = C_progettorendicontoOrigine

        ' The badge is taken from the original transaction's row on the same account. When no row
        ' matches, no badge is written.
        If F_UsaBadge(C_contoTransitorio) Then
            sql = " Select * from  PartitaDoppia"
            sql = sql & vbNewLine & " where "
            sql = sql & vbNewLine & " NumeroTransazione = " & N_transizioneRipartita
            sql = sql & vbNewLine & " and IdSede = " & Sede_PassaggioRipartita
            sql = sql & vbNewLine & " and Idconto = " & rrcd4.Fields("idconto").Value
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd3.EOF Then
                C_Badge = rrcd3.Fields("Badge").Value
                If Not IsNt(C_Badge) Then
                    rrcd4.Fields("Badge").Value = C_Badge
                End If
            End If
            rrcd3.Close()
        End If

        'CALCOLO VALUTA

        On Error Resume Next
        ' Errors in this block are ignored until the handler is restored below, so a failing
        ' assignment here does not stop the save.
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' When the row's currency is 1001, the original-currency columns are overwritten with the
        ' euro columns, so the two pairs match.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        On Error GoTo ERRORI

        ' The first row is saved and closed before the second is built, because rrcd4 is reused.
        rrcd4.Update()

        rrcd4.Close()

        'seconda fase: Registro il passaggio da Transitorio a destinazione

        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine

        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaOrigine
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine

        rrcd4.Fields("dataTransazione").Value = DataOrigine.Text

        rrcd4.Fields("DataReport").Value = DatareportOrigine.Text

        rrcd4.Fields("Description").Value = C_descrizione
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("IdValuta").Value = C_Valuta

        ' The second row mirrors the first: Avere now goes to prelievi and Dare to depositi, so
        ' the two rows cancel out on the transitory side.
        If Not IsNt(AvereOrigine.Text) Then

            If C_ValutaOrigine = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = AvereOrigine.Text
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = AvereOrigine.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0

                rrcd4.Fields("importoprelievi").Value = AvereOrigine.Text
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
            End If
        ElseIf Not IsNt(DareOrigine.Text) Then
            If C_ValutaOrigine = 1001 Then
                rrcd4.Fields("importodepositi").Value = DareOrigine.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = DareOrigine.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = DareOrigine.Text
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
            End If
        End If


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
        ' This row is posted to C_ContoOrigine, with its group and project looked up from that
        ' account.
        rrcd4.Fields("idconto").Value = C_ContoOrigine
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_ContoOrigine)
        rrcd4.Fields("idprogettoadmin").Value = 0
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoOrigine)
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii


        rrcd4.Fields("Ref_Nr").Value = Nrmov.Text


        rrcd4.Fields("idprogettorendiconto").Value = C_progettorendicontoOrigine

        ' The badge lookup is repeated for C_ContoOrigine, so each row can carry the badge of the
        ' original transaction's row on its own account.
        If F_UsaBadge(C_ContoOrigine) Then
            sql = " Select * from  PartitaDoppia"
            sql = sql & vbNewLine & " where "
            sql = sql & vbNewLine & " NumeroTransazione = " & N_transizioneRipartita
            sql = sql & vbNewLine & " and IdSede = " & Sede_PassaggioRipartita
            sql = sql & vbNewLine & " and Idconto = " & rrcd4.Fields("idconto").Value
            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd3.EOF Then
                C_Badge = rrcd3.Fields("Badge").Value
                If Not IsNt(C_Badge) Then
                    rrcd4.Fields("Badge").Value = C_Badge
                End If
            End If
            rrcd3.Close()
        End If

        'CALCOLO VALUTA


        On Error Resume Next
        ' Same tolerant currency block as for the first row; a failure here is skipped and the row
        ' is still saved.
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        On Error GoTo ERRORI


        rrcd4.Update()

        rrcd4.Close()

        'Terza parte: Creazione della ripartizione



        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' This recordset is opened but no row is added to it before the cleanup at fine.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        'Carico il piano finanziario in partitadoppia ripartizioni
        sql = " Select * from  PartitaDoppiaRipartizioni"
        sql = sql & vbNewLine & " where "
        sql = sql & vbNewLine & " numerotransazione = " & iii
        sql = sql & vbNewLine & " and idsede =" & Id_SedeGlobale
        sql = sql & vbNewLine & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
        sql = sql & vbNewLine & " and IdSedeOrigine = " & Sede_PassaggioRipartita
        ' The link row is keyed by the new number and seat plus the original number and seat, and
        ' is added only when missing, so running again with the same values does not duplicate it.
        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd3.EOF Then
            rrcd3.AddNew()
            rrcd3.Fields("numerotransazione").Value = iii
            rrcd3.Fields("idsede").Value = Id_SedeGlobale
            rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
            rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
            rrcd3.Update()
        End If

        rrcd3.Close()


        ' The guard keeps the bar value within Maximum; here the bar advances by a single step.
        If Passi + Absolute_Positione < ProgressBar1.Maximum Then Absolute_Positione = Passi + Absolute_Positione


        ProgressBar1.Value = Absolute_Positione

        ' rrcd0 is left on its first row before MemorizzaContabilità is called.
        rrcd0.MoveFirst()

        Call MemorizzaContabilità()
        ProgressBar1.Visible = False
        GoTo fine
' The error is shown and execution continues at fine, so nothing further is written.
ERRORI:
        ' The error number and description are shown, and control resumes at fine.
        MsgBox(Err.Number & " " & Err.Description)
        Resume fine
        Resume fine

        Command1_Click(Command1, New EventArgs())
fine:

        ' Close_rrcd is reached on every path that jumps to fine, including the date checks, the
        ' empty-table exit and the error handler.
        Call Close_rrcd()

        Exit Sub
    End Sub
End Class
