' Edits the accounts of the current project: the load fills two combo boxes, one of budget titles
' from ContiTitoli and one of account groups from gruppicoge, both filtered by
' VariabiliComuni.Id_Progetto. The user picks a title, then a number, then a group, and committing
' the group checks the fields and calls Salvataggio. The five level code/description pairs
' (T1..T5, Dt1..Dt5) are joined into Category and Titolo, and C_Riga links them to a ContiTitoli
' row. Several methods share the rrcd0/rrcd1 recordsets, VariabiliComuni.sql and the Errore flag.
' AggiornaBLines copies the per-machine tempConti table onward through AggiornaNew and then
' removes unused or duplicate ContiTitoli rows.
Imports ADODB
Partial Friend Class Dettaglio_conti
	Inherits System.Windows.Forms.Form

	Private Sub Dettaglio_conti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing query or lookup during load is skipped without a message, so
        ' a combo box can stay empty while the form still opens.
        On Error Resume Next
        TraduciFormDettaglio_conti()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        C_Sede = Identificasede.Id_SedeGlobale

        ' The seat from Sede_progetto is what C_Sede keeps; IdSedeProgetto below still takes the
        ' global seat.
        C_Sede = Sede_progetto(VariabiliComuni.Id_Progetto)
        VariabiliComuni.Id_linea_finanziatore = F_IdFinanziatore(VariabiliComuni.Id_Progetto)

        If VariabiliComuni.Id_Progetto = 10000001 Then
        End If

        IdSedeProgetto = Identificasede.Id_SedeGlobale

        ' The list shows "BudgetItem Titolo" and returns IDTitolo as its value. The project id is
        ' joined into the SQL as a bare number.
        CaricaValoriControlli.CaricaCB(DCTipoConto, "SELECT  IDTitolo, BudgetItem + ' ' + Titolo as tipoconto From ContiTitoli Where idprogetto = " & VariabiliComuni.Id_Progetto & " ORDER BY  BudgetItem + ' ' + Titolo", "TipoConto", "IdTitolo")

        ' Groups whose number1 is 0 are always left out; the project rules below only add further
        ' filters to this base.
        VariabiliComuni.sql = "SELECT IDGruppo, BudgetItem + ' ' + Dettagli as NomeConto From "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " gruppicoge "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " not number1 =0 "


        ' Projects above 10000001 only see groups with idmacro 4. When V_vellalor is set and the
        ' project's area is 1, the list narrows further to budget items starting with L01.
        If VariabiliComuni.Id_Progetto > 10000001 Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idmacro = 4 "
            If V_vellalor = True And F_IdAreaProgetto(VariabiliComuni.Id_Progetto) = 1 Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and budgetitem like 'L01%' "
            End If
        End If

        ' The sort uses the same expression as the displayed text, so the list appears in
        ' alphabetical order.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by  BudgetItem + ' ' + Dettagli"

        CaricaValoriControlli.CaricaCB(DCConti, VariabiliComuni.sql, "NomeConto", "idGruppo")


        Command2.Enabled = True

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Id_temp_conti starts at 0 and is set back to 0 after each successful save in the DCConti
        ' handlers.
        Id_temp_conti = 0

    End Sub

    Private Sub Dettaglio_conti_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Both resize routines run on Shown, after Load has filled the controls.
        Ridimensiona()
        RidimensionaTitoli()
    End Sub

    ''' <summary>
    ''' Fills every level field, BudgetItem and Titolo from the ContiTitoli row whose IDTitolo is
    ''' C_Riga, with one CaricaValore lookup per field. An empty C_Riga is replaced by 0 before the
    ''' lookups.
    ''' </summary>
    Private Sub VisualizzaLivello()
        If IsNt(C_Riga) Then C_Riga = 0
        T1.Text = CaricaValore("ContiTitoli", "t1", "IDTitolo", C_Riga)
        T2.Text = CaricaValore("ContiTitoli", "t2", "IDTitolo", C_Riga)
        T3.Text = CaricaValore("ContiTitoli", "t3", "IDTitolo", C_Riga)
        T4.Text = CaricaValore("ContiTitoli", "t4", "IDTitolo", C_Riga)
        T5.Text = CaricaValore("ContiTitoli", "t5", "IDTitolo", C_Riga)
        Dt1.Text = CaricaValore("ContiTitoli", "dt1", "IDTitolo", C_Riga)
        Dt2.Text = CaricaValore("ContiTitoli", "dt2", "IDTitolo", C_Riga)
        Dt3.Text = CaricaValore("ContiTitoli", "dt3", "IDTitolo", C_Riga)
        Dt4.Text = CaricaValore("ContiTitoli", "dt4", "IDTitolo", C_Riga)
        Dt5.Text = CaricaValore("ContiTitoli", "dt5", "IDTitolo", C_Riga)
        Category.Text = CaricaValore("ContiTitoli", "BudgetItem", "IDTitolo", C_Riga)
        Titolo.Text = CaricaValore("ContiTitoli", "Titolo", "IDTitolo", C_Riga)
    End Sub

    ''' <summary>
    ''' Title takes the description of the last filled level, because each later check overwrites
    ''' it. Category joins the codes with dots up to the last filled level. Example: T1 "A", T2 "3",
    ''' empty T3 and T4 "2" give Category "A.3..2" and Title Dt4. An empty T1 leaves both unchanged.
    ''' </summary>
    Private Sub ComponiTitolo()
        If IsNt(T1.Text) Then Exit Sub

        If Not IsNt(T1.Text) Then Titolo.Text = Dt1.Text
        If Not IsNt(T2.Text) Then Titolo.Text = Dt2.Text
        If Not IsNt(T3.Text) Then Titolo.Text = Dt3.Text

        If Not IsNt(T4.Text) Then Titolo.Text = Dt4.Text

        If Not IsNt(T5.Text) Then Titolo.Text = Dt5.Text

        Category.Text = T1.Text
        If Not IsNt(T2.Text) Then Category.Text = T1.Text & "." & T2.Text
        If Not IsNt(T3.Text) Then Category.Text = T1.Text & "." & T2.Text & "." & T3.Text
        If Not IsNt(T4.Text) Then Category.Text = T1.Text & "." & T2.Text & "." & T3.Text & "." & T4.Text
        If Not IsNt(T5.Text) Then Category.Text = T1.Text & "." & T2.Text & "." & T3.Text & "." & T4.Text & "." & T5.Text


    End Sub

    ''' <summary>
    ''' Rebuilds Category, then looks it up as a BudgetItem of the current project. C_Riga gets the
    ''' IDTitolo of the first match, or 0 when nothing matches or T1 is empty.
    ''' </summary>
    Private Sub TrovaLivello()
        If IsNt(T1.Text) Then
            C_Riga = 0
            Exit Sub
        End If

        ComponiTitolo()

        VariabiliComuni.sql = "Select * from contiTitoli "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogetto =" & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and"
        ' Single quotes are doubled so that a code containing an apostrophe stays inside the SQL
        ' string literal.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " BudgetItem = '" & Replace(Category.Text, "'", "''") & "'"


        ' rrcd0 is shared, and an ADO recordset that is already open cannot be opened again, so
        ' the Close below must run before any other method reuses it.
        rrcd0.Open(VariabiliComuni.sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            ' Once set, Resume Next stays active to the end of the procedure, so an error in the
            ' Close call is ignored as well.
            On Error Resume Next
            C_Riga = rrcd0.Fields("idTitolo").Value
        Else
            C_Riga = 0
        End If

        rrcd0.Close()

    End Sub

    ''' <summary>
    ''' Does any work only when IsNt(C_Riga) holds and T1 is filled. It finds the row for the
    ''' composed Category and completes the empty levels from it, then recomposes the title.
    ''' </summary>
    Private Sub VisualizzaLivelli()

        ComponiTitolo()

        If Not IsNt(C_Riga) Then
            Exit Sub
        End If
        If IsNt(T1.Text) Then
            C_Riga = 0
            Exit Sub
        End If

        VariabiliComuni.sql = "Select * from contiTitoli "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogetto =" & VariabiliComuni.Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " BudgetItem = '" & Replace(Category.Text, "'", "''") & "'"

        rrcd0.Open(VariabiliComuni.sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            On Error Resume Next

            ' Dt1 is always replaced from the row, while the other fields are filled only when
            ' they are empty, so any deeper values the user typed are kept.
            Dt1.Text = rrcd0.Fields("dt1").Value
            If IsNt(Dt5.Text) Then Dt5.Text = rrcd0.Fields("dt5").Value
            If IsNt(Dt4.Text) Then Dt4.Text = rrcd0.Fields("dt4").Value
            If IsNt(Dt3.Text) Then Dt3.Text = rrcd0.Fields("dt3").Value
            If IsNt(Dt2.Text) Then Dt2.Text = rrcd0.Fields("dt2").Value
            If IsNt(T5.Text) Then T5.Text = rrcd0.Fields("T5").Value
            If IsNt(T4.Text) Then T4.Text = rrcd0.Fields("T4").Value
            If IsNt(T3.Text) Then T3.Text = rrcd0.Fields("T3").Value
            If IsNt(T2.Text) Then T2.Text = rrcd0.Fields("t2").Value
            If IsNt(T1.Text) Then T1.Text = rrcd0.Fields("t1").Value

            ComponiTitolo()
        End If

        rrcd0.Close()

    End Sub

    ''' <summary>
    ''' Returns True when the selected grid row has no idconto or no partitadoppia row uses that
    ''' account. It returns False as soon as one such row exists.
    ''' </summary>
    Private Function Controlla_relazioni() As Boolean
        Dim rx As Recordset
        Controlla_relazioni = True

        If IsNt(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value) Then
            Exit Function
        End If
        rx = New ADODB.Recordset
        Controlla_relazioni = True
        rx.Open("Select * from partitadoppia where idconto=" & DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idconto").Value, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rx.EOF Then
            rx.Close()
            Controlla_relazioni = False
        Else
            rx.Close()
            Controlla_relazioni = True
        End If

    End Function

    ''' <summary>
    ''' Stores the chosen IDTitolo in C_livello, which the KeyPress handler also reads. It then
    ''' shows the title's BudgetItem in Category1 and passes control to Number, calling Number_Enter
    ''' directly before giving it focus.
    ''' </summary>
    Private Sub DCTipoConto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCTipoConto.SelectionChangeCommitted
        If DCTipoConto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_livello = DCTipoConto.SelectedValue
        DCTipoConto.Text = DCTipoConto.GetItemText(DCTipoConto.SelectedItem)

        If IsNt(C_livello) Then Exit Sub

        Category1.Text = CaricaValore("ContiTitoli", "BudgetItem", "IDTitolo", C_livello)
        Number.Enabled = True
        Number_Enter(Number, New System.EventArgs())
        Number.Focus()


    End Sub

    Private Sub DcTipoConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCTipoConto.Enter
        With DCTipoConto
            .Select(0, Len(DCTipoConto.Text))
        End With
    End Sub

    Private Sub DCTipoConto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCTipoConto.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) repeats the commit steps using the C_livello already stored,
        ' without reading SelectedValue again. Handled stops the key's default action.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNt(C_livello) Then Exit Sub

            Category1.Text = CaricaValore("ContiTitoli", "BudgetItem", "IDTitolo", C_livello)
            Number.Enabled = True
            Number_Enter(Number, New System.EventArgs())
            Number.Focus()

        End If
    End Sub

    Private Sub DCConti_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCConti.SelectionChangeCommitted

        If DCConti.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' From here on, errors in the checks or in Salvataggio are skipped without a message.
        On Error Resume Next
        C_gruppocoge = DCConti.SelectedValue
        DCConti.Text = DCConti.GetItemText(DCConti.SelectedItem)


        ' Each required field, when empty, shows the same S_NonCompleto message, sets Errore and
        ' stops before any save.
        If IsNt(NumeroConto) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(Nomeconto.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(Contoreport.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(VariabiliComuni.Id_Progetto) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(Category1.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(Number.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNt(Nomeconto.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If

        ' Errore is cleared just before Salvataggio, so the check below reflects only the outcome
        ' of the save.
        Errore = False
        Salvataggio()


        If Not Errore Then

            ' When the group has changed for a known account, the previous group is written to
            ' idgruppocogeold in this machine's tempConti table, which is named with the NomePc
            ' suffix.
            If C_gruppocoge_old <> C_gruppocoge And Not IsNt(C_Conto) Then

                EseguiSqlComm("update tempConti" & NomePc & " set idgruppocogeold = " & C_gruppocoge_old & " where idconto=" & C_Conto)

            End If
            Azzera()
            Id_temp_conti = 0
            DCTipoConto.Focus()
        End If

    End Sub

    Private Sub DCConti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCConti.Enter
        ' An empty group id becomes 0 before the lookup. All the text is then selected so that
        ' typing replaces it.
        If IsNt(C_gruppocoge) Then C_gruppocoge = 0
        DCConti.Text = CaricaValore("gruppicoge", "budgetitem + ' ' + dettagli", "idgruppo", C_gruppocoge)
        With DCConti
            .Select(0, Len(DCConti.Text))
        End With
    End Sub

    Private Sub DCConti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCConti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter saves without the field checks done on commit. A successful save resets the form
        ' but does not write idgruppocogeold or move focus back to DCTipoConto.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Errore = False
            Salvataggio()

            If Not Errore Then

                Id_temp_conti = 0
                Azzera()
            End If
        End If
    End Sub

    Private Sub AggiornaBLines()

        ' An error in any step below stops the update, so a failed update or delete does not let
        ' the later ones run.
        On Error GoTo ErroreAggiornaBLines


        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        VariabiliComuni.sql = "select *  from tempConti" & NomePc

        ' Finds temp accounts with no group (0 or null), ignoring report codes ending in ".0".
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE (idgruppocoge = 0 or idgruppocoge is null) and not contoreport like '%.0'"

        rrcd1.Open(VariabiliComuni.sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' When such rows exist and the import form is loaded, its Command2 is disabled and the
        ' update stops. If that form is not loaded, only the message is shown and the update goes
        ' on.
        If Not rrcd1.EOF Then
            MsgBox(S_MancaPdC)
            If IsLd("importabudgetdaxls") Then
                ImportaBudgetDaXls.Command2.Enabled = False
                rrcd1.Close()
                Exit Sub
            End If

        End If
        rrcd1.Close()

        ProgressBar1.Visible = True

        ' For projects above 10000001, idmastro is set to 4 in the temp table before AggiornaNew
        ' and in conti after it.
        If VariabiliComuni.Id_Progetto > 10000001 Then
            TblInput = "UPDATE tempConti" & NomePc & "  SET idmastro = 4"
            TblInput = TblInput & " WHERE idprogetto > 10000001"
            EseguiSqlComm(TblInput)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AggiornaNew()


        If VariabiliComuni.Id_Progetto > 10000001 Then
            TblInput = "UPDATE conti SET idmastro = 4"
            TblInput = TblInput & " WHERE idprogetto > 10000001"
            EseguiSqlComm(TblInput)
        Else
        End If


        ' For project 10000001, deletes every title that no account of that project uses.
        VariabiliComuni.sql = " DELETE FROM Contititoli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE NOT EXISTS (SELECT  IdTitolo from conti CT where IdTitolo = contiTitoli.IdTitolo and IdProgetto = 10000001)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND IdProgetto = 10000001"

        cn.Execute(VariabiliComuni.sql)


        ' Among unused titles whose IdTitolo appears in more than one row, deletes the row with
        ' the highest Id within the same IdTitolo and project. Example: unused rows Id 20 and Id
        ' 35 for IdTitolo 7 lose Id 35.
        VariabiliComuni.sql = " DELETE FROM Contititoli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND Id = (SELECT Max(ID) from ContiTitoli TC where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"

        cn.Execute(VariabiliComuni.sql)

        ' Then deletes every unused title whose IdTitolo still appears in more than one row. In
        ' the example, Id 20 is now the only row for IdTitolo 7, so it stays.
        VariabiliComuni.sql = " DELETE FROM Contititoli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE (SELECT Count(IdTitolo) from contiTitoli CT where IdTitolo = contiTitoli.IdTitolo) > 1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " AND Not Exists (SELECT IdTitolo from Conti where idTitolo=contititoli.IdTitolo and IdProgetto=contiTitoli.IdProgetto)"

        cn.Execute(VariabiliComuni.sql)


        Close_rrcd()

        Aggiorna_idAreaBilaOng()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Command2 on the import form is enabled again only when the update reaches this point
        ' without an error.
        If IsLd("importabudgetdaxls") Then
            ImportaBudgetDaXls.Command2.Enabled = True


        Else
            Exit Sub


            MsgBox(Err.Description)

            Resume Next

        End If

        Exit Sub

ErroreAggiornaBLines:
        ' rrcd1 can still be open if the error came from its query, so it is closed here before
        ' the cursor is restored and the error text is shown.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)

    End Sub

End Class
