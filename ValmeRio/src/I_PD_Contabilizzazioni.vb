' Posts two-row cash movements and payroll entries into the double-entry table. INC_Aggiorna_Lgg
' takes the date, amount and currency from the I_PD form and writes one withdrawal row on the bank
' account and one matching deposit row on the cash account, both under the same transaction
' number. When the currency id is not 1001, INC_Cambio supplies the euro amount from the rate
' table valid on that date. BPRegistra checks the payroll form fields and the shared PD_ values
' before calling BPRegistraStipendi. All three work through module-level state such as cn, rrcd4,
' rrcd30, sql and BPErrore_Dati.
Imports System.Data.OleDb
Partial Module I_PD_Contab

    Public Sub INC_Aggiorna_Lgg()
        On Error GoTo Errore_Locale
        Dim Nr As Double
        ' The query serves only as a target for AddNew; the rows it matches are never read.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Nr receives the next entry number and is written to both rows as NumeroTransazione,
        ' which is what ties the withdrawal and the deposit together.
        AggiornaProgressivoPrimaNota(Nr)

        rrcd4.AddNew()

        rrcd4!idProgetto = 10000001
        rrcd4!DataTransazione = I_PD.INC_IdDate.Text
        rrcd4!Description = "Prelievo"
        rrcd4!Ref_Nr = ""
        rrcd4!idcontatto = 0
        rrcd4!idconto = I_PD_Variabili.PD_ContoBanca
        rrcd4!idGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = I_PD.INC_IdDate.Text
        rrcd4!DataFattura = I_PD.INC_IdDate.Text
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!importoprelievi = I_PD.INC_GrossBirr.Text
        rrcd4!europrelievi = 0
        rrcd4!IdValuta = I_PD_Variabili.PD_Val
        ' Outside currency 1001 the euro column is converted and rounded to cents; for 1001 the
        ' euro amount is the gross amount as typed.
        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importoprelievi = I_PD.INC_GrossBirr.Text
            rrcd4!europrelievi = Math.Round(INC_Cambio(), 2)
        Else
            rrcd4!importoprelievi = I_PD.INC_GrossBirr.Text
            rrcd4!europrelievi = I_PD.INC_GrossBirr.Text
        End If
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = 0
        rrcd4!idsede = Id_SedeGlobale
        rrcd4!NumeroTransazione = Nr
        rrcd4!idProgettoRendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!idsedecompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!idsedeamm = I_PD_Variabili.PD_SedeAmm


        ' From here until the Update, errors are skipped. A column that fails to set no longer
        ' aborts the row or reaches Errore_Locale.
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' For currency 1001 the local columns are made equal to the euro columns, so both pairs
        ' carry the same figures.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If

        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!Dividi = 1
        On Error GoTo Errore_Locale
        rrcd4.Update()

        'è la seconda riga quella del conto cassa
        rrcd4.AddNew()

        rrcd4!idProgetto = 10000001
        rrcd4!DataTransazione = I_PD.INC_IdDate.Text
        rrcd4!Description = "Prelievo"
        rrcd4!Ref_Nr = ""
        rrcd4!idcontatto = 0
        rrcd4!idconto = I_PD_Variabili.PD_Ccassa
        rrcd4!idGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = I_PD.INC_IdDate.Text
        rrcd4!DataFattura = I_PD.INC_IdDate.Text
        rrcd4!IdValuta = I_PD_Variabili.PD_Val
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!definito = 0
        rrcd4!importodepositi = 0
        rrcd4!eurodepositi = 0
        rrcd4!importoprelievi = 0
        rrcd4!europrelievi = 0

        ' This mirrors the first row: the amount that left the bank account as a withdrawal enters
        ' the cash account as a deposit, so the two rows balance.
        If I_PD_Variabili.PD_Val <> 1001 Then
            rrcd4!importodepositi = I_PD.INC_GrossBirr.Text
            rrcd4!eurodepositi = Math.Round(INC_Cambio(), 2)
        Else
            rrcd4!importodepositi = I_PD.INC_GrossBirr.Text
            rrcd4!eurodepositi = I_PD.INC_GrossBirr.Text
        End If

        rrcd4!idsede = Id_SedeGlobale
        rrcd4!NumeroTransazione = Nr
        rrcd4!idProgettoRendiconto = I_PD_Variabili.PD_ProgR
        rrcd4!idsedecompetenza = I_PD_Variabili.PD_SedeCom
        rrcd4!idsedeamm = I_PD_Variabili.PD_SedeAmm
        rrcd4!DareRendiconto = 0
        On Error Resume Next
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If

        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!Dividi = 1
        On Error GoTo Errore_Locale
        rrcd4.Update()

        rrcd4.Close()

        ' The form shows the new entry number only after both rows have been updated and the
        ' recordset has been closed.
        I_PD.INC_NrPn.Text = Nr
        Call CreaViewes_14.P_AggiornaLoco(Nr, Id_SedeGlobale)
        MsgBox(S_InfoRcdNr() & Nr)
        GoTo Uscita
Errore_Locale:
        MsgBox(Err.Description)
        ' A row left pending would keep rrcd4 open, and the next posting from opening it.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume Uscita
