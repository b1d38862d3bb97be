' Checks a movement entry form, writes the movement as one row of the per-computer temporary table
' TempLgg plus NomePc, and resets the form for the next entry. Salvataggio either appends a row or
' rewrites the row whose idtransazione is N_riga, then clears N_riga and reloads the account list
' through CaricaDcBitem. The option buttons Option10, Option11 and Option12 choose which accounts
' CaricaDcBitem offers and how they are labelled. Button4 passes the current movement number and
' global sede to m_Ripartisci through shared variables and the Errore flag.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

#Region "Primi passaggi"
    Private Sub Salvataggio()
        ' TRACCIA PROGETTO RENDICONTO
        On Error Resume Next

        ' SEDE COMPETENZA
        If IsNothing.IsNt(PD_SedeCom) Then
            MsgBox(S_MancaSede())
            DcProgetto.Focus()
            Exit Sub
        End If

        ' SEDE DI AMMINISTRAZIONE
        If IsNothing.IsNt(PD_SedeAmm) Then
            MsgBox(S_MancaSede())
            ComboSedeAmm.Focus()
            Exit Sub
        End If


        ' Valuta di riferimenro
        If Not IsNumeric(PD_Val) Then
            MsgBox(S_SelCurr())
            DcValute.Enabled = True
            DcValute.Focus()
            Exit Sub
        End If

        ' DATA DEL MOVIMENTO
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate())
            Data.Focus()
            Errore = True
            Exit Sub
        End If

        ' DATA DEL REPORT
        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate())
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If

        ' Data Fattura
        If Not IsDate(DataFattura.Text) Then
            MsgBox(S_WrongDate())
            DataFattura.Focus()
            Errore = True
            Exit Sub
        End If

        ' Importi
        If Not IsNumeric(Eurodepositi.Text) Then
            MsgBox(S_WrongAmount())
            Eurodepositi.Focus()
            Errore = True
            Exit Sub
        End If

        ' Importi
        If Not IsNumeric(Europrelievi.Text) Then
            MsgBox(S_WrongAmount())
            Europrelievi.Focus()
            Errore = True
            Exit Sub
        End If

        ' Importo
        If IsNothing.IsNt(Eurodepositi.Text) And IsNothing.IsNt(Europrelievi.Text) And IsNothing.IsNt(ImportoDepositi.Text) And IsNothing.IsNt(ImportoPrelievi.Text) Then
            MsgBox(S_WrongAmount())
            Errore = True
            Exit Sub
        End If

        ' When Check3 is ticked, a filled local-currency amount must come with its euro amount.
        ' For example, ImportoDepositi set to 100 with Eurodepositi empty is refused.
        If Check3.CheckState = CheckState.Checked Then
            If IsNothing.IsNt(ImportoDepositi.Text) = False And IsNothing.IsNt(Eurodepositi.Text) Then
                MsgBox(S_WrongBalance())
                Exit Sub
            End If
            If IsNothing.IsNt(ImportoPrelievi.Text) = False And IsNothing.IsNt(Europrelievi.Text) Then
                MsgBox(S_WrongBalance())
                Exit Sub
            End If
        End If

        ' DESCRIZIONE DEL MOVIMENTO DELLA CASSA
        If IsNothing.IsNt(Description.Text) Then
            MsgBox(S_WrongDescription())
            Description.Focus()
            Errore = True
            Exit Sub
        End If

        ' CONTO
        If IsNothing.IsNt(PD_Conto) Then
            MsgBox(S_MancaConto())
            Errore = True
            Exit Sub
        End If

        ' VALUTA DI RIFERIMENTO
        If IsNothing.IsNt(PD_Val) Then
            MsgBox(S_MancaValuta())
            Errore = True
            Exit Sub
        End If

        ' Accounts that use a badge and accounts that use a contact both need a contact picked in
        ' DcContatti before saving.
        If IsNothing.IsNt(PD_Conto) = False Then
            If F_UsaBadge(PD_Conto) = True Then
                If IsNothing.IsNt(PD_Contatto) Then
                    MsgBox(S_WarnBadge())
                    DcContatti.Focus()
                    Errore = True
                    Exit Sub
                End If
            End If
            If F_UsaContatto(PD_Conto) = True Then
                If IsNothing.IsNt(PD_Contatto) Then
                    MsgBox(S_MancaDebitor())
                    DcContatti.Focus()
                    Errore = True
                    Exit Sub
                End If
            End If
        End If


        On Error Resume Next

        ' An empty N_riga means a new movement, so a row is appended. Otherwise the existing row
        ' is edited: its nrRes is cleared first, so a blank NrRes box leaves it NULL, because the
        ' field is written further down only when the box is filled.
        If IsNothing.IsNt(N_riga) Then
            TblInput = "Select * FROM TempLgg" & NomePc & " "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            cn.Execute("UPDATE TempLgg" & NomePc & " set nrRes = NULL where idtransazione=" & N_riga)
            TblInput = "Select * FROM TempLgg" & NomePc & " where idtransazione=" & N_riga
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If

        ' NUMERO DI CONTO

        Dim IdConto As Double
        rrcd1.Fields("idconto").Value = PD_Conto
        ' The account id is read back from the record, and that value drives the project and group
        ' lookups on the next two lines.
        IdConto = rrcd1.Fields("idconto").Value
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(IdConto)
        rrcd1.Fields("IdGruppo").Value = Conto_Collegato(IdConto)
        rrcd1.Fields("importodepositi").Value = FormatNumber(ImportoDepositi.Text, 2, False)
        rrcd1.Fields("importoprelievi").Value = FormatNumber(ImportoPrelievi.Text, 2, False)
        rrcd1.Fields("eurodepositi").Value = FormatNumber(Eurodepositi.Text, 2, False)
        rrcd1.Fields("europrelievi").Value = FormatNumber(Europrelievi.Text, 2, False)
        If Check3.CheckState <> CheckState.Checked Then
            rrcd1.Fields("definito").Value = 0
        Else
            rrcd1.Fields("definito").Value = 1
        End If
        rrcd1.Fields("Spunta").Value = 0
        rrcd1.Fields("Correzione").Value = 0
        rrcd1.Fields("ReportLocked").Value = 0
        rrcd1.Fields("EtsLocked").Value = 0

        Dim s2 As String
        s2 = Description.Text
        ' The description is cut to its first 60 characters, so a 75-character text keeps
        ' characters 1 to 60.
        If Len(s2) > 60 Then s2 = Mid$(s2, 1, 60)
        rrcd1.Fields("Description").Value = s2
        rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
        If IsDBNull(NrPr.Text) = False Then rrcd1.Fields("NrPr").Value = NrPr.Text
        If IsDBNull(Quantita.Text) = False Then rrcd1.Fields("Quantita").Value = Quantita.Text
        rrcd1.Fields("DataReport").Value = Data_report.Text
        rrcd1.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd1.Fields("IdSedeAmm").Value = PD_SedeAmm
        rrcd1.Fields("IdProgettoAdmin").Value = 0
        rrcd1.Fields("idContatto").Value = PD_Contatto
        rrcd1.Fields("IdValuta").Value = PD_Val

        ' For currency id 1001 the local-currency amounts are replaced by the euro amounts, so
        ' both pairs hold the same figures.
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If

        ' From here until the Update, a failing assignment jumps to errore_handler. That handler
        ' shows the error, logs TblInput and resumes at the next assignment, so the remaining
        ' fields are still written.
        On Error GoTo errore_handler
        rrcd1.Fields("idsede").Value = Id_SedeGlobale
        rrcd1.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd1.Fields("dataTransazione").Value = Data.Text
        ' DataFattura is assigned again just below, from the invoice date box or, when that is
        ' empty, the report date.
        rrcd1.Fields("dataFattura").Value = Data.Text

        If IsNothing.IsNt(NrRes.Text) = False Then rrcd1.Fields("nrRes").Value = NrRes.Text
        If IsNothing.IsNt(DataFattura.Text) = False Then
            rrcd1.Fields("DataFattura").Value = DataFattura.Text
        Else
            rrcd1.Fields("DataFattura").Value = Data_report.Text
        End If
        If IsNothing.IsNt(NumeroFattura.Text) = False Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text

        If F_UsaBadge(IdConto) = True Then rrcd1.Fields("Badge").Value = N_Badge
        On Error Resume Next
        Err.Clear()
        ' A failed Update shows the error, logs the query, cancels the pending changes and closes
        ' the recordset, so no partial row stays open.
        rrcd1.Update()
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            SalvaInTxtComando(TblInput)
            Errore = True
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Exit Sub
        End If
        On Error Resume Next
        rrcd1.Close()


        ' These updates have no WHERE clause. Every row in the temporary table gets the current
        ' project and both sedi, not only the row just saved.
        cn.Execute("update TempLgg" & NomePc & " set idprogettorendiconto = " & PD_ProgR)
        cn.Execute("update TempLgg" & NomePc & " set IdSedeCompetenza = " & PD_SedeCom)
        cn.Execute("update TempLgg" & NomePc & " set idsedeamm = " & PD_SedeAmm)
        ' propriet?? della sede:
        ' --idsede
        ' --idsedecompetenza
        ' --idsedeamm

        N_riga = 0

        ' After a successful save the form is cleared and the balance recomputed. The account list
        ' is then reloaded in the Option12 layout, and any open Partitario form is closed.
        Azzera()

        Calcola_balance()
        Option12.Checked = True
        CaricaDcBitem()

        DCBItem.Text = ""

        If TreatForms.IsLd("Partitario") = True Then Partitario.Close()
        RidimensionaBasePD(DataGrid2)

        Exit Sub

