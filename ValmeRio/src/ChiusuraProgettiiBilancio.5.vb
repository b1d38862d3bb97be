' Posts project closing entries into the double-entry journal table partitadoppia from a form
' where the user enters a start date and a closing date. Command1, Command3 and Command4 each
' check the closing date with ControllaDate against project 10000001 and Id_SedeGlobale, ask for
' confirmation, then run a closing routine and reload with Carica_Dati. Chiudi_proventi sums each
' eligible project's movements in the date range, reads the balance that Calcola_balance leaves in
' the shared TotaleSpeseEuro, and writes two opposite rows under one registration number. Pressing
' Enter or Tab in the closing-date box formats and checks the date, and Command1 is enabled only
' when the date passes.
Imports ADODB
Partial Friend Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form

	Public WithEvents Command1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Account id read from row 7 of tabellacontiutili at the start of each Chiudi_proventi run;
    ''' the first leg of every pair is posted to it.
    ''' </summary>
    Dim C_Magazzino As Double

    ''' <summary>
    ''' For each project, builds a balanced pair: the first row goes to C_Magazzino and the second
    ''' to the account from Id_ContoProventi, on opposite sides for the same amount.
    ''' </summary>
    Private Sub Chiudi_proventi()
        Dim NumeroRegistrazione As Double

        ' If row 7 is missing, the method returns before opening anything, so no rows are written.
        sql = "select idconto from tabellacontiutili where id =7"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            C_Magazzino = rrcd0.Fields("idconto").Value
            rrcd0.Close()
        Else
            rrcd0.Close()
            Exit Sub
        End If


        ' This recordset is used only as the target for AddNew; the rows the filter returns are
        ' never read. The keyset cursor with pessimistic locking lets it take AddNew and Update.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim rrcd2 As New Recordset

        sql = " SELECT "
        sql = sql & vbCrLf & " partitadoppia.idprogetto, "

        sql = sql & vbCrLf & " Sum(eurodepositi - EuroPrelievi) As SpeseEuro "
        sql = sql & vbCrLf & " from partitadoppia inner join AreaBilProgetti on AreaBilProgetti.idprogetto =partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null) " 'escludo fondi pregressi previsti
        sql = sql & vbCrLf & " and "
        ' BETWEEN includes both dates, so movements dated on DataInizio or DataChiusura are
        ' summed.
        sql = sql & vbCrLf & "( partitadoppia.DataTransazione   between " & StringaData(DataInizio.Text) & " and " & StringaData(DataChiusura.Text) & ")"
        ' The strict greater-than leaves out project 10000001, the id stamped on every closing row
        ' below, so closing rows from earlier runs are not summed again.
        sql = sql & vbCrLf & " and  ( partitadoppia.IdProgetto>10000001)"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto"

        ' From here a failure shows Err.Description, and Resume Next carries on at the statement
        ' after the one that failed.
        On Error GoTo errore
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If the open failed, the handler has already shown the message; rrcd4 is closed and
        ' nothing is posted.
        If rrcd2.State <> ObjectStateEnum.adStateOpen Then
            rrcd4.Close()
            Exit Sub
        End If

        Do While rrcd2.EOF = False
            ' Resetting here means the check below sees only what Calcola_balance leaves in
            ' TotaleSpeseEuro for this project, not the previous project's value.
            TotaleSpeseEuro = 0
            Dim ImportoProgetto As Double
            Dim C_idProgetto As Double
            ImportoProgetto = rrcd2.Fields("SpeseEuro").Value
            C_idProgetto = rrcd2.Fields("idprogetto").Value
            Calcola_balance(ImportoProgetto, C_idProgetto)
            ' When IsNt is true for the total, the project gets no rows and the loop moves to the
            ' next one.
            If IsNt(TotaleSpeseEuro) Then GoTo Prossimo

            '****************** registro la chiusura **********

            rrcd4.AddNew()
            ' One number is fetched per project and written on both legs, which ties the pair
            ' together.
            Call AggiornaProgressivoPrimaNotaserie(NumeroRegistrazione)
            ' The closing rows carry 10000001 as project, and the real project goes in
            ' idprogettorendiconto.
            rrcd4.Fields("idprogetto").Value = 10000001

            rrcd4.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogetto").Value
            C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

            rrcd4.Fields("dataTransazione").Value = DataChiusura.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("DataFattura").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Spese sostenute per il progetto"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione

            ' The sign picks the side. A total of 150 gives eurodepositi 150 here and europrelievi
            ' 150 on the second leg. A total of -80 gives europrelievi 80 here and eurodepositi 80
            ' on the second leg.
            If TotaleSpeseEuro > 0 Then

                rrcd4.Fields("importodepositi").Value = TotaleSpeseEuro
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = TotaleSpeseEuro
                rrcd4.Fields("europrelievi").Value = 0
            Else
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = TotaleSpeseEuro * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = TotaleSpeseEuro * (-1)
            End If
            rrcd4.Fields("idconto").Value = C_Magazzino
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_Magazzino)
            ' Failures while the currency fields are filled are skipped without a message.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' IdValuta was set to 1001 just above, so this branch always runs and copies the euro
            ' amounts into the importo fields.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            With rrcd4
                ' Report-currency amounts are the importo amounts times F_TassoRendiconto for the
                ' currency, report date and project. TassoCambio stores the reciprocal of that
                ' rate, so a zero rate makes the division fail, and Resume Next leaves that field
                ' unset.
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            End With
            ' The handler is restored before Update so that a failed save is reported.
            On Error GoTo errore
            rrcd4.Update()
            ' After a failed Update, the handler resumes here with the record still being added.
            ' Cancelling it and skipping the second leg keeps a lone proventi row from being
            ' posted.
            If rrcd4.EditMode = EditModeEnum.adEditAdd Then
                rrcd4.CancelUpdate()
                GoTo Prossimo
            End If

            'scrivo ora il conto proventi

            rrcd4.AddNew()

            ' The second leg repeats the first row's fields, so the pair shares the same project,
            ' dates, site and number.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = rrcd2.Fields("idprogetto").Value
            C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

            rrcd4.Fields("dataTransazione").Value = DataChiusura.Text
            rrcd4.Fields("DataReport").Value = DataChiusura.Text
            rrcd4.Fields("DataFattura").Value = DataChiusura.Text
            rrcd4.Fields("Description").Value = "Spese sostenute per il progetto"
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumeroRegistrazione

            ' The sides here are the reverse of the first leg, so the pair's debits equal its
            ' credits.
            If TotaleSpeseEuro > 0 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = TotaleSpeseEuro
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = TotaleSpeseEuro
            Else
                rrcd4.Fields("importodepositi").Value = TotaleSpeseEuro * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = TotaleSpeseEuro * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' Unlike the first leg, the group is looked up from the account value already stored
            ' in the row.
            rrcd4.Fields("idconto").Value = Id_ContoProventi()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            With rrcd4
                .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
                .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

            End With
            rrcd4.Update()


