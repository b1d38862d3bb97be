' Windows form that records the purchase of a foreign currency. The user enters a date, a project,
' the branches, an amount labelled in €, bank charges, the account to debit, an expense account,
' the currency, the gross foreign amount received and the account to credit. Enter/Tab handlers
' and selection events move focus from field to field, and each one keeps the chosen key in a C_
' field that later steps read. Command1_Click checks the fields, then calls Aggiorna_Lgg and
' Aggiorna_Lgg_C to post two numbered transactions in partitadoppia, then Salvataggio_C to write a
' Transfershq row. It then links both numbers in partitadoppiaCollegate before Azzera clears the
' entry. The steps share the form's fields and common variables such as sql, TblInput, rrcd1,
' rrcd4, Id_Progetto and Id_SedeGlobale, so they depend on running in that order.
Imports ADODB
Partial Friend Class TransfersAcquistoValuta
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Project chosen in DcProgetto. For ids above 10000001 the branch comes from Sede_progetto.
	''' The value is written as idprogettorendiconto on every posted row and as idprogetto on the
	''' transfer record.
	''' </summary>
	Dim C_ProgettoRendiconto As Double
	''' <summary>
	''' Account chosen in DCBanca1. Its row in Aggiorna_Lgg withdraws the figure typed in
	''' AmountInEuro.
	''' </summary>
	Dim C_ContoDebito As Double
	''' <summary>
	''' Currency chosen in DataCombo2, written as IdValuta in Aggiorna_Lgg_C and as ValutaCaricata
	''' in Transfershq. Entering DataCombo2 resets it to 0.
	''' </summary>
	Dim C_ValutaCredito As Double
	Dim C_sede_1 As Double
	Dim i As Double
    ''' <summary>
    ''' Competence branch, taken from the project or picked in ComboSede. It is written as
    ''' IdSedeCompetenza on the rows and as idsede on the transfer.
    ''' </summary>
    Dim C_SedeC As Double
    ''' <summary>
    ''' Expense account that receives the bank charges row. It also decides the badge prompt in
    ''' DcSpese_Leave, and Azzera resets it to 0.
    ''' </summary>
    Dim C_ContoSpese As Double
    ''' <summary>
    ''' Set through Formatta_data in Iddate_KeyPress and read right after it to accept or reject the
    ''' typed date.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Administrative branch. Wherever IsNothing.IsNt holds for it, it takes C_SedeC before being
    ''' shown or written, so an explicit choice in ComboSedeAmm is never overwritten.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim Importo_cambiato As Double
    Dim DComodo As Date
    ''' <summary>
    ''' Account chosen in DcBanca2. It receives the deposit row in Aggiorna_Lgg_C and is stored as
    ''' IDContoBanca on the transfer.
    ''' </summary>
    Dim C_ContoCredito As Double
    ''' <summary>
    ''' Contact chosen in DataCombo4 and stored as IdProgettoAdmin by Salvataggio_C. Load and Azzera
    ''' set it to 0.
    ''' </summary>
    Dim C_Contatto As Double
    ''' <summary>
    ''' Fills DataCombo4 with the contacts linked to the expense account C_ContoSpese through
    ''' BudgetsCoFinanziati, sorted by company name. The group by gives one row per contact even
    ''' when a contact has several budget rows for that account. Afterwards the stored contact
    ''' C_Contatto is shown again by looking up its name with CaricaValore.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        ' The query filters on C_ContoSpese, so nothing is loaded while IsNothing.IsNt holds for
        ' it.
        If IsNothing.IsNt(C_ContoSpese) Then Exit Sub
        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        ' C_ContoSpese is a Double joined straight into the text, so the filter is a numeric
        ' comparison on idconto.
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese

        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")

        ' A failed lookup of the contact name is skipped and leaves the box text as CaricaCB left
        ' it.
        On Error Resume Next
        If Not IsNothing.IsNt(C_Contatto) Then
            DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If
    End Sub
    ''' <summary>
    ''' Builds the account list offered in both bank boxes, DCBanca1 and DcBanca2, from one query.
    ''' Each box then gets back the name of the account already in C_ContoDebito or C_ContoCredito.
    ''' Because of this, reloading on leaving the project box keeps earlier choices visible.
    ''' </summary>
    Private Sub Carica_Conti()
        ' Stringa removes accounts whose ContoReport ends in .0 or .00. Example: 1.2.0 is dropped
        ' and 1.2.3 is kept. It is appended after the group filter's outer parenthesis, so it
        ' applies to both branches of the OR. Stringa is a shared variable that DcSpese_KeyUp also
        ' overwrites.
        Stringa = " and not (conti.ContoReport like '%.0')  and not (conti.ContoReport like '%.00')"
        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        ' The display text joins NomeConto and contoreport with a space. The same expression is
        ' used in ORDER BY and in the CaricaValore lookups below, so the restored text matches a
        ' list entry.
        sql = sql & vbCrLf & "  NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " conti.IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " conti.idchiave "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " WHERE     "


        ' AND binds tighter than OR, and the outer parenthesis closes on the next line. An account
        ' qualifies when its group code starts with C.IV. and IDMacro is 3, or when the code is
        ' exactly D.03.I and IDMacro is 2.
        sql = sql & vbCrLf & " ((gruppicoge.IdGruppi LIKE N'C.IV.%') AND (IDMacro = 3)"
        sql = sql & vbCrLf & "  OR (gruppicoge.IdGruppi = N'D.03.I') AND (IDMacro = 2))"

        sql = sql & Stringa
        sql = sql & vbCrLf & " ORDER BY   NomeConto + ' ' +  contoreport "

        ' Both boxes get the same list, so the debit and the credit account come from the same
        ' set.
        CaricaCB(DCBanca1, sql, "NomeConto", "idconto")
        CaricaCB(DcBanca2, sql, "NomeConto", "idconto")

        ' Errors in the name lookups below are skipped, so a failed lookup leaves the box text as
        ' it was.
        On Error Resume Next
        On Error Resume Next
        On Error Resume Next
        If Not IsNothing.IsNt(C_ContoDebito) Then
            DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoDebito)
        End If
        If Not IsNothing.IsNt(C_ContoCredito) Then
            DcBanca2.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoCredito)
        End If


    End Sub
	''' <summary>
	''' Selecting the whole text on entry lets a new amount replace the old one in a single typing.
	''' </summary>
	Private Sub AmountInEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInEuro.Enter
		With AmountInEuro
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' On Enter (13) or Tab (9) a numeric amount is checked with ControllaVirgola and formatted to
	''' two decimals. NettoCambiato is then recomputed as amount minus bank charges, and focus moves
	''' to the debit account. A non-numeric entry is selected again and focus stays here.
	''' </summary>
	Private Sub AmountInEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInEuro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(AmountInEuro.Text) Then
                If IsNothing.IsNt(AmountInEuro.Text) Then
                    AmountInEuro.Focus()
                Else
                    ' ControllaVirgola gets the raw text before FormatNumber rounds it to two
                    ' decimals.
                    ControllaVirgola(AmountInEuro.Text)
                    AmountInEuro.Text = FormatNumber(AmountInEuro.Text, 2)
                    ' Adding 0 makes Visual Basic convert the text to a number; without it, +
                    ' between text values would join strings. Example: amount 1000 with no charges
                    ' gives a net of 1000. With charges of 15, the next branch turns it into 985.
                    NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0), 2)

                    If Not IsNothing.IsNt(Bankcharges.Text) Then

                        NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0 - (Bankcharges.Text + 0)), 2)
                    End If
                    If IsNothing.IsNt(AmountInEuro.Text) Then
                        Iddate.Focus()
                    Else
                        ' DCBanca1 is enabled only here, so a debit account can be chosen only
                        ' after the amount has been accepted.
                        DCBanca1.Enabled = True

                        DCBanca1.Focus()

                    End If
                End If
            Else
                With AmountInEuro
                    .Select(0, Len(.Text))
                End With
                AmountInEuro.Focus()
            End If
        End If
        ' The key is passed back unchanged. Handled is set only for a zero code.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
	
	''' <summary>
	''' Selecting all the text on entry lets the user retype the charges directly.
	''' </summary>
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		With Bankcharges
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Recomputes the net after bank charges are typed, then moves toward the expense account. A
	''' non-numeric entry is replaced by 0 with two decimals, the net becomes the full amount, and
	''' focus still goes to DcSpese.
	''' </summary>
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Bankcharges.Text) Then
                ControllaVirgola(Bankcharges.Text)
                Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)


                If Not IsNothing.IsNt(AmountInEuro.Text) Then
                    ' The net is first reset to the full amount and then overwritten below when
                    ' both boxes pass the IsNothing.IsNt test as false. This way the charges are
                    ' never subtracted twice. Example: amount 1000 and charges 15 give 1000 first,
                    ' then 985.
                    NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0), 2)

                End If

                If Not IsNothing.IsNt(Bankcharges.Text) And Not IsNothing.IsNt(AmountInEuro.Text) Then

                    NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0 - (Bankcharges.Text + 0)), 2)
                End If
                ' When IsNothing.IsNt holds for the charges, the expense account is skipped and
                ' focus jumps to the currency box DataCombo2.
                If IsNothing.IsNt(Bankcharges.Text) Then


                    DataCombo2.Focus()
                Else
                    DcSpese.Focus()
                End If

            Else
                ' Text that is not a number becomes 0 with two decimals, so the net equals the
                ' amount.
                Bankcharges.Text = FormatNumber(0, 2)
                If Not IsNothing.IsNt(AmountInEuro.Text) Then NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0), 2)
                DcSpese.Focus()
            End If
        End If


        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
	
	''' <summary>
	''' Stores the chosen project and decides how the branch gets filled. For an id above 10000001,
	''' C_SedeC comes from Sede_progetto and the amount field is opened. Any other id that passes
	''' the IsNothing.IsNt test as false enables ComboSede for a manual choice. Example: id 10000001
	''' itself fails the &gt; test and goes to ComboSede.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' The selected key is converted to Double on assignment. The text is then reset from the
        ' selected item, so the box shows the full title.
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If Not IsNothing.IsNt(C_SedeC) Then
                ' C_SedeAmm takes the project's branch only while IsNothing.IsNt(C_SedeAmm) is
                ' true, so an administrative branch chosen earlier is kept.
                If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                    C_SedeAmm = C_SedeC
                    If IsNothing.IsNt(C_SedeAmm) Then
                    End If
                End If
            End If
            ' Both branch boxes show the city looked up in elencosedi for their branch id.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            AmountInEuro.Enabled = True
            AmountInEuro.ReadOnly = False
            ' UsaSedeAmm decides whether the user passes through the administrative branch box
            ' before the amount. The same test controls that box's visibility in Load.
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                AmountInEuro.Focus()
            End If

        ElseIf Not IsNothing.IsNt(C_ProgettoRendiconto) Then
            ' ComboSede is enabled only on this path, where the project gives no branch of its
            ' own.
            ComboSede.Enabled = True
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            ComboSede.Focus()

        End If

    End Sub
	
	''' <summary>
	''' A project can be chosen only after a valid date. A non-date sends focus back to Iddate.
	''' ControllaDate is then called with the date as both start and end, the current project and
	''' the global branch. If it refuses, S_WrongDate is shown and focus returns to the date.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
        Else
            DcProgetto.Select(0, Len(DcProgetto.Text))
        End If


    End Sub
	
	''' <summary>
	''' Enter-key counterpart of DcProgetto_SelectionChangeCommitted. It works from the project
	''' already in C_ProgettoRendiconto instead of reading the combo, so typing a title without
	''' committing an item keeps the previous project.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		If Asc(e.KeyChar) = 13 Then
			If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_SedeC) Then
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

                    If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                        C_SedeAmm = C_SedeC
                        If IsNothing.IsNt(C_SedeAmm) Then
                            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                        End If
                    End If
                End If

                AmountInEuro.Enabled = True
				AmountInEuro.ReadOnly = False
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    AmountInEuro.Focus()
                End If

			ElseIf Not IsNothing.IsNt(C_ProgettoRendiconto) Then 
				ComboSede.Enabled = True
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
				ComboSede.Focus()

			End If
		End If
	End Sub
	
	''' <summary>
	''' F8 without Shift reloads the list with the open projects whose short title contains the
	''' typed text. F9 without Shift reloads every project, closed ones included. In both cases the
	''' stored project's title is put back and selected.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			' sql has just been set without a where clause, so the Else branch adds where and
			' jumps to Continua, past the and.
			If InStr(1, sql, "where") <> 0 Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo Continua
			End If
			
			sql = sql & vbCrLf & " and "
