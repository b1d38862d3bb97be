' Form code that splits a transaction across projects, offices and accounts, using the
' per-workstation temp tables TempLggMR and TempLgg with NomePc appended. Visualizza loads the
' selected grid row into the editing controls, and VisualizzaProporzione totals QuotaPR. Both
' separate rows whose NumeroTransazione differs from NumeroTransazioneStorno from the original row
' where the two match. Aggiorna commits the work: it numbers unnumbered temp rows, replaces the
' matching partitadoppia rows through CaricaPD, records split-to-origin links, then adjusts and
' rounds each posted row. State passes through shared variables (sql, cn, the rrcd recordsets, the
' C_ codes) and the field iii, which carries transaction numbers into Aggiorna.
Partial Friend Class M_RipartisciCorMR
    Inherits System.Windows.Forms.Form


    Private C_Progetto As Double
    Private C_IdGruppoOrigine As Double
    ''' <summary>
    ''' Used by Aggiorna as the transaction number handed to AggiornaProgressivoPrimaNotaserie;
    ''' Visualizza declares a local of the same name that hides this field.
    ''' </summary>
    Private iii As Double

    Private Sub Visualizza()
        'Crea il recordset
        Dim RR As New ADODB.Recordset
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        N_riga = 0
        Id_Transazione = 0
        ' The key comes from the grid's current row, so the grid must have a current row. N_riga
        ' and Id_Transazione are reset first so a failed read leaves them at 0, not at the
        ' previous row's values.
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        If IsNothing.IsNt(N_riga) Then Exit Sub
        'RILEGGE IL RECORD IN UP, E LO VISUALIZZA A SCHERMO
        RR.Open("Select * from TempLggMR" & NomePc & " where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        Dim ii As Double
        ' A row whose NumeroTransazione differs from NumeroTransazioneStorno is a split row and
        ' fills the editable controls. Otherwise it is the original transaction and only fills the
        ' origin fields.
        If Not (RR.Fields("numerotransazione").Value = RR.Fields("NumeroTransazioneStorno").Value) Then
            'quando è una lancia
            On Error GoTo Errori
            C_Contatto = 0
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End If

            If IsNothing.IsNt(RR.Fields("IdAutonumber").Value) = False Then
                Id_Transazione = RR.Fields("IdAutonumber").Value
            End If

            If IsNothing.IsNt(RR.Fields("Description").Value) = False Then
                Text1.Text = RR.Fields("Description").Value
            End If

            Perc.Text = "0"
            If IsNothing.IsNt(RR.Fields("QuotaPR").Value) = False Then
                Perc.Text = RR.Fields("QuotaPR").Value
            End If
            'progetto
            If IsNothing.IsNt(RR.Fields("idprogetto").Value) = False Then
                C_Progetto = RR.Fields("idprogetto").Value
                C_ProgettoRendiconto = RR.Fields("idprogettorendiconto").Value
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            End If
            'ufficio
            If IsNothing.IsNt(RR.Fields("idsedeamm").Value) = False Then
                C_SedeAmm = RR.Fields("idsedeamm").Value

                If IsNothing.IsNt(C_SedeAmm) = False Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
            End If

            'suo conto
            If IsNothing.IsNt(RR.Fields("idsedecompetenza").Value) = False Then
                C_SedeC = RR.Fields("idsedecompetenza").Value

                If IsNothing.IsNt(C_SedeC) = False Then
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                End If
            End If

            CaricaDcBItem()
            If IsNothing.IsNt(RR.Fields("idconto").Value) = False Then
                C_Conto = RR.Fields("idconto").Value

                DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
            Else
                C_Conto = 0
                DcBItem.Text = ""
            End If
            If IsNothing.IsNt(RR.Fields("Badge").Value) = False Then
                N_Badge = RR.Fields("Badge").Value
            End If

            ' From here on a failing assignment, such as a Null date, is skipped silently, not
            ' reported by Errori.
            On Error Resume Next
            Data.Text = RR.Fields("dataTransazione").Value
            Data_report.Text = RR.Fields("DataReport").Value

            ' If the account's linked project differs from the reporting project, and the link is
            ' not the value 10000001, the account is cleared so the user has to choose again.
            If C_ProgettoRendiconto <> Progetto_Collegato(C_Conto) Then
                If Progetto_Collegato(C_Conto) <> 10000001 Then
                    C_Conto = 0
                End If
            End If
            ' Split rows show deposits minus withdrawals with two decimals, so deposits 150 and
            ' withdrawals 30 display as 120.00.
            ii = RR.Fields("importodepositi").Value - RR.Fields("importoprelievi").Value
            Importo.Text = FormatNumber(ii, 2)

            DcProgetto.Focus()

        Else
            'quando è una transazione originale
            Id_Transazione = RR.Fields("IdAutonumber").Value
            C_Contatto = 0
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            End If
            If IsNothing.IsNt(RR.Fields("idprogetto").Value) = False Then
                C_progettoOrigine = RR.Fields("idprogetto").Value
                C_progettorendicontoOrigine = RR.Fields("idprogettorendiconto").Value
            End If

            If IsNothing.IsNt(RR.Fields("idsedeamm").Value) = False Then
                C_sedeAmmOrigine = RR.Fields("idsedeamm").Value

                If IsNothing.IsNt(C_sedeAmmOrigine) = False Then
                    sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                End If
            End If
            If IsNothing.IsNt(RR.Fields("Badge").Value) = False Then
                N_Badge = RR.Fields("Badge").Value
            End If
            If IsNothing.IsNt(RR.Fields("IdGruppo").Value) = False Then
                C_IdGruppoOrigine = RR.Fields("IdGruppo").Value
            End If

            DcProgetto.Focus()
            Dim iii As Double
            ' The origin amount uses the opposite sign (withdrawals minus deposits), so
            ' withdrawals 200 and deposits 0 give AvereOrigine 200.00.
            iii = RR.Fields("importoprelievi").Value - RR.Fields("importodepositi").Value
            AvereOrigine = FormatNumber(iii, 2)
            DataOrigine.Focus()

        End If
        RR.Close()


        ' Keeps normal flow from falling into the error handler.
        Exit Sub
Errori:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so the rest of the
        ' load still runs.
        Resume Next
    End Sub
    Private Sub VisualizzaProporzione()

        Dim iii As Decimal
        Dim jjj As Decimal
        jjj = 0
        ' Nothing is computed when both amount boxes, or the original total, are empty.
        If IsNothing.IsNt(Dare.Text) And IsNothing.IsNt(avere.Text) Then Exit Sub

        If IsNothing.IsNt(TotaleOriginale.Text) = True Then Exit Sub
        If Not IsNothing.IsNt(Dare.Text) Then iii = CDbl(Dare.Text) + CDbl(0)

        sql = "Select"
        sql = sql & vbCrLf & " Sum(QuotaPR)  As Ripartito FROM TempLggMR" & NomePc
        ' NOT a = b also drops rows where either number is NULL, so rows without a number count in
        ' neither total.
        sql = sql & vbCrLf & " WHERE NOT NumeroTransazione = numerotransazionestorno"
        With rrcd0
            .Open(sql, cn,
                  ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(.Fields(0).Value) Then
                    jjj = .Fields(0).Value
                End If

            End If
            ' rrcd0 is shared, so it is closed before the second query reopens it.
            .Close()
        End With

        PropOrigine.Text = jjj
        'Prop Origine
        PropOrigine.Text = FormatNumber(PropOrigine.Text, 4)
        'prop Storno
        sql = "Select"
        sql = sql & vbCrLf & " Sum(QuotaPR)  As Ripartito FROM TempLggMR" & NomePc
        sql = sql & vbCrLf & " WHERE  NumeroTransazione = numerotransazionestorno"
        ' Reset so that an empty or NULL sum shows 0 rather than the first total.
        jjj = 0

        With rrcd0
            .Open(sql, cn,
                  ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(.Fields(0).Value) Then
                    jjj = .Fields(0).Value
                End If
            End If
            .Close()
        End With

        PropStorno.Text = jjj
        PropStorno.Text = FormatNumber(PropStorno.Text, 4)

        On Error Resume Next
    End Sub
    Public Sub Aggiorna()

        On Error GoTo Errore

        With rrcd1
            sql = "SELECT * from TempLggMR" & NomePc
            ' Only rows that have no transaction number yet are numbered. Each gets the global
            ' office and the value iii holds after AggiornaProgressivoPrimaNotaserie runs, and is
            ' saved row by row.
            sql = sql & " WHERE NumeroTransazione = 0 or NumeroTransazione is NULL"
            .Open(sql, cn,
                  ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                .Fields("IdSede").Value = Id_SedeGlobale
                AggiornaProgressivoPrimaNotaserie(iii)
                .Fields("NumeroTransazione").Value = iii
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With

        OrganizzaTabRipartizioniDef()

        ' Deletes every partitadoppia row that matches a TempLgg row on number and office.
        ' CaricaPD then inserts them again, so a repeated commit replaces the rows without
        ' duplicating them.
        sql = "delete from partitadoppia"
        sql = sql & vbCrLf & " where exists"
        sql = sql & vbCrLf & " (SELECT numerotransazione FROM TempLgg" & NomePc
        sql = sql & vbCrLf & " WHERE  "
        sql = sql & vbCrLf & " NumeroTransazione = Partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idsede = Partitadoppia.idsede)"
        EseguiSqlComm(sql)


        'INSERISCE I DATI IN PD A PARTIRE DALLA TABELLA TEMP DEL MODULO CORREZIONE SPUNTATI
        CaricaPD()

        sql = " INSERT INTO PartitaDoppiaRipartizioni "
        sql = sql & vbCrLf & "  ( NumeroTransazione "
        sql = sql & vbCrLf & "  , IdSede "
        sql = sql & vbCrLf & "  , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "  , IdSedeOrigine )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "   NumeroTransazione "
        sql = sql & vbCrLf & "  , IdSede "
        sql = sql & vbCrLf & "  , NumeroTransazioneOrigine "
        sql = sql & vbCrLf & "  , IdSedeOrigine "
        sql = sql & vbCrLf & "  FROM TempLggMR" & NomePc & " P"
        ' The NOT EXISTS check on all four key columns skips links already present, so running
        ' Aggiorna again adds no duplicate links.
        sql = sql & vbCrLf & " WHERE NOT EXISTS (Select NumeroTransazione FROM PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & "       WHERE NumeroTransazione = P.numeroTransazione"
        sql = sql & vbCrLf & "       AND IDSede = P.IDSede"
        sql = sql & vbCrLf & "       AND NumeroTransazioneOrigine = P.NumeroTransazioneOrigine"
        sql = sql & vbCrLf & "       AND IdSedeOrigine = P.IdSedeOrigine)"
        cn.Execute(sql)

        sql = "Select * from TempLggMR" & NomePc
        ' Each TempLggMR row gives one number and office pair. Its partitadoppia rows are passed
        ' to P_AggiornaLoco and P_AggiornaNrPr, then their four amount columns are rounded to two
        ' decimals.
        sql = sql & vbCrLf & " order by idsede, numerotransazione"
        rrcd3.Open(sql, cn,
                   ADODB.CursorTypeEnum.adOpenKeyset,
              ADODB.LockTypeEnum.adLockPessimistic)
        Dim i_r As Double
        Dim I_s As Double
        Do While Not rrcd3.EOF
            i_r = rrcd3.Fields("numerotransazione").Value
            I_s = rrcd3.Fields("idsede").Value


            P_AggiornaLoco(i_r, I_s)
            P_AggiornaNrPr(i_r, I_s)

            sql = "Update partitadoppia set   Importodepositi= round(Importodepositi,2)"
            sql = sql & vbCrLf & " , ImportoPrelievi= round(ImportoPrelievi,2)"
            sql = sql & vbCrLf & " , Eurodepositi= round(Eurodepositi,2)"
            sql = sql & vbCrLf & " , EuroPrelievi= round(EuroPrelievi,2)"
            sql = sql & vbCrLf & "WHERE Numerotransazione =  " & i_r
            sql = sql & vbCrLf & "AND IdSede = " & I_s
            cn.Execute(sql)
            rrcd3.MoveNext()
        Loop
        rrcd3.Close()

        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' Execution stops at the failing step, so later steps do not run after an earlier step
        ' fails.
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' A pending edit is cancelled first so the recordset can be closed, and both shared
            ' recordsets are left closed for the next call.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd3.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd3.Close()
        Exit Sub
    End Sub


    Private Sub CaricaPD()
        On Error GoTo Errore

        ' Copies every TempLgg row into partitadoppia in one INSERT…SELECT, and the SELECT list is
        ' matched to the column list by position. Any added column must go in the same place in
        ' both lists.
        sql = " INSERT INTO partitadoppia "
        sql = sql & vbCrLf & "            ("
        sql = sql & vbCrLf & "  NumeroTransazioneTemp "
        sql = sql & vbCrLf & "  , Badge "
        sql = sql & vbCrLf & "  , Correzione "
        sql = sql & vbCrLf & "  , DataFattura "
        sql = sql & vbCrLf & "  , DataReport "
        sql = sql & vbCrLf & "  , DataTransazione "
        sql = sql & vbCrLf & "  , Definito "
        sql = sql & vbCrLf & "  , Description "
        sql = sql & vbCrLf & "   , EuroDepositi "
        sql = sql & vbCrLf & "   , EuroPrelievi "
        sql = sql & vbCrLf & "   , ImportoDepositi "
        sql = sql & vbCrLf & "   , ImportoPrelievi "
        sql = sql & vbCrLf & "  , IDContatto "
        sql = sql & vbCrLf & "  , IDConto "
        sql = sql & vbCrLf & "  , idgruppo "
        sql = sql & vbCrLf & "  , IdImpegnoDettaglio "
        sql = sql & vbCrLf & "  , idPagamento "
        sql = sql & vbCrLf & "  , IdProgetto "
        sql = sql & vbCrLf & "  , idprogettorendiconto "
        sql = sql & vbCrLf & "  , IdSede "
        sql = sql & vbCrLf & "  , IdSedeAmm "
        sql = sql & vbCrLf & "  , IdSedeCompetenza "
        sql = sql & vbCrLf & "  , IdValuta "
        sql = sql & vbCrLf & "  , NrRes "
        sql = sql & vbCrLf & "  , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "  , NumeroTransazione "
        sql = sql & vbCrLf & "  , Ref_Nr "
        sql = sql & vbCrLf & "  , Spunta "
        sql = sql & vbCrLf & "  , TassoCambio "
        sql = sql & vbCrLf & "  , NrPr "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "   NumeroTransazioneTemp "
        sql = sql & vbCrLf & "   , Badge "
        sql = sql & vbCrLf & "   , Correzione "
        sql = sql & vbCrLf & "   , DataFattura "
        sql = sql & vbCrLf & "   , DataReport "
        sql = sql & vbCrLf & "   , DataTransazione "
        sql = sql & vbCrLf & "   , definito "
        sql = sql & vbCrLf & "   , Description "
        sql = sql & vbCrLf & "   , EuroDepositi "
        sql = sql & vbCrLf & "   , EuroPrelievi "
        sql = sql & vbCrLf & "   , ImportoDepositi "
        sql = sql & vbCrLf & "   , ImportoPrelievi "
        sql = sql & vbCrLf & "   , IDContatto "
        sql = sql & vbCrLf & "   , IDConto "
        sql = sql & vbCrLf & "   , idGruppo "
        ' IdImpegnoDettaglio is always written as 0 instead of being copied from the temp table.
        sql = sql & vbCrLf & "   , 0 "
        sql = sql & vbCrLf & "   , idpagamento "
        sql = sql & vbCrLf & "   , IdProgetto "
        sql = sql & vbCrLf & "   , IdProgettoRendiconto "
        sql = sql & vbCrLf & "   , IdSede "
        sql = sql & vbCrLf & "   , IdSedeAmm "
        sql = sql & vbCrLf & "   , IdSedeCompetenza "
        sql = sql & vbCrLf & "   , IdValuta "
        sql = sql & vbCrLf & "   , NrRes "
        sql = sql & vbCrLf & "   , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "   , NumeroTransazione "
        ' Ref_Nr gets the same N_transizioneRipartita value on every row. It is joined into the
        ' text unquoted, so it must be numeric.
        sql = sql & vbCrLf & "   ,  " & N_transizioneRipartita
        sql = sql & vbCrLf & "   , spunta "
        sql = sql & vbCrLf & "   , TassoCambio "
        sql = sql & vbCrLf & "   , NrPr "
        sql = sql & vbCrLf & " FROM TempLgg" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "   NumeroTransazione "
        sql = sql & vbCrLf & "   , IdSede "
        sql = sql & vbCrLf & "   , Description "

        cn.Execute(sql)


        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' On failure the statement text is passed to SalvaInTxtComando. Resume Next then goes on
        ' to Exit Sub, so Aggiorna carries on with its next steps.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
