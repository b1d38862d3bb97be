' Computes year-end closing and opening entries for a balance sheet and stages them in a temporary
' "chiusura" table. Calcola_Chiusure validates the date and the base accounts, then rebuilds the
' table. It fills the table through Carica_Saldi_Bilancio, and each row is assigned a closing
' account by its account type. CaricaAperture works on that same table later, flagging which rows
' are reopened and stamping them with the opening account. The procedures share form-level state:
' DateStart, DateEnd, TblInput, the rrcd recordsets and the progress counters. Calcola_Chiusure
' must therefore run before CaricaAperture.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.OleDb
Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    Public WithEvents Button24 As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Sums every posting between DateStart and the final date, grouped by account, group, contact,
    ''' currency, project, sites and badge. It writes one row per group into chiusura, dated
    ''' DateEnd. DateStart and DateEnd must already be set by Calcola_Chiusure.
    ''' </summary>
    Private Sub Carica_Saldi_Bilancio()
        Close_rrcd()

        Apri_SCTemp()
        Dim DataFineBilancio As Date
        DataFineBilancio = DateSerial(Year(DataDefinitiva.Text), Month(DataDefinitiva.Text), Microsoft.VisualBasic.DateAndTime.Day(DataDefinitiva.Text) + 1)


        ' The three sums are net balances, deposits minus withdrawals, in original currency, in
        ' euro and in DValuta. The SELECT list and the GROUP BY list must hold the same
        ' non-aggregated columns, or the query fails.
        TblInput = "SELECT  "
        TblInput = TblInput & " partitadoppia.IDConto, "
        TblInput = TblInput & " partitadoppia.IDgruppo, "
        TblInput = TblInput & " partitadoppia.IDContatto, "
        TblInput = TblInput & " partitadoppia.IdValuta, "
        TblInput = TblInput & " partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , "
        TblInput = TblInput & " partitadoppia.IdSedeamm , "
        TblInput = TblInput & " partitadoppia.Badge , "
        TblInput = TblInput & " conti.idchiave, "
        TblInput = TblInput & " conti.IdMastro, "
        TblInput = TblInput & " conti.idprogetto, "


        TblInput = TblInput & " SUM(partitadoppia.ImportoDepositi-partitadoppia.ImportoPrelievi) as Valuta,"
        TblInput = TblInput & " SUM(partitadoppia.eurodepositi-partitadoppia.europrelievi) as Euro, "
        TblInput = TblInput & " SUM(partitadoppia.DValuta-partitadoppia.AValuta) as DValuta "

        TblInput = TblInput & " FROM "
        TblInput = TblInput & " partitadoppia "

        ' With the left join, postings whose account is missing from conti are still summed, with
        ' null idchiave, IdMastro and idprogetto.
        TblInput = TblInput & " LEFT OUTER JOIN conti ON partitadoppia.IdConto =  conti.IDConto"

        TblInput = TblInput & " WHERE DataTransazione between "
        TblInput = TblInput & StringaData(DateStart)

        TblInput = TblInput & " and "
        TblInput = TblInput & StringaData(CDate(DataDefinitiva.Text))

        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " partitadoppia.IDConto, "
        TblInput = TblInput & " partitadoppia.IDgruppo, "
        TblInput = TblInput & " partitadoppia.IDContatto, "
        TblInput = TblInput & " partitadoppia.IdValuta, "
        TblInput = TblInput & " partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , "
        TblInput = TblInput & " partitadoppia.IdSedeamm , "
        TblInput = TblInput & " partitadoppia.Badge , "
        TblInput = TblInput & " conti.idchiave, "
        TblInput = TblInput & " conti.IdMastro, "
        TblInput = TblInput & " conti.idprogetto"

        Passo_attuale2 = 0
        On Error GoTo 0


        ' Balances are read through the main connection, cn, and written through the temporary
        ' one, cn_temp.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.Open("select * from chiusura", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = True Then Exit Sub

        ' Moving to the end makes RecordCount reliable for sizing the progress steps. For example,
        ' a maximum of 100 and 40 groups gives a step of 100/40 per row.
        rrcd0.MoveLast()

        Passo_attuale2 = 0
        Passi2 = ProgressBar1.Maximum / rrcd0.RecordCount
        rrcd0.MoveFirst()
        ' From here on, a failing field copy or Update is skipped silently and the loop continues
        ' with the next group.
        On Error Resume Next

        Do Until rrcd0.EOF = True

            rrcd1.AddNew()
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' Some columns are renamed on the way: IdGruppo is stored as IdMacro, the account's
            ' IdMastro as tipoconto, and the Valuta sum as importo. Later updates pick rows by
            ' tipoconto.
            rrcd1.Fields("IdMacro").Value = rrcd0.Fields("IdGruppo").Value
            rrcd1.Fields("tipoconto").Value = rrcd0.Fields("Idmastro").Value
            rrcd1.Fields("importo").Value = rrcd0.Fields("Valuta").Value
            rrcd1.Fields("Euro").Value = rrcd0.Fields("Euro").Value
            rrcd1.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
            rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
            rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
            rrcd1.Fields("dataTransazione").Value = DateEnd

            rrcd1.Update()


            ' The bar advances only while the next step stays below Maximum, so ProgressBar1.Value
            ' can never exceed its range.
            If Passo_attuale2 + Passi2 < ProgressBar1.Maximum Then
                Passo_attuale2 = Passo_attuale2 + Passi2
            End If


            ProgressBar1.Value = Passo_attuale2
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        rrcd1.Close()

    End Sub

    ''' <summary>
    ''' Entry point of the closing. It checks the date and the five base accounts, rebuilds
    ''' chiusura, loads the balances, drops empty rows and then assigns the closing account and its
    ''' linked macro to each row by type.
    ''' </summary>
    Private Sub Calcola_Chiusure()

        On Error GoTo integritae
        If IsDate(DataDefinitiva.Text) = False Then
            MsgBox(S_WrongDate(), vbOKOnly)
            DataDefinitiva.Focus()
            Exit Sub
        End If
        ProgressBar1.Visible = True

        ' Each of the five base accounts has to be configured. If any is missing, the procedure
        ' stops before touching the temporary table.
        If IsNt(F_ContoAvanzoEsercizioE) = True Then MsgBox(S_MissContiTabBase(), vbOKOnly) : Exit Sub
        If IsNt(F_ContoAvanzoEsercizioP) = True Then MsgBox(S_MissContiTabBase(), vbOKOnly) : Exit Sub

        If IsNt(Id_contoChiusuraE) = True Then MsgBox(S_MissContiTabBase(), vbOKOnly) : Exit Sub
        If IsNt(Id_contoChiusuraP) = True Then MsgBox(S_MissContiTabBase(), vbOKOnly) : Exit Sub

        If IsNt(Id_contoApertura) = True Then MsgBox(S_MissContiTabBase(), vbOKOnly) : Exit Sub


        Apri_SCTemp()

        ' Dropping the table fails when it does not exist yet, so errors are ignored only for that
        ' statement.
        On Error Resume Next
        EseguiSqlCommTmp("drop table Chiusura")
        On Error GoTo integritae

        '' table per le operazioni in apertura
        sql = "CREATE TABLE [chiusura] ("
        sql = sql & vbCrLf & "[IDConto] int NULL,"
        sql = sql & vbCrLf & "[IdContatto] int NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[DataTransazione] smalldatetime NULL,"
        sql = sql & vbCrLf & "[Chiudere] bit NOT NULL default '0',"
        sql = sql & vbCrLf & "[IDC_Partita] int NULL,"
        sql = sql & vbCrLf & "[IDC_Partita_Apertura] int NULL,"
        sql = sql & vbCrLf & "[IdChiave] nvarchar (50) NULL,"
        sql = sql & vbCrLf & "[IdTipoConto] int NULL,"
        sql = sql & vbCrLf & "[Importo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[Euro] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[DValuta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[IdValuta] int NULL,"
        sql = sql & vbCrLf & "[ImportoCash] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[EuroCash] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[idMacro] int NULL,"
        sql = sql & vbCrLf & "[idMacro1] int NULL,"
        sql = sql & vbCrLf & "[IdProgettoRendiconto] int NULL,"
        sql = sql & vbCrLf & "[BudgetItem] nvarchar (20) NULL,"
        sql = sql & vbCrLf & "[Badge] nvarchar (20) NULL,"
        sql = sql & vbCrLf & "[TipoConto] int NULL,"
        sql = sql & vbCrLf & "[idsedecompetenza] int NULL,"
        sql = sql & vbCrLf & "[idsedeAmm] int NULL,"
        ' The identity column gives each staged row its own number. IDC_Partita_magazzino defaults
        ' to 0 until CaricaAperture sets it.
        sql = sql & vbCrLf & "idautonumber int not null identity(1,1),"
        sql = sql & vbCrLf & "[IDC_Partita_magazzino] int NULL default '0'"
        sql = sql & vbCrLf & ")"
        EseguiSqlCommTmp(sql)



        DateStart = DateSerial(Year(DataInizioPeriodo.Text), Month(DataInizioPeriodo.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizioPeriodo.Text))
        DateEnd = DateSerial(Year(DataDefinitiva.Text), Month(DataDefinitiva.Text), Microsoft.VisualBasic.DateAndTime.Day(DataDefinitiva.Text))
        ' A start date after the end date is replaced by 1 January 2000. For example, a start of
        ' 1/6 with an end of 31/12 of the previous year sums everything from 2000 on.
        If DateStart > DateEnd Then DateStart = DateSerial(2000, 1, 1)

        Passi = 0
        Passo_attuale = 0
        ProgressBar2.Value = Passo_attuale
        ProgressBar2.Enabled = True
        ProgressBar2.Visible = False
        Carica_Saldi_Bilancio()


        ProgressBar2.Value = 0
        ' This turns off the integritae handler, so an error in the SQL statements that follow is
        ' no longer caught here.
        On Error GoTo 0
        ' Nulls are turned into zeros first so that the delete below, which compares with = 0,
        ' also removes groups whose sums came back null.
        TblInput = "update  chiusura set Importo = 0 Where Importo is null "
        EseguiSqlCommTmp(TblInput)

        TblInput = "update  chiusura set Euro = 0 Where Euro is null "
        EseguiSqlCommTmp(TblInput)

        TblInput = "update  chiusura set DValuta = 0 Where DValuta is null "
        EseguiSqlCommTmp(TblInput)


        TblInput = "delete from  chiusura Where Importo = 0 and Euro  = 0 and DValuta  = 0 "
        EseguiSqlCommTmp(TblInput)

        ' Rows of type 1 or 4, and the income-side surplus account, are closed against the
        ' income-side closing account. The later updates overwrite this for any of these rows that
        ' also match them.
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraE()
        TblInput = TblInput & " WHERE"
        TblInput = TblInput & "  tipoconto =1 or tipoconto = 4"
        TblInput = TblInput & "  or idconto= " & F_ContoAvanzoEsercizioE()
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = 15
        TblInput = "Update "
        TblInput = TblInput & " chiusura"
        ' idMacro1 holds the value Conto_Collegato returns for the closing account. It uses the
        ' same WHERE clause as the previous update so the two columns stay in step.
        TblInput = TblInput & " set idMacro1 = " & Conto_Collegato(Id_contoChiusuraE())
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & "  tipoconto=1 or tipoconto = 4"
        TblInput = TblInput & "  or idconto= " & F_ContoAvanzoEsercizioE()
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = 30
        ' Types 2, 3 and 5 go to the balance-side closing account. This also applies to the
        ' income-side surplus account if it has one of these types.
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraP()
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & "  tipoconto between 2 and 3 or tipoconto =5"
        EseguiSqlCommTmp(TblInput)


        ProgressBar2.Value = 45
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set idMacro1 = " & Conto_Collegato(Id_contoChiusuraP())
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & "  tipoconto between 2 and 3 or tipoconto =5"
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = 70
        ' Every type above 4 except the income-side surplus account also gets the balance-side
        ' account. This covers types 5 and 6 a second time, and any higher type.
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraP()
        TblInput = TblInput & " WHERE"
        TblInput = TblInput & "  tipoconto >4 "
        TblInput = TblInput & "  and not  idconto= " & F_ContoAvanzoEsercizioE()
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = 85
        ' Type 6 rows are removed last, so the updates above do not need to exclude them.
        TblInput = "delete  from  chiusura "
        TblInput = TblInput & " WHERE"
        TblInput = TblInput & "  tipoconto =6 "
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = ProgressBar2.Maximum
        ProgressBar1.Visible = False
        Memori_Bilancio()

        Close_rrcd()
        Exit Sub
