' Builds the year-end closing data in a temporary "chiusura" table. Calcola_Chiusure checks the
' date and the required base accounts, recreates the table and loads balances through
' Carica_Saldi_Bilancio. It then assigns each row a closing counterpart account by tipoconto and
' hands the result to Memori_Bilancio. CaricaAperture works on the same table afterwards, marking
' which rows carry into the next year's opening and stamping them with DateEnd. That field is set
' only in Calcola_Chiusure, so that method must run first.
Imports ADODB
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Calcola_Chiusure()
        On Error GoTo L1


        If Not IsDate(DataFine.Text) Then
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ' Each of the five base accounts must resolve to a value, or the closing stops with one
        ' shared message before any temporary table is touched.
        If IsNt(F_ContoAvanzoEsercizioE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(F_ContoAvanzoEsercizioP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If

        If IsNt(Id_contoChiusuraE) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        If IsNt(Id_contoChiusuraP) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If

        If IsNt(Id_contoApertura) Then
            MsgBox(S_MissContiTabBase)
            Exit Sub
        End If
        Apri_SCTemp()
        ' The drop fails when no table exists yet, so errors are ignored for that statement only
        ' and the L1 handler is restored right after.
        On Error Resume Next
        EseguiSqlCommTmp("drop table Chiusura")
        On Error GoTo L1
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
        ' The identity column gives every loaded balance row a distinct key even when the account,
        ' contact and project columns repeat.
        sql = sql & vbCrLf & "idautonumber int not null identity(1,1),"
        sql = sql & vbCrLf & "[IDC_Partita_magazzino] int NULL default '0'"
        sql = sql & vbCrLf & ")"
        EseguiSqlCommTmp(sql)


        DateStart = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), DateAndTime.Day(DataInizio.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))
        ' An inverted range is not rejected: the start falls back to 1 Jan 2000, so everything up
        ' to DateEnd is included.
        If DateStart > DateEnd Then DateStart = DateSerial(2000, 1, 1)
        Passi = 0
        Passo_attuale = 0

        ProgressBar2.Value = Passo_attuale

        ProgressBar2.Enabled = True
        ProgressBar2.Visible = False
        Carica_Saldi_Bilancio()
        ProgressBar2.Value = 0

        On Error GoTo L1
L0:
        ' Nulls are turned into zeros first so the delete below can compare all three amounts with
        ' plain equality.
        TblInput = "update  chiusura set Importo = 0 Where Importo is null "
        EseguiSqlCommTmp(TblInput)
        TblInput = "update  chiusura set Euro = 0 Where Euro is null "
        EseguiSqlCommTmp(TblInput)

        TblInput = "update  chiusura set DValuta = 0 Where DValuta is null "
        EseguiSqlCommTmp(TblInput)

        ' A row is dropped only when Importo, Euro and DValuta are all zero; a row with only a
        ' currency difference survives.
        TblInput = "delete from  chiusura Where Importo = 0 and Euro  = 0 and DValuta  = 0 "
        EseguiSqlCommTmp(TblInput)


        'costi/ricavi
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraE()
        TblInput = TblInput & " WHERE"
        ' Revenue and cost rows (tipoconto 1 or 4) close to the E account, and so does the surplus
        ' account row whatever its tipoconto.
        TblInput = TblInput & "  tipoconto =1 or tipoconto = 4"
        TblInput = TblInput & "  or idconto= " & F_ContoAvanzoEsercizioE()

        EseguiSqlCommTmp(TblInput)
        ProgressBar2.Value = 15

        TblInput = "Update "
        TblInput = TblInput & " chiusura"
        TblInput = TblInput & " set idMacro1 = " & Conto_Collegato(Id_contoChiusuraE())
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & "  tipoconto=1 or tipoconto = 4"
        TblInput = TblInput & "  or idconto= " & F_ContoAvanzoEsercizioE()

        EseguiSqlCommTmp(TblInput)
        ProgressBar2.Value = 30

        'attivo/passivo

        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraP()
        TblInput = TblInput & " WHERE "
        ' Balance-sheet rows (tipoconto 2, 3 or 5) close to the P account. These updates run in
        ' order and later ones overwrite earlier ones, so a surplus account row with tipoconto 2
        ' ends up on P here.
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

        'altri conti esclusi CVF
        TblInput = "Update "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set IDC_Partita = " & Id_contoChiusuraP()
        TblInput = TblInput & " WHERE"
        ' The surplus account is excluded here so that a row with tipoconto above 4 keeps its E
        ' assignment. Rows with tipoconto 6 get P only briefly, since they are deleted next.
        ' idMacro1 is not set by this update.
        TblInput = TblInput & "  tipoconto >4 "
        TblInput = TblInput & "  and not  idconto= " & F_ContoAvanzoEsercizioE()
        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = 85

        TblInput = "delete  from  chiusura "
        TblInput = TblInput & " WHERE"
        TblInput = TblInput & "  tipoconto =6 "

        EseguiSqlCommTmp(TblInput)
        ProgressBar2.Value = ProgressBar2.Maximum
        ProgressBar1.Visible = False

        Memori_Bilancio()

        Close_rrcd()

        Exit Sub
