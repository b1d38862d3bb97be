' Builds a work table of balance-sheet rows for an automatic closing and lets the user mark rows
' in it through the Spunta flag, using keyboard shortcuts on DataGrid1. Load drops and recreates
' the table, whose name includes NomePc, and fills the sede and account combos. It closes the form
' when either transitional account is missing. Each shortcut sends UPDATE statements against
' NomeTabella through EseguiSqlComm and then calls Ridimensiona; several also call CalcolaTotali.
' The DataReg date must pass validation with Enter before Inizializza runs, and focus then moves
' to Descrizione and on to Command3.
Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		' Errors are skipped at the failing statement, so a grid with no current row does not stop
		' the handler; only the Ctrl+P block switches to ErrGestione.
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
        ' The scroll position and current row index go into the form-level fields PosStart1 and
        ' PosDgv1 before any key is acted on.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			' The height applies to the rows shown and to rows created after this. F12 ends the
			' handler without touching Spunta.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
		On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		' PosDgv1 is reset first so that, if CurrentRow is Nothing and the next line fails under
		' Resume Next, it holds 0 rather than the earlier index.
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		' VB's And binds tighter than Or, so this fires on Ctrl+[ or on F3 alone, whether or not
		' Ctrl is held.
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
            MsgBox("<Ctrl> + C - Rimuove le righe del conto" & vbNewLine & "<Ctrl> + S - Include le righe del conto" & vbNewLine & "<Ctrl> + P - Ripristina inizio" & vbNewLine & "<Ctrl> + A - Aggiungi il conto con la sede di competenza" & vbNewLine & "<Ctrl> + B - Rimuovi il conto con la sede di competenza" & vbNewLine & S_InfoCtrlX_UnSelectAll() & vbNewLine & S_InfoCtrlZ_SelectAll() & vbNewLine)
            Exit Sub
        End If

        On Error Resume Next
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.P Then
			' From here a failing statement jumps to ErrGestione, which shows the message and
			' resumes at the next statement, so one failed UPDATE does not stop the rest.
			On Error GoTo ErrGestione
			' All flags are cleared first; every later UPDATE in this block only sets Spunta to 1,
			' so the final marks are the union of the rules below.
			sql = "Update " & NomeTabella
			sql = sql & vbNewLine & " set spunta = 0 "
            EseguiSqlComm(sql)

            ' Marks rows whose idConto and idContatto group nets EuroDepositi minus EuroPrelievi
            ' to zero; e.g. a 100 deposit and a 100 withdrawal for the same account and contact
            ' give 0, so both rows are marked. The C_Sede filter is appended outside the subquery,
            ' so it limits which rows get marked while the sum still covers every sede.
            sql = "Update " & NomeTabella
            sql = sql & vbNewLine & " set spunta = 1 "
			sql = sql & vbNewLine & " where exists ("
            sql = sql & vbNewLine & " Select idconto, idcontatto from " & NomeTabella & " P "
            sql = sql & vbNewLine & " where "
			sql = sql & NomeTabella & ".idConto = p.idConto   and P.idcontatto =" & NomeTabella & ".idContatto "
			sql = sql & vbNewLine & " group by p.idConto, IdContatto"
			sql = sql & vbNewLine & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
            sql = sql & vbNewLine & " ) "

            If Not IsNt(C_Sede) Then
                sql = sql & vbNewLine & " AND idsedecompetenza = " & C_Sede
            End If
            EseguiSqlComm(sql)

            ' Same zero test, but the group is also split by idprogettorendiconto, so an account
            ' and contact that balance within one project are marked even when their overall sum
            ' is not zero; no sede filter applies here.
            sql = "Update " & NomeTabella
            sql = sql & vbNewLine & " set spunta = 1 "
            sql = sql & vbNewLine & " where exists ("
            sql = sql & vbNewLine & " Select idconto, idcontatto from " & NomeTabella & " P "
            sql = sql & vbNewLine & " where "
            sql = sql & NomeTabella & ".idConto = p.idConto   and P.idcontatto =" & NomeTabella & ".idContatto "

            sql = sql & vbNewLine & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
            sql = sql & vbNewLine & " group by p.idConto, IdContatto, idprogettorendiconto"
            sql = sql & vbNewLine & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
            sql = sql & vbNewLine & " ) "
            EseguiSqlComm(sql)

            ' Marks rows whose contact has a zero Euro balance in Saldisedecontatti for the row's
            ' own sede; with C_Sede set, the inner query is also tied to that sede, so rows of
            ' other sedi are not marked by this rule.
            sql = "update " & NomeTabella & " set spunta = 1 where "
			sql = sql & vbNewLine & " exists (select Euro from Saldisedecontatti"
            sql = sql & vbNewLine & " where idcontatto = " & NomeTabella & ".idcontatto"
            sql = sql & vbNewLine & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
            If Not IsNt(C_Sede) Then
                sql = sql & vbNewLine & " AND idsedecompetenza = " & C_Sede
            End If
            sql = sql & vbNewLine & " and euro = 0) "
            EseguiSqlComm(sql)

            ' Project-level zero balance per contact from Saldiprogetticontatti, taken only from
            ' lines with a positive idcontatto there.
            sql = "update " & NomeTabella & " set spunta = 1 where "
			sql = sql & vbNewLine & " exists (select idprogettorendiconto from Saldiprogetticontatti"
            sql = sql & vbNewLine & " where  idcontatto = " & NomeTabella & ".idcontatto"
            sql = sql & vbNewLine & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
            sql = sql & vbNewLine & " AND idcontatto > 0"


            sql = sql & vbNewLine & " and euro = 0) "
            EseguiSqlComm(sql)

            ' Counterpart for lines without a contact: lines where idcontatto is 0 are matched on
            ' idconto and project instead.
            sql = "update " & NomeTabella & " set spunta = 1 where "
            sql = sql & vbNewLine & " exists (select idprogettorendiconto from Saldiprogetticontatti"
            sql = sql & vbNewLine & " where idconto = " & NomeTabella & ".idconto"
            sql = sql & vbNewLine & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
            sql = sql & vbNewLine & " AND idcontatto = 0"
            sql = sql & vbNewLine & " and euro = 0) "
            EseguiSqlComm(sql)

            ' Groups by account, contact and badge within the row's project; a null badge never
            ' matches the equality and is excluded by the HAVING clause. Here the C_Sede filter
            ' sits inside the subquery, so it limits the rows summed, not the rows marked.
            sql = "update " & NomeTabella & " set spunta = 1 "
            sql = sql & vbNewLine & " where exists ("
            sql = sql & vbNewLine & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
            sql = sql & vbNewLine & " where "
            sql = sql & vbNewLine & " idConto = " & NomeTabella & ".idConto   "
            sql = sql & vbNewLine & " and badge =" & NomeTabella & ".badge"
            sql = sql & vbNewLine & " and idprogettorendiconto=" & NomeTabella & ".idprogettorendiconto"
            If Not IsNt(C_Sede) Then
                sql = sql & vbNewLine & " AND idsedecompetenza = " & C_Sede
            End If
            sql = sql & vbNewLine & " group by idConto, IdContatto, Badge"
            sql = sql & vbNewLine & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0   and not badge is null"
            sql = sql & vbNewLine & " ) "
            EseguiSqlComm(sql)

            Ridimensiona()
        End If
		
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.S Then
            ' N_riga takes the current row's idtransazione; the flag is set on every row with the
            ' same account and contact, across all sedi and badges.
            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

            sql = "update " & NomeTabella & " set spunta = 1 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value & " " & "and idContatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value
            EseguiSqlComm(sql)

            Ridimensiona()
        End If
		
		' Ctrl+C ends the handler without changing any flag.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.C And eventArgs.Control Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.N Then
            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

            ' Ctrl+N clears the flag on every row sharing the current row's account and contact.
            sql = "update " & NomeTabella & " set spunta = 0 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value & " " & "and idContatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value
            EseguiSqlComm(sql)

            Ridimensiona()
        End If
		
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
			' Ctrl+B also limits the clearing to the row's sede competenza and, when the row has a
			' badge, to that badge; single quotes are doubled so the value stays one SQL literal,
			' e.g. AB'1 becomes 'AB''1'.
			sql = "update " & NomeTabella & " set spunta = 0 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value & " " & "and idContatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value & " and idsedecompetenza = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
			If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) = False Then
				sql = sql & vbNewLine & " and badge = '" & Replace(Convert.ToString(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value), "'", "''") & "'"
			End If
			
            EseguiSqlComm(sql)

            Ridimensiona()
        End If
		
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
			' Answering No leaves every flag as it was.
			If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = MsgBoxResult.No Then Exit Sub
			sql = "update " & NomeTabella & " set spunta = 0 "
            EseguiSqlComm(sql)
            CalcolaTotali()

            Ridimensiona()
		End If
		
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.A Then
            On Error Resume Next

            N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
			' Ctrl+A sets the flag for the current row's account, contact and sede competenza,
			' narrowed by the Badge cell of row C_rig when that cell is not empty.
			sql = "update " & NomeTabella & " set spunta = 1 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value & " " & "and idContatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value & " and idsedecompetenza = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
			If IsNt(DataGrid1.Rows(C_rig).Cells("Badge").Value) = False Then
				sql = sql & vbNewLine & " and badge = '" & Replace(Convert.ToString(DataGrid1.Rows(C_rig).Cells("Badge").Value), "'", "''") & "'"
			End If
			
			EseguiSqlComm(sql)
            CalcolaTotali()

            Ridimensiona()
		End If
		
		If eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
			If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = MsgBoxResult.No Then Exit Sub
			' Ctrl+Z clears all flags, then marks each row whose idConto occurs more than once in
			' the table; an account with one row stays unmarked, while one with three rows gets
			' all three marked.
			sql = "update " & NomeTabella & " set spunta = 0 "
            EseguiSqlComm(sql)
			
			sql = "update " & NomeTabella & " set spunta = 1 "
            sql = sql & vbNewLine & " where exists ("
            sql = sql & vbNewLine & " Select Count(idConto) as Conta from " & NomeTabella & " P "
            sql = sql & vbNewLine & " where "

            sql = sql & vbNewLine & " P.idConto =" & NomeTabella & ".idConto "
            sql = sql & vbNewLine & " group by idConto"
            sql = sql & vbNewLine & " having Count(idConto)> 1 "
            sql = sql & vbNewLine & " ) "

            EseguiSqlComm(sql)
            CalcolaTotali()

            Ridimensiona()
		End If
		Exit Sub
