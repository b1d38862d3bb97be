' Posts a reallocation as two mirror-image ledger rows under one new transaction number: one on
' the transit account and one on the origin account, each carrying the form's amount on opposite
' sides. It then records a link in PartitaDoppiaRipartizioni from the new number to the
' transaction being reallocated. Aggiorna checks the form's dates and amounts, opens the temporary
' table to size the progress bar, writes both partitadoppia rows and the link inside one database
' transaction, and then calls MemorizzaContabilità. Every exit, early or normal, passes through
' label 0, which calls Close_rrcd. The recordsets rrcd0, rrcd3 and rrcd4 and the connection cn are
' not declared in this method.
Imports ADODB
Partial Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    Public Sub Aggiorna()

        ' ArrReg and NumArr are reset before any check, so they are already cleared even when
        ' validation stops the run.
        ReDim ArrReg(0)
        NumArr = 0

        ' Both dates are tested with IsDate on the text; on a bad date the user is told, focus
        ' moves to the matching input, and the run jumps to label 0 without touching the database.
        If IsDate(DataOrigine.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
            GoTo 0
        End If
        If IsDate(DatareportOrigine.Text) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data_report.Focus()
            GoTo 0
        End If
        ' Id_SedeGlobale is filled by IdSedeGlobal when empty, because it is written as idsede on
        ' both rows and used in the link lookup.
        If IsNt(Id_SedeGlobale) = True Then Call IdSedeGlobal()
        ' Nothing is posted when both amount boxes are empty; when both are filled, the branches
        ' below use Avere and ignore Dare.
        If IsNt(DareOrigine.Text) = True And IsNt(AvereOrigine.Text) = True Then GoTo 0
        ' The transit account comes from the economic variant when F_UsaCaEconomico is true,
        ' otherwise from the standard one; the first row is booked on it.
        If F_UsaCaEconomico() = True Then
            C_contoTransitorio = F_IdContoTransitorioE()
        Else
            C_contoTransitorio = F_IdContoTransitorio()
        End If
        C_IdGruppoTransitorio = Conto_Collegato(C_contoTransitorio)

        ' Table name is templgg followed by NomePc; if it has no rows the run stops before a
        ' number is taken or anything is written.
        rrcd0.Open("Select * from templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = True Then
            GoTo 0
        End If

        Passi = 0

        Absolute_Positione = 0
        ProgressBar1.Visible = True

        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            ' The step is the bar's maximum split over the temporary rows, e.g. Maximum 100 with 4
            ' records gives Passi = 25; MoveLast comes first so RecordCount is known, then the
            ' cursor is rewound.
            Passi = ((ProgressBar1.Maximum / rrcd0.RecordCount))
            rrcd0.MoveFirst()
        End If
        ' The value in iii after this call is shown to the user, kept in N_Origine, and written as
        ' numerotransazione on both rows and in the link.
        Call AggiornaProgressivoPrimaNota(iii)
        MsgBox(S_InfoRcdNr() & iii)

        N_Origine = iii

        ' This recordset is opened only so AddNew can append rows through it; the rows it selects
        ' are never read.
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

        ' On the transit row an Avere amount goes to the deposit side and a Dare amount to the
        ' withdrawal side; the origin row below does the opposite.
        If IsNt(AvereOrigine.Text) = False Then


            ' For currency 1001 the amount is written straight into the euro columns and the local
            ' columns stay zero until they are copied from the euro ones further down.
            If C_ValutaOrigine = 1001 Then 'se euro

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = AvereOrigine.Text
                rrcd4.Fields("europrelievi").Value = 0
            Else

                rrcd4.Fields("importodepositi").Value = AvereOrigine.Text
                rrcd4.Fields("importoprelievi").Value = 0
                ' Both sides are converted with the report date and the currency text, so the zero
                ' side goes through F_CambioInforEuro as well.
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
            End If
        Else
            If IsNt(DareOrigine.Text) = False Then

                If C_ValutaOrigine = 1001 Then 'se euro

                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = 0

                    rrcd4.Fields("eurodepositi").Value = 0
                    rrcd4.Fields("europrelievi").Value = DareOrigine.Text

                Else

                    rrcd4.Fields("importodepositi").Value = 0
                    rrcd4.Fields("importoprelievi").Value = DareOrigine.Text

                    rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                    rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)

                End If

            Else
                GoTo 0
            End If

        End If

        ' A negative amount is moved to the opposite column as a positive one, e.g. europrelievi =
        ' -50 becomes eurodepositi = 50 and europrelievi = 0; the euro pair and the local pair are
        ' each handled this way.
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
        rrcd4.Fields("IdValuta").Value = C_ValutaOrigine

        ' The transit row carries no contact or donor project; its group and project are looked up
        ' from the transit account.
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idprogettoadmin").Value = 0
        rrcd4.Fields("idconto").Value = C_contoTransitorio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progettoOrigine

        rrcd4.Fields("DareRendiconto").Value = 0
        rrcd4.Fields("AvereRendiconto").Value = 0

        ' Both rows and the link are written in one transaction, so a failed save leaves nothing.
        cn.BeginTrans()
        ' From here to the end of the method errors do not stop execution, so the Update below is
        ' checked explicitly through Err.Number.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local columns are copied from the euro ones, so both sets of
        ' columns hold the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero leaves DValuta and AValuta at zero whatever the amounts are.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' Err is cleared just before Update so the check below reacts to the Update itself, not to
        ' the field assignments above it.
        Err.Clear()
        rrcd4.Update()
        ' On failure the pending row is cancelled and the transaction rolled back before the
        ' message, so no half-posted pair remains.
        If Err.Number <> 0 Then
            Dim ErrMsg1 As String = Err.Description
            rrcd4.CancelUpdate()
            cn.RollbackTrans()
            MsgBox(ErrMsg1, MsgBoxStyle.Critical)
            GoTo 0
        End If

        ' The second row is booked on the origin account with the sides swapped: Avere becomes a
        ' withdrawal and Dare a deposit, so the two rows offset each other.
        rrcd4.AddNew()
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine
        rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenzaOrigine
        rrcd4.Fields("idsedeamm").Value = C_sedeAmmOrigine
        rrcd4.Fields("dataTransazione").Value = DataOrigine.Text
        rrcd4.Fields("Description").Value = C_descrizione
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("IdValuta").Value = C_ValutaOrigine

        If IsNt(AvereOrigine.Text) = False Then


            If C_ValutaOrigine = 1001 Then 'se euro

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("eurodepositi").Value = 0

                rrcd4.Fields("europrelievi").Value = AvereOrigine.Text

            Else

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = AvereOrigine.Text
                rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
                rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), DatareportOrigine.Text, ValutaOrigine.Text)
            End If
        Else
            If IsNt(DareOrigine.Text) = False Then

                If C_ValutaOrigine = 1001 Then 'se euro

                    rrcd4.Fields("importodepositi").Value = 0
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

        End If
        ' The same sign handling as on the first row: a negative value moves to the other column
        ' as a positive one.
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

        ' Unlike the transit row, this row carries the origin contact and C_Donor as
        ' idprogettoadmin; group and project are again looked up from the account.
        rrcd4.Fields("idconto").Value = C_ContoOrigine
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idContatto").Value = C_contattoOrigine
        rrcd4.Fields("idprogettoadmin").Value = C_Donor
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = DatareportOrigine.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
        rrcd4.Fields("idprogettorendiconto").Value = C_progettoOrigine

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
        If Err.Number <> 0 Then
            Dim ErrMsg2 As String = Err.Description
            rrcd4.CancelUpdate()
            cn.RollbackTrans()
            MsgBox(ErrMsg2, MsgBoxStyle.Critical)
            GoTo 0
        End If


        ' The link row is keyed on the new number and office plus the original transaction number
        ' and office.
        sql = " Select * from  PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " numerotransazione = " & iii
        sql = sql & vbCrLf & " and idsede =" & Id_SedeGlobale
        sql = sql & vbCrLf & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
        sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita


        rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The link is added only when no row with the same four keys exists, so running again for
        ' the same pair adds no duplicate.
        If rrcd3.EOF = True Then
            rrcd3.AddNew()
            rrcd3.Fields("numerotransazione").Value = iii
            rrcd3.Fields("idsede").Value = Id_SedeGlobale

            rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
            rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita

            rrcd3.Update()
        End If
        rrcd3.Close()
        ' Committing here makes both ledger rows and the link permanent together.
        cn.CommitTrans()


        ' The bar moves forward by one step only while that stays within its maximum, e.g. 0 + 25
        ' → 25 with Maximum 100.
        If Passi + Absolute_Positione < ProgressBar1.Maximum Then
            Absolute_Positione = Passi + Absolute_Positione
        End If
        ProgressBar1.Value = Absolute_Positione
        ' rrcd0 is rewound to its first record before MemorizzaContabilità runs.
        rrcd0.MoveFirst()
        Call MemorizzaContabilità()

        ProgressBar1.Visible = False


0:      Call Close_rrcd()
        Exit Sub
        Resume 0
    End Sub

End Class