errore_handler:
        MsgBox(Err.Description)
        SalvaInTxtComando(TblInput)
        Resume Next
    End Sub

    Private Sub CaricaDcBitem()
        ' With no project selected the list is left as it is. For that reason the fallback to
        ' 10000001 in the Option10 and Option11 branches is reached only when IsNothing.IsNt
        ' treats PD_ProgR as empty.
        If IsNothing.IsNt(PD_ProgR) Then Exit Sub
        ' The Option12 and default branches build the same query: accounts of project 10000001 or
        ' of the current project, labelled name then code.
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNothing.IsNt(PD_ProgR) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' The LIKE filters drop accounts whose ContoReport ends in a dot followed by one to
            ' four zeros. For example, 4.0 and 4.000 are dropped, while 4.01 and 4.10 are kept.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.00')"
            sql = sql & vbCrLf & " and not (contoreport like '%.000')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " idprogetto =  "
            If IsNothing.IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & PD_ProgR
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.00')"
            sql = sql & vbCrLf & " and not (contoreport like '%.000')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0000')"

            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " idprogetto =  "
            If IsNothing.IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & PD_ProgR
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.00')"
            sql = sql & vbCrLf & " and not (contoreport like '%.000')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0000')"

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNothing.IsNt(PD_ProgR) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
            End If

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.00')"
            sql = sql & vbCrLf & " and not (contoreport like '%.000')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0000')"

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If


        ' The combo shows NomeConto and keeps Idconto as its value. The current account's text is
        ' then rebuilt as name followed by code, which is the label format of every branch except
        ' Option10.
        CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        If IsNothing.IsNt(DataGrid2.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The grid's first visible row and current row are stored in PosStart1 and PosDgv1 before
        ' VisualizzaDivert runs. PosDgv1 is set to 0 first, so it stays 0 if reading CurrentRow
        ' fails and the error is skipped.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index

        Me.Cursor = Cursors.Default
        VisualizzaDivert()

        Me.Cursor = Cursors.Default
        DCBItem.Focus()
    End Sub

#End Region

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        If IsNothing.IsNt(Nrmov.Text) Then Exit Sub
        ' The movement number and global sede are handed to m_Ripartisci through shared variables.
        ' Errore is cleared first so that it can signal a failure back from that form.
        N_transizioneRipartita = Nrmov.Text
        Sede_PassaggioRipartita = Id_SedeGlobale
        Errore = False
        If IsNothing.IsNt(N_transizioneRipartita) Or IsNothing.IsNt(Sede_PassaggioRipartita) Then Exit Sub

        TreatForms.LoadForm("m_Ripartisci", True)

        ' This form hides only if Errore is still False once LoadForm returns. Errore is then
        ' reset so later code starts clean.
        If Errore = False Then Me.Hide()
        Errore = False
    End Sub

End Class
