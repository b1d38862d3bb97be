' Lets the user pick an account in CBRiscP and, depending on that account, a contact in
' DataCombo2, then recreates a per-machine work table and calls CaricaChiusureRR and
' RidimensionaRR. In both combos F9 runs a query filtered by the typed text and F8 a broader one,
' after which the shown text is restored from the stored id. The chosen ids live in shared state,
' C_ContoRiscP and C_contattoRR, and DataCombo2 reads the account id on entry to build its list,
' so the account should be set first. Enter and SelectionChangeCommitted route focus to DataCombo2
' when the account uses a badge or a contact, otherwise to a description field.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


  Private Sub CBRiscP_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CBRiscP.KeyUp
    ' Delete clears both the stored account id and the shown text, so later Enter or selection
    ' handlers see no account.
    If e.KeyCode = Keys.Delete Then
        C_ContoRiscP = 0
        CBRiscP.text = ""
        On Error Resume Next
    End If
    If e.KeyCode = Keys.F9 And e.Shift = 0 Then

      ' F9 keeps project 10000001 accounts whose name or report code contains the typed text;
      ' since AND binds tighter than OR, an idmastro 2 account in group C.IV is kept, while an
      ' idmastro 3 account in C.IV is dropped.
      sql = "Select idconto, ContoReport + ' ' + NomeConto as NomeConto from conti"
        sql = sql & vbCrLf & " where (idprogetto = 10000001) "
        ' The typed text goes through Controlla_Likestringa and then sits between % wildcards, so
        ' it matches anywhere in the name or code.
        sql = sql & vbCrLf & " AND (NomeConto like '%" & Controlla_Likestringa(CBRiscP.Text) & "%' "
        sql = sql & vbCrLf & "       OR ContoReport like '%" & Controlla_Likestringa(CBRiscP.Text) & "%')"
        sql = sql & vbCrLf & " and (( idmastro = 2 )"
        sql = sql & vbCrLf & "   OR (idmastro = 3) and NOT (IdGruppi like 'C.IV%'))"
        sql = sql & vbCrLf & " and NOT ("
        ' The excluded account ids come from the F_Conto functions and Id_ContoIntroiti and are
        ' concatenated straight into the query as numbers.
        sql = sql & vbCrLf & "      IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & "       OR IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & "       ) "
        ' Accounts tied to tipoanagrafica types 7, 2, 3 or 4 are left out.
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica "
        sql = sql & vbCrLf & "                  where idconto = Conti.idconto"
        sql = sql & vbCrLf & "                  AND (IdTipoAnagrafica =7"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica =2"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica =3"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica =4"
        sql = sql & vbCrLf & "                  ))"
        sql = sql & vbCrLf & " ORDER BY NomeConto"
        CaricaCB3(CBRiscP, sql, "Nomeconto", "idconto")
        On Error Resume Next
        ' The list was just replaced, so the shown text is set back from C_ContoRiscP through
        ' CaricaValore on Conti.
        CBRiscP.Text = CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)
    End If
    If e.KeyCode = Keys.F8 And e.Shift = 0 Then
      ' F8 ignores the typed text and has no idmastro 2 or 3 limit, so an idmastro 5 account
      ' passes F8 but never F9; it also excludes types 9 to 19.
      sql = "Select idconto, ContoReport + ' ' + NomeConto as NomeConto from conti"
        sql = sql & vbCrLf & " where (idprogetto = 10000001) "
        sql = sql & vbCrLf & " and NOT ((IdGruppi like 'C.IV%') and (  idmastro = 3 ))"
        sql = sql & vbCrLf & " and  NOT ("
        sql = sql & vbCrLf & "      IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & "      OR IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & "       OR IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & "       OR IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & "      ) "
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica "
        sql = sql & vbCrLf & "                  where idconto = Conti.idconto"
        sql = sql & vbCrLf & "                  AND (IdTipoAnagrafica = 7"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 2"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 3"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica = 4"
        sql = sql & vbCrLf & "                  OR IdTipoAnagrafica between 9 and 19"
        sql = sql & vbCrLf & "                  ))"
        sql = sql & vbCrLf & " ORDER BY NomeConto"

        CaricaCB3(CBRiscP, sql, "Nomeconto", "idconto")
        On Error Resume Next
        CBRiscP.Text = CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)
    End If
  End Sub

  Private Sub CBRiscP_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBRiscP.SelectionChangeCommitted
    ' Without a chosen item the stored account id is left as it was.
    If CBRiscP.SelectedValue Is Nothing Then Exit Sub
    C_ContoRiscP = CBRiscP.SelectedValue
    CBRiscP.Text = CBRiscP.GetItemText(CBRiscP.SelectedItem)
    ' The list shows ContoReport plus NomeConto, but this lookup shows NomeConto alone, so the
    ' text changes right after the choice.
    If IsNt(C_ContoRiscP) = False Then
      CBRiscP.Text = CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)
    End If
    If IsNt(C_ContoRiscP) Then Exit Sub


    If IsNt(C_ContoRiscP) = False Then
      ' Badge accounts open DataCombo2 enabled, visible, with a white background and focused.
      If F_UsaBadge(C_ContoRiscP) Then
        DataCombo2.Enabled = True
        DataCombo2.Visible = True
        DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)
        DataCombo2.Focus()
        DataCombo2.Focus()
      Else

        ' With neither badge nor contact the contact id is reset to 0, the placeholder Seleziona
        ' is shown and focus skips the contact combo.
        If F_UsaContatto(C_ContoRiscP) = False Then
          C_contattoRR = 0

          DataCombo2.Text = "Seleziona"
          DescrizioneCF.Focus()
        Else
          DataCombo2.Enabled = True
          DataCombo2.Focus()
        End If
      End If
    Else
      DescrizioneCF.Focus()
    End If
  End Sub
  Private Sub CBRiscP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CBRiscP.Enter
    With CBRiscP
      ' The whole text is selected on entry so that typing replaces it.
      .Select(0, Len(CBRiscP.Text))
    End With
  End Sub
  Private Sub CBRiscP_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CBRiscP.KeyPress
    ' 13 is the carriage return sent by the Enter key.
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then
      ' Marking the key handled stops the combo from processing Enter itself.
      e.Handled = True
      ' Same routing as SelectionChangeCommitted, but it also refreshes N_Badge after clearing the
      ' contact, and with no account it focuses DescrRisc rather than DescrizioneCF.
      If IsNt(C_ContoRiscP) = False Then
        CBRiscP.Text = CaricaValore("Conti", "NomeConto", "idConto", C_ContoRiscP)
      End If

      If IsNt(C_ContoRiscP) = False Then
        If F_UsaBadge(C_ContoRiscP) Then

          DataCombo2.Enabled = True
          DataCombo2.Visible = True
          DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)

          DataCombo2.Focus()

          DataCombo2.Focus()
        Else

          If F_UsaContatto(C_ContoRiscP) = False Then
            C_contattoRR = 0

            N_Badge = F_Badge(C_contattoRR)
            DataCombo2.Text = "Seleziona"
            DescrizioneCF.Focus()
          Else
            DataCombo2.Enabled = True
            DataCombo2.Focus()
          End If

        End If

      Else
        DescrRisc.Focus()
      End If
    End If
  End Sub
  Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
    On Error Resume Next
    ' F9 matches the typed text against company name, badge, or both joined by a space.
    If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
      sql = "SELECT  "
      sql = sql & vbCrLf & " IdContatto, "
      sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
      sql = sql & vbCrLf & " From contatti "
      sql = sql & vbCrLf & " where "

      sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "

      sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "

      sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "

      sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
      CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
      ' Clearing first means that if the lookup raises, the resumed handler leaves the text empty.
      DataCombo2.Text = ""
      On Error Resume Next
      DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_contattoRR)
    End If
    If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
      'Cerco tutto senza filtro
      sql = "SELECT  "
      ' F8 lists every contact with no filter.
      sql = sql & vbCrLf & " IdContatto, "
      sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
      sql = sql & vbCrLf & " From contatti "
      sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

      CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
      DataCombo2.Text = ""
      On Error Resume Next
      DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_contattoRR)
    End If
    ' F3 sets Ripeti, zeroes Id_Fornitore, opens the anagrafica form through TreatForms and hides
    ' this one.
    If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then
      Ripeti = True
      Id_Fornitore = 0
      TreatForms.LoadForm("anagrafica", True)
      Me.Hide()
      Exit Sub
    End If

  End Sub
  Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
    If DataCombo2.SelectedValue Is Nothing Then
    Else

      On Error Resume Next
      ' The chosen contact id drives N_Badge through F_Badge before focus moves on.
      C_contattoRR = DataCombo2.SelectedValue
      DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
      N_Badge = F_Badge(C_contattoRR)
      DescrRisc.Focus()

    End If
  End Sub
  Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
    With DataCombo2

      On Error Resume Next
      ' On entry the stored contact is shown; for badge accounts the handler stops here, keeping
      ' whatever list F8 or F9 loaded.
      .Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_contattoRR)
      If F_UsaBadge(C_ContoRiscP) Then
        DataCombo2.Select(0, Len(DataCombo2.Text))
        Exit Sub
      End If
      If IsNt(C_ContoRiscP) = False Then
        ' The account and its linked account are placed in the passaggio variables before F_IdTipo
        ' supplies the filter clause.
        Variabile_passaggio = C_ContoRiscP
        Variabile_passaggio1 = Conto_Collegato(C_ContoRiscP)
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
        sql = sql & F_IdTipo(C_ContoRiscP)

        sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
        On Error Resume Next
        CaricaCB2(DataCombo2, sql, "nomesocietà", "idcontatto")
        DataCombo2.Text = ""
        If IsNt(C_contattoRR) = False Then
          ' The lookup column is the same concatenated expression the list displays, unlike the
          ' plain nomesocietà used on entry.
          DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_contattoRR)
        End If
      Else
      End If
      With DataCombo2
        .Select(0, Len(DataCombo2.Text))
      End With

    End With
  End Sub
  Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
    Dim KeyAscii As Short = Asc(e.KeyChar)
    If KeyAscii = 13 Then
      e.Handled = True
      On Error Resume Next
      ' With no account the contact is forced to 0 before the badge is computed.
      If IsNt(C_ContoRiscP) Then C_contattoRR = 0
      N_Badge = F_Badge(C_contattoRR)

      DescrRisc.Focus()

    End If
  End Sub

  Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
    ' When V_vellalor is set, a project or a site must be chosen. If both are empty, focus goes to
    ' the project list and nothing is rebuilt.
    If V_vellalor Then
      If IsNt(C_Progetto) And IsNt(C_Sede) Then
        DcProgettoL.Focus()
        Exit Sub
      End If
    End If


    ' Only an empty transaction date stops the handler; the checks after it just move focus and
    ' execution continues.
    If IsNt(DataTransazione.Text) Then Exit Sub
    ' VB compares left to right, so this reads (date > LaDataDef()) = False: focus moves when the
    ' date is on or before LaDataDef.
    If CDate(DataTransazione.Text) > LaDataDef() = False Then
      DataTransazione.Focus()
    End If
    If IsNt(DataTransazione.Text) Then
      DataTransazione.Focus()
    End If
    If IsNt(DataInizio.Text) Then
      DataInizio.Focus()
    End If
    If IsNt(DataFine.Text) Then
      DataFine.Focus()
    End If
    On Error Resume Next
    ' The shared counters iii, Inizio and Fine are reset before the rebuild.
    iii = 0
    Inizio = 0
    Fine = 0

    Me.Cursor = Cursors.Hand
    On Error Resume Next
    ' NomePc is appended so each machine gets its own table; NomePc PC1 gives ChiusuraRateiPC1.
    NomeTabellaRR = "ChiusuraRatei" & NomePc
    ' Errors are ignored here, so the drop can fail harmlessly when the table does not exist yet.
    cn.Execute("drop table [" & NomeTabellaRR & "]")
    ' From here on errors jump to Errore.
    On Error GoTo Errore
    sql = "CREATE TABLE [" & NomeTabellaRR & "] ("
    ' The identity column numbers rows from 1 in insertion order.
    sql = sql & vbCrLf & "  IDTransazione int IDENTITY (1,1) NOT NULL  "
    sql = sql & vbCrLf & "  , IsoValuta nvarchar(5)  NULL  "
    sql = sql & vbCrLf & "  , ReportOneriProgetto Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ReportOneriProgettoTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ReportProvProgetto Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ReportRateo Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , EuroOneriProgetto Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , EuroOneriProgettoTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ProvProgetto Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , Rateo Decimal (18, 2)  NULL  "
    ' Spunta and Loco are bit flags that start at 0 for every new row.
    sql = sql & vbCrLf & "  , Spunta Bit not NULL default '0'  "
    sql = sql & vbCrLf & "  , Loco Bit not NULL default '0'  "
    sql = sql & vbCrLf & "  , Badge nvarchar(20)  NULL  "
    sql = sql & vbCrLf & "  , DataFine smalldatetime  NULL  "
    sql = sql & vbCrLf & "  , IdProgetto int NULL  "
    sql = sql & vbCrLf & "  , IdSedeCompetenza int NULL"
    sql = sql & vbCrLf & "  , IdValuta int NULL"
    sql = sql & vbCrLf & "  , IdContoProventi int NULL  "
    sql = sql & vbCrLf & "  , ReportOneriSTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ReportProvSTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , OneriSTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & "  , ProvSTotale Decimal (18, 2)  NULL  "
    sql = sql & vbCrLf & ") "
    EseguiSqlComm(sql)
    ' CaricaChiusureRR and RidimensionaRR run only after the CREATE has been attempted.
    CaricaChiusureRR()
    RidimensionaRR()
    Me.Cursor = Cursors.Default
    Exit Sub
Errore:
    MsgBox(Err.Description)
    ' Resume Next returns to the statement after the failing one, so a failed CREATE still goes on
    ' to CaricaChiusureRR.
    Resume Next
  End Sub


End Class
