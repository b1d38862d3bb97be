' Manages the entry of a debit or credit movement linked to a contact, a project, an
' administrative and a commercial office (sede) and a currency, all held in PD_ variables that
' every routine here reads and writes. Account combo boxes are filled by building SQL text in the
' shared sql variable and handing it to CaricaCB, while CaricaValore turns stored ids back into
' display text. Selecting a project derives the commercial office through Sede_progetto and moves
' focus toward the office boxes, and committing the expense account then the bank account moves
' focus along the account combos. RARegistra validates type, dates and required ids before handing
' over to RALgg_percipienti, and signals any failure through PD_Errore_Dati.
Imports ADODB
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

	''' <summary>
	''' Each failed check shows a message, sets PD_Errore_Dati and returns early, so
	''' RALgg_percipienti runs only when every check has passed.
	''' </summary>
	Private Sub RARegistra()

        If RACombo1.Text <> "Debito" And RACombo1.Text <> "Credito" Then
            MsgBox(S_DebitoCredito)
            PD_Errore_Dati = True
            Exit Sub
        End If

        If Not IsDate(RADataPercipienti.Text) Then
            MsgBox(S_WrongDate)
            RADataPercipienti.Focus()
            PD_Errore_Dati = True
            Exit Sub
        End If

        ' Missing contact, commercial office, currency, administrative office or project all fall
        ' through to the shared ErrDiProgr message rather than a field-specific one.
        If IsNt(PD_Contatto) Or IsNt(PD_SedeCom) Or IsNt(PD_Val) Then
            GoTo ErrDiProgr
        End If

        If IsNt(PD_SedeAmm) Or IsNt(PD_ProgR) Then GoTo ErrDiProgr

        ' OrElse stops CDate from running on a report date that is not a date, and the payment
        ' date needs no such guard because it was already tested above; ControllaDate then checks
        ' both dates against the project and Id_SedeGlobale.
        If Not IsDate(RADataReport.Text) OrElse Not ControllaDate(CDate(RADataPercipienti.Text), CDate(RADataReport.Text), PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate)
            RADataPercipienti.Focus()
            PD_Errore_Dati = True
            Exit Sub
        End If

        If Not IsNt(PD_Contatto) Then
            ' The contact id goes through Variabile_passaggio into IdContoRiLeggi, and the result
            ' becomes PD_ContoD.
            Variabile_passaggio = PD_Contatto
            PD_ContoD = IdContoRiLeggi(Variabile_passaggio)
        Else
            GoTo ErrDiProgr
        End If

        If IsNt(PD_ProgR) Then GoTo ErrDiProgr

        RALgg_percipienti()
        Exit Sub