' Shows the error and resumes at the statement after the one that failed. Before the handler is
' disabled, a failure therefore does not stop the sequence.
integritae:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Works on the chiusura table built by Calcola_Chiusure. It marks which rows are carried
    ''' forward into the new period, and it optionally tags project type-4 rows with the opening
    ''' stock account. It then stamps the carried rows with the opening account and gives every row
    ''' DateEnd.
    ''' </summary>
    Private Sub CaricaAperture()
        Dim IDconto_Riferimento As Integer
        Dim data_sistema As Boolean
        Dim DM As Date

        IDconto_Riferimento = Id_ContoAperturaMagazzinoIniziale()
        Apri_SCTemp()


        ' All rows are first marked to be closed (chiudere set), and the next update clears the
        ' flag only for types 2, 3 and 5. Those are the rows that get an opening entry.
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set "
        TblInput = TblInput & " chiudere = -1"
        EseguiSqlCommTmp(TblInput)


        ' Contatore equal to 1 in the datiGenerali row with id 10 turns on the project step below.
        ' If the row is missing, the step stays off.
        rrcd11.Open("select * from datiGenerali where id = 10", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd11.EOF = False Then
            If rrcd11.Fields("Contatore").Value = 1 Then
                data_sistema = True
            End If
        End If

        rrcd11.Close()


        ProgressBar2.Value = 0
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set "
        TblInput = TblInput & " chiudere = 0"
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & " (tipoconto = 2 or tipoconto = 3 or tipoconto = 5)"
        EseguiSqlCommTmp(TblInput)


        ProgressBar2.Value = 0

        ' The project step is skipped when the lower-cased company name matches either literal, or
        ' when the setting above is off.
        If LCase(Nome_Azienda) Like "emergency" Or LCase(Nome_Azienda) Like "fondazione" Then GoTo azeig

        If data_sistema = False Then GoTo azeig
        DM = DateSerial(Year(DataDefinitiva.Text), Month(DataDefinitiva.Text), Microsoft.VisualBasic.DateAndTime.Day(DataDefinitiva.Text))

        ' Only projects above the id threshold whose IdDateProroga falls after the final date are
        ' selected.
        TblInput = "select * from progetti where id > 10000001 and IdDateProroga>" & StringaData(DM)
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd20.EOF = True Then GoTo azeig
        rrcd20.MoveLast()

        Passo_attuale2 = 0
        Passi2 = rrcd20.RecordCount
        ' With a single project the bar is set to half. With more projects, each one advances the
        ' bar by Maximum divided by the number of projects.
        If Passi2 = 1 Then
            ProgressBar2.Value = ProgressBar2.Maximum / 2
        Else
            ProgressBar2.Value = 0
            Passi2 = ProgressBar2.Maximum / Passi2
        End If
        rrcd20.MoveFirst()
        Do Until rrcd20.EOF = True

            ' For each selected project, its type-4 rows get the opening stock account in
            ' IDC_Partita_magazzino.
            TblInput = "Update "
            TblInput = TblInput & " chiusura "
            TblInput = TblInput & " set IDC_Partita_magazzino = " & IDconto_Riferimento
            TblInput = TblInput & " WHERE "
            TblInput = TblInput & " idprogetto = " & rrcd20.Fields("id").Value
            TblInput = TblInput & " and "
            TblInput = TblInput & " (tipoconto  = 4)"
            EseguiSqlCommTmp(TblInput)
            If Passo_attuale2 + Passi2 < ProgressBar2.Maximum Then
                Passo_attuale2 = Passo_attuale2 + Passi2
                ProgressBar2.Value = Passo_attuale2
            Else
                ProgressBar2.Value = ProgressBar2.Maximum
            End If
            rrcd20.MoveNext()
        Loop
' Every path meets here. Errors are now ignored, so closing rrcd20 when it was never opened does
' no harm.
azeig:

        On Error Resume Next
        rrcd20.Close()


        ' Unlike the earlier cleanup, this delete ignores DValuta. A row with only a DValuta
        ' balance is dropped here.
        TblInput = "delete from  chiusura Where Importo = 0 and Euro  = 0"
        EseguiSqlCommTmp(TblInput)

        ' This only animates the bar and assumes its range reaches at least 100.
        For i = 1 To 100
            ProgressBar2.Value = i
        Next
        For i = 1 To 100
            ProgressBar2.Value = 100 - i
        Next
        ProgressBar2.Value = 0

        ' Only rows with chiudere cleared (types 2, 3 and 5) get the opening account and the value
        ' Conto_Collegato returns for it.
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " SET IDC_Partita_Apertura = " & Id_contoApertura()

        TblInput = TblInput & ", idMacro1 = " & Conto_Collegato(Id_contoApertura())

        TblInput = TblInput & " where chiudere = 0 "
        EseguiSqlCommTmp(TblInput)


        ' Every staged row, closed or reopened, is dated DateEnd, which is the final date without
        ' a time part.
        TblInput = "UPDATE chiusura SET DataTransazione = " & StringaData(DateEnd)
        EseguiSqlCommTmp(TblInput)
        ProgressBar2.Value = ProgressBar2.Maximum
    End Sub

    ''' <summary>
    ''' Reloads the fiscal-year and balance dates into the shared Id_ variables before closing the
    ''' form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Id_DataEsercizio = F_DataEsercizio()
        Id_DataBilancio = F_DataBilancio()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The start-up cursor stays on while AccessReport opens the closing balance report, and the
    ''' default cursor comes back after the call returns.
    ''' </summary>
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "BilancioDiChiusuraNv", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
End Class
