' Event handlers for a payment-order form that lets the user pick a bank account and currency,
' check the beneficiary fields and save the payments under a numbered batch. The handlers share
' state through variables outside these methods rather than through parameters: the query text in
' sql, the chosen account in C_banca, the currencies C_Valuta and C_ValutaB, the mode flags
' P_Estero and P_Sepa, and the batch number C_numerodistinta. Shown fills the lookup combos and
' seeds C_numerodistinta from the highest stored batch number, and the save button reuses that
' number or fetches a new one when it is empty. Toggling the foreign checkbox, or pressing F8 or
' F9 in the bank combo, reloads the account list with filters that depend on Id_StatoGlobale and
' the mode flags.
Imports ADODB
Imports System.ComponentModel

Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches between foreign and domestic mode. Checking the box turns SEPA mode off and reloads
    ''' both the currency list and the account list. Unchecking it limits currencies to 1001, but
    ''' the selected account can switch foreign mode back on.
    ''' </summary>
    Private Sub CheckEstero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckEstero.Click
        If CheckEstero.CheckState = CheckState.Checked Then
            P_Estero = True
            P_Sepa = False
            CheckSepa.CheckState = CheckState.Unchecked
            ' In foreign mode the currency combo gets the full list from StringaDcValute instead
            ' of only currency 1001.
            sql = StringaDcValute()
            CaricaCB(DcValute, sql, "descrizione", "id")
            sql = "SELECT "
            sql = sql & vbCrLf & " C.idconto "
            sql = sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
            sql = sql & vbCrLf & " ,C.IdGruppi"
            sql = sql & vbCrLf & " ,BS.IdValuta"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " conti C"
            sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
            sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
            sql = sql & vbCrLf & " where "
            ' Id_StatoGlobale = 1 lists accounts in group C.IV.1.1, advance accounts, or accounts
            ' of site 1; any other value lists group C.IV.1.2 or sites above 1. Unlike the F8/F9
            ' lists, no currency or SEPA filter is added here.
            If Id_StatoGlobale = 1 Then
                sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
            Else
                sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' )  Or (BS.Idsede > 1 ))"
            End If
            ' Accounts whose accounting group has BExcl = 1 are dropped, and the ordering keeps
            ' accounts of the same group and currency together.
            sql = sql & vbCrLf & " And Not GC.BExcl = 1"
            sql = sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
            CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            ' The combo text is set from C_banca so the account already chosen still shows after
            ' the reload; C_banca itself is not changed.
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)
        Else
            P_Estero = False
            ' Domestic mode offers only currency 1001 and sets C_Valuta to it.
            sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
            CaricaCB(DcValute, sql, "descrizione", "id")
            C_Valuta = 1001
            ' C_ValutaB is refreshed from the account only when one is selected; otherwise it
            ' keeps whatever value it held before.
            If Not IsNt(C_banca) Then
                C_ValutaB = F_ValutaBanca(C_banca)
            End If
            ' Example: with an account whose currency is 1002, the checkbox is checked again,
            ' foreign mode is restored, the full currency list is reloaded and both C_Valuta and
            ' the combo text are set to 1002.
            If C_ValutaB > 1001 Then
                CheckSepa.CheckState = CheckState.Unchecked
                CheckEstero.CheckState = CheckState.Checked
                P_Sepa = False
                P_Estero = True
                sql = StringaDcValute()
                CaricaCB(DcValute, sql, "descrizione", "id")
                C_Valuta = C_ValutaB
                DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
            End If
            ' With an account selected the handler returns here, so the currency texts and
            ' CaricaDcBitem below run only in foreign mode or when no account is chosen.
            If Not IsNt(C_banca) Then
                ' An account that fails F_Sepa also forces foreign mode back on, even when its
                ' currency is 1001.
                If Not F_Sepa(C_banca) Then
                    CheckSepa.CheckState = CheckState.Unchecked
                    CheckEstero.CheckState = CheckState.Checked
                    P_Sepa = False
                    P_Estero = True
                End If
                C_ValutaB = F_ValutaBanca(C_banca)
                Exit Sub
            End If
        End If
        ' Both the currency combo and the Valuta label show the description of C_ValutaB, which in
        ' foreign mode can still come from an earlier account.
        If Not IsNt(C_ValutaB) Then
            DcValute.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
        End If

        If Not IsNt(C_ValutaB) Then
            Valuta.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaB)

        End If
        CaricaDcBitem()
    End Sub

    ''' <summary>
    ''' Stretches the header label and the tab control to the form, then sizes the grids and the
    ''' progress bar from the tab control, so the tab control has to be resized first. Any error is
    ''' skipped and the next line still runs.
    ''' </summary>
    Private Sub PagamentiEmissione4_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        Label21.Width = Width
        ' The height is not among the specified bounds, so the 0 passed for it is ignored and the
        ' label keeps its height while being pinned at 0,0.
        Label21.SetBounds(0, 0, Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        TabControl2.Height = Me.Height - 50 - TabControl2.Top
        TabControl2.Width = Me.Width - 20
        DataGrid1.Width = TabControl2.Width - 30
        DataGrid1.Height = TabControl2.Height - 30 - DataGrid1.Top
        ' DataGrid2 gets only a new width; its height is left as it is.
        DataGrid2.Width = TabControl2.Width - 30
        DataGridView1.Width = TabControl2.Width - 30
        DataGridView1.Height = TabControl2.Height - 30 - DataGridView1.Top
        ProgressBar1.Width = TabControl2.Width - 50
    End Sub

    ''' <summary>
    ''' Runs after the form first appears. It fills the country, site and open-project combos, shows
    ''' the SIA and CBI codes in both pairs of boxes and resets the inputs. It then loads the
    ''' highest batch number with Manuale = 2 into C_numerodistinta, which stays 0 when there are no
    ''' such rows or the maximum is NULL.
    ''' </summary>
    Private Sub PagamentiEmissione4_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error Resume Next
        C_numerodistinta = 0
        CaricaCB(DcStati, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        C_SIA.Text = F_CodSia()
        C_CBI.Text = F_CodCbi()
        C_SIA1.Text = F_CodSia()
        C_CBI1.Text = F_CodCbi()
        sql = "Select idsede, città from elencosedi order by città"
        CaricaCB(ComboSede, sql, "Città", "idsede")
        CaricaCB(DcProgetto, "SELECT id,titolobreve from Progetti where chiuso=0 order by titolobreve", "titolobreve", "Id")
        Azzera()
        With rrcd0
            sql = "SELECT Max(NumeroDistinta) as Numero from FornitoriPreparaPagamentiManServer WHERE Manuale = 2"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("numero").Value) Then
                    C_numerodistinta = .Fields("numero").Value
                End If
            End If
            .Close()
        End With
        ' Layout and totals are worked out after the data is loaded. When Id_Distinta holds a
        ' value, that batch is shown and the third tab is selected.
        RidimensioBanche()
        Ridimensiona()
        CalcolaTotali()
        If Not IsNt(Id_Distinta) Then
            VisualizzaDistinta()
            TabControl2.SelectedTab = TabPage3
        End If
        ' Because of On Error Resume Next, a failure in any step above still reaches this line, so
        ' the form is always re-enabled.
        Me.Enabled = True
    End Sub

    Private Sub PagamentiEmissione4_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Back_Form runs on every close, whether from Command4, Button4 or the window's close box.
        Back_Form()
    End Sub

    ''' <summary>
    ''' Checks the required input in order and stops at the first gap, showing a message and putting
    ''' focus on that field. A missing bank returns without a message. IBAN is required only outside
    ''' foreign mode and SWIFT only inside it.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(C_banca) Then
            Exit Sub
        End If
        If IsNt(C_progR) Then
            Call MsgBox(S_MancaProgetto)
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(C_sedeCom) Then
            Call MsgBox(S_MancaSede)
            ComboSede.Focus()
            Exit Sub
        End If
        If Not CheckEstero.Checked Then
            If DIban.Text = "" Then
                MsgBox(S_MancaCampoObbl)
                DIban.Focus()
                Exit Sub
            End If
        End If
        If DCCorr.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            DCCorr.Focus()
            Exit Sub
        End If
        If Not CheckEstero.Checked And DIban.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            DIban.Focus()
            Exit Sub
        End If
        If CheckEstero.Checked And DSwift.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            DSwift.Focus()
            Exit Sub
        End If
        If NomeBD.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            NomeBD.Focus()
            Exit Sub
        End If
        If Intestatario.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            Intestatario.Focus()
            Exit Sub
        End If
        If Description.Text = "" Then
            Call MsgBox(S_MancaCampoObbl)
            Description.Focus()
            Exit Sub
        End If
        If IsNt(C_Valuta) Then
            Call MsgBox(S_MancaValuta)
            DcValute.Focus()
            Exit Sub
        End If
        SalvaAnagrafica()
        ' A batch number is requested only when none is held, so a value already in
        ' C_numerodistinta, including the maximum loaded in Shown, is reused.
        If IsNt(C_numerodistinta) Then
            C_numerodistinta = F_NumeroDistintaPagamento()
        End If
        Salvataggio()
        ' This UPDATE has no batch filter: every row of the table whose IdValuta equals IdValutaOr
        ' gets ImportoPagamentoVal copied from ImportoPagamento.
        sql = " UPDATE FornitoriPreparaPagamentiManServer SET ImportoPagamentoVal=ImportoPagamento"
        sql = sql & vbNewLine & "  WHERE IdValuta = IdValutaOr"
        cn.Execute(sql)
        Azzera()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Id_Distinta is set to 0 before closing, while Command4 closes without changing it.
        Id_Distinta = 0
        Close()
    End Sub

    Private Sub DcBanca_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBanca.SelectionChangeCommitted
        ' SelectedValue is Nothing when no list item is chosen. Otherwise its id becomes C_banca
        ' and VisualizzaBanca loads that account before focus moves to IbanSwift.
        If DCBanca.SelectedValue Is Nothing Then Exit Sub
        C_banca = DCBanca.SelectedValue
        DCBanca.Text = DCBanca.GetItemText(DCBanca.SelectedItem)
        VisualizzaBanca()
        IbanSwift.Focus()
    End Sub

    Private Sub DCBanca_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DCBanca.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) and Tab (9) are consumed. If an account is already chosen, CaricaDcBitem runs
        ' and focus moves on. Other keys go through as normal typing.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNt(C_banca) Then
                CaricaDcBitem()
                IbanSwift.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 reloads the account list filtered by the typed text in NomeConto or ContoReport, and F9
    ''' reloads it without that text filter. Both apply only when Shift is not held and pick their
    ''' base filter from Id_StatoGlobale, as CheckEstero_Click does. SEPA mode keeps only accounts
    ''' whose country has Sepa=1.
    ''' </summary>
    Private Sub DcBanca_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBanca.KeyUp
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            If Id_StatoGlobale > 1 Then
                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2')  Or (BS.Idsede > 1 ))"
                sql = sql & vbCrLf & " AND not GC.BExcl = 1"
                ' Single quotes in the typed text are doubled so the LIKE literal stays closed,
                ' and the text may match anywhere in either column.
                sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DCBanca.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DCBanca.Text, "'", "''") & "%' )"
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & " order by C.nomeconto"
                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            Else
                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & "(( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
                ' Outside Id_StatoGlobale > 1, either P_euro or P_Sepa limits the accounts to
                ' currency 1001.
                If P_euro Or P_Sepa Then
                    sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
                End If
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
                sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DCBanca.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DCBanca.Text, "'", "''") & "%' )"
                sql = sql & vbCrLf & " order by C.nomeconto"
                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            End If
            ' The search text is replaced with the name of the current C_banca, and any error in
            ' that lookup is ignored.
            On Error Resume Next
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
            If Id_StatoGlobale > 1 Then
                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' )  Or (BS.Idsede > 1 ))"
                sql = sql & vbCrLf & " AND not GC.BExcl = 1"
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & " order by C.nomeconto"
                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            Else
                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & "(( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
                If P_euro Or P_Sepa Then
                    sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
                End If
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
                sql = sql & vbCrLf & " order by C.nomeconto"
                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            End If
            ' As with F8, the name of the current C_banca goes back into the combo, and errors in
            ' the lookup are skipped.
            On Error Resume Next
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)
        End If
    End Sub

End Class