' Shared exit for incomplete input: it sets the same PD_Errore_Dati flag as the date checks, so
' callers see one error state whatever the cause.
ErrDiProgr:
        MsgBox(S_NonCompleto)
        PD_Errore_Dati = True
	End Sub

    Private Sub RALCarica_Conti()

        ' Extra filter appended after the StringaFinCash condition; it drops keys ending in ".0"
        ' or ".00", for example "12.0" and "12.00" are removed while "12.01" stays, and both
        ' patterns are needed because '%.0' alone does not match "12.00".
        Stringa = " And Not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto"
        sql = sql & vbCrLf & " FROM conti "
        sql = sql & vbCrLf & " where "
        ' The StringaFinCash condition is wrapped in parentheses so the appended And filters apply
        ' to all of it, even if it contains OR terms.
        sql = sql & vbCrLf & "( "
        sql = sql & StringaFinCash()
        sql = sql & vbCrLf & ")  " & Stringa
        sql = sql & vbCrLf & " ORDER BY  NomeConto "
        CaricaCB(RALDCBItem1, sql, "nomeconto", "idconto")

        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto"
        sql = sql & vbCrLf & " FROM conti "
        ' Second list takes only accounts whose idgruppi starts with 'D.XI.' and whose idmastro is
        ' 2, without the key filter used above.
        sql = sql & vbCrLf & " where conti.idgruppi like 'D.XI.%' and conti.idmastro = 2 "
        sql = sql & vbCrLf & " order by NomeConto "
        CaricaCB(RALDCBItem2, sql, "nomeconto", "idconto")


    End Sub

    Private Sub RALVisualizza()
        RALFrame2.Visible = True
        If Not IsNt(PD_Contatto) Then
            ' Reads the accounts attached to the contact's anagraphic type; only idconto from the
            ' current row is copied into PD_Conto.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe, " & " tipoanagrafica.IDConto, " & " tipoanagrafica.idconto1, " & " contatti.IdContatto " & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " & " where idcontatto = " & PD_Contatto
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            PD_Conto = rrcd21.Fields("idconto").Value
            rrcd21.Close()
        End If

        If Not IsNt(PD_ProgR) Then
            ' The project box shows the short title followed by " - " and the id, a format other
            ' handlers overwrite with the bare title.
            RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR) & " - " & PD_ProgR
        End If

        If Not IsNt(PD_SedeCom) Then
            ' An administrative office is defaulted to Id_SedeGlobale only when a commercial
            ' office is already known.
            If IsNt(PD_SedeAmm) Then
                PD_SedeAmm = Id_SedeGlobale
            End If
        End If

        If Not IsNt(PD_Contatto) Then
            RALDcContatto.Text = CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)
        End If

        ' These three lookups run even when their ids are unset, so the boxes show whatever
        ' CaricaValore returns for them.
        RALDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        RALDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        RALDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
    End Sub

    Private Sub CaricaRALDcBItem()

        ' The checked option decides the label and order of the expense list; every branch keeps
        ' out accounts referenced by tipoanagrafica and those whose contoreport ends in ".0".
        If RALOption12.Checked Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            ' Option 12 always includes accounts of project 10000001 and adds those of the current
            ' project with OR when PD_ProgR is set.
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto FROM tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                sql = sql & vbCrLf & " and not exists (select idconto FROM tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else

            If RALOption10.Checked Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                ' Option 10 puts ContoReport first in the label and sorts on that form, unlike the
                ' other branches.
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                ' Without a project the query falls back to 10000001; otherwise the id is appended
                ' straight after "idprogetto =  ", so PD_ProgR 42 gives "idprogetto =  42".
                If IsNt(PD_ProgR) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & PD_ProgR
                End If
                sql = sql & vbCrLf & " and not exists (select idconto FROM tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If RALOption11.Checked Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto FROM tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto FROM tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        CaricaCB(RALDCBItem, sql, "NomeConto", "idconto")

        ' From here any error is ignored, so a failed lookup of PD_ContoSpese leaves the freshly
        ' loaded list with whatever text it had.
        On Error Resume Next
        RALDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)

    End Sub

    ''' <summary>
    ''' The three option buttons are kept exclusive by hand: the clicked one clears the other two
    ''' before the list is rebuilt.
    ''' </summary>
    Private Sub RALOption10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALOption10.Click
        If eventSender.Checked Then
            RALOption11.Checked = False
            RALOption12.Checked = False
            CaricaRALDcBItem()
        End If
    End Sub

    Private Sub RALOption11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALOption11.Click
        If eventSender.Checked Then
            RALOption10.Checked = False
            RALOption12.Checked = False
            CaricaRALDcBItem()
        End If
    End Sub

    Private Sub RALOption12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALOption12.Click
        If eventSender.Checked Then
            RALOption10.Checked = False
            RALOption11.Checked = False
            CaricaRALDcBItem()
        End If
    End Sub

    Private Sub RALDCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RALDCBItem.SelectionChangeCommitted
        If RALDCBItem.SelectedValue Is Nothing Then Exit Sub
        ' Sets the box back colour from an OLE colour value once a valid account is chosen.
        RALDCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        ' The committed expense account is stored in PD_ContoSpese, which CaricaRALDcBItem later
        ' uses to restore the box text.
        PD_ContoSpese = CInt(RALDCBItem.SelectedValue)
        RALDCBItem.Text = RALDCBItem.GetItemText(RALDCBItem.SelectedItem)
        ' Rewrites the project box with the bare short title, dropping the " - id" suffix
        ' RALVisualizza adds.
        RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

        ' The bank account box is enabled only after an expense account exists, enforcing the
        ' expense-then-bank order.
        RALDCBItem1.Enabled = True
        RALDCBItem1.Focus()

    End Sub

    Private Sub RALDCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDCBItem.KeyPress
        ' Enter (13) and Tab (9) are consumed; focus moves on only if an expense account is
        ' already set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'Tasto Invio e Tabulazione
            e.Handled = True
            If Not IsNt(PD_ContoSpese) Then
                RALDCBItem1.Enabled = True
                RALDCBItem1.Focus()
            End If
        End If
    End Sub

    Private Sub RALDCBItem2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDCBItem2.Enter
        With RALDCBItem2
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RALDcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RALDcProgetto.SelectionChangeCommitted
        If RALDcProgetto.SelectedValue Is Nothing Then Exit Sub
        PD_ProgR = CDbl(RALDcProgetto.SelectedValue)
        RALDcProgetto.Text = RALDcProgetto.GetItemText(RALDcProgetto.SelectedItem)
        ' The first call checks the movement date against itself for the chosen project, the
        ' second checks the date and report date together; on failure PD_ProgR keeps the new
        ' project while focus returns to the offending date.
        If Not ControllaDate(CDate(RALData.Text), CDate(RALData.Text), PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RALData.Focus()
            Exit Sub
        End If
        If Not ControllaDate(CDate(RALData.Text), CDate(RALData_report.Text), PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            RALData_report.Focus()
            Exit Sub
        End If
        'Se PD_ProgR è derminato allora cerca la sede da cui è stato profressionalmente parta la fattura
        If Not IsNt(PD_ProgR) Then
            ' The commercial office always comes from the project, while the administrative office
            ' keeps its value and is only defaulted when missing.
            PD_SedeCom = Sede_progetto(PD_ProgR)
            RALDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            If IsNt(PD_SedeAmm) Then
                PD_SedeAmm = Id_SedeGlobale
            End If
            RALDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

            ' Project 10000001 sends focus to the commercial office box for manual choice; any
            ' other project goes to the administrative office box.
            If PD_ProgR = 10000001 Then
                RALDcSede.Focus()
            Else
                RALDcSedeAmm.Focus()
            End If

        End If

    End Sub

    Private Sub RALDcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcProgetto.Enter
        ' Both dates must be filled before a project can be chosen, because the selection handler
        ' validates the project against them.
        If IsNt(RALData.Text) Then
            RALData.Focus()
            Exit Sub
        End If
        If IsNt(RALData_report.Text) Then
            RALData_report.Focus()
            Exit Sub
        End If
        With RALDcProgetto
            .Select(0, Len(RALDcProgetto.Text))
        End With
    End Sub

    Private Sub RALDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RALDcProgetto.KeyUp
        ' Delete without Shift clears project and both offices; the administrative office is then
        ' reset to Id_SedeGlobale only when that id is above 1.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            PD_ProgR = 0
            PD_SedeCom = 0
            PD_SedeAmm = 0
            If Id_SedeGlobale > 1 Then
                PD_SedeAmm = Id_SedeGlobale
            End If
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' F8 reloads the list with open projects (chiuso 0 or null) whose short title contains
            ' the typed text, after passing it through Controlla_Likestringa.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((RALDcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(RALDcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next

            ' After reloading, the box text is restored to the current project's title and
            ' selected so typing replaces it.
            RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With RALDcProgetto
                .Select(0, Len(.Text))
            End With
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            ' F9 loads every project ordered by title, closed ones included.
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(RALDcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next

            RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With RALDcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    Private Sub RALDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'Tasto Invio e Tabulazione
            e.Handled = True
            ' Enter or Tab repeats the office derivation and focus choice of the selection
            ' handler, for a project already stored in PD_ProgR.
            If Not IsNt(PD_ProgR) Then
                PD_SedeCom = Sede_progetto(PD_ProgR)
                RALDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                If IsNt(PD_SedeAmm) Then
                    PD_SedeAmm = Id_SedeGlobale
                End If
                RALDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

                If PD_ProgR = 10000001 Then
                    RALDcSede.Focus()
                Else
                    RALDcSedeAmm.Focus()
                End If

            End If

        End If
    End Sub

    Private Sub RALDCBItem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDCBItem1.Enter
        With RALDCBItem1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub RALDCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RALDCBItem1.SelectionChangeCommitted
        If RALDCBItem1.SelectedValue Is Nothing Then Exit Sub
        'In PD_ContoBanca c'è solo la prima voce di credito su banca
        'p.e. se sono 3 correnti sarebbe meglio inserire dei gruppi invece che
        'ID singoli
        PD_ContoBanca = CDbl(RALDCBItem1.SelectedValue)
        RALDCBItem1.Text = RALDCBItem1.GetItemText(RALDCBItem1.SelectedItem)
        RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        If IsNt(PD_ContoBanca) Then
            RALDCBItem1.Focus()
            Exit Sub
        End If
        RALDCBItem2.Focus()
    End Sub

    Private Sub RALDCBItem1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RALDCBItem1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'Tasto Invio e Tabulazione
            e.Handled = True
            ' Unlike the expense box, Enter or Tab here advances without checking that a bank
            ' account was chosen.
            RALDCBItem2.Focus()
        End If
    End Sub

    Private Sub RALDcSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALDcSede.Enter

        ' Without a project the office cannot be derived, so focus is pushed back to the project
        ' box.
        If IsNt(PD_ProgR) Then
            RALDcProgetto.Focus()
            Exit Sub
        End If

        ' Projects above 10000001 get both offices filled automatically and focus skips ahead, to
        ' the administrative office when UsaSedeAmm is true or to the contact otherwise; ids up to
        ' 10000001, such as 10000001 itself, leave the box open for editing.
        If PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
            If IsNt(PD_SedeAmm) Then
                PD_SedeAmm = Id_SedeGlobale
            End If
            RALDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            RALDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

            If UsaSedeAmm() Then
                RALDcSedeAmm.Focus()
            Else
                RALDcContatto.Focus()
            End If

        Else
            With RALDcSede
                .Select(0, Len(.Text))
            End With
        End If

    End Sub
End Class
