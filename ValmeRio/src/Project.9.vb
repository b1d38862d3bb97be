' Writes a project's administrative deadlines into Info_Amministrative and prepares the project
' form when it is shown. Carica_reports upserts one row per deadline kind, each matched by project
' id and an IdInfo code: 24 for the start, 31 for the final report, 41 and 29 for each interim
' closure and its report due date, and 27 for each approved budget revision read from DateReport.
' Kinds 24 and 31 are matched on project and code alone. Kinds 41, 29 and 27 also match on the
' date, so a moved date adds a new row and leaves the old one in place. Project_Shown fills the
' lookup combos and sets null audit and Giorni values in progettitermine to 0. When Id_Progetto is
' set, it shows the stored project's descriptions before the interim and secondary-site layout
' steps run.
Partial Friend Class Project
    Inherits System.Windows.Forms.Form
    Private Sub Carica_reports()
        Dim nRec As Double
        Dim i As Double
        ' Nothing is written without a current project, and this guard comes before validation, so
        ' an empty form shows no message.
        If IsNt(Id_Progetto) Then Exit Sub
        ' A blank GiorniFR counts as no days, as the save leaves it; other text that is not a
        ' number leaves the deadlines unwritten.
        If Not IsDate(IdDateProroga.Text) Or (Not IsNt(GiorniFR.Text) And Not IsNumeric(GiorniFR.Text)) Or Not IsNumeric(Giorni.Text) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        ' From here any failing statement is skipped, because the handler at usc_Scadenze resumes
        ' at the next line; a bad value or failed query leaves that field or row unwritten while
        ' the other deadlines are still saved.
        On Error GoTo usc_Scadenze
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & Id_Progetto
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 24
        ' Cursor type 1 and lock type 2 are ADO's keyset cursor and pessimistic lock, so matching
        ' rows can be edited in place or AddNew used on the same recordset.
        rrcd21.Open((TblOutput), cn, 1, 2)
        ' With no matching row a new one is added, otherwise the first match is overwritten, so
        ' rerunning keeps one start row per project.
        If rrcd21.EOF = True Then
            rrcd21.AddNew()
        End If
        rrcd21.Fields("idprogetto").Value = Id_Progetto
        rrcd21.Fields("IdInfo").Value = 24
        rrcd21.Fields("data").Value = Iddatestart.Text
        Dim DataBud As Date = DateSerial(Year(Iddatestart.Text), Month(Iddatestart.Text), Day(Iddatestart.Text))

        rrcd21.Fields("Note").Value = DataBud & " - Avvio attività del progetto "
        rrcd21.Update()
        rrcd21.Close()

        '------------------------------------------------------------------------------------
        TblOutput = "select * from Info_Amministrative where Info_Amministrative.IdProgetto = "
        TblOutput = TblOutput & Id_Progetto
        TblOutput = TblOutput & " AND Info_Amministrative.IdInfo = " & 31
        rrcd21.Open((TblOutput), cn, 1, 2)
        If rrcd21.EOF = True Then
            rrcd21.AddNew()
        Else
        End If
        rrcd21.Fields("idprogetto").Value = Id_Progetto
        Dim ScadR As Date
        ScadR = IdDateProroga.Text
        Dim DA As Integer = GiorniFR.Text
        ' DateSerial rolls an overflowing day into the next month: an extension date of 25 January
        ' 2024 with GiorniFR 10 gives day 35, which becomes 4 February 2024.
        ScadR = DateSerial(Year(ScadR), Month(ScadR), Day(ScadR) + DA)
        rrcd21.Fields("data").Value = ScadR

        rrcd21.Fields("Note").Value = ScadR & " - Scadenza presentazione report finale "

        If Check2.Checked = True Then
            rrcd21.Fields("Note").Value = rrcd21.Fields("Note").Value & vbCrLf & " Fare Audit!!!"
        End If

        rrcd21.Fields("IdInfo").Value = 31
        rrcd21.Update()
        rrcd21.Close()
        '------------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------
        Dim MatriceData(0) As Date
        MatriceData(0) = IdDateProroga.Text
        CaricaArrayDateInterim(Id_Progetto, nRec, MatriceData)
        ' Whatever nRec holds after the call is replaced by F_NumeroMaxInterimFine, so that count
        ' decides how many interim rows are written; a negative result is treated as none and both
        ' loops are skipped.
        nRec = F_NumeroMaxInterimFine()
        If nRec < 0 Then nRec = 0

        If nRec >= 0 Then
            ' ReDim Preserve keeps the dates already in the array and gives it nRec + 1 slots, so
            ' indexes 0 to nRec - 1 used by both loops exist; a slot never filled holds Date's
            ' default value.
            ReDim Preserve MatriceData(nRec)
            ' One closure row (IdInfo 41) per interim, numbered from 1 in both Note and
            ' Progressivo; the lookup includes the date, so an existing row is reused only when
            ' its date is unchanged.
            For i = 0 To nRec - 1
                sql = "select "
                sql = sql & vbCrLf & " * "
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " Info_Amministrative "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " Info_Amministrative.IdProgetto = "
                sql = sql & Id_Progetto
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " Info_Amministrative.IdInfo = " & 41
                sql = sql & vbCrLf & " AND "
                DataBud = DateSerial(Year(MatriceData(i)), Month(MatriceData(i)), Day(MatriceData(i)))
                sql = sql & vbCrLf & " data= " & StringaData(DataBud)
                rrcd21.Open((sql), cn, 1, 2)

                If rrcd21.EOF = False Then
                    rrcd21.MoveFirst()
                Else
                    rrcd21.AddNew()
                End If
                Dim progr As Integer
                progr = i + 1
                rrcd21.Fields("idprogetto").Value = Id_Progetto
                rrcd21.Fields("data").Value = DataBud
                rrcd21.Fields("Note").Value = DataBud & " - Chiusura Interim n. " & progr
                rrcd21.Fields("Progressivo").Value = i + 1
                rrcd21.Fields("IdInfo").Value = 41
                rrcd21.Update()
                rrcd21.Close()
            Next i

            '------------------------------------------------------------------------------------
            For i = 0 To nRec - 1
                sql = "select "
                sql = sql & vbCrLf & " * "
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " Info_Amministrative "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " Info_Amministrative.IdProgetto = "
                sql = sql & Id_Progetto
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " Info_Amministrative.IdInfo = " & 29
                ' The report due date is the interim date plus Giorni days, so an interim on 31
                ' March 2024 with Giorni 30 gives 30 April 2024.
                DataBud = DateSerial(Year(MatriceData(i)), Month(MatriceData(i)), Day(MatriceData(i)) + Giorni.Text)
                sql = sql & vbCrLf & " AND "
                sql = sql & vbCrLf & " data= " & StringaData(DataBud)
                rrcd21.Open((sql), cn, 1, 2)

                If rrcd21.EOF = False Then
                    rrcd21.MoveFirst()
                Else
                    rrcd21.AddNew()
                End If
                Dim progrr As Integer
                progrr = i + 1
                rrcd21.Fields("idprogetto").Value = Id_Progetto
                rrcd21.Fields("data").Value = DataBud
                rrcd21.Fields("Note").Value = DataBud & " - Scadenza presentazione report periodo n.  " & progrr
                rrcd21.Fields("Progressivo").Value = i + 1
                rrcd21.Fields("IdInfo").Value = 29
                rrcd21.Update()
                rrcd21.Close()
            Next i
            '------------------------------------------------------------------------------------
        End If