' Resume Next continues after the failing statement, so one failing SQL step shows its message and
' the rest of the closing still runs.
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub CaricaAperture()

        Dim IdContoMagazzino As Integer
        ' The warehouse opening account is read once before the loop and written into every
        ' matching project row.
        IdContoMagazzino = Id_ContoAperturaMagazzinoIniziale()

        Apri_SCTemp()


        'Aggiunto per marcare tutte le aperture che non rientrano
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set "
        ' Every row starts as "not carried forward"; -1 goes into a bit column, which stores it as
        ' 1, and only the rows reset to 0 below get an opening account.
        TblInput = TblInput & " chiudere = -1"
        EseguiSqlCommTmp(TblInput)

        'Per evitare il caricamento delle uscite banca
        rrcd11.Open("select * from datiGenerali where id = 10", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim bcntBecharges As Boolean = False
        If Not rrcd11.EOF Then
            ' The project warehouse pass runs only when the datiGenerali row with id 10 has
            ' Contatore equal to 1; a missing row counts as false.
            If rrcd11("Contatore").Value = 1 Then bcntBecharges = True
        End If
        rrcd11.Close()

        ProgressBar2.Value = 0
        'chiudo tutto il cassa avzo ecc
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " set "
        TblInput = TblInput & " chiudere = 0"
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & " (tipoconto = 2 or tipoconto = 3 or tipoconto = 5)"
        EseguiSqlCommTmp(TblInput)
        ProgressBar2.Value = 0

        ' Like with no wildcards acts as an equality test on the lowercased company name, and
        ' either match skips the warehouse pass.
        If LCase(Nome_Azienda) Like "emergency" Or LCase(Nome_Azienda) Like "fondazione" Then

        Else
            If Not bcntBecharges Then GoTo L0
            Dim dataApertura As Date
            dataApertura = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))
            TblInput = "select * from progetti where id > 10000001 and IdDateProroga>" & StringaData(dataApertura)
            rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd20.EOF Then
                ' Moving to the last record makes RecordCount dependable; MoveFirst then goes back
                ' to the start for the loop.
                rrcd20.MoveLast()
                Passo_attuale2 = 0
                Passi2 = rrcd20.RecordCount

                If Passi2 = 1 Then
                    ProgressBar2.Value = ProgressBar2.Maximum / 2
                Else
                    ProgressBar2.Value = 0
                    ' Passi2 turns into the progress step per project: with Maximum 100 and 4
                    ' projects each project adds 25.
                    Passi2 = ProgressBar2.Maximum / Passi2
                End If


                rrcd20.MoveFirst()
                Do While Not rrcd20.EOF

                    TblInput = "Update "
                    TblInput = TblInput & " chiusura "
                    TblInput = TblInput & " set IDC_Partita_magazzino = " & IdContoMagazzino

                    TblInput = TblInput & " WHERE "
                    TblInput = TblInput & " idprogetto = "
                    TblInput = TblInput & rrcd20("id").Value
                    TblInput = TblInput & " and "
                    ' Only cost/revenue rows of type 4 for projects whose extension date falls
                    ' after the closing date get the warehouse account.
                    TblInput = TblInput & " (tipoconto  = 4)"
                    EseguiSqlCommTmp(TblInput)
                    ' The bar is clamped so the running total never goes past Maximum.
                    If Passo_attuale2 + Passi2 < ProgressBar2.Maximum Then
                        Passo_attuale2 += Passi2
                        ProgressBar2.Value = Passo_attuale2
                    Else
                        ProgressBar2.Value = ProgressBar2.Maximum

                    End If
                    rrcd20.MoveNext()
                Loop


            End If
        End If

L0:
        ' Resume Next stays in effect for the rest of the method; it also covers closing rrcd20
        ' when the jump to L0 skipped opening it.
        On Error Resume Next
        rrcd20.Close()

        ' Unlike the cleanup in Calcola_Chiusure, this delete ignores DValuta, so rows with only a
        ' currency difference are removed here.
        TblInput = "delete from  chiusura Where Importo = 0 and Euro  = 0"
        EseguiSqlCommTmp(TblInput)


        For i = 1 To 100
            ProgressBar2.Value = i
        Next
        For i = 1 To 100
            ProgressBar2.Value = 100 - i
        Next
        ProgressBar2.Value = 0
        'prossimo esercizio
        TblInput = "UPDATE "
        TblInput = TblInput & " chiusura "
        TblInput = TblInput & " SET IDC_Partita_Apertura = " & Id_contoApertura()
        TblInput = TblInput & ", idMacro1 = " & Conto_Collegato(Id_contoApertura())
        ' Only rows with tipoconto 2, 3 or 5 still have chiudere = 0. They get the opening
        ' account, and their idMacro1 is overwritten with that account's linked value.
        TblInput = TblInput & " where chiudere = 0 "
        EseguiSqlCommTmp(TblInput)

        ' All remaining rows are dated at DateEnd, the field set by Calcola_Chiusure, whether they
        ' close or carry forward.
        TblInput = "UPDATE chiusura SET DataTransazione = " & StringaData(DateEnd)


        EseguiSqlCommTmp(TblInput)

        ProgressBar2.Value = ProgressBar2.Maximum

    End Sub
End Class
