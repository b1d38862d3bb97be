' A currency-exchange form whose Aggiorna_Lgg method posts the exchange as two partitadoppia rows
' that share one transaction number. The first row is on the transfers account and carries the
' exchanged amounts on the deposit side. The second is on the bank account and carries the same
' amounts on the withdrawal side. Both rows get the same normalisation and reporting-rate fields.
' On success the recordset is closed and P_AggiornaLoco runs for that transaction; on error the
' pending row is cancelled instead.
Partial Friend Class TransfersHQCambiaValutaIECorr
    Inherits System.Windows.Forms.Form
#Region "Variabili"
#End Region
    ''' <summary>
    ''' The CheckState of this box is written into the Spunta field of both rows.
    ''' </summary>
    Public WithEvents Check2 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Needs a date in Iddate, numeric text in both rate boxes and a number in Numerotransazione_S;
    ''' the amounts come from Importo_cambiato and Parziale_Euro_Cambiato.
    ''' </summary>
    Private Sub Aggiorna_Lgg()
        Dim rT As New ADODB.Recordset
        Dim Corrente As Double

        Me.C_bank = 0
        ' C_SedeC is replaced only for reporting projects above 10000001; otherwise its current
        ' value is kept and later fills IdSedeCompetenza.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            Me.C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If

        'Controllo sulle date        =================
        'Prima di verificare se la data sia valida in generale verifichiamo che la data non sia stata modificata e non sia entrata nel definito  è quello che faremo qua
        'In questo caso come unica data utilizzabile è quella della data definitivo
        On Error GoTo ERRORE

        ' The handler is already active, so date text that CDate cannot convert goes to ERRORE. A
        ' false result here returns quietly with focus on the date box.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) = False Then
            Iddate.Focus()
            Exit Sub
        End If

        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        'PRIMO REGISTRO

        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        ' The rate boxes only gate the posting; a non-numeric value leaves without a message, and
        ' their values are not read further here.
        If IsNumeric(ExchangeRate.Text) = False Then
            Exit Sub
        End If

        If IsNumeric(ExchangeRate_C.Text) = False Then
            Exit Sub
        End If
        ' Both rows share Corrente so they form one transaction, and it is also passed to
        ' P_AggiornaLoco.
        Corrente = CDbl(Numerotransazione_S.Text)
        '2012-11-20: modificato da   "select * from partitadoppia " 
        '                         a "select * from partitadoppia where idtransazione =0"
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The filter on idtransazione = 0 opens the table for AddNew without loading existing
        ' rows; the keyset cursor with pessimistic locking allows AddNew and Update.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' For currency 1001 the euro amount is set equal to the exchanged amount, so both column
        ' pairs carry the same figure.
        If Me.C_ValutaSC = 1001 Then
            Me.Parziale_Euro_Cambiato = Me.Importo_cambiato
        End If

        rrcd4.AddNew()

        ' idprogetto is fixed at 10000001, while the actual reporting project goes into
        ' idprogettorendiconto below.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Me.Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = Me.C_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = Me.Importo_cambiato
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = Me.Parziale_Euro_Cambiato
        rrcd4.Fields("europrelievi").Value = 0

        ' Negatives move to the opposite column. For example, Importo_cambiato -250 gives
        ' importodepositi 0 and importoprelievi 250. The next check then sees a positive value and
        ' does nothing.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = Me.C_ValutaSC

        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio

        rrcd4.Fields("numerotransazione").Value = Corrente
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        ' The competence branch comes from the project when the id is above 10000001, otherwise
        ' from C_SedeC.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeC
        End If
        ' The fallback stores C_SedeC on the form, so the second row sees an already filled
        ' C_SedeAmm.
        If IsNt(Me.C_SedeAmm) Then
            Me.C_SedeAmm = Me.C_SedeC
        End If
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        ' From here to the Update, any failing assignment is skipped and leaves that field unset,
        ' and the row is still saved.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local amount columns are overwritten with the euro columns, after
        ' the sign normalisation.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        'LA DIFFERENZA
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Reporting amounts are the local amounts times the project rate for the row's currency
        ' and date. For example, a deposit of 100 at rate 0.9 gives Darerendiconto 90 and
        ' TassoCambio 1/0.9, about 1.111.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        ' A zero rate makes this division fail, and under Resume Next TassoCambio is left unset.
        rrcd4.Fields("TassoCambio").Value = 1 / (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
        ' Restores the handler so that a failing Update goes to ERRORE.
        On Error GoTo ERRORE
        rrcd4.Update()

        ' The second row mirrors the first on C_contobanca, with the amounts on the withdrawal
        ' side.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Me.Descrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_contobanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("DataFattura").Value = Iddate.Text

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdValuta").Value = Me.C_ValutaSC
        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        ' A negative amount here ends up as a deposit after the checks below.
        rrcd4.Fields("importoprelievi").Value = Me.Importo_cambiato
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = Me.Parziale_Euro_Cambiato

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = Corrente
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeC
        End If
        If IsNt(Me.C_SedeAmm) Then
            Me.C_SedeAmm = Me.C_SedeC
        End If
        ' Uses the C_SedeAmm already settled for the first row.
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        'LA DIFFERENZA
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = 1 / (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
        On Error GoTo ERRORE
        ' Saving the second row completes the pair, and control falls through to the closing code.
        rrcd4.Update()


' Reached only by falling through after both updates succeed.
ERRORI:
        On Error Resume Next
        rrcd4.Close()
        ' The local update runs only on the success path, with the shared transaction number and
        ' Sede_Passaggio.
        P_AggiornaLoco(Corrente, Sede_Passaggio)
        Exit Sub
ERRORE:
        ' Shows the error text, then continues at ANNULLA.
        MsgBox(Err.Description)
        Resume ANNULLA
ANNULLA:
        On Error Resume Next
        ' Cancels only the row still pending; if the first row was already updated it stays saved.
        ' P_AggiornaLoco is not called on this path.
        rrcd4.CancelUpdate()
        rrcd4.Close()
    End Sub
End Class