OltreInterim:
        ' Only this project's DateReport rows whose KindOfReport is 'Revision' are read; their
        ' IdData dates become the budget-revision entries.
        TblOutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport, DateReport.Periodo"
        TblOutput = TblOutput & "  FROM DateReport where datereport.id = "
        TblOutput = TblOutput & Id_Progetto
        TblOutput = TblOutput & " AND DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Revision'"
        TblOutput = TblOutput & "  ORDER BY "
        TblOutput = TblOutput & " DateReport.ID, DateReport.KindOfReport, DateReport.IdData, DateReport.Periodo "

        rrcd22.Open((TblOutput), cn, 1, 2)
        ' With no revisions, control goes straight to the cleanup at uscita.
        If rrcd22.EOF = True Then GoTo uscita
        Dim nnreg As Double = 0

        ' RecordCount, available from the keyset cursor, sizes the array; it gets nnreg + 1 slots,
        ' so reading nnreg rows stays in range.
        nnreg = rrcd22.RecordCount
        Dim MatvetSaldi2(nnreg) As Date
        Dim z As Double
        For z = 0 To nnreg - 1
            MatvetSaldi2(z) = rrcd22.Fields("iddata").Value
            rrcd22.MoveNext()
        Next z
        rrcd22.Close()
        ReDim Preserve MatvetSaldi2(nnreg)
        Dim j As Integer
        '------------------------------------------------------------------------------------
        If IsNt(nnreg) Then GoTo OltreInterim
        'Inserisce i record di scadenze 
        For j = 0 To nnreg - 1
            sql = " select "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " Info_Amministrative "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " Info_Amministrative.IdProgetto = "
            sql = sql & Id_Progetto
            sql = sql & vbCrLf & " AND Info_Amministrative.IdInfo = " & 27
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " data= " & StringaData(MatvetSaldi2(j))

            rrcd21.Open((sql), cn, 1, 2)
            If rrcd21.EOF = False Then
                rrcd21.MoveFirst()
            Else
                rrcd21.AddNew()
            End If
            rrcd21.Fields("idprogetto").Value = Id_Progetto
            rrcd21.Fields("data").Value = MatvetSaldi2(j)
            rrcd21.Fields("Progressivo").Value = j + 1
            rrcd21.Fields("Note").Value = "Approvata revisione di Budget"
            rrcd21.Fields("IdInfo").Value = 27
            rrcd21.Update()
            rrcd21.Close()
        Next j
        '------------------------------------------------------------------------------------
