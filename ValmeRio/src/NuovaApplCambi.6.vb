' Rebuilds the exchange-rate periods in cambiAvgIE for one project, and for the projects added
' when S_Unione is set, by running a fixed sequence of SQL statements on cn. Each statement is
' built in the shared sql string. Old rows are deleted first. One row per report date and currency
' is then inserted, ending on that report date. Later updates stretch the first and last periods
' to the project start, to the ledger's first and last transaction dates, or to the extension
' date, and finally give each period the average of the cambiInfoEuro rates inside it.
Imports VB = Microsoft.VisualBasic
Module NuovaApplCambi


    ''' <summary>
    ''' C_Progetto is concatenated straight into every statement. Each union fragment is appended
    ''' inside the open parenthesis of its project filter, before the closing parenthesis added
    ''' after it.
    ''' </summary>
    Public Sub CaricaPeriodiInterimInCambiAvgIE(ByVal C_Progetto As Double)
        ' Nothing is deleted or inserted when IsNothing.IsNt holds for the project id.
        If IsNothing.IsNt(C_Progetto) Then Exit Sub

        'Cancella e Crea i Periodi Interim
        If IsNothing.IsNt(NomeContabilità) Then
            ' NomeContabilità names the ledger table spliced into the joins and subqueries below,
            ' so it must be set before any statement is built.
            NomeContabilità = "PartitaDoppia"
        End If
        'Provvede a Caricare L'Ultimo Report Mancante
        CreaCambiIEMedi()

        ' Clearing the project's rows first means a second run rebuilds the same periods instead
        ' of adding duplicates.
        sql = " DELETE FROM cambiAvgIE"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & "  ( IdProgetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        sql = " INSERT INTO cambiAvgIE"
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " DR.ID"
        ' Inizio is the day after the previous report date of the same project. For the first
        ' report Max finds nothing and returns NULL, which the later updates fill. Example:
        ' reports on 31 Mar and 30 Jun give a period from 1 Apr to 30 Jun.
        sql = sql & vbCrLf & " , DATEADD(Day,1,(Select Max(idData) FROM datereport AS DR1 where Id=DR.ID and IdData < Dr.IdData))"
        sql = sql & vbCrLf & " , DR.IdData AS Fine"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id AS IdValuta"
        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 as TassoCalcolato"
        sql = sql & vbCrLf & " FROM  datereport AS DR "
        ' The ledger join only requires the project to have postings. GROUP BY collapses the
        ' repeats it causes to one row per report date, site and currency.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS PD ON DR.ID = PD.idprogettorendiconto "
        sql = sql & vbCrLf & " INNER JOIN  progetti AS PR ON DR.ID = PR.ID AND DR.IdData <= PR.IdDateProroga"
        sql = sql & vbCrLf & " INNER JOIN  valuteLoco AS VL ON PR.IdSede = VL.IdSede"
        sql = sql & vbCrLf & " WHERE        (DR.KindOfReport LIKE N'Report')"
        ' A report date is skipped for a currency when Cambi already holds a period for that
        ' project and currency ending on that date or on or after the extension date. The join
        ' above already drops report dates after the extension.
        sql = sql & vbCrLf & " AND NOT Exists (SELECT Fine from Cambi where (Fine = DR.IdData OR Fine >=PR.IdDateProroga) and IdProgetto = DR.ID AND IdValuta = VL.Id )"
        sql = sql & vbCrLf & " AND (PR.ID = " & C_Progetto
        If S_Unione Then
            ' The union fragment filters on IdProgetto, so it is rewritten to the PR alias. The
            ' replacement only matches the name with a space on each side.
            sql = sql & Replace(Stringa_UnioneIDProg, " IdProgetto ", " PR.ID ")
        End If
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DR.IdData"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id "
        cn.Execute(sql)

        'Aggiunge i Periodi Montlhy non Interim
        sql = " INSERT INTO cambiAvgIE"
        sql = sql & vbCrLf & "            (IdProgetto"
        sql = sql & vbCrLf & "            ,Inizio"
        sql = sql & vbCrLf & "            ,Fine"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "           , IdValuta"
        sql = sql & vbCrLf & "            ,Tasso"
        sql = sql & vbCrLf & "            ,TassoCalcolato"
        sql = sql & vbCrLf & "             )"
        sql = sql & vbCrLf & " SELECT        "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DATEADD(Day,1,(Select Max(idData) FROM datereport AS DR1 where Id=DR.ID and IdData < Dr.IdData))"
        sql = sql & vbCrLf & " , DR.IdData AS Fine"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id AS IdValuta"
        sql = sql & vbCrLf & " ,0 As Tasso"
        sql = sql & vbCrLf & " ,0 as TassoCalcolato"
        sql = sql & vbCrLf & " FROM  datereport AS DR "
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & " AS PD ON DR.ID = PD.idprogettorendiconto "
        sql = sql & vbCrLf & " INNER JOIN  progetti AS PR ON DR.ID = PR.ID AND DR.IdData <= PR.IdDateProroga"
        ' This pass takes the currencies used in the ledger postings instead of the site's local
        ' currencies from valuteLoco.
        sql = sql & vbCrLf & " INNER JOIN  valute AS VL ON PD.IdValuta = VL.Id "

        sql = sql & vbCrLf & " WHERE        (DR.KindOfReport LIKE N'Report')"
        ' Checking cambiAvgIE itself keeps periods already inserted by the first pass from being
        ' added twice.
        sql = sql & vbCrLf & " AND NOT Exists (SELECT Fine from cambiAvgIE where (Fine = DR.IdData OR Fine >=PR.IdDateProroga) and IdProgetto = DR.ID AND IdValuta = VL.Id )"
        sql = sql & vbCrLf & " AND (PR.ID = " & C_Progetto
        If S_Unione Then
            sql = sql & Replace(Stringa_UnioneIDProg, " IdProgetto ", " PR.ID ")
        End If
        sql = sql & vbCrLf & ")"

        ' The currency with id 1001 gets no periods from this pass.
        sql = sql & vbCrLf & " AND NOT (VL.Id = 1001)"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DR.ID"
        sql = sql & vbCrLf & " , DR.IdData"
        sql = sql & vbCrLf & " , PR.IdSede"
        sql = sql & vbCrLf & " , VL.Id "
        cn.Execute(sql)


        ' Each first period, whose Inizio is still NULL, starts at the earliest start date among
        ' the selected projects.
        sql = " UPDATE   cambiAvgIE"
        sql = sql & vbCrLf & " SET Inizio = "
        sql = sql & vbCrLf & " (Select Min(IdDatestart) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneID
        End If
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where inizio IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = " UPDATE      cambiAvgIE "
        sql = sql & vbCrLf & " SET INIzio = "
        sql = sql & vbCrLf & "   (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "        where (idProgettorendiconto  = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " ) "
        ' Only the earliest period of each project and currency is moved. Because the subquery
        ' aliases its table as C, cambiAvgIE there refers to the row being updated.
        sql = sql & vbCrLf & " Where inizio = (Select Min(inizio) from cambiAvgIE C where idprogetto=cambiAvgIE.idprogetto And idValuta = cambiAvgIE.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        ' Periods starting on the 31st are left alone. So are all rows when the ledger has no
        ' transactions, since the minimum is then NULL.
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " AND NOT  (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "        where (idProgettorendiconto  = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' From here on, a failing statement shows its message and Resume Next continues with the
        ' next statement. Failures above this line go to the caller.
        On Error GoTo ErrGestioneCambiDati


        sql = " UPDATE      cambiAvgIE "
        sql = sql & vbCrLf & " Set Fine = "
        sql = sql & vbCrLf & " (Select Max(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          where  (idprogettorendiconto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & "                 )"
        sql = sql & vbCrLf & " ) "
        ' The latest period of each project and currency is ended at the last ledger transaction
        ' date.
        sql = sql & vbCrLf & " Where inizio = (Select Max(inizio) from cambiAvgIE C where idprogetto=cambiAvgIE.idprogetto And idValuta = cambiAvgIE.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "AND NOT (Select Max(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "          where  (idprogettorendiconto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        ' No row changes when that date falls before the period's start. None changes either when
        ' the ledger is empty, because the comparison is then NULL.
        sql = sql & vbCrLf & ")) < Inizio"
        cn.Execute(sql)

        'Eccezione per ultimo report non allineato: viene trattato come interim
        sql = " UPDATE      cambiAvgIE "
        ' Rows still without Fine are closed at the latest extension date of the selected
        ' projects.
        sql = sql & vbCrLf & " SET Fine = "
        sql = sql & vbCrLf & " (SELECT Max(IdDateProroga) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneID
        End If
        sql = sql & vbCrLf & ") )"
        sql = sql & vbCrLf & " Where FINE IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' A period whose start could not be filled by the steps above has no range to average
        ' over.
        sql = " DELETE FROM cambiAvgIE WHERE Inizio is NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' The rate is matched on the ISO code stored in valute.descrizione. With no rate inside
        ' the period the result is NULL. Example: rates of 1.10, 1.20 and 1.30 starting within 1
        ' Jan to 31 Mar give 1.20.
        sql = "  UPDATE cambiAvgIE Set TassoCalcolato="
        sql = sql & vbCrLf & " (Select "
        sql = sql & vbCrLf & " AVG(Tasso) As Expr1"
        sql = sql & vbCrLf & " FROM       cambiInfoEuro"
        sql = sql & vbCrLf & " WHERE        "
        sql = sql & vbCrLf & " (Inizio BETWEEN cambiAvgIE.inizio And cambiAvgIE.Fine)"
        ' This unqualified Inizio is the rate row's own start, so rates starting on a 31st are
        ' left out of the average.
        sql = sql & vbCrLf & " And Not Day(Inizio) = 31"
        sql = sql & vbCrLf & " And IsoValuta = (Select descrizione from valute where id=cambiAvgIE.idValuta)"

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)


        ' Rows with no usable computed rate keep the 0 written at insert.
        sql = "  UPDATE cambiAvgIE Set Tasso=TassoCalcolato"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " And Not (TassoCalcolato Is NULL Or TassoCalcolato =0)"

        cn.Execute(sql)

        ' Leaving here keeps a normal run from reaching the message box.
        Exit Sub
ErrGestioneCambiDati:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