' Reached only from the Ctrl+P block; Resume Next continues with the statement after the one that
' failed.
ErrGestione: 
        MsgBox(Err.Description)
        Resume Next
    End Sub
	
	Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter
		
        ' The registration date depends on Data; while Data is empty, focus is sent back to it.
        If IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
		
		' An empty DataReg is prefilled from Data, and all text is selected so typing replaces it.
		If IsNothing.IsNt(DataReg.Text) Then DataReg.Text = Data.Text
        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub
	
    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (code 13) with non-empty text starts validation; other keys pass through.
		If KeyAscii = 13 Then
            If Not IsNt(DataReg.Text) Then
			    Val_Data = DataReg.Text
                ' Formatta_data sets valida; on success the value in Val_Data is written back to
                ' DataReg.
                Formatta_data(Val_Data, valida)
			
			    If valida = False Then
				    With DataReg
					    .Select(0, Len(.Text))
				    End With
				    DataReg.Focus()
			    Else
				    DataReg.Text = Val_Data
                    Dim LaDataControllo As Date = DataReg.Text
                    Dim LaDataControllo1 As Date = DataReg.Text
                    ' ControllaDate gets the same date as both bounds, the fixed Idsede and
                    ' Id_SedeGlobale; a False result shows S_WrongDate and keeps focus on DataReg.
                    Dim Idsede As Double = 10000001
                    If ControllaDate(LaDataControllo, LaDataControllo1, Idsede, Id_SedeGlobale) = False Then
					    Call MsgBox(S_WrongDate(), vbOKOnly)
					    DataReg.Focus()
                    Else
                        ' Inizializza runs only after the date has passed both checks.
                        Inizializza()

                        Descrizione.Focus()
				    End If
			    End If
            End If
        End If
        ' KeyAscii is never changed in this handler, so the character is returned as typed and
        ' Handled stays unset.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Keys.Enter and Keys.Tab have the values 13 and 9, the same as the carriage return and
        ' tab character codes, so comparing them with the typed code works.
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            On Error Resume Next
            Command3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

	Private Sub ChiusuraPatrimonialiCAuto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        C_Sede = 0

        On Error Resume Next
        sql = "SELECT  "
		sql = sql & vbNewLine & " E.Idsede, "
		sql = sql & vbNewLine & " E.città "
		sql = sql & vbNewLine & " From elencosedi E inner join partitadoppia P on P.idsedecompetenza= e.idsede"
        ' Lists only sedi with at least one partitadoppia transaction after LaDataDef(), grouped
        ' so each appears once and sorted by città.
        sql = sql & vbNewLine & " where p.datatransazione > " & StringaData(LaDataDef())
        sql = sql & vbNewLine & " GROUP BY E.Idsede,E.città"
		sql = sql & vbNewLine & " ORDER BY E.città"
        CaricaCB(DcSedi, sql, "Città", "idSede")

        If F_UsaCaEconomico() Then
            Check2.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        Check2.CheckState = System.Windows.Forms.CheckState.Checked
        ' The table name includes NomePc, so each computer gets its own copy; an existing one is
        ' dropped and rebuilt, so flags from an earlier session are lost.
        NomeTabella = "ChiusuraAutoOng" & NomePc
        If VerificaEsisteTabella(NomeTabella) Then
            sql = "drop TABLE [" & NomeTabella & "] "
            EseguiSqlComm(sql)

        End If
        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql = sql & vbNewLine & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbNewLine & "  [idgruppo] [int] NULL ,"

        sql = sql & vbNewLine & "  [IDConto] [int] NULL ,"
        sql = sql & vbNewLine & "  [IDContatto] [int] NULL ,"
        sql = sql & vbNewLine & "  [IdValuta] [int] NULL ,"
        sql = sql & vbNewLine & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbNewLine & "  [IdProgetto] [int] NULL ,"

        ' Spunta is non-null with default 0, so inserted rows start unmarked; every shortcut works
        ' by updating this column.
        sql = sql & vbNewLine & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbNewLine & "  [idprogettorendiconto] [int] NULL ,"

        sql = sql & vbNewLine & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbNewLine & "  [IdSedeCompetenza] [int] NULL,"

        sql = sql & vbNewLine & "  [C_Valuta] [int] NULL ,"
        sql = sql & vbNewLine & "  [C_Progetto] [int] NULL ,"
        sql = sql & vbNewLine & "  [C_Amm] [int] NULL,"
        sql = sql & vbNewLine & "  [C_Comp] [int] NULL,"

        sql = sql & vbNewLine & "  [Min_Valuta] [int] NULL ,"
        sql = sql & vbNewLine & "  [Min_Progetto] [int] NULL ,"
        sql = sql & vbNewLine & "  [Min_Comp] [int] NULL,"
        sql = sql & vbNewLine & "  [Min_Amm] [int] NULL, "

        sql = sql & vbNewLine & "  [Badge] nvarchar(20) NULL"

        sql = sql & vbNewLine & ") "
        EseguiSqlComm(sql)

        On Error Resume Next
        ComboLingua.Visible = False
		
		ComboLingua.Text = Id_LinguaClient
		TraduciFormChiusuraPatrimonialiCAuto()
		' The account combo shows each conto that appears in ContaPatrimonialiOng once, as
		' ContoReport followed by NomeConto.
		sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
		sql = sql & vbNewLine & " FROM        conti AS P INNER JOIN"
		sql = sql & vbNewLine & " ContaPatrimonialiOng ON ContaPatrimonialiOng.idconto = P.IdConto"
		sql = sql & vbNewLine & " GROUP BY P.IdConto, P.ContoReport + ' ' + P.NomeConto"
		sql = sql & vbNewLine & " order by  P.ContoReport + ' ' + P.NomeConto"
		
        CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
		
        On Error Resume Next
        C_Sede = 0
        C_Conto = 0
		' An empty Data defaults to 31 December of the year after F_DataBilancio's year; a balance
		' year Y gives 31 December of Y+1.
		If IsNt(Data.Text) Then
			Data.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
		End If


        ' The economic transitional account is checked first, then the patrimonial one; if either
        ' is missing the form warns and closes, and Ridimensiona and CalcolaTotali run only when
        ' both exist.
        If IsNothing.IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
        Else
            If IsNothing.IsNt(F_IdContoTransitorio()) Then
                MsgBox(S_WarnTransitorioPatr)
                Me.Close()
            Else


                Ridimensiona()
                CalcolaTotali()

                DataCombo2.Focus()

                Exit Sub
            End If
        End If
    End Sub

	Private Sub ChiusuraPatrimonialiCAuto_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error Resume Next
        ' The grid and progress bar keep a 29-pixel margin; a form width of 800 gives 771.
        DataGrid1.Width = Me.Width - 29
        ProgressBar1.Width = Me.Width - 29
		Label21.Width = Me.Width
		' BoundsSpecified omits Height, so the 0 passed for height is ignored and the label keeps
		' its height while spanning the top edge.
		Label21.SetBounds((0), (0), (Me.Width),(0), Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		' The grid stretches to 40 pixels above the form's bottom; a height of 600 with Top 100
		' gives 460.
		DataGrid1.Height = Me.Height - DataGrid1.Top - 40
    End Sub

    Private Sub ChiusuraPatrimonialiCAuto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Back_Form is called on close, with any error from it skipped.
        Back_Form()


    End Sub
End Class