Uscita:

        ' Both the normal path and the error path end here, so the shared recordsets are closed
        ' either way.
        Call Close_rrcd()

    End Sub
    ''' <summary>
    ''' Returns 0 when the date is not valid, the currency is blank, no rate covers the date, or any
    ''' step raises an error, because errors are skipped from the start.
    ''' </summary>
    Private Function INC_Cambio() As Decimal

        On Error Resume Next

        INC_Cambio = 0
        If Not IsDate(I_PD.INC_IdDate.Text) Or IsNt(I_PD.INC_IdDate.Text) Then Exit Function
        If IsNt(I_PD.Inc_DCValuta.Text) Then Exit Function

        ' A currency of "euro" needs no lookup, so the gross amount is returned unchanged.
        If I_PD.Inc_DCValuta.Text Like "euro" Then
            INC_Cambio = I_PD.INC_GrossBirr.Text
            Exit Function
        End If
        ' Rebuilding the date from its year, month and day drops any time part before it is
        ' compared with the period bounds.
        Dim DDataBo As System.DateTime = DateSerial(Year(I_PD.INC_IdDate.Text), Month(I_PD.INC_IdDate.Text), Microsoft.VisualBasic.DateAndTime.Day(I_PD.INC_IdDate.Text))
        sql = "select * from "
        If F_UsaUic() Then sql &= vbCrLf & " CambiUIC  " Else sql &= vbCrLf & " CambiInfoEuro  "
        sql &= vbCrLf & " where ("
        ' The period must satisfy inizio <= date <= fine, and sorting by Inizio descending puts
        ' the period with the latest start first.
        sql &= vbCrLf & " (inizio <" & StringaData(DDataBo)
        sql &= vbCrLf & " or inizio = " & StringaData(DDataBo) & ")"
        sql &= vbCrLf & " and  "
        sql &= vbCrLf & " (fine >" & StringaData(DDataBo)
        sql = sql & vbCrLf & " or fine = " & StringaData(DDataBo) & ")"
        sql &= vbCrLf & ") AND "
        sql &= vbCrLf & " ("
        sql &= vbCrLf & " isoValuta = '" & Replace(I_PD.Inc_DCValuta.Text, "'", "''")
        sql &= "' )"
        sql &= vbCrLf & " ORDER BY Inizio desc"
        Dim Tasso As Decimal
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next

        If rrcd30.EOF Or rrcd30.BOF Then
            INC_Cambio = 0
        Else
            ' The rate is scaled to an integer with six decimals. For example, Tasso 1.2345678
            ' becomes 1234568, and a gross amount of 1000 gives 1000 / 1234568 * 1000000, which
            ' rounds to 810.00.
            If Not IsNt(rrcd30!Tasso) Then Tasso = Math.Round(rrcd30!Tasso * 1000000)
            If IsNt(Tasso) Then
                MsgBox(S_WarnRateMissing)
                INC_Cambio = 0
            Else

                ' Adding 0 forces the text box value to be treated as a number before the
                ' division.
                INC_Cambio = Math.Round((I_PD.INC_GrossBirr.Text + 0) / Tasso * 1000000, 2)

            End If
        End If
        rrcd30.Close()
    End Function
    ''' <summary>
    ''' Each rejected check shows a message, sets BPErrore_Dati to True and exits; nothing in this
    ''' sub sets it back to False.
    ''' </summary>
    Public Sub BPRegistra()

        ' The empty Then branch lets the code go on only when the combo reads exactly "Debito" or
        ' "Credito".
        If I_PD.BPCombo1.Text = "Debito" Or I_PD.BPCombo1.Text = "Credito" Then
        Else
            MsgBox(S_DebitoCredito())
            BPErrore_Dati = True
            Exit Sub
        End If
        If Not IsDate(I_PD.BPDatabusta.Text) Then
            MsgBox(S_WrongDate)
            I_PD.BPDatabusta.Focus()
            BPErrore_Dati = True
            Exit Sub
        End If

        If IsNt(PD_Contatto) Or IsNt(PD_SedeCom) Or IsNt(PD_Val) Or IsNt(PD_CInailE) Or IsNt(PD_CInail) Or IsNt(PD_CInpsE) Or IsNt(PD_CInps) Then
            GoTo ErroreDati
        End If
        If Not IsDate(I_PD.BPDataReport.Text) Then
            MsgBox(S_WrongDate)
            I_PD.BPDataReport.Focus()
            BPErrore_Dati = True
            Exit Sub
        End If
        Dim ddatabusta As System.DateTime = I_PD.BPDatabusta.Text
        Dim dDatareport As System.DateTime = I_PD.BPDataReport.Text
        ' ControllaDate checks the envelope date and the report date against the reporting project
        ' and the global office.
        If Not ControllaDate(ddatabusta, dDatareport, PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate)
            I_PD.BPDatabusta.Focus()
            BPErrore_Dati = True
            Exit Sub
        End If

        If Not IsNt(PD_Contatto) Then
            Variabile_passaggio = PD_Contatto
            ' Looks up the counterpart account for the contact and stores it in PD_ContoCp for the
            ' posting that follows.
            PD_ContoCp = IdContoRiLeggi(Variabile_passaggio)
        Else
            GoTo ErroreDati
        End If
        If IsNt(PD_ProgR) Then
' The earlier GoTo jumps land here too, so a missing contact or shared value fails the same way as
' a missing PD_ProgR.
ErroreDati:
            MsgBox(S_NonCompleto())
            BPErrore_Dati = True
            Exit Sub
        End If
        BPRegistraStipendi()
        ' The working tables are emptied only after BPRegistraStipendi returns; the first table
        ' name is specific to this machine through NomePc.
        EseguiSqlComm("delete  from BusteTesta" & NomePc)
        EseguiSqlComm("delete  from " & Tabella_Buste)

    End Sub
End Module
