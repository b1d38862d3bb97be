' Holds filter choices over rows of the table named by NomeContabilità (aliased P) and turns them
' into SQL WHERE text. The Load handler seeds the account, project and supplier fields from
' outside values, fills the branch and currency combos and sets the start date to F_DataEsercizio;
' the currency combo handlers then change C_Valuta and call VisualizzaFiltri. F_Filtra builds the
' non-date conditions from the fields and check boxes. The date functions build a separate
' fragment that opens with ' and ' when F_Filtra already produced a where, so callers append it
' after F_Filtra's text. Check2 picks the compared date column in every date function.
Partial Friend Class EsportaInExcel
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Filter state read by F_Filtra; each value for which IsNothing.IsNt is false adds one
	''' condition there. Load and the Delete key put values back to 0, and Pos2 is only ever reset.
	''' </summary>
	Dim C_Progetto, C_Valuta, C_Conto, C_tipo, C_Sede, C_SedeAmm, Pos2 As Double
	Dim C_Fornitore As Double

    ''' <summary>
    ''' Kept hidden; Load writes Id_LinguaClient into its text just before TraduciFormEsportaInExcel
    ''' runs.
    ''' </summary>
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Stores the picked currency id as the filter, rewrites the visible text from the selected
    ''' item, refreshes the filter display and moves focus on. A null SelectedValue exits early and
    ''' leaves the previous C_Valuta in place.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted


        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        VisualizzaFiltri()
        DataCombo1.Focus()
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets typing replace the current currency text instead of
    ''' appending to it.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter only refreshes the display and moves focus; C_Valuta itself changes only through
    ''' SelectionChangeCommitted or the Delete key.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            VisualizzaFiltri()
            DataCombo1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Delete without Shift puts C_Valuta back to 0, the same value Load uses to reset it, and
    ''' refreshes the display.
    ''' </summary>
    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            VisualizzaFiltri()
        End If
    End Sub

    Private Sub MovimentiFiltri_Pd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Label31.Visible = True
        Label32.Visible = True
        Label34.Visible = True
        Label35.Visible = True
        Label36.Visible = True
        Label38.Visible = True
        Label39.Visible = True
        Label40.Visible = True
        Label41.Visible = True
        Check8.Visible = True
        Check9.Visible = True
        Check10.Visible = True
        Check11.Visible = True
        Check12.Visible = True
        Check14.Visible = True
        Check15.Visible = True
        Check16.Visible = True
        Check17.Visible = True
        Label31.Visible = True
        Label32.Visible = True
        Label34.Visible = True
        Label35.Visible = True
        Label36.Visible = True
        Label38.Visible = True
        Label39.Visible = True
        Label40.Visible = True
        Label41.Visible = True
        Check8.Visible = True
        Check9.Visible = True
        Check10.Visible = True
        Check11.Visible = True
        Check12.Visible = True
        Check14.Visible = True
        Check15.Visible = True
        Check16.Visible = True
        Check17.Visible = True
        ' Branch, type and competence-branch filters start cleared on every load.
        C_Sede = 0
        C_tipo = 0
        C_SedeCompetenza = 0
        Pos2 = 0

        ' Only values that IsNt does not treat as empty overwrite the fields; otherwise the field
        ' keeps whatever it already holds.
        If Not IsNothing.IsNt(Id_conto) Then
            C_Conto = Id_conto
        End If
        If Not IsNothing.IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
        End If
        If Not IsNothing.IsNt(Id_Fornitore) Then
            C_Fornitore = Id_Fornitore
        End If


        ' Both transaction-number bounds start at 0; F_Filtra adds the numerotransazione range
        ' only when both texts are numeric.
        N_Fine.Text = 0
        N_Inizio.Text = 0

        ' Dates are cleared before the combos load, then the start is set to the exercise start
        ' from F_DataEsercizio while the end stays empty.
        DataInizio.Text = ""
        DataFine.Text = ""
        CaricaPConti()
        CaricaIdFornitori()
        DataInizio.Text = F_DataEsercizio()
        ' From here on errors are ignored, so a failing combo query or translation leaves the form
        ' partly filled instead of stopping the load.
        On Error Resume Next

        DataCombo1.Refresh()

        ' Branches are listed by city; CaricaCB receives the display column and the value column.
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")

        On Error Resume Next
        ' Only currencies used in the ledger table appear: the GROUP BY gives one row per
        ' IdValuta, and the left join leaves the description empty when valute has no matching
        ' row.
        sql = " SELECT  " + NomeContabilità + " .IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " FROM " + NomeContabilità + "  left JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = " + NomeContabilità + " .IdValuta"
        sql = sql & vbCrLf & " GROUP BY " + NomeContabilità + " .IdValuta, valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY valute.Descrizione"
        CaricaCB(DCValute, sql, "descrizione", "idValuta")

        ' Reset again after the combos are filled, so the form opens with no branch or currency
        ' filter whatever happened while loading.
        C_Sede = 0
        C_Valuta = 0

        ' Runs after the resets, so the display shows the cleared branch and currency.
        VisualizzaFiltri()
        On Error Resume Next
        ComboLingua.Visible = False

        ComboLingua.Text = Id_LinguaClient
        TraduciFormEsportaInExcel()
        On Error Resume Next
        Ripeti = True

    End Sub

    ''' <summary>
    ''' Builds the WHERE text from the filter fields and check boxes, one condition per active
    ''' filter. Each step searches the text for 'where' to choose ' where ' or ' and ', so step
    ''' order only sets the order of conditions. Example: C_Valuta 3 and C_Sede 2 with nothing else
    ''' set give ' where p.idValuta = 3 and p.idsede = 2', with line breaks between parts. With no
    ''' active filter the result is an empty string.
    ''' </summary>
    Private Function F_Filtra()
        Dim StringaAgg As String = ""
        F_Filtra = ""

        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsedecompetenza = " & C_SedeCompetenza
        End If
        If IsNothing.IsNt(C_Valuta) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idValuta = " & C_Valuta
        End If

        If IsNothing.IsNt(C_SedeAmm) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsedeamm = " & C_SedeAmm

        End If
        If IsNothing.IsNt(C_Sede) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " p.idsede = " & C_Sede

        End If

        ' Both bounds must be present and numeric; a single bound adds nothing, and the two texts
        ' are placed into the SQL as typed.
        If IsNothing.IsNt(N_Inizio) = False And IsNumeric(N_Inizio.Text) = True And IsNothing.IsNt(N_Fine) = False And IsNumeric(N_Fine.Text) = True Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & "  numerotransazione between " & N_Inizio.Text & " and " & N_Fine.Text

        End If
        
        If IsNothing.IsNt(C_Progetto) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' Check7 switches the project match from p.idprogetto to p.idprogettorendiconto.
            If Check7.CheckState = 1 Then

                StringaAgg = StringaAgg & vbCrLf & " p.idprogettorendiconto = " & C_Progetto

            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idprogetto = " & C_Progetto

            End If

        End If
        ' The group filter reads Id_gruppoMastro directly rather than a field of this form.
        If IsNothing.IsNt(Id_gruppoMastro) = False Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " p.idgruppo = " & Id_gruppoMastro

        End If

        If IsNothing.IsNt(C_Fornitore) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            ' With Check6, a row passes when any row of the same transaction and branch carries
            ' the supplier, so every line of those transactions is kept; unchecked, the row's own
            ' idcontatto must match.
            If Check6.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " ( EXISTS"
                StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
                StringaAgg = StringaAgg & vbCrLf & "  WHERE"
                StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
                StringaAgg = StringaAgg & vbCrLf & " and ("
                StringaAgg = StringaAgg & vbCrLf & " B.idcontatto = " & C_Fornitore
                StringaAgg = StringaAgg & vbCrLf & "))) "
            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idcontatto = " & C_Fornitore
            End If
        End If
        If IsNothing.IsNt(C_Conto) = False Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' Check5 does the same for the account: the EXISTS keeps whole transactions that touch
            ' C_Conto at the same branch.
            If Check5.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " ( EXISTS"
                StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
                StringaAgg = StringaAgg & vbCrLf & "  WHERE"
                StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
                StringaAgg = StringaAgg & vbCrLf & " and ("
                StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & C_Conto
                StringaAgg = StringaAgg & vbCrLf & "))) "
            Else
                StringaAgg = StringaAgg & vbCrLf & " p.idconto = " & C_Conto
            End If
        End If
        ' The condition uses alias CC, so the query this text is appended to must provide a CC
        ' source. Unlike the other steps, it adds no line break and searches a lowercased copy for
        ' 'where'.
        If IsNothing.IsNt(C_tipo) = False Then
            If InStr(1, LCase(StringaAgg), "where") <> 0 Then
                StringaAgg = StringaAgg & " and "
            Else
                StringaAgg = StringaAgg & " where "

            End If
            StringaAgg = StringaAgg & " CC.IdTipoAnagrafica =  " & C_tipo

        End If
        ' Check3 takes precedence over Check4: with both ticked only Spunta 1 or -1 is kept, while
        ' Check4 alone keeps Spunta 0 or null.
        If Check3.CheckState = 1 Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " (P.Spunta = 1 or P.Spunta = -1) "
        ElseIf Check4.CheckState = 1 Then
            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            StringaAgg = StringaAgg & vbCrLf & " (P.Spunta = 0 or P.Spunta is null) "

        End If
        ' Check1 drops each transaction that has any row, at the same branch, on the account ids
        ' returned by Id_contoApertura, Id_contoChiusuraP or Id_contoChiusuraE.
        If Check1.CheckState = 1 Then

            If InStr(1, StringaAgg, "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If

            StringaAgg = StringaAgg & vbCrLf & " (NOT EXISTS"
            StringaAgg = StringaAgg & vbCrLf & " (SELECT Numerotransazione FROM  " + NomeContabilità + " AS B "
            StringaAgg = StringaAgg & vbCrLf & "  WHERE"
            StringaAgg = StringaAgg & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            StringaAgg = StringaAgg & vbCrLf & " and B.idsede = P.idsede)"
            StringaAgg = StringaAgg & vbCrLf & " and ("
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoApertura()
            StringaAgg = StringaAgg & vbCrLf & " or"
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            StringaAgg = StringaAgg & vbCrLf & " or"
            StringaAgg = StringaAgg & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            StringaAgg = StringaAgg & vbCrLf & "))) "


        End If
        F_Filtra = StringaAgg
    End Function

    ''' <summary>
    ''' Date fragment where a given start date is moved back to 1 January of its year. F_Filtra is
    ''' called only to pick ' where ' or ' and '. Example: a start in mid-year Y, an end given,
    ''' Check2 off and a where already present give ' and P.DataReport between ' followed by
    ''' StringaData of 1 January of Y, ' and ' and StringaData of the end.
    ''' </summary>
    Private Function F_FiltraDateSaldiPatrimoniali()
        Dim StringaAgg As String
        StringaAgg = ""
        F_FiltraDateSaldiPatrimoniali = ""
        ' Both dates: range from 1 January of the start's year through the end date.
        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            ' Check2 ticked compares datatransazione; otherwise DataReport is used.
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(CDate("01/01/" & Year(CDate(DataInizio.Text))))
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(F_DataEsercizio())
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & "  > "
            StringaAgg = StringaAgg & StringaData(F_DataBilancio())
        ElseIf Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " > "
            StringaAgg = StringaAgg & MaggioreStringaData(CDate("01/01/" & Year(CDate(DataInizio.Text))))
        End If
        F_FiltraDateSaldiPatrimoniali = StringaAgg
    End Function

    ''' <summary>
    ''' Takes the same four cases as F_FiltraDate and uses the start date as entered, so for equal
    ''' inputs it returns the same text as F_FiltraDate.
    ''' </summary>
    Private Function F_FiltraDateSaldi()
        Dim StringaAgg As String
        StringaAgg = ""
        F_FiltraDateSaldi = ""
        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(CDate(DataInizio.Text))
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(F_DataEsercizio())
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & "  > "
            StringaAgg = StringaAgg & StringaData(F_DataBilancio())
        ElseIf Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " > "
            StringaAgg = StringaAgg & MaggioreStringaData(CDate(DataInizio.Text))
        End If
        F_FiltraDateSaldi = StringaAgg
    End Function

    ''' <summary>
    ''' Date fragment over the column chosen by Check2. Both dates give a between on the two entered
    ''' dates, and only an end gives exercise start through end. Neither gives rows after
    ''' F_DataBilancio, and only a start gives rows after it via MaggioreStringaData. CDate raises
    ''' an error on text that is not a date.
    ''' </summary>
    Private Function F_FiltraDate()
        Dim StringaAgg As String
        StringaAgg = ""
        F_FiltraDate = ""
        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "

            StringaAgg = StringaAgg & StringaData(CDate(DataInizio.Text))
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(F_DataEsercizio())
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & StringaData(CDate(DataFine.Text))
        ElseIf IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & "  > "
            StringaAgg = StringaAgg & StringaData(F_DataBilancio())
        ElseIf Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            If InStr(1, F_Filtra(), "where") <> 0 Then
                StringaAgg = StringaAgg & vbCrLf & " and "
            Else
                StringaAgg = StringaAgg & vbCrLf & " where "

            End If
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " > "
            StringaAgg = StringaAgg & MaggioreStringaData(CDate(DataInizio.Text))
        End If
        F_FiltraDate = StringaAgg
    End Function
    ''' <summary>
    ''' Builds the range that comes before the chosen start date within its period, with
    ''' MaggioreStringaData of the start as the upper bound. It returns an empty string unless an
    ''' account, group or supplier filter is active, a start date is given, the start differs from
    ''' F_DataEsercizio and it is not 1 January.
    ''' </summary>
    Private Function F_FiltraDateRip()
        Dim D As Date
        Dim StringaAgg As String
        StringaAgg = ""
        F_FiltraDateRip = ""

        ' Without an account, group or supplier filter no fragment is produced.
        If IsNothing.IsNt(C_Conto) = True And IsNothing.IsNt(Id_gruppoMastro) = True And IsNothing.IsNt(C_Fornitore) = True Then Exit Function
        If IsNothing.IsNt(DataInizio.Text) = True Then Exit Function
        If CDate(DataInizio.Text) = F_DataEsercizio() Then Exit Function
        If IsNothing.IsNt(DataInizio.Text) = False And CDate(DataInizio.Text) = F_DataEsercizio() Then Exit Function
        If IsNothing.IsNt(DataInizio.Text) = True And IsNothing.IsNt(DataFine.Text) = False Then Exit Function
        ' A start on 1 January has no earlier days in its year to cover, so nothing is added.
        If Day(CDate(DataInizio.Text)) = 1 And Month(CDate(DataInizio.Text)) = 1 Then Exit Function
        If InStr(1, F_Filtra(), "where") <> 0 Then
            StringaAgg = StringaAgg & vbCrLf & " and "
        Else
            StringaAgg = StringaAgg & vbCrLf & " where "

        End If
        ' After the guards the start differs from the exercise date, so exactly one branch runs. A
        ' later start ranges from F_DataEsercizio up to the start.
        If IsNothing.IsNt(DataInizio.Text) = False And CDate(DataInizio.Text) > F_DataEsercizio() Then
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            StringaAgg = StringaAgg & StringaData(F_DataEsercizio())
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & MaggioreStringaData(CDate(DataInizio.Text))


        ElseIf CDate(DataInizio.Text) < F_DataEsercizio() Then
            If Check2.CheckState = 1 Then
                StringaAgg = StringaAgg & vbCrLf & " P.datatransazione "
            Else
                StringaAgg = StringaAgg & vbCrLf & " P.DataReport "

            End If
            StringaAgg = StringaAgg & vbCrLf & " between "
            ' An earlier start uses 1 January of its own year as the lower bound; for example, a
            ' start in March of year Y gives 1 January of Y.
            D = DateSerial(Year(CDate(DataInizio.Text)), 1, 1)
            StringaAgg = StringaAgg & StringaData(D)
            StringaAgg = StringaAgg & vbCrLf & " and "
            StringaAgg = StringaAgg & MaggioreStringaData(CDate(DataInizio.Text))


        End If

        F_FiltraDateRip = StringaAgg
    End Function


End Class