uscita:
        ' Both recordsets are closed here for the early exit from the revision query; closing one
        ' that is already closed raises an error that the handler skips.
        rrcd21.Close()
        rrcd22.Close()
        ' Exit Sub keeps normal flow from falling into the handler label below.
        Exit Sub
usc_Scadenze:
        ' Resume Next sends control to the statement after the one that failed, so the routine
        ' keeps running.
        Resume Next
    End Sub
    Private Sub Project_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub
    Private Sub Project_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        TraduciFormProject()
        ' The combos are filled before any project value is written into their Text further down.
        CaricaValoriControlli.CaricaCB(DataComboStato, "SELECT * FROM stati order by descstato", "descstato", "idstato")
        If Identificasede.V_vellalor = True Then
            ' With V_vellalor set, Command2 stays visible only when Id_SedeGlobale is 1 or less.
            If Not Identificasede.Id_SedeGlobale <= 1 Then Command2.Visible = False
        End If
        ' From here errors are ignored; the two updates turn null audit and Giorni values into 0
        ' so later reads of those columns find numbers.
        On Error Resume Next
        cn.Execute("update progettitermine set audit =0 where audit is null")
        cn.Execute("update progettitermine set Giorni=0 where Giorni is null")
        ' C_Stato starts from the global state id; it is read again below when a project is
        ' selected.
        C_Stato = Identificasede.Id_StatoGlobale

        CaricaValoriControlli.CaricaCB(AxDataCombo1, "Select *   from settori", "Tipo", "idsettore")
        CaricaValoriControlli.CaricaCB(DataCombo1, "Select E.idsede,E.città as CittàSede,S.descstato   from elencosedi AS E left join stati AS S on E.idstato=S.idstato order by città", "CittàSede", "idsede")
        CaricaValoriControlli.CaricaCB(DataCombo2, "Select E.idsede,E.città as CittàSede,S.descstato   from elencosedi AS E left join stati AS S on E.idstato=S.idstato order by città", "CittàSede", "idsede")
        CaricaValoriControlli.CaricaCB(DcFinanziatore, "SELECT idFinanziatore, Finanziatore  From finanziatore " & " ORDER BY  Finanziatore", "Finanziatore", "idFinanziatore")
        CaricaValoriControlli.CaricaCB(DcAreaBil, "Select IdAreaBil, descrizione from AreeBilanci where IdAreaBil > 0 order by IdAreaBil", "Descrizione", "IdAreaBil")

        CaricaValoriControlli.CaricaCB(DCProgetto, "Select id,titolobreve from progetti order by titolobreve", "TitoloBreve", "id")
        ' Id_LinguaClient is placed as a column name, so DcQuale lists descriptions from the
        ' column it names; the Text is then cleared so no item shows as chosen.
        sql = "select ID, " & Id_LinguaClient & " as descrizione from CambiWhat order by descrizione"
        CaricaValoriControlli.CaricaCB(DcQuale, sql, "descrizione", "ID")
        DcQuale.Text = ""
        Azzera()
        ' For an existing project, each combo's Text is set to the description looked up from its
        ' stored id, such as settori.tipo for C_settore; DataComboStato gets the same lookup
        ' twice.
        If Not IsNt(Id_Progetto) Then
            Visualizza()
            AxDataCombo1.Text = CaricaValoriControlli.CaricaValore("settori", "tipo", "Idsettore", C_settore)
            DcAreaBil.Text = CaricaValoriControlli.CaricaValore("AreeBilanci", "Descrizione", "IdAreaBil", C_Area)
            DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            DataComboStato.Text = CaricaValoriControlli.CaricaValore("stati", "descstato", "idstato", C_Stato)
            DcFinanziatore.Text = CaricaValoriControlli.CaricaValore("Finanziatore", "Finanziatore", "idFinanziatore", C_finanziatore)
            tipo.Text = CaricaValoriControlli.CaricaValore("Finanziatore", "type", "idFinanziatore", C_finanziatore)
            DCProgetto.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", C_ProgettoPrincipale)
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_Sede)


            DataComboStato.Text = CaricaValoriControlli.CaricaValore("stati", "descstato", "idstato", C_Stato)
            ' NomeOld and NomeFuturo both start as the project's F_TabBudget value.
            NomeOld = F_TabBudget(Id_Progetto)
            NomeFuturo = F_TabBudget(Id_Progetto)
        End If
        DataInizioElaborazione()
        ' The closing interim and layout steps also run with errors ignored.
        On Error Resume Next
        ContaDateInterim()
        RidimensionaSedeSecondaria()
        RidimensionaDateInterim()
    End Sub
End Class