' Skipped projects and cancelled first legs rejoin the loop here.
Prossimo:
            ' The reset is needed because the Resume Next set while the second leg was filled
            ' would otherwise stay in force for later records.
            On Error GoTo errore
            rrcd2.MoveNext()
        Loop

        rrcd2.Close()

        rrcd4.Close()
        Exit Sub
' The handler shows the message and resumes at the statement after the one that failed, so the
' loop keeps going.
errore:
        MsgBox(Err.Description)
        Resume Next


    End Sub
    ''' <summary>
    ''' Carica_Dati runs before Chiudi_proventi when the user confirms, and runs again afterwards
    ''' whatever the answer, so the display is refreshed either way.
    ''' </summary>
    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(DataChiusura.Text) Then Exit Sub
        If IsDate(DataChiusura.Text) = False Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = False

        ' The closing date is passed as both ends of the range, with project 10000001 and the
        ' global site; a refusal restores the form and returns focus to the date.
        If ControllaDate(CDate(DataChiusura.Text), CDate(DataChiusura.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DataChiusura.Focus()
            Exit Sub
        End If


        If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Carica_Dati()
            Chiudi_proventi()
        End If


        Carica_Dati()


        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    Private Sub Command1_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Enter
        ' Focus goes back to the closing date while IsNt is true for it, so the button cannot be
        ' used before a date is entered.
        If IsNt(DataChiusura.Text) Then DataChiusura.Focus()
    End Sub

    Private Sub Command2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Unlike Command1, the closing date is not checked with IsNt, the closing routine runs before
    ''' Carica_Dati, and the data is reloaded only when the user confirms.
    ''' </summary>
    Private Sub Command3_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command3.Click
        If IsDate(DataChiusura.Text) = False Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = False


        If ControllaDate(CDate(DataChiusura.Text), CDate(DataChiusura.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DataChiusura.Focus()
            Exit Sub
        End If


        If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Chiudi_proventiSpecifici()
            Carica_Dati()
        End If

        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Works like Command1_Click, but after confirmation it runs Chiudi_SaldoSad.
    ''' </summary>
    Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
        If IsDate(DataChiusura.Text) = False Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Enabled = False

        If ControllaDate(CDate(DataChiusura.Text), CDate(DataChiusura.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Me.Enabled = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DataChiusura.Focus()
            Exit Sub
        End If

        If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Carica_Dati()
            Chiudi_SaldoSad()
        End If

        Carica_Dati()

        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Both dates must pass IsNt and IsDate before the export runs; no ControllaDate check is made
    ''' here.
    ''' </summary>
    Private Sub Command8_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command8.Click
        If IsNt(DataChiusura.Text) Then Exit Sub
        If IsNt(DataInizio.Text) Then Exit Sub
        If IsDate(DataChiusura.Text) = False Then Exit Sub
        If IsDate(DataInizio.Text) = False Then Exit Sub

        Call EsportaInExcel()
    End Sub


    Private Sub DataChiusura_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataChiusura.Enter
        ' Selecting the whole text lets a newly typed date replace the old one.
        With DataChiusura
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Val_Data and valida are read back after Formatta_data to see whether the typed date was
    ''' accepted and how it was reformatted.
    ''' </summary>
    Dim Val_Data As String
    Dim valida As Boolean
    Private Sub DataChiusura_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataChiusura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) trigger validation; other keys pass straight through.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Val_Data = DataChiusura.Text
            Formatta_data(Val_Data, valida)
            ' A rejected entry for which IsNt is false stays selected in the box so it can be
            ' retyped.
            If valida = False And IsNt(Val_Data) = False Then
                DataChiusura.SelectionStart = 0
                DataChiusura.SelectionLength = Len(DataChiusura.Text)
                DataChiusura.Focus()
            ElseIf valida = True Then
                DataChiusura.Text = Val_Data

            End If

            If IsDate(DataChiusura.Text) = False Then Exit Sub

            If ControllaDate(CDate(DataChiusura.Text), CDate(DataChiusura.Text), 10000001, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                ' Command1 stays disabled after a refused date, so no closing can start until a
                ' date passes ControllaDate.
                Command1.Enabled = False
                DataChiusura.Focus()
                Exit Sub
            End If

            Carica_Dati()


            Command1.Enabled = True
            Command1.Focus()


        End If
        ' KeyAscii is passed back as the key. Only a code of 0 marks the key as handled, and
        ' nothing above sets that code, so every key reaches the box.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
