' Drives data entry for a double-entry record with currency amounts: key and selection handlers
' move focus through the site combos, and a confirm handler validates balances and dates before
' saving. The administrative site, kept in C_SedeAmm, falls back to Id_SedeGlobale when IsNt holds
' for it, and a pick is also written to this machine's temporary table named TempLgg plus NomePc.
' Command1_Click calls Calcola_balance, ControllaDate and SalvaPD in that order, then resets the
' form through Prepara_inserimento. It ends by clearing the temporary rows and deleting
' Partitadoppia rows with no date, report date or number.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop.Access
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts on Enter or Tab: fills the administrative site with the default when IsNt holds for it,
    ''' then moves focus to that combo or to DCBItem, depending on UsaSedeAmm.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Character codes 13 and 9 are Enter and Tab; setting Handled stops the key from reaching
        ' the combo.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = Id_SedeGlobale
            End If
            ' Focus only moves on once IsNt no longer holds for the competence site.
            If Not IsNt(C_SedeCompetenza) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCBItem.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the committed site id and copies it into this machine's temporary table.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        ' Returns early when nothing is selected, so CDbl never receives Nothing.
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        ' A failing update is ignored, so focus still moves to DCBItem.
        On Error Resume Next
        cn.Execute("update TempLgg" & NomePc & " set idsedeamm = " & C_SedeAmm)
        If Not IsNt(C_SedeAmm) Then
            DCBItem.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Entering the combo without a project sends focus back to DcProgetto, so a project must be
    ''' chosen first.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ' Selects the whole text so that typing replaces it.
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(C_SedeAmm) Then
                DCBItem.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates the entry and saves it through SalvaPD, then resets the form for the next entry;
    ''' an error jumps to the 32432 handler.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim Salvato As Boolean
        ' A missing competence site sets Errore and stops before any saving.
        If IsNt(C_SedeCompetenza) Then
            MsgBox(S_MancaSede)
            Errore = True
            Exit Sub
        End If

        If IsNt(C_SedeAmm) Then
            MsgBox(S_MancaSede)
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            End If
            Exit Sub
        ElseIf IsNt(C_SedeAmm) Then
            MsgBox(S_MancaSede)
            Errore = True
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        Else
            Calcola_balance()
            ' Exits without a message when IsNt holds for both euro totals and C_Valuta is 1001.
            If IsNt(Eurodare.Text) And IsNt(Euroavere.Text) And C_Valuta = 1001 Then Exit Sub
            If Not IsNt(saldoeuro.Text) And Not IsNt(saldo.Text) Then
                MsgBox(S_WrongBalance())
                Exit Sub
            Else
                ' With Check3 ticked, a deposit or withdrawal amount whose euro field is empty
                ' blocks the save.
                If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If Not IsNt(ImportoDepositi.Text) And IsNt(Eurodepositi.Text) Then
                        MsgBox(S_WrongBalance())
                        Exit Sub
                    ElseIf Not IsNt(ImportoPrelievi.Text) And IsNt(Europrelievi.Text) Then
                        MsgBox(S_WrongBalance())
                        Exit Sub
                    End If
                End If
                ' From here errors go to the 32432 handler instead of being skipped.
                On Error GoTo 32432
                If IsNumeric(saldoeuro.Text) Then
                Else
                    MsgBox(S_WrongBalance, MsgBoxStyle.Critical) : Data.Focus() : Exit Sub
                End If


                If Not IsDate(Data.Text) Then Data.Focus() : Exit Sub

                If Not IsDate(Data_report.Text) Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Data_report.Focus() : Exit Sub

                ' ControllaDate must accept the transaction date and report date for the current
                ' project and global site, or the save stops.
                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then

                Else
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Data.Focus() : Exit Sub
                End If
                ' Errors are ignored here, so selecting row 0 in an empty grid does not abort.
                On Error Resume Next
                DataGrid2.Rows(0).Selected = True
                ' When IsNt holds for the grid's row count, the scroll position and current row
                ' are recorded and Close_rrcd runs, with no save.
                If IsNt(DataGrid2.Rows.Count) Then
                    On Error Resume Next
                    PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
                    PosDgv1 = 0
                    ' PosDgv1 was set to 0 first, so it stays 0 if there is no current row and
                    ' this line fails.
                    PosDgv1 = DataGrid2.CurrentRow.Index
                    Close_rrcd()
                Else
                    ' With Option Strict Off the text is converted to a number, and any non-zero
                    ' euro balance blocks the save.
                    If saldoeuro.Text = 0 Then
                    Else
                        MsgBox(S_WrongBalance())
                        Exit Sub
                    End If
                    On Error GoTo 32432

                    ' For project ids above 10000001 the competence site comes from Sede_progetto,
                    ' and the combo text is reloaded from PD_SedeCom.
                    If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                        C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                    End If
                    ' Errore is cleared before SalvaPD so that only a failure inside SalvaPD stops
                    ' the reset below.
                    Errore = False
                    SalvaPD()
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    If Errore Then Exit Sub
                    Salvato = True
                    Description.Text = "Seleziona"
                    ' After a save the project picker is recoloured and disabled, keeping the same
                    ' project for later entries.
                    DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    DcProgetto.Enabled = False
                    Close_rrcd()
                    On Error GoTo 32432
                    ' Closes and reopens the connection to Nome_Db through ConnServer.
                    cn.Close()
                    cn.Open(ConnServer & "Database=" & Nome_Db)

                    ' Prepara_inserimento readies a new entry, then the amounts are zeroed and the
                    ' reference fields cleared.
                    Call Prepara_inserimento()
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
                    Command5.Visible = True
                    Command5.Focus()
                End If

Pulizia:
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If

        End If

        ' Cleanup shared by the no-rows path and the saved path.
        Id_Fornitore = 0
        If IsLd("Partitario") Then Partitario.Close()
        ' Empties this machine's temporary table.
        sql = "delete  from templgg" & NomePc
        cn.Execute(sql)
        Ridimensiona()

        ' Deletes, across the whole table, Partitadoppia rows lacking a transaction date, report
        ' date or transaction number.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql)
        Exit Sub
32432:
        ' Shows the runtime error text and restores the normal cursor.
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Once SalvaPD has stored the entry, the reset and the clearing of the temp rows still run,
        ' so the same lines cannot be saved twice.
        If Salvato Then Resume Next
        Exit Sub
        Resume Pulizia

    End Sub

End Class
