' Three routines feed the movement form. One rebuilds the account combo from the option buttons,
' one rewrites report dates for flagged movements, and one moves selected movements to a new
' administrative branch. CaricaDcBItem runs when an option button is checked, after a save and
' when a project is picked, and it reads C_Progetto and Id_Conto_Nuovo. CambiaDataReport runs from
' Command9_Click once the date has been checked against the project. SalvataggioSede runs from
' Command1_Click when C_SedeAmm_Nuova is set. All three share the module-level sql string, and
' both writers end by calling Ridimensiona so the grid shows the stored values.
Imports System.Data.OleDb
Imports ADODB


Partial Friend Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Option12 and the case with no option checked build the same query: the accounts of project
    ''' 10000001 and of the current project, shown as name then report code. Option10 and Option11
    ''' list only the current project's accounts, or those of 10000001 when no project is chosen.
    ''' They differ in label and sort order: Option10 puts the report code first and Option11 the
    ''' name.
    ''' </summary>
    Private Sub CaricaDcBItem()
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            ' With C_Progetto = 10000005 the clause becomes ((idprogetto = 10000001) or
            ' (idprogetto = 10000005)). With C_Progetto = 0 only the first test is written.
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' Accounts whose report code ends in ".0" are left out.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            ' The first three excluded accounts are appended unconditionally. Each later one is
            ' added only when IsNt reports it set, so an unset account never leaves a bare "or
            ' idconto =" in the clause.
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If IsNt(F_DareIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiLocoDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If IsNt(F_ContoTransfersDaLoco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If

            If IsNt(F_ContoInviiDaloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If IsNt(F_ContoInviiTraloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            ' The label puts the report code first so the ORDER BY below lists accounts in
            ' report-code order.
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            ' A chosen project's ID is appended on the same line as "idprogetto =". The fallback
            ' literal 10000001 goes on a new line instead. Both give valid SQL.
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_Progetto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If IsNt(F_DareIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiLocoDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If IsNt(F_ContoTransfersDaLoco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If

            If IsNt(F_ContoInviiDaloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If IsNt(F_ContoInviiTraloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_Progetto) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_Progetto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If IsNt(F_DareIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiLocoDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If IsNt(F_ContoTransfersDaLoco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If

            If IsNt(F_ContoInviiDaloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If IsNt(F_ContoInviiTraloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If IsNt(Id_ContoIntroiti()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If
            If IsNt(F_DareIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If
            If IsNt(F_AvereIntroitiLocoDonor()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If IsNt(F_ContoTransfersDaLoco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If

            If IsNt(F_ContoInviiDaloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If
            If IsNt(F_ContoInviiTraloco()) = False Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If
        ' The list is filled from NomeConto and idconto, matching the column aliases used in every
        ' branch above.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        'Cerco l'Id_conto nuovo
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Id_Conto_Nuovo)

    End Sub

    ''' <summary>
    ''' Every movement flagged sel = 1 in this PC's temporary table gets the date typed in
    ''' DataReport in partitadoppia. Only C_Progetto is tested here, while Command9_Click tests
    ''' C_ProgettoCompetenza, so both must be set for dates to change.
    ''' </summary>
    Private Sub CambiaDataReport()
        If IsNt(C_Progetto) = True Then
            Exit Sub
        End If


        'leggo la recordset   quella dei movimenti da variare 
        sql = "select * from [TempMov" & NomePc & "] where sel =1"
        ' The shared recordset rrcd30 walks the flagged rows, and each row issues its own update
        ' through EseguiSqlComm.
        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd30.EOF = False

            sql = "update partitadoppia "
            ' StringaData turns the text into an SQL date literal. Command9_Click has already
            ' rejected text that is not a date.
            sql = sql & vbCrLf & " set DataReport = " & StringaData(DataReport.Text)
            ' A movement is matched by transaction number together with branch, because the
            ' transaction number alone is not used as the key.
            sql = sql & vbCrLf & " where  numerotransazione =" & rrcd30("numerotransazione").Value
            sql = sql & vbCrLf & " and  idsede=" & rrcd30("idsede").Value
            EseguiSqlComm(sql)
            rrcd30.MoveNext()
        Loop
        ' The recordset is closed before the redraw so rrcd30 is free for its next use.
        rrcd30.Close()
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' For each grid row whose Sel cell is nonzero, the row's transaction is given C_SedeAmm_Nuova
    ''' in six tables. Unselected rows are left as they are.
    ''' </summary>
    Private Sub SalvataggioSede()

        ' This repeats the caller's check, so a direct call with no branch chosen writes nothing.
        If IsNt(C_SedeAmm_Nuova) = True Then Exit Sub
        C_rig = 0
        ' The loop stops when C_rig equals the row count. An empty grid runs no updates.
        Do While C_rig <> DataGrid1.Rows.Count
            DataGrid1.Rows(C_rig).Selected = True
            ' Rows whose Sel cell reads as zero are skipped.
            Dim C_sel As Integer = DataGrid1.Rows(C_rig).Cells("Sel").Value
            If IsNt(C_sel) = False Then

                sql = "update partitadoppia "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)

                ' In acquisti and the three tables after it, the grid's idsede is matched against
                ' idsedelocale rather than idsede.
                sql = "update acquisti "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)
                sql = "update acquistipagamenti "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)

                sql = "update bustetesta "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)
                sql = "update bustetestapagamento "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)

                ' Transfershq keeps the branch in Idsede1, so the match uses that column.
                sql = "update Transfershq "
                sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  Idsede1=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                EseguiSqlComm(sql)

            End If

            C_rig = C_rig + 1
        Loop
        ' Once all rows are written, the grid is redrawn so the new administrative branch shows.
        Close_rrcd()
        Ridimensiona()
        ' DataCombo2 is left disabled after the save, with its back colour set.
        DataCombo2.Enabled = True
        DataCombo2.Enabled = False
        DataCombo2.BackColor = ColorTranslator.FromOle(&HC0FFFF)
    End Sub

End Class