Continua: 
			' The typed text goes through Controlla_Likestringa before being placed between %
			' signs. Example: typing wat matches any title that contains wat.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            ' The chiuso test keeps only projects with 0 or no value there, the same rule the Load
            ' list uses.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' The title of the stored project is restored after the reload, with errors skipped.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
		
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            ' Unlike F8, this list has no chiuso filter.
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
	End Sub
	
	''' <summary>
	''' Leaving the project box reloads the bank accounts and the expense accounts, because the
	''' expense list includes accounts of the current project.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		Carica_Conti()
        Carica_Conti_C_spese()
    End Sub
	
	''' <summary>
	''' Stores the debit account key and moves on to the bank charges.
	''' </summary>
	Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ContoDebito = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)

        Bankcharges.Focus()
    End Sub
	
	''' <summary>
	''' While IsNothing.IsNt(C_ContoDebito) is true, Enter or Tab leaves focus where it is.
	''' </summary>
	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If IsNothing.IsNt(C_ContoDebito) Then
				Exit Sub
            Else
                Bankcharges.Focus()
            End If
		End If
	End Sub


    ''' <summary>
    ''' When F_UsaBadge flags the expense account, Scegli_Badge is shown and its DCContatti box
    ''' takes focus. The postings write N_Badge on rows whose account F_UsaBadge flags, and Azzera
    ''' clears N_Badge.
    ''' </summary>
    Private Sub DcSpese_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Leave
        If Not IsNothing.IsNt(C_ContoSpese) Then


            If F_UsaBadge(C_ContoSpese) Then
                Scegli_Badge.Visible = True
                Scegli_Badge.DCContatti.Focus()
            End If
        End If

    End Sub
	
	''' <summary>
	''' For a project above 10000001 the branch comes from the project. Entering this box fills the
	''' branch boxes and sends focus straight on to ComboSedeAmm or the amount. For other projects
	''' nothing happens here, and the user picks a branch.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            ' The administrative box is shown after C_SedeAmm may have taken the project's branch.
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Not IsNothing.IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                AmountInEuro.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles a manual choice of competence branch. The key goes to C_SedeC and the text is
    ''' reloaded from elencosedi. The administrative branch defaults to it while
    ''' IsNothing.IsNt(C_SedeAmm) is true. Without the administrative box, the amount field is
    ''' opened here.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            AmountInEuro.Enabled = True
            AmountInEuro.ReadOnly = False
            AmountInEuro.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Keyboard path for the same step. It uses the stored C_SedeC, so pressing Enter after typing
    ''' without selecting keeps the last committed branch.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            End If
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                AmountInEuro.Enabled = True
                AmountInEuro.ReadOnly = False

                AmountInEuro.Focus()
            End If

        End If

    End Sub
	
	''' <summary>
	''' Stores an explicit administrative branch, which replaces the default copied from C_SedeC,
	''' and opens the amount.
	''' </summary>
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        AmountInEuro.Enabled = True
        AmountInEuro.ReadOnly = False
        AmountInEuro.Focus()
    End Sub

    ''' <summary>
    ''' Shows the name of the stored administrative branch and selects it so it can be typed over.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If Not IsNothing.IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)


        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

    End Sub

    ''' <summary>
    ''' Enter or Tab opens the amount whether or not an administrative branch is stored. In that
    ''' case the postings fall back to C_SedeC.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            AmountInEuro.Enabled = True
            AmountInEuro.ReadOnly = False
            AmountInEuro.Focus()
        End If

    End Sub
	
    ''' <summary>
    ''' Saves one currency purchase as two ledger transactions, a transfer record and a link row.
    ''' The order matters. Aggiorna_Lgg fills Numerotransazione_S and Aggiorna_Lgg_C fills
    ''' Numerotransazione_C. Salvataggio_C then writes Numerotransazione_C into the transfer, and
    ''' the link row below reads both boxes. No step can move ahead of the one that produces its
    ''' number. An error in a step stops the steps after it, and its message is shown to the
    ''' user.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error GoTo ErrH
        ' The transfers account must exist before anything is written, because Aggiorna_Lgg_C
        ' posts on F_ContoTransfers.
        If IsNothing.IsNt(F_ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        If Not IsDate(Iddate.Text) Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        ' Each check stops at the first missing piece and moves focus to the field to fill,
        ' roughly in entry order.
        If IsNothing.IsNt(C_ProgettoRendiconto) Then DcProgetto.Focus() : Exit Sub
        If Not IsNumeric(grossbirr.Text) Or IsNothing.IsNt(grossbirr.Text) Then MsgBox(S_NonCompleto) : grossbirr.Focus() : Exit Sub
        If Not IsNumeric(AmountInEuro.Text) Or IsNothing.IsNt(AmountInEuro.Text) Then MsgBox(S_NonCompleto) : AmountInEuro.Focus() : Exit Sub
        ' The net is recomputed from the text boxes instead of trusting the last key press, so
        ' edits not confirmed with Enter are included. Example: amount 1000 and charges 15 give
        ' 985.
        If Not IsNothing.IsNt(AmountInEuro.Text) Then
            NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0), 2)
        End If

        If Not IsNothing.IsNt(Bankcharges.Text) Then

            NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0 - (Bankcharges.Text + 0)), 2)
        End If

        ' A non-numeric net stops the save. A negative net passes this check, and the postings
        ' move it to the opposite column.
        If Not IsNumeric(NettoCambiato.Text) Or IsNothing.IsNt(NettoCambiato.Text) Then MsgBox(S_NonCompleto) : AmountInEuro.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoDebito) Then DCBanca1.Focus() : Exit Sub
        If IsNothing.IsNt(C_ContoCredito) Then DcBanca2.Focus() : Exit Sub

        ' Id_Progetto is shared with other code and is set before the date check and the postings
        ' read it.
        Id_Progetto = C_ProgettoRendiconto


        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If
        ' Bank charges need an expense account, because Aggiorna_Lgg posts them on C_ContoSpese.
        If Not IsNothing.IsNt(Bankcharges.Text) And IsNothing.IsNt(C_ContoSpese) Then MsgBox(S_NonCompleto) : DcSpese.Focus() : Exit Sub


        If IsNothing.IsNt(C_ValutaCredito) Then MsgBox(S_NonCompleto) : Exit Sub
        If IsNothing.IsNt(C_ValutaCredito) Then MsgBox(S_NonCompleto) : Exit Sub
        ' The form is disabled while posting, so no second click can start another save at the
        ' same time.
        Me.Enabled = False

        If Not IsNumeric(C_ValutaCredito) Then MsgBox(S_SelCurr) : DataCombo2.Focus() : Exit Sub

        ' Clearing the number lets the next check tell whether Aggiorna_Lgg got a number. Its date
        ' checks exit before AggiornaProgressivoPrimaNota, and then the save stops here with the
        ' form enabled again.
        Numerotransazione_S.Text = ""
        Aggiorna_Lgg()
        If IsNothing.IsNt(Numerotransazione_S.Text) Then Me.Enabled = True : Exit Sub

        Me.Enabled = False
        ' Aggiorna_Lgg_C must run before Salvataggio_C, which copies Numerotransazione_C into the
        ' transfer record.
        Aggiorna_Lgg_C()
        Salvataggio_C()

        ' rrcd1 is reused for the link row, so whatever Salvataggio_C left open is closed first.
        Close_rrcd()
        ' Sede_Passaggio is the branch whose link rows are searched. When IsNothing.IsNt holds for
        ' it, the global branch is used.
        If IsNothing.IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale

        With rrcd1
            ' A link row that already holds either new number for that branch is reused. Otherwise
            ' a new row is added with the global branch and the form's name cut to 100 characters.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where (numerotransazione = " & Numerotransazione_C.Text
            sql = sql & vbCrLf & " or numerotransazione = " & Numerotransazione_S.Text
            sql = sql & vbCrLf & ") and  idsede = " & Sede_Passaggio
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' EOF right after opening means no row matched either number for that branch.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Microsoft.VisualBasic.Left(Me.Name, 100)
            End If
            ' All four number slots are zeroed first, so a reused row keeps no stale numbers. The
            ' first posting goes in numerotransazione and the second in NumeroTransazione1.
            ' Example: postings 4501 and 4502 give 4501, 4502, 0, 0.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If Not IsNothing.IsNt(Numerotransazione_S.Text) Then .Fields("numerotransazione").Value = Numerotransazione_S.Text


            If Not IsNothing.IsNt(Numerotransazione_C.Text) Then .Fields("NumeroTransazione1").Value = Numerotransazione_C.Text
            .Update()
            .Close()
        End With
L0:
        ' A row that a failing step left half written is dropped, so the next save can open the
        ' recordsets again.
        If rrcd4.State = ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        ' Azzera runs on both the success path and the Resume L0 path, so the entry fields are
        ' cleared even after a failed save.
        Azzera()


        Me.Enabled = True
        Exit Sub
' Errors raised here, or thrown by Aggiorna_Lgg and Aggiorna_Lgg_C, land here. After the message,
' Resume L0 runs the cleanup.
ErrH:
        Me.Enabled = True
        MsgBox(Err.Description)
        Resume L0
    End Sub
	''' <summary>
	''' Clears the fields of one purchase: date, amounts, numbers, expense account, contact and
	''' badge. It also disables Command1 until a credit account is committed again. The project,
	''' branches and bank accounts stay, so a series of purchases for the same project needs only
	''' the new figures.
	''' </summary>
	Private Sub Azzera()
        C_Contatto = 0
        N_Badge = ""
		DataCombo4.Text = ""
		Iddate.Text = ""
		grossbirr.Text = "0,00"
		AmountInEuro.Text = "0,00"
		Bankcharges.Text = "0,00"
		Numerotransazione_C.Text = ""
		Numerotransazione_S.Text = ""
		Bankcharges.Text = "0,00"
		Command1.Enabled = False
        DcSpese.Text = "Seleziona"

        ' Recomputing from the two zeroed boxes brings NettoCambiato back to zero with two
        ' decimals, in step with them.
        NettoCambiato.Text = FormatNumber((AmountInEuro.Text + 0 - (Bankcharges.Text + 0)), 2)
        C_ContoSpese = 0
    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which resets the shared transfer state.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Close()
	End Sub
	
	''' <summary>
	''' Entering the currency box clears the stored currency and its text, so a currency must be
	''' committed again. Command1_Click tests C_ValutaCredito with IsNothing.IsNt before posting.
	''' </summary>
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        C_ValutaCredito = 0
        DataCombo2.Text = ""
    End Sub
	
    ''' <summary>
    ''' Prepares the form. It fills the account, project, branch and currency lists and sets the
    ''' branch defaults from C_SedeCompetenza. It shows or hides the administrative branch box by
    ''' UsaSedeAmm, translates the labels and hides the contact box. When Id_Progetto is already
    ''' set, it starts with that project. On Error Resume Next is in force throughout, so a failing
    ''' step is skipped and the rest still runs.
    ''' </summary>
    Private Sub TransfersAcquistoValuta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Carica_Conti()
        ' The starting project list holds only projects whose chiuso field is 0 or empty.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        C_SedeC = 0
        If Not IsNothing.IsNt(C_SedeCompetenza) Then
            C_SedeC = C_SedeCompetenza
        End If
        ' A preset Id_Progetto becomes the current project. The currency taken from
        ' DataCombo2.Text here is replaced by 0 in the last block, which runs under the same test.
        If Not IsNothing.IsNt(Id_Progetto) Then
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaCredito = DataCombo2.Text
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_sede_1 = 0
            C_ValutaCredito = 0

        End If
        On Error Resume Next

        ' The language box starts hidden, and the labels follow Id_LinguaClient.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersAcquistoValuta()

        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False

        End If
        C_Contatto = 0
        ' Both branch boxes list every row of elencosedi by city, keyed on idsede.
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        On Error Resume Next
        ' Seleziona stays in the branch box unless a competence branch is known. In that case its
        ' city replaces it, and the administrative branch defaults to it.
        ComboSede.Text = "Seleziona"
        If Not IsNothing.IsNt(C_SedeC) Then
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If

        ' The currency list leaves out id 1001, which the postings write as IdValuta on the
        ' debit-side rows, so the currency chosen here differs from it.
        TblInput = " SELECT "
        TblInput = TblInput & " Id, "
        TblInput = TblInput & " Descrizione"
        TblInput = TblInput & " FROM  Valute where not id = 1001 "
        TblInput = TblInput & " group BY "
        TblInput = TblInput & " Id, "
        TblInput = TblInput & " Descrizione"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " Descrizione"


        CaricaCB(DataCombo2, TblInput, "descrizione", "id")

        On Error Resume Next
        ' The contact box and its label are hidden and disabled, so C_Contatto normally stays 0
        ' when Salvataggio_C writes it to IdProgettoAdmin.
        DataCombo4.Enabled = False
        DataCombo4.Visible = False
        Label27.Visible = False

        C_Contatto = 0

        ' A project passed in through Id_Progetto starts with no currency and no transaction
        ' numbers.
        If Not IsNothing.IsNt(Id_Progetto) Then
            On Error Resume Next
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaCredito = 0
            Numerotransazione_S.Text = ""
            Numerotransazione_C.Text = ""


        End If

    End Sub
	''' <summary>
	''' Posts the first transaction, with one number from AggiornaProgressivoPrimaNota shared by
	''' several rows in partitadoppia. There is a deposit of the net on F_ContoInvii and a
	''' withdrawal of AmountInEuro on C_ContoDebito. A deposit of the charges on C_ContoSpese is
	''' added when charges were entered. Example: amount 1000 and charges 15 give deposits 985 and
	''' 15 against a withdrawal of 1000, so the two sides match. Every row uses currency id 1001.
	''' </summary>
	Private Sub Aggiorna_Lgg()
        Dim Numerotransazione As Double
        Dim qs As ADODB.Recordset
        qs = New ADODB.Recordset
        Dim MV4 As Double
        MV4 = 0

        ' For project ids above 10000001 the competence branch is taken again from the project, so
        ' the rows carry the project's branch even if the box was changed.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        End If


        ' Errors in the date checks below are skipped. A refused date exits before any number is
        ' taken, and Command1_Click sees this because Numerotransazione_S still holds the empty
        ' text it set.
        On Error Resume Next

        Id_Progetto = C_ProgettoRendiconto
        ' DataDefinitivaLeggi and DataDefinitivaProgetto both check the date, the second one for
        ' the chosen project. Either refusal sends focus back to Iddate.
        If Not DataDefinitivaLeggi(CDate(Iddate.Text)) Then
            Iddate.Focus()
            Exit Sub
        End If
        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If


        On Error GoTo L0
        ' AggiornaProgressivoPrimaNota fills Numerotransazione. Every row of this posting and the
        ' text box receive it, and the message shows it to the user.
        Call AggiornaProgressivoPrimaNota(Numerotransazione)
        Numerotransazione_S.Text = Numerotransazione
        MsgBox(S_InfoRcdNr & Numerotransazione)

        ' The recordset is opened with idtransazione = 0 as its filter, using a keyset cursor and
        ' pessimistic locking, and is used only to add rows.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        ' The badge is written only for accounts that F_UsaBadge flags.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        ' The net goes into eurodepositi. The two checks below keep both euro columns from being
        ' negative by moving a negative value to the other column with its sign flipped. Example:
        ' a net of -20 gives europrelievi 20 and eurodepositi 0.
        rrcd4.Fields("eurodepositi").Value = NettoCambiato.Text
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0

        End If


        rrcd4.Fields("IdValuta").Value = 1001
        ' With currency 1001, the amount columns copy the euro columns.
        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = Numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC

        ' When no administrative branch was chosen, C_SedeAmm falls back to C_SedeC, and the later
        ' rows repeat this.
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


        ' From here on, a failing statement stops the posting and Command1_Click shows it.
        On Error GoTo L0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The report amounts are the deposit and the withdrawal multiplied by F_TassoRendiconto
        ' for currency, date and project, and TassoCambio stores its reciprocal. Example: a
        ' deposit of 985 at a rate of 1.25 gives Darerendiconto 1231.25 and TassoCambio 0.8.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' IsoValuta comes from the project's report currency through F_ValutaReport, not from the
        ' row's own IdValuta.
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()


        ' Second row of the same transaction: the AmountInEuro figure is withdrawn from
        ' C_ContoDebito.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = C_ContoDebito
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        ' A negative amount moves to eurodepositi with its sign flipped by the second check below.
        rrcd4.Fields("europrelievi").Value = AmountInEuro.Text
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0

        End If
        rrcd4.Fields("IdValuta").Value = 1001
        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = Numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


        On Error GoTo L0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()


        ' The charges row is added only when IsNothing.IsNt(Bankcharges.Text) is false. In that
        ' case Command1_Click has already required C_ContoSpese.
        If Not IsNothing.IsNt(Bankcharges.Text) Then
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text

            rrcd4.Fields("Description").Value = "Bank service charge to change currency"
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoSpese
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("eurodepositi").Value = 0
            ' The charges are a deposit on the expense account. Together with the net they match
            ' the withdrawal on the debit account.
            rrcd4.Fields("eurodepositi").Value = Bankcharges.Text
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0

            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0

            End If


            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            ' The later assignment is the one stored: the local Numerotransazione, the same number
            ' as the other rows.
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_S.Text

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("numerotransazione").Value = Numerotransazione

            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            ' Unlike the other rows, idprogetto here comes from Progetto_Collegato for the expense
            ' account.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC
            End If
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


            On Error GoTo L0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()

        End If
        rrcd4.Close()
        ' Once all rows are saved, the number is written back and P_AggiornaLoco receives it with
        ' the global branch.
        Numerotransazione_S.Text = Numerotransazione
        P_AggiornaLoco(Numerotransazione, Identificasede.Id_SedeGlobale)
        Exit Sub

L0:
        ' Command1_Click shows the error and stops the save.
        Throw Err.GetException()
    End Sub
	
	''' <summary>
	''' Resets the shared transfer state, so a later form starts with no link branch and no existing
	''' transfer id, then hands over to Back_Form. Errors are skipped so closing goes on.
	''' </summary>
	Private Sub TransfersAcquistoValuta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets the gross amount be typed over.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' The gross amount received must be numeric and not 0. It is then checked with
    ''' ControllaVirgola, formatted to two decimals, and focus moves to the credit account. Other
    ''' text is selected for retyping.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then
                ' Comparing the text with 0 makes Visual Basic compare it as a number, so a zero
                ' typed with decimals keeps focus here too.
                If grossbirr.Text = 0 Then
                    grossbirr.Focus()
                Else
                    ControllaVirgola(grossbirr.Text)
                    grossbirr.Text = FormatNumber(grossbirr.Text, 2)
                    DcBanca2.Focus()
                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Checks the date on Enter or Tab. Formatta_data reports through valida, and a valid result
    ''' replaces the text. The date must then pass ControllaDate with project 10000001 and the
    ''' global branch before the project box is enabled.
    ''' </summary>
    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then

            ' When IsNothing.IsNt(Iddate.Text) is true, the key is passed on and focus stays.
            If IsNothing.IsNt(Iddate.Text) Then GoTo L0

            Val_Data = Iddate.Text
            Formatta_data(Val_Data, valida)
            ' An invalid entry is selected for retyping and nothing moves on.
            If Not valida And Not IsNothing.IsNt(Val_Data) Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
            Else
                If valida Then
                    Iddate.Text = Val_Data
                End If
                If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                Else
                    DcProgetto.Enabled = True
                    DcProgetto.Focus()
                End If
            End If
        End If
L0:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Writes the transfer record in Transfershq. It adds a new row while
    ''' IsNothing.IsNt(Id_Transferhq) is true, and otherwise edits the row with that id. Both paths
    ''' share the field assignments after Continua1.
    ''' </summary>
    Private Sub Salvataggio_C()
        Dim qs As ADODB.Recordset
        qs = New ADODB.Recordset

        If IsNothing.IsNt(Id_Transferhq) Then
            TblInput = "Select * from Transfershq "
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
            GoTo Continua
        Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()

            GoTo Continua1

        End If

Continua:

Continua1:
        With rrcd1
            ' A field that cannot be set stops the save, and Command1_Click shows why.
            .Fields("Iddate").Value = Iddate.Text
            ' Gross and net transferred both hold NettoCambiato with transfer charges 0. The bank
            ' charges appear only in the ledger rows.
            .Fields("grossTransferred").Value = NettoCambiato.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NettoCambiato.Text
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = grossbirr.Text
            ' ExchangeRate is grossbirr divided by the net, rounded to six places. Example: 50000
            ' received for a net of 985 gives 50.761421.
            .Fields("ExchangeRate").Value = Math.Round((grossbirr.Text + 0) / (NettoCambiato.Text + 0), 6)

            ' Numerotransazione_C, set by Aggiorna_Lgg_C, ties the transfer to the second posting.
            If Not IsNothing.IsNt(Numerotransazione_C.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione_C.Text
            End If
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("IDContoBanca").Value = C_ContoCredito
            .Fields("IDContoSpese").Value = 0
            .Fields("Valuta").Value = 1001
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaCredito
            ' The transfer's idsede is the competence branch, while new rows also get IdSede1 from
            ' the global branch.
            .Fields("idsede").Value = C_SedeC
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            If IsNothing.IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdProgettoAdmin").Value = C_Contatto

        End With
        rrcd1.Update()
        ' The id needs IdAutonumber, which is available after the first Update, so the row is
        ' saved twice. Example: IdSede1 3 and IdAutonumber 125 give id 30000125.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()

        Close_rrcd()
        Exit Sub


    End Sub
	''' <summary>
	''' Fills the expense account box with two groups of accounts. The first is accounts of project
	''' 10000001 that pass a company-dependent filter. The second, for a project above 10000001, is
	''' that project's own accounts. In both groups ContoReport must not end in .0 and idmastro must
	''' not exceed 4.
	''' </summary>
	Private Sub Carica_Conti_C_spese()
		TblInput = "select "
        TblInput = TblInput & " IdConto, "
		TblInput = TblInput & "  NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

		TblInput = TblInput & " WHERE  "


		' Like without wildcards needs the whole lowercased Nome_Azienda to match the literal.
		' Then accounts are chosen by a budgetitem starting with 050.030; otherwise by idmastro 4.
		If Not LCase(Nome_Azienda) Like "emergency" Then
			TblInput = TblInput & " (conti.idmastro = 4"

        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"

        End If

        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"

        ' The OR is added after the first group's parenthesis closes, so the two groups are
        ' alternatives.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"

        End If

        TblInput = TblInput & " ORDER BY   NomeConto + ' ' +  contoreport "
		CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        ' The stored expense account is shown again by name, with errors skipped.
        If Not IsNothing.IsNt(C_ContoSpese) Then DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese)

    End Sub
	''' <summary>
	''' Narrower list used by Shift+R in DcSpese: only the chosen project's accounts, with the same
	''' ContoReport and idmastro limits. Nothing is loaded while
	''' IsNothing.IsNt(C_ProgettoRendiconto) is true.
	''' </summary>
	Private Sub Carica_Conti_C()
        If IsNothing.IsNt(C_ProgettoRendiconto) Then Exit Sub
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & "  NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "

        TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto
        TblInput = TblInput & " and conti.contoreport not like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"

        TblInput = TblInput & " ORDER BY   NomeConto + ' ' +  contoreport"
        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        If Not IsNothing.IsNt(C_ContoSpese) Then DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese)

    End Sub

    ''' <summary>
    ''' Committing a credit account is what enables Command1. Azzera disables it again after each
    ''' save.
    ''' </summary>
    Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
        If DcBanca2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ContoCredito = DcBanca2.SelectedValue
        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
        Command1.Enabled = True
        Command1.Focus()
    End Sub
	
	''' <summary>
	''' Enter or Tab enables the save even with no credit account committed. Command1_Click then
	''' sends focus back to DcBanca2.
	''' </summary>
	Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub

    ''' <summary>
    ''' Stores the expense account and, when it passes the IsNothing.IsNt test as false, enables and
    ''' focuses the currency box.
    ''' </summary>
    Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ContoSpese = DcSpese.SelectedValue
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)


        If Not IsNothing.IsNt(C_ContoSpese) Then

            DataCombo2.Enabled = True
            DataCombo2.Focus()

            Exit Sub
        Else
            Exit Sub
        End If

    End Sub
	
	''' <summary>
	''' Keyboard path: with an expense account stored, Enter or Tab moves to the currency box;
	''' otherwise focus stays.
	''' </summary>
	Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			On Error Resume Next
			If Not IsNothing.IsNt(C_ContoSpese) Then

				DataCombo2.Enabled = True
				DataCombo2.Focus()

				Exit Sub
			Else
				Exit Sub
            End If
		End If
	End Sub
	
	''' <summary>
	''' Shortcuts that change the expense list. Shift+B lists the project's accounts ordered by
	''' ContoReport, and Shift+F lists the same accounts ordered by name. Shift+R loads
	''' Carica_Conti_C's list. With no project, B and F add no WHERE and list every account that has
	''' a matching group.
	''' </summary>
	Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
		' = binds tighter than And, so this reads Shift And (KeyCode = B).
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then

            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            ' These lists show NomeConto alone, without contoreport, unlike the standard list.
            TblInput = TblInput & " NomeConto,"
            TblInput = TblInput & " contoreport,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

            If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            End If
			
            TblInput = TblInput & " ORDER BY  contoreport, NomeConto "
            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
            On Error Resume Next
        End If
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " NomeConto,"
            TblInput = TblInput & " contoreport,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

            If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            End If
			
            TblInput = TblInput & " ORDER BY  NomeConto, contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next
            If Not IsNothing.IsNt(C_ContoSpese) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)
        End If
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
			Carica_Conti_C()
            If Not IsNothing.IsNt(C_ContoSpese) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)
        End If
    End Sub
	''' <summary>
	''' Posts the second transaction, with one new number shared by two rows in the chosen currency.
	''' One row withdraws from F_ContoTransfers and the other deposits on C_ContoCredito. The net
	''' goes in the euro columns and grossbirr in the amount columns. Example: 50000 bought for a
	''' net of 985 gives importoprelievi 50000 and europrelievi 985 on the transfers account, and
	''' matching deposits on the credit account.
	''' </summary>
	Private Sub Aggiorna_Lgg_C()
        Dim Numerotransazione As Double
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        End If


        ' No error handler is active yet, so a failure here reaches Command1_Click's handler
        ' directly.
        Call AggiornaProgressivoPrimaNota(Numerotransazione)
        MsgBox(S_InfoRcdNr & Numerotransazione)
        Numerotransazione_C.Text = Numerotransazione
        ' From here an error jumps to L0, which throws it again.
        On Error GoTo L0
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = F_ContoTransfers()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NettoCambiato.Text
        ' For a currency other than 1001, the foreign amount is the gross received. For 1001 the
        ' amount columns are copied from the euro ones further down.
        If C_ValutaCredito <> 1001 Then rrcd4.Fields("importoprelievi").Value = grossbirr.Text

        ' Each of the four checks moves a negative value to the opposite column with its sign
        ' flipped, so none of these columns is left negative.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0

        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0

        End If
        rrcd4.Fields("IdValuta").Value = C_ValutaCredito
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = Numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = C_SedeC
        End If
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm
        On Error GoTo L0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' With currency 1001, the amount columns are made equal to the euro columns before the
        ' report amounts are computed from them.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()

        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text

        rrcd4.Fields("Description").Value = "Change currency "
        rrcd4.Fields("Ref_Nr").Value = ""
        ' Second row: the bought amount is deposited on the credit account.
        rrcd4.Fields("idconto").Value = C_ContoCredito


        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = Iddate.Text

        rrcd4.Fields("IdValuta").Value = C_ValutaCredito
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = N_Badge


        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        If Not (C_ValutaCredito = 1001) Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' The net goes to eurodepositi here, matching europrelievi on the transfers account row.
        rrcd4.Fields("eurodepositi").Value = NettoCambiato.Text
        rrcd4.Fields("europrelievi").Value = 0

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0

        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0

        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0

        End If

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = Numerotransazione

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = C_SedeC
        ' C_SedeAmm already received its fallback for the first row.
        rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm


        On Error GoTo L0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        rrcd4.Update()
        rrcd4.Close()
        ' As in Aggiorna_Lgg, P_AggiornaLoco runs only after both rows are saved.
        P_AggiornaLoco(Numerotransazione, Identificasede.Id_SedeGlobale)
        Exit Sub

L0:
        ' Command1_Click shows the error and stops the save.
        Throw Err.GetException()
    End Sub

    ''' <summary>
    ''' Stores the bought currency and moves on to the gross amount.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_ValutaCredito = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        grossbirr.Focus()
    End Sub

    ''' <summary>
    ''' Enter or Tab moves on only when a currency is stored.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_ValutaCredito) Then grossbirr.Focus()

        End If

    End Sub
	
	''' <summary>
	''' Stores the contact that Salvataggio_C later writes as IdProgettoAdmin, then moves to the
	''' currency.
	''' </summary>
	Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Contatto = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)


        DataCombo2.Enabled = True
        DataCombo2.Focus()


    End Sub
	
	''' <summary>
	''' With an expense account set, the contact step is skipped.
	''' </summary>
	Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        If Not IsNothing.IsNt(C_ContoSpese) Then
            DataCombo2.Enabled = True
            DataCombo2.Focus()
        End If
    End Sub
	
	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
		If Asc(e.KeyChar) = 13 Then
			On Error Resume Next
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		End If
	End Sub
	''' <summary>
	''' A non-empty choice hides the box and applies the labels again.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If Not ComboLingua.Text = "" Then
            ComboLingua.Visible = False
            TraduciFormTransfersAcquistoValuta()
        End If

    End Sub

    ''' <summary>
    ''' Offers EN, ES and IT, then shows F_Lingua's value selected. IT has no case of its own in
    ''' TraduciFormTransfersAcquistoValuta and gets the Case Else labels.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()

            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If Not ComboLingua.Text = "" Then
                ComboLingua.Visible = False
                TraduciFormTransfersAcquistoValuta()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Sets the label texts for Id_LinguaClient. EN, ES, PO and FR have their own texts, and any
    ''' other value gets the Italian ones. Errors are skipped, so one failing assignment does not
    ''' stop the rest.
    ''' </summary>
    Private Sub TraduciFormTransfersAcquistoValuta()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case Is = "EN"
                Label1.Text = "Date" 'Date
                Label10.Text = "Field"
                Label14.Text = "Account to be debited"
                Label15.Text = "Transaction No"
                Label18.Text = "Expend. in €"
                Label2.Text = "Project"
                Label20.Text = "Gross received"
                Label21.Text = "Purchase of foreign currency"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditures"
                Label25.Text = "Account to be credited"
                Label26.Text = "Transaction No"
                Label27.Text = "BADGE"
                Label3.Text = "Net €"
                Label6.Text = "Amount in €"


            Case Is = "ES"
                Label1.Text = "Fecha" 'Date
                Label10.Text = "Rama Adm."
                Label14.Text = "La cuenta de adeudo"
                Label15.Text = "Número de transacción"
                Label18.Text = "Gastos €"
                Label2.Text = "Proyecto"
                Label20.Text = "Recibida bruto"
                Label21.Text = "Compra de divisas"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Cuenta de los gastos"
                Label25.Text = "Cuenta C/partida"
                Label26.Text = "Número de transacción"
                Label27.Text = "BADGE"
                Label3.Text = "€ netos"
                Label6.Text = "Importe en euros"


            Case Is = "PO"
                Label1.Text = "Data" 'Date
                Label10.Text = "Filial debitado"
                Label14.Text = "Conta a ser debitada"
                Label15.Text = "Transação Não"
                Label18.Text = "Despesas €"
                Label2.Text = "Projeto"
                Label20.Text = "Bruta recebida"
                Label21.Text = "Compra de moeda"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Conta de despesas"
                Label25.Text = "Conta a ser creditada"
                Label26.Text = "Transação Não"
                Label27.Text = "BADGE"
                Label3.Text = "€ Net"
                Label6.Text = "Montante em €"

            Case Is = "FR"
                Label1.Text = "Date" 'Date
                Label10.Text = "Branche Adm"
                Label14.Text = "Compte à débiter"
                Label15.Text = "Numéro de transaction"
                Label18.Text = "Dépenses €"
                Label2.Text = "Projet"
                Label20.Text = "Brut reçu"
                Label21.Text = "Achat devise"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Devise"
                Label24.Text = "Compte de dépenses"
                Label25.Text = "Compte à créditer"
                Label26.Text = "Numéro de transaction"
                Label27.Text = "BADGE"
                Label3.Text = "€ net"
                Label6.Text = "Montant en €"


            Case Else
                Label1.Text = "Data" 'Date
                Label10.Text = "Sede Amministrativa"
                Label14.Text = "Conto da addebitare"
                Label15.Text = "N° transazione"
                Label18.Text = "Spese in €"
                Label2.Text = "Progetto"
                Label20.Text = "Lordo ricevuto"
                Label21.Text = "Acquisto valuta"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Valuta"
                Label24.Text = "Conto delle spese"
                Label25.Text = "Conto da accreditare"
                Label26.Text = "N° transazione"
                Label27.Text = "BADGE"
                Label3.Text = "Netto €"
                Label6.Text = "Ammontare in €"

        End Select
    End Sub
End Class
