' Handles the Command1 click that validates and saves one entry, then readies the form for the
' next one. The handler first checks the PD_SedeCom and PD_SedeAmm site values. It then checks the
' balance and date fields and calls ControllaDate. After that it either takes the grid branch or
' calls SalvaPD and resets the input fields. Both paths end by closing Partitario, emptying the
' per-computer templgg table and deleting Partitadoppia rows that have null dates or numbers.
' Focus then returns to Data.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
8000:
        ' If PD_SedeCom fails the IsNt check, the click stops here and nothing below runs.
        If IsNothing.IsNt(PD_SedeCom) Then MsgBox(S_MancaSede()) : DcProgetto.Focus() : Exit Sub

        If IsNothing.IsNt(PD_SedeAmm) Then
            ' PD_SedeAmm falls back to Id_SedeGlobale, and the combo shows that site's "città"
            ' from elencosedi. This click does not go on to the save.
            PD_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus()
        ElseIf IsNothing.IsNt(PD_SedeAmm) Then
            If UsaSedeAmm() Then ComboSedeAmm.Focus() Else ComboSede.Focus()
        Else
            ' Calcola_balance runs first so the checks below read freshly computed totals.
            Calcola_balance()
8030:
            If IsNothing.IsNt(Eurodare.Text) And IsNothing.IsNt(Euroavere.Text) And PD_Val = 1001 Then Exit Sub
            If Not IsNothing.IsNt(saldoeuro.Text) And Not IsNothing.IsNt(saldo.Text) Then

                MsgBox(S_WrongBalance())
                Exit Sub
            ElseIf Check3.CheckState = 1 Then
                ' When Check3 is ticked, the deposit and withdrawal amounts each need their euro
                ' counterpart filled in.
                If Not IsNothing.IsNt(ImportoDepositi.Text) And IsNothing.IsNt(Eurodepositi.Text) Then

                    MsgBox(S_WrongBalance())
                    Exit Sub
                End If
                If Not IsNothing.IsNt(ImportoPrelievi.Text) And IsNothing.IsNt(Europrelievi.Text) Then

                    MsgBox(S_WrongBalance())
                    Exit Sub
                End If
            End If

8200:
            ' ERR_Renamed shows the error and resumes at the next statement; a failed SalvaPD sets
            ' Errore, which stops the click before the entry fields are cleared.
            On Error GoTo ERR_Renamed
            ' Only a numeric saldoeuro gets past this point, and the later CDbl conversion depends
            ' on that.
            If IsNumeric(saldoeuro.Text) Then
            Else

                MsgBox(S_WrongBalance(), vbCritical)
                Data.Focus()
                Exit Sub
            End If
            If Not IsDate(Data.Text) Then
                Data.Focus()
                Exit Sub
            End If
            If Not IsDate(Data_report.Text) Then

                MsgBox(S_WrongDate(), vbCritical)
                Data_report.Focus()
                Exit Sub
            End If

            ' ControllaDate receives both dates together with PD_ProgR and Id_SedeGlobale. If it
            ' returns False, the save is refused.
            If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), PD_ProgR, Id_SedeGlobale) Then

                MsgBox(S_WrongDate(), vbCritical)
                Data.Focus()
                Return
            End If
8210:
            ' Resume Next lets the selection of row 0 fail without a message when the grid has no
            ' rows.
            On Error Resume Next
            DataGrid2.Rows(0).Selected = True
            If IsNothing.IsNt(DataGrid2.Rows.Count) Then
                On Error Resume Next
                PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
                ' PosDgv1 is reset before it is read, so a failed CurrentRow read leaves it at 0.
                ' This branch jumps past the zero-balance check and SalvaPD.
                PosDgv1 = 0
                PosDgv1 = DataGrid2.CurrentRow.Index
                Close_rrcd()
                GoTo 8240
            End If
8212:
            ' The save goes ahead only when the euro balance is exactly zero, so a balance of 0,01
            ' is refused.
            If CDbl(saldoeuro.Text) = 0 Then
            Else

                MsgBox(S_WrongBalance())
                Exit Sub
            End If
8213:
            If IsNothing.IsNt(Id_SedeGlobale) Then IdSedeGlobal()
8220:
            On Error GoTo ERR_Renamed
            ' For PD_ProgR above 10000001, the site is re-derived with Sede_progetto and overrides
            ' the earlier PD_SedeCom.
            If Not IsNothing.IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
                PD_SedeCom = Sede_progetto(PD_ProgR)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            End If
            ' Errore is cleared first, so it can only be left True by this SalvaPD call.
            Errore = False
            SalvaPD()
            If Errore Then Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
8224:
            Cursor = System.Windows.Forms.Cursors.Default
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
            Description.Text = ""
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
            DcProgetto.Enabled = False
8226:
            Close_rrcd()
            On Error GoTo ERR_Renamed
            ' The connection is reopened on ConnServer with Nome_Db appended as the database.
            cn.Close()
            cn.Open(ConnServer & "Database=" & Nome_Db)
8230:
            Prepara_inserimento()
            Euroavere.Text = "0,00"
            Eurodare.Text = "0,00"
            Dare.Text = "0,00"
            avere.Text = "0,00"
            saldo.Text = "0,00"
            saldoeuro.Text = "0,00"
            Ref_Nr.Text = ""
            NrPr.Text = ""
            NumeroFattura.Text = ""
            DataFattura.Text = ""
8235:
            CmdClean5.Visible = True
            CmdClean5.Focus()
8240:
            Cursor = System.Windows.Forms.Cursors.Default
            Id_Fornitore = 0
            Dim nomeform As String
            nomeform = "Partitario"
            If IsLd(nomeform) Then Partitario.Close()
8250:
            ' NomePc is appended directly to the table name. For example, "PC1" gives
            ' "templggPC1", and every row of that table is deleted.
            sql = "delete " & " FROM " & "templgg" & NomePc
            cn.Execute(sql)
8260:
            RidimensionaBasePD(DataGrid2)
8510:
            ' This removes rows with a null date or number across the whole table, not only rows
            ' from this entry.
            sql = "Delete FROM Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
            cn.Execute(sql)
8520:
            Refresh()
            Data.Focus()

8530:
            Exit Sub
ERR_Renamed:
            MsgBox(Err.Description, vbCritical)
            Resume Next
8600:
            Resume 8240
        End If
    End Sub
End Class
