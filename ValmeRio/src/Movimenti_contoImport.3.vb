' Copies the transactions ticked in the grid from partitadoppia into partitadoppiaExtra for the
' report project Id_Progetto, optionally scaled to a percentage share, and then adjusts the copied
' rows. The click handler first checks the account ids and dates and asks for confirmation. For
' each ticked grid row it runs two INSERT ... SELECT statements: one for transactions dated before
' the report start on Gestione_BudgetReportAndSALExtra, and one for transactions whose DataReport
' falls in that form's start–end range. It then moves the new copies from account Id_conto to
' account C_Conto. After the loop, project-wide updates set idprogetto, delete other rows of the
' project, clamp DataReport into the project dates and clear the source selection flags; C_Conto,
' Id_conto, Id_Progetto, Quota, C_rig and sql are not declared in this method and are read or
' written throughout.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Movimenti_contoImport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every statement is built by concatenating grid cell values, Id_Progetto, C_Conto, Id_conto
    ''' and Quota straight into the SQL text, so the order in which the column lists and select
    ''' lists are built must stay aligned.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' If IsNt reports either account id as missing, the click ends silently before anything is
        ' shown or written.
        If IsNt(C_Conto) = True Then Exit Sub
        If IsNt(Id_conto) = True Then Exit Sub

        ' The dates on Gestione_BudgetReportAndSALExtra drive the SQL below; this form's own
        ' DataInizio and DataFine are checked as a gate but are not used in any statement.
        If IsDate(Gestione_BudgetReportAndSALExtra.DataInizio.Text) = False Then
            Exit Sub
        End If
        If IsDate(Gestione_BudgetReportAndSALExtra.DataFine.Text) = False Then
            Exit Sub
        End If

        If IsDate(DataInizio.Text) = False Then
            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then
            Exit Sub
        End If
        ' Errors from the lookup and the field resets are ignored, so the confirmation prompt
        ' still appears.
        On Error Resume Next
        ' Shows the name of destination account C_Conto, looked up in Conti by idconto.
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("Conti", "nomeconto", "idconto", C_Conto)
        Text1.Text = ""
        Europrelievi.Text = ""


        ' Answering No leaves the database untouched, though the field changes above have already
        ' been made.
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        On Error Resume Next
        ' C_rig is not local, so it is reset here and still holds the row count after the click.
        C_rig = 0
        ' With an empty grid the loop body never runs and only the project-wide updates after the
        ' loop execute.
        Do Until C_rig = DataGrid1.RowCount
            ' Only rows whose Seleziona cell is True are copied.
            Dim A_Value As Boolean = DataGrid1.Rows(C_rig).Cells("Seleziona").Value
            If A_Value = True Then
                '------------------Crea PartitaDoppiaExtra togliendola dal conto corrente--------------------------
                sql = "INSERT INTO partitadoppiaExtra"
                sql = sql & vbLf & "  (NumeroTransazioneTemp"
                sql = sql & vbLf & "  ,NumeroTransazione"
                sql = sql & vbLf & "  ,DataTransazione"
                sql = sql & vbLf & "  ,IDConto"
                sql = sql & vbLf & "  ,IDContatto"
                sql = sql & vbLf & "  ,IdValuta"
                sql = sql & vbLf & "  ,ImportoDepositi"
                sql = sql & vbLf & "  ,ImportoPrelievi"
                sql = sql & vbLf & "  ,Description"
                sql = sql & vbLf & "  ,Ref_Nr"
                sql = sql & vbLf & "  ,EuroDepositi"
                sql = sql & vbLf & "  ,EuroPrelievi "
                sql = sql & vbLf & "  ,DValuta"
                sql = sql & vbLf & "  ,AValuta"
                sql = sql & vbLf & "  , DareRendiconto"
                sql = sql & vbLf & "  , AvereRendiconto"
                sql = sql & vbLf & " ,IsoValuta"
                sql = sql & vbLf & " ,Loco"
                sql = sql & vbLf & "  ,IdProgetto"
                sql = sql & vbLf & "  ,DataReport"
                sql = sql & vbLf & "  ,Spunta"
                sql = sql & vbLf & "  ,Correzione"
                sql = sql & vbLf & "  ,Definito"
                sql = sql & vbLf & "  ,IdSede"
                sql = sql & vbLf & "  ,IdProgettoAdmin"
                sql = sql & vbLf & "  ,ComodoAutoNumberSede"
                sql = sql & vbLf & "  ,idSedeLocale"
                sql = sql & vbLf & "  ,idprogettorendiconto"
                sql = sql & vbLf & "  ,idgruppo"
                sql = sql & vbLf & "  ,SezIva"
                sql = sql & vbLf & "  ,TipoIva"
                sql = sql & vbLf & "  ,NumeroFattura"
                sql = sql & vbLf & "  ,NumeroFatturaAcquisto"
                sql = sql & vbLf & "  ,DataFattura"
                sql = sql & vbLf & "  ,TraIva"
                sql = sql & vbLf & "  ,Aliquota"
                sql = sql & vbLf & "  ,QuotaDeduzione"
                sql = sql & vbLf & "  ,TassoCambio"
                sql = sql & vbLf & "  ,IdSedeCompetenza"
                sql = sql & vbLf & "  ,IdSedeAmm"
                sql = sql & vbLf & "  ,idpagamento"
                sql = sql & vbLf & "  ,IdImpegnoDettaglio"
                sql = sql & vbLf & "  ,IdOrigine"
                sql = sql & vbLf & "  ,Seleziona"
                sql = sql & vbLf & "  ,Badge, ReportLocked)"

                sql = sql & vbLf & "  select"
                sql = sql & vbLf & "  NumeroTransazioneTemp"
                sql = sql & vbLf & "  ,NumeroTransazione"
                sql = sql & vbLf & "  ,DataTransazione"
                sql = sql & vbLf & "  ,idconto"
                sql = sql & vbLf & "  ,IDContatto"
                sql = sql & vbLf & "  ,IdValuta"
                ' Quota is a percentage turned into a factor with two decimals. For Quota 25,
                ' Int(2500) yields "*2500/10000", i.e. 0.25 of each amount; for 12.345 Int(1234.5)
                ' gives 1234, so digits past the second decimal are dropped. A Quota of 100 or
                ' more copies amounts unchanged.
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,ImportoDepositi*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,ImportoPrelievi*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,ImportoDepositi"
                    sql = sql & vbLf & "  ,ImportoPrelievi"
                End If
                ' Any Quota other than exactly 100 prefixes the description with the percentage,
                ' e.g. "25% " plus the first 53 characters of the original. A Quota above 100
                ' therefore keeps the full amounts but still gets the prefix.
                If Quota = 100 Then
                    sql = sql & vbLf & "  ,Description"
                Else
                    sql = sql & vbLf & " ,  '" & Quota & "% ' + LEFT(Description, 53) AS Description"
                End If

                sql = sql & vbLf & "  ,Ref_Nr"
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,EuroDepositi*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,EuroPrelievi*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,EuroDepositi"
                    sql = sql & vbLf & "  ,EuroPrelievi"
                End If

                ' DValuta, AValuta, DareRendiconto and AvereRendiconto get the same factor, so all
                ' amount columns of a copy stay proportional to the source.
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,DValuta*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,AValuta*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,DValuta"
                    sql = sql & vbLf & "  ,AValuta"
                End If

                If Quota < 100 Then
                    sql = sql & vbLf & "  ,DareRendiconto*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,AvereRendiconto*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,DareRendiconto"
                    sql = sql & vbLf & "  ,AvereRendiconto"
                End If

                sql = sql & vbLf & " ,IsoValuta"
                sql = sql & vbLf & " ,Loco"
                sql = sql & vbLf & "  ,IdProgetto"
                sql = sql & vbLf & "  ,"
                ' The report start date, formatted for SQL by StringaData, fills the DataReport
                ' column.
                sql = sql & StringaData(Gestione_BudgetReportAndSALExtra.DataInizio.Text)
                sql = sql & vbLf & "  ,Spunta"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,IdSede"
                ' Column order matters here. The source's idprogettorendiconto fills
                ' IdProgettoAdmin, and Id_Progetto a few lines below fills idprogettorendiconto,
                ' which the duplicate check and all later updates key on.
                sql = sql & vbLf & "  ,idprogettorendiconto"
                sql = sql & vbLf & "  ,ComodoAutoNumberSede"
                sql = sql & vbLf & "  ,idSedeLocale"
                sql = sql & vbLf & "  , "
                sql = sql & vbLf & Id_Progetto
                sql = sql & vbLf & "  ,idgruppo"
                sql = sql & vbLf & "  ,SezIva"
                sql = sql & vbLf & "  ,TipoIva"
                sql = sql & vbLf & "  ,NumeroFattura"
                sql = sql & vbLf & "  ,NumeroFatturaAcquisto"
                sql = sql & vbLf & "  ,DataFattura"
                sql = sql & vbLf & "  ,TraIva"
                sql = sql & vbLf & "  ,Aliquota"
                sql = sql & vbLf & "  ,QuotaDeduzione"
                sql = sql & vbLf & "  ,TassoCambio"
                sql = sql & vbLf & "  ,"
                ' IdSedeCompetenza comes from F_SedeProgetto for the report project. IdSedeAmm is
                ' copied, and idpagamento and IdImpegnoDettaglio are set to 0.
                sql = sql & vbLf & F_SedeProgetto(Id_Progetto)
                sql = sql & vbLf & "  ,IdSedeAmm"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,0"
                ' IdOrigine keeps the source IdTransazione, linking each copy to its partitadoppia
                ' line for the existence checks below; Seleziona starts at 0.
                sql = sql & vbLf & "  ,IdTransazione"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,Badge, ReportLocked"
                sql = sql & vbLf & "  from partitadoppia Pe"
                sql = sql & vbLf & "  where  "
                ' Source lines are matched on the grid row's numerotransazione and idsede, so
                ' every line of that transaction meeting the other conditions is copied.
                sql = sql & vbLf & "  numerotransazione  = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbLf & "  and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                ' Duplicate guard: a source line is copied when the project has no copy of it yet,
                ' or when some existing copy has a smaller euro total than the source. A 50% copy
                ' therefore still lets the line be taken again, while a project holding only a
                ' full copy gets no new one.
                sql = sql & vbLf & "  and (not exists (select idorigine from partitadoppiaExtra PP"
                sql = sql & vbLf & "  where idorigine = Pe.idtransazione"
                sql = sql & vbLf & "  and idprogettorendiconto =" & Id_Progetto
                sql = sql & vbLf & " )"
                sql = sql & vbLf & "  OR exists (select idorigine from partitadoppiaExtra PP"
                sql = sql & vbLf & "  where idorigine = Pe.idtransazione"
                sql = sql & vbLf & "  and idprogettorendiconto =" & Id_Progetto
                sql = sql & vbLf & "  and  eurodepositi +europrelievi< Pe.eurodepositi+pe.europrelievi "
                sql = sql & vbLf & " ))"
                ' This first statement takes only transactions dated strictly before the report
                ' start.
                sql = sql & vbLf & "  and ( pe.datatransazione < " & StringaData(Gestione_BudgetReportAndSALExtra.DataInizio.Text)
                sql = sql & vbLf & "      ) "
                ' From here on, a failing Execute jumps to Errore, shows the message and resumes
                ' at the next statement, so a bad row does not stop the remaining rows.
                On Error GoTo Errore
                cn.Execute(sql)

                '------------------Crea PartitaDoppiaExtra togliendola dal conto corrente--------------------------
                sql = "INSERT INTO partitadoppiaExtra ("
                sql = sql & vbLf & "  NumeroTransazioneTemp"
                sql = sql & vbLf & "  ,NumeroTransazione"
                sql = sql & vbLf & "  ,DataTransazione"
                sql = sql & vbLf & "  ,IDConto"
                sql = sql & vbLf & "  ,IDContatto"
                sql = sql & vbLf & "  ,IdValuta"
                sql = sql & vbLf & "  ,ImportoDepositi"
                sql = sql & vbLf & "  ,ImportoPrelievi"
                sql = sql & vbLf & "  ,Description"
                sql = sql & vbLf & "  ,Ref_Nr"
                sql = sql & vbLf & "  ,EuroDepositi"
                sql = sql & vbLf & "  ,EuroPrelievi, DValuta,AValuta, DareRendiconto, AvereRendiconto"
                sql = sql & vbLf & " ,IsoValuta"
                sql = sql & vbLf & " ,Loco"
                sql = sql & vbLf & "  ,IdProgetto"
                sql = sql & vbLf & "  ,DataReport"
                sql = sql & vbLf & "  ,Spunta"
                sql = sql & vbLf & "  ,Correzione"
                sql = sql & vbLf & "  ,Definito"
                sql = sql & vbLf & "  ,IdSede"
                sql = sql & vbLf & "  ,IdProgettoAdmin"
                sql = sql & vbLf & "  ,ComodoAutoNumberSede"
                sql = sql & vbLf & "  ,idSedeLocale"
                sql = sql & vbLf & "  ,idprogettorendiconto"
                sql = sql & vbLf & "  ,idgruppo"
                sql = sql & vbLf & "  ,SezIva"
                sql = sql & vbLf & "  ,TipoIva"
                sql = sql & vbLf & "  ,NumeroFattura"
                sql = sql & vbLf & "  ,NumeroFatturaAcquisto"
                sql = sql & vbLf & "  ,DataFattura"
                sql = sql & vbLf & "  ,TraIva"
                sql = sql & vbLf & "  ,Aliquota"
                sql = sql & vbLf & "  ,QuotaDeduzione"
                sql = sql & vbLf & "  ,TassoCambio"
                sql = sql & vbLf & "  ,IdSedeCompetenza"
                sql = sql & vbLf & "  ,IdSedeAmm"
                sql = sql & vbLf & "  ,idpagamento"
                sql = sql & vbLf & "  ,IdImpegnoDettaglio"
                sql = sql & vbLf & "  ,IdOrigine"
                sql = sql & vbLf & "  ,Seleziona"
                sql = sql & vbLf & "  ,Badge, ReportLocked)"

                sql = sql & vbLf & "  select"
                sql = sql & vbLf & "  NumeroTransazioneTemp"
                sql = sql & vbLf & "  ,NumeroTransazione"
                sql = sql & vbLf & "  ,DataTransazione"
                sql = sql & vbLf & "  ,idconto"
                sql = sql & vbLf & "  ,IDContatto"
                sql = sql & vbLf & "  ,IdValuta"
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,ImportoDepositi*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,ImportoPrelievi*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,ImportoDepositi"
                    sql = sql & vbLf & "  ,ImportoPrelievi"
                End If
                If Quota = 100 Then
                    sql = sql & vbLf & "  ,Description"
                Else
                    sql = sql & vbLf & " ,  '" & Quota & "% ' + LEFT(Description, 53) AS Description"
                End If

                sql = sql & vbLf & "  ,Ref_Nr"
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,EuroDepositi*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,EuroPrelievi*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,EuroDepositi"
                    sql = sql & vbLf & "  ,EuroPrelievi"
                End If
                If Quota < 100 Then
                    sql = sql & vbLf & "  ,DValuta*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,AValuta*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,DValuta"
                    sql = sql & vbLf & "  ,AValuta"
                End If

                If Quota < 100 Then
                    sql = sql & vbLf & "  ,DareRendiconto*" & Int(Quota * 100) & "/10000"
                    sql = sql & vbLf & "  ,AvereRendiconto*" & Int(Quota * 100) & "/10000"
                Else
                    sql = sql & vbLf & "  ,DareRendiconto"
                    sql = sql & vbLf & "  ,AvereRendiconto"
                End If

                sql = sql & vbLf & " ,IsoValuta"
                sql = sql & vbLf & " ,Loco"
                sql = sql & vbLf & "  ,IdProgetto"
                sql = sql & vbLf & "  ,DataReport"
                sql = sql & vbLf & "  ,Spunta"
                sql = sql & vbLf & "  ,Correzione"
                sql = sql & vbLf & "  ,Definito"
                sql = sql & vbLf & "  ,IdSede"
                sql = sql & vbLf & "  ,idprogettorendiconto"
                sql = sql & vbLf & "  ,ComodoAutoNumberSede"
                sql = sql & vbLf & "  ,idSedeLocale"
                sql = sql & vbLf & "  , " & Id_Progetto
                sql = sql & vbLf & "  ,idgruppo"
                sql = sql & vbLf & "  ,SezIva"
                sql = sql & vbLf & "  ,TipoIva"
                sql = sql & vbLf & "  ,NumeroFattura"
                sql = sql & vbLf & "  ,NumeroFatturaAcquisto"
                sql = sql & vbLf & "  ,DataFattura"
                sql = sql & vbLf & "  ,TraIva"
                sql = sql & vbLf & "  ,Aliquota"
                sql = sql & vbLf & "  ,QuotaDeduzione"
                sql = sql & vbLf & "  ,TassoCambio"
                sql = sql & vbLf & "  ," & F_SedeProgetto(Id_Progetto)
                sql = sql & vbLf & "  ,IdSedeAmm"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,IdTransazione"
                sql = sql & vbLf & "  ,0"
                sql = sql & vbLf & "  ,Badge,  ReportLocked"
                sql = sql & vbLf & "  from partitadoppia Pe"
                sql = sql & vbLf & "  where  "
                sql = sql & vbLf & "  numerotransazione  = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbLf & "  and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                sql = sql & vbLf & "  and (not exists (select idorigine from partitadoppiaExtra PP"
                sql = sql & vbLf & "  where idorigine = Pe.idtransazione"
                sql = sql & vbLf & "  and idprogettorendiconto =" & Id_Progetto
                sql = sql & vbLf & " )"
                sql = sql & vbLf & "  OR exists (select idorigine from partitadoppiaExtra PP"
                sql = sql & vbLf & "  where idorigine = Pe.idtransazione"
                sql = sql & vbLf & "  and idprogettorendiconto =" & Id_Progetto
                sql = sql & vbLf & "  and  eurodepositi +europrelievi< Pe.eurodepositi+pe.europrelievi "
                sql = sql & vbLf & " ))"
                sql = sql & vbLf & "  and ( "
                ' BETWEEN includes both the start and the end date.
                sql = sql & vbLf & "  pe.DataReport between " & StringaData(Gestione_BudgetReportAndSALExtra.DataInizio.Text)
                sql = sql & vbLf & "  and  " & StringaData(Gestione_BudgetReportAndSALExtra.DataFine.Text)
                sql = sql & vbLf & "      ) "
                On Error GoTo Errore
                cn.Execute(sql)
                ' Copies still carrying account Id_conto are moved to destination C_Conto. The
                ' move is limited to this row's transaction and site and to the report project, so
                ' copies kept for other projects stay on their account.
                sql = " update partitadoppiaextra set idconto =  " & C_Conto
                sql = sql & vbLf & "  where  idconto =  " & Id_conto
                sql = sql & vbLf & "  and numerotransazione  = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbLf & "  and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                sql = sql & vbLf & "  and idprogettorendiconto = " & Id_Progetto
                cn.Execute(sql)

                EseguiSqlComm(sql)

            End If
            C_rig = C_rig + 1
        Loop
        ' After all rows, every extra row on C_Conto is tagged with Id_Progetto. Doing this before
        ' the DELETE keeps those rows from being removed by it.
        sql = " update partitadoppiaextra set idprogetto =  " & Id_Progetto & " where idconto =" & C_Conto
        EseguiSqlComm(sql)
        sql = "DELETE FROM partitadoppiaExtra"
        ' Removes rows of this report project whose idprogetto is neither Id_Progetto nor
        ' 10000001, which includes rows left on other accounts with a different idprogetto.
        sql = sql & vbLf & "   WHERE     idprogettorendiconto = " & Id_Progetto & " AND NOT (idprogetto = " & Id_Progetto & " OR idprogetto = 10000001)"
        EseguiSqlComm(sql)
        ' Repeats the tagging after the delete, so C_Conto's rows end with idprogetto equal to
        ' Id_Progetto.
        sql = " update partitadoppiaextra set idprogetto =  " & Id_Progetto & " where idconto =" & C_Conto
        EseguiSqlComm(sql)

        ' Clamps DataReport into the project's range: dates before F_DateStart become that start
        ' date. This includes the report-start dates given to the first copy when the report
        ' begins earlier than the project.
        sql = " update partitadoppiaextra set DataReport =  " & StringaData(F_DateStart(Id_Progetto))
        sql = sql & vbLf & " where idProgettorendiconto =" & Id_Progetto
        sql = sql & vbLf & " And DataReport < " & StringaData(F_DateStart(Id_Progetto))
        EseguiSqlComm(sql)
        ' Dates after F_DateEnd become the project end, so every row of the project ends up inside
        ' its start–end range.
        sql = " update partitadoppiaextra set DataReport =  " & StringaData(F_DateEnd(Id_Progetto))
        sql = sql & vbLf & " where idProgettorendiconto =" & Id_Progetto
        sql = sql & vbLf & " And DataReport > " & StringaData(F_DateEnd(Id_Progetto))
        EseguiSqlComm(sql)
        ' Clears the Seleziona flags on the source account's partitadoppia lines after the copy.
        sql = "update partitadoppia set seleziona = 0 where idconto = " & Id_conto
        EseguiSqlComm(sql)

        Ridimensiona()
        ' Stops normal completion from falling through into the error handler.
        Exit Sub
Errore:
        ' Resume Next returns to the statement after the one that failed. Each error is therefore
        ' reported once and processing continues, including the remaining grid rows and the final
        ' updates.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
