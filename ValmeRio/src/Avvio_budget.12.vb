' Maintenance actions for budget accounts and their category titles: removing duplicate account
' rows and orphaned or duplicate title rows, merging one duplicate account into another,
' realigning ledger group codes, splitting category codes into hierarchy levels, exporting
' exchange rates and opening the rate-application forms. Every query is built in the shared sql
' variable and run on the shared connection cn. Merging needs a set order: DcKeep's handlers fill
' C_ContoKeep, C_ProgKeep and C_ContoReportKeep, DcMove_Enter uses them to filter the candidates,
' DcMove sets C_ContoMove, and Button1 acts on all four and then clears them.
Imports ADODB

Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form


    Private Sub Button27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button27.Click
        ' With Resume Next, any statement that fails, such as dropping a view that does not exist
        ' yet, is skipped and the next one still runs.
        On Error Resume Next
        On Error Resume Next
        sql = "DROP VIEW AIdContoDuplicato "

        cn.Execute(sql)
        ' The view lists every Conti row whose positive IdConto occurs more than once, with Budget
        ' computed as FirstBudget+Revisions. A view is evaluated each time it is read, so each
        ' DELETE below sees the rows left by the one before it.
        sql = "CREATE VIEW AIdContoDuplicato AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "Conti.IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", Conti.ContoReport"
        sql = sql & vbCrLf & ", Conti.NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", Conti.FirstBudget+Conti.Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  Conti AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = Conti.IdConto)) AS Quanti"
        sql = sql & vbCrLf & ", Conti.IdConto"
        sql = sql & vbCrLf & ", Conti.idSedeLocale"
        sql = sql & vbCrLf & ", Conti.IdAutonumber"
        sql = sql & vbCrLf & "FROM   Conti"
        sql = sql & vbCrLf & "INNER JOIN  progetti ON Conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  Conti AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = Conti.IdConto)) > 1)"
        sql = sql & vbCrLf & ""
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)


        ' Per duplicated IdConto, deletes the zero-budget copy with the highest IdAutonumber.
        ' Example: rows 10 (budget 100) and 11 (budget 0) lose 11, while rows 10 (budget 0) and 11
        ' (budget 100) lose 10.
        sql = "DELETE From Conti "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = Conti.idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = Conti.idConto"
        sql = sql & vbCrLf & "                      AND Budget =0"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)

        ' Per IdConto still duplicated, deletes the copy with the highest IdAutonumber regardless
        ' of budget. An IdConto that had two rows and lost one in the step above is no longer in
        ' the view and is left alone.
        sql = "DELETE From Conti "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = Conti.idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = Conti.idConto"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)

        ' Removes rows listed in AContiDuplicati that have no partitadoppia entries. After a merge
        ' in Button1 this includes the account whose entries were just moved away.
        sql = "DELETE FROM  conti"
        sql = sql & vbCrLf & " WHERE EXISTS"
        sql = sql & vbCrLf & "       (SELECT  IdConto"
        sql = sql & vbCrLf & "       FROM  AContiDuplicati"
        sql = sql & vbCrLf & "       WHERE        (IdConto =  conti.IdConto))"
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & "       (SELECT  IDConto"
        sql = sql & vbCrLf & "       FROM  partitadoppia"
        sql = sql & vbCrLf & "        WHERE        (IDConto = conti.IdConto)))"
        cn.Execute(sql)

        ' For project 10000001, drops title rows whose IdTitolo is not used by any account of that
        ' project.
        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE NOT EXISTS (SELECT  IdTitolo from conti CT where IdTitolo = contiTitoli.IdTitolo and IdProgetto = 10000001)"
        sql = sql & vbCrLf & " AND IdProgetto = 10000001"
        cn.Execute(sql)

        ' Among titles whose IdTitolo occurs more than once and that no account of the same
        ' project uses, deletes the copy with the highest Id. The next statement then deletes the
        ' remaining unused duplicates.
        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        sql = sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        sql = sql & vbCrLf & " AND Id = (SELECT Max(ID) from ContiTitoli TC where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        cn.Execute(sql)

        sql = " DELETE FROM Contititoli"
        sql = sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        sql = sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        cn.Execute(sql)
        RidimensionaBLDupl()
    End Sub


    Private Sub Button28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button28.Click

        'ATTENZIONE: NON TOCCARE
        'sempre nel server

        If IsNt(Id_Progetto) Then
            MsgBox(S_MancaProgetto)
            DcProg1.Focus()
            Exit Sub
        End If

        On Error Resume Next

        ' Recomputes each entry's IdGruppo from the IdGruppoCoge of its account, only for the
        ' selected project and only after the balance date Id_DataBilancio. Unlike Button27, this
        ' runs through EseguiSqlComm.
        sql = "Update partitadoppia set IdGruppo ="
        sql = sql & vbCrLf & "  (SELECT IdGruppoCoge from Conti where idConto = Partitadoppia.idConto)"
        sql = sql & vbCrLf & "  where idprogetto =" & Id_Progetto
        sql = sql & vbCrLf & "  and datatransazione > " & StringaData(Id_DataBilancio)
        'esclusi i conti funz che potrebbero avere d. budget senza budget
        sql = sql & vbCrLf & "  and not exists "
        sql = sql & vbCrLf & "      (SELECT     IdGruppi"
        sql = sql & vbCrLf & "      FROM        gruppicoge AS T"
        ' Codes that sort after 'B.09.a' and start with 'B.09.' qualify, so 'B.09.b' does but
        ' 'B.09.a' itself does not.
        sql = sql & vbCrLf & "      WHERE  (IdGruppi > N'B.09.a') "
        sql = sql & vbCrLf & "      AND (IdGruppi LIKE N'B.09.%')  "
        sql = sql & vbCrLf & "      AND (Partitadoppia.idgruppo = IDGruppo)"
        sql = sql & vbCrLf & "      )"

        EseguiSqlComm(sql)

    End Sub

    Private Sub SSTab1_TabPage2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _SSTab1_TabPage2.Enter
        RidimensionaBMissing()
    End Sub


    Private Sub Button29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button29.Click
        ' The export has to fill the sheet before SalvaXls saves it. The file name gets the
        ' project's short title appended only when a project is selected.
        EsportaCambiFissiPR()

        NomeFile = "ExchangeRatesByProject"
        If IsNt(Id_Progetto) Then
        Else
            NomeFile = NomeFile & "_" & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If

        SalvaXls(NomeFile)
    End Sub

    Private Sub TabPage3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage3.Enter
        RidimensionaTilesMissing()
    End Sub
    ''' <summary>
    ''' Creates missing category title rows, then breaks each new row's dotted BudgetItem into level
    ''' codes T1 to T4 and copies Titolo into any empty description dt1 to dt4, and finally calls
    ''' GiveIdTitolo.
    ''' </summary>
    Private Sub CaricaNuoviTitoli()
        Dim appo As Double = 0
        Dim count As Double = 0
        Dim rsTitoli As ADODB.Recordset = rrcd1
        ' Bye shows the error and resumes at the next statement, so one bad row does not stop the
        ' loop.
        On Error GoTo Bye
        ' One row per distinct project, BudgetItem and TipoConto, for accounts whose Category has
        ' no title in that project, restricted to the global site or to accounts with no site.
        ' GROUP BY keeps a single insert from adding the same row twice.
        sql = " INSERT INTO ContiTitoli (IdProgetto,BudgetItem,Titolo)"
        sql = sql & vbCrLf & " " ' inserisce le categorie non care.
        sql = sql & vbCrLf & " SELECT         conti.IdProgetto, tipi_di_conto.BudgetItem,tipi_di_conto.TipoConto"
        sql = sql & vbCrLf & " FROM           conti INNER JOIN"
        sql = sql & vbCrLf & "                         tipi_di_conto ON conti.IDTipoConto =tipi_di_conto.IDTipoConto"
        sql = sql & vbCrLf & " WHERE        (Not EXISTS"
        sql = sql & vbCrLf & "              (SELECT        BudgetItem"
        sql = sql & vbCrLf & "                FROM           contiTitoli"
        sql = sql & vbCrLf & "                WHERE        (BudgetItem =conti.Category)"
        sql = sql & vbCrLf & "                And (IdProgetto = conti.idprogetto)))"
        sql = sql & vbCrLf & " and (Conti.idSedeLocale = " & Id_SedeGlobale & " OR Conti.IdSedeLocale is null)"
        sql = sql & vbCrLf & " GROUP BY conti.IdProgetto, tipi_di_conto.BudgetItem,tipi_di_conto.TipoConto"

        cn.Execute(sql)
        sql = " SELECT  *"
        sql = sql & vbCrLf & " FROM  Contititoli"
        ' Only rows whose dt1 is still empty are processed, so rows handled on an earlier run are
        ' skipped.
        sql = sql & vbCrLf & " WHERE  idProgetto > 10000001 and (DT1 is NULL)"
        sql = sql & vbCrLf & " ORDER BY IdProgetto"

        rsTitoli.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim stringa2 As String
        Dim stringa1 As String
        Dim stringa3 As String
        Dim stringa4 As String
        Dim stringa5 As String
        Dim stringa6 As String
        Dim titoloAppo As String
        appo = 0
        count = 0
        If rsTitoli.EOF = False Then
            ' MoveLast fills in RecordCount before it is used for the progress step. Example:
            ' Maximum 100 and 40 rows gives 2.5 per row. With no rows the step stays 0 and the
            ' loop never runs.
            rsTitoli.MoveLast()
            ProgressBar1.Visible = True
            appo = (ProgressBar1.Maximum / rsTitoli.RecordCount)
            rsTitoli.MoveFirst()
        End If
        Dim ProgettoTitoli As Double
        Do While rsTitoli.EOF = False
            ProgettoTitoli = rsTitoli.Fields("idProgetto").Value
            stringa1 = ""
            stringa2 = ""
            stringa3 = ""
            stringa4 = ""
            stringa5 = ""
            stringa6 = ""
            titoloAppo = ""
            stringa1 = ""
            stringa2 = ""
            i = 0
            Dim startdt As Short = 0

            titoloAppo = rsTitoli.Fields("titolo").Value
            Stringa = rsTitoli.Fields("BudgetItem").Value
            ' Example for "A.01.b": the first dot at 2 gives T1 "A", the next dot at 5 gives T2
            ' Mid(s,3,2) = "01", and with no third dot T3 is Right(s,1) = "b".
            i = InStr(1, Stringa, ".")
            If IsNt(i) Then
                stringa1 = Stringa
                ' With no dot, T1 holds the first 10 characters of the whole code.
                rsTitoli.Fields("T1").Value = Strings.Left(Stringa, 10)
                rsTitoli.Fields("dt1").Value = rsTitoli.Fields("titolo").Value
            Else
                stringa1 = Strings.Left(Stringa, i - 1)
                rsTitoli.Fields("T1").Value = stringa1
                rsTitoli.Fields("dt1").Value = rsTitoli.Fields("titolo").Value
                rsTitoli.Update()
                titoloAppo = rsTitoli.Fields("titolo").Value
                Stringa = rsTitoli.Fields("BudgetItem").Value
                startdt = i
                i = InStr(i + 1, Stringa, ".")
                If i = 0 Then
                    stringa2 = Strings.Right(Stringa, Len(Stringa) - startdt)
                Else
                    stringa2 = Mid(Stringa, (startdt + 1), (i - startdt - 1))
                End If

                rsTitoli.Fields("T2").Value = stringa2


                If IsDBNull(rsTitoli.Fields("dt2").Value) Then

                    rsTitoli.Fields("dt2").Value = rsTitoli.Fields("Titolo").Value
                End If
                rsTitoli.Update()
                ' Whether to stop at this level or go on to the next segment is decided by this
                ' IsNt check on the position of the next dot.
                If IsNt(i) Then GoTo jump

                ' The description is filled here, before T3 is computed, so a row reaching this
                ' level gets dt3 even if the segment turns out empty.
                If IsDBNull(rsTitoli.Fields("dt3").Value) Then

                    rsTitoli.Fields("DT3").Value = rsTitoli.Fields("titolo").Value
                End If

                startdt = i
                i = InStr(i + 1, Stringa, ".")
                If i = 0 Then
                    stringa3 = Strings.Right(Stringa, Len(Stringa) - startdt)
                Else
                    stringa3 = Mid(Stringa, (startdt + 1), (i - startdt - 1))
                End If

                rsTitoli.Fields("T3").Value = stringa3


                If IsDBNull(rsTitoli.Fields("dt3").Value) Then
                    rsTitoli.Fields("dt3").Value = rsTitoli.Fields("Titolo").Value
                End If
                rsTitoli.Update()
                If IsNt(i) Then GoTo jump
                If IsDBNull(rsTitoli.Fields("dt4").Value) Then

                    rsTitoli.Fields("DT4").Value = rsTitoli.Fields("titolo").Value
                End If

                startdt = i
                i = InStr(i + 1, Stringa, ".")
                ' Both branches take everything after the third dot, so any deeper levels stay
                ' inside T4.
                If i = 0 Then
                    stringa4 = Strings.Right(Stringa, Len(Stringa) - startdt)
                Else
                    stringa4 = Strings.Right(Stringa, Len(Stringa) - startdt)
                End If
                rsTitoli.Fields("T4").Value = stringa4

                If IsDBNull(rsTitoli.Fields("dt4").Value) Then
                    rsTitoli.Fields("dt4").Value = rsTitoli.Fields("Titolo").Value
                End If
                rsTitoli.Update()
            End If

jump:
            stringa1 = ""
            stringa2 = ""
            stringa3 = ""
            stringa4 = ""
            stringa5 = ""
            titoloAppo = ""
            count = count + appo
            ' Clamped because rounding the accumulated steps can push the total past Maximum,
            ' which ProgressBar.Value would reject.
            If count > ProgressBar1.Maximum Then count = ProgressBar1.Maximum
            ProgressBar1.Value = count
            Me.Refresh()
            rsTitoli.Update()
            rsTitoli.MoveNext()
        Loop

        rsTitoli.Close()
        rsTitoli = Nothing
        ProgressBar1.Visible = False
        GiveIdTitolo()

        Exit Sub
Bye:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub DcKeep_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcKeep.SelectionChangeCommitted
        If DcKeep.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        C_ContoKeep = DcKeep.SelectedValue
        DcKeep.Text = DcKeep.GetItemText(DcKeep.SelectedItem)
        ' An incomplete selection leaves C_ContoMove unchanged and skips the lookup below.
        If IsNt(C_ContoKeep) Then
            MsgBox(S_NonCompleto, vbCritical)
            Exit Sub
        End If
        ' A new keep account invalidates any earlier move choice.
        C_ContoMove = 0
        Dim rsConto As ADODB.Recordset = rrcd0
        ' The report code and project read here are what DcMove_Enter uses to restrict the
        ' candidates.
        sql = "SELECT * FROM AContiDuplicati where idConto =" & C_ContoKeep
        rsConto.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rsConto.EOF = False Then
            C_ContoReportKeep = rsConto.Fields("ContoReport").Value
            C_ProgKeep = rsConto.Fields("IdProgetto").Value
        End If
        rsConto.Close()
        rsConto = Nothing
        If IsNt(C_ContoReportKeep) Then Exit Sub
        If IsNt(C_ProgKeep) Then Exit Sub
    End Sub

    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click

        If IsNt(C_ContoKeep) Then
            MsgBox(S_NonCompleto, vbCritical)
            Exit Sub
        End If
        If IsNt(C_ContoMove) Then
            MsgBox(S_NonCompleto, vbCritical)
            DcMove.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoReportKeep) Then
            DcKeep.Focus()
            Exit Sub
        End If
        If IsNt(C_ProgKeep) Then
            DcKeep.Focus()
            Exit Sub
        End If
        ' Merging an account into itself is refused.
        If C_ContoMove = C_ContoKeep Then
            DcMove.Focus()
            Exit Sub
        End If
        ' The account is repointed first so that the next statement recomputes the group from the
        ' keep account's IdGruppoCoge for both the moved entries and the existing ones. This
        ' handler has no error trap, so a failure here raises an error.
        cn.Execute("Update Partitadoppia set idConto = " & C_ContoKeep & " where IdConto =" & C_ContoMove)
        cn.Execute("Update Partitadoppia set idGruppo = (Select idGruppoCoge from Conti Where idConto = Partitadoppia.idConto) where IdConto =" & C_ContoKeep)
        ' Running the cleanup now removes the emptied account, because it no longer has
        ' partitadoppia entries.
        Button27_Click(eventSender, eventArgs)
        ' Resetting the shared fields forces a fresh keep and move selection before the next
        ' merge.
        C_ContoKeep = 0
        C_ContoMove = 0
        C_ProgKeep = 0
        C_ContoReportKeep = ""
        DcKeep.Text = ""
        DcMove.Text = ""
        Me.Refresh()

    End Sub

    Private Sub DcKeep_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcKeep.Enter
        sql = "SELECT idConto, Titolobreve +' '+ContoReport +' Budget: ' + Convert(Nvarchar(12), Budget) +' Sede:' + Convert(Nvarchar(3), idSedeLocale) As NomeConto From AContiDuplicati"
        sql = sql & vbCrLf & "ORDER BY NomeConto  desc"
        CaricaCB(DcKeep, sql, "nomeConto", "idConto")
        C_ContoKeep = 0
        C_ContoMove = 0
        ' The move list is reloaded with IdConto = 0, so it holds only such rows until DcMove is
        ' entered again after a keep choice.
        sql = "SELECT idConto, Titolobreve +' '+ContoReport +' Budget:' + Convert(Nvarchar(12), Budget) +' Sede:' + Convert(Nvarchar(3), idSedeLocale) As NomeConto From AContiDuplicati"
        sql = sql & vbCrLf & "Where IdConto =0"
        CaricaCB(DcMove, sql, "nomeConto", "idConto")
    End Sub

    Private Sub DcMove_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcMove.Enter
        sql = "SELECT idConto, Titolobreve +' '+ContoReport +' Budget: ' + Convert(Nvarchar(12), Budget) +' Sede:' + Convert(Nvarchar(3), idSedeLocale) As NomeConto From AContiDuplicati"
        sql = sql & vbCrLf & "Where NOT IdConto = " & C_ContoKeep
        sql = sql & vbCrLf & "And  IdProgetto = " & C_ProgKeep
        ' Quotes are doubled to keep the literal intact, e.g. O'Neil becomes 'O''Neil'. LIKE still
        ' treats % and _ in the code as wildcards.
        sql = sql & vbCrLf & "And  ContoReport like '" & Replace(C_ContoReportKeep, "'", "''") & "'"
        sql = sql & vbCrLf & "ORDER BY NomeConto  desc"
        CaricaCB(DcMove, sql, "nomeConto", "idConto")
        C_ContoMove = 0
    End Sub

    Private Sub DcMove_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcMove.SelectionChangeCommitted
        If DcMove.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' A valid move choice sends focus to the merge button.
        C_ContoMove = DcMove.SelectedValue
        DcMove.Text = DcMove.GetItemText(DcMove.SelectedItem)
        If IsNt(C_ContoMove) Then
            MsgBox(S_NonCompleto, vbCritical)
            Exit Sub
        End If

        Button1.Focus()

    End Sub


    Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
        ' Only users allowed to insert may open the report rate form. Button6 opens its form
        ' without this check. Both handlers hide this form after opening the other one.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        LoadForm("CambiReportApplica", True)
        Me.Hide()
    End Sub

    Private Sub Button6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button6.Click
        LoadForm("CambiApplicaEsercizioAperto", True)
        Me.Hide()
    End Sub

End Class
