' Shows and corrects one pay envelope, identified by Id_Busta. On load the form fills its lookup
' combos and reads the envelope's detail row to set the project. Ridimensiona then lists the
' envelope's payment rows in DataGrid2. totale_busta recomputes gross pay, net pay, total payments
' and the remaining balance from the deposit, charge and IRPEF text boxes plus a sum query over
' the payment table. The form depends on shared state set elsewhere, such as Id_Busta,
' Sede_Passaggio, the connections cn and cs and the recordset rrcd0, and it clears N_transizione
' and Sede_Passaggio when it closes.
Imports System.Data.SqlClient
Partial Friend Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ridimensiona reloads the current envelope's payment rows into DataGrid2 and sets each
    ''' column's layout by position, so the SELECT order must match the indexes used below: 0 and 1
    ''' are the two dates, 2 the currency name, 3 and 4 the amounts, 5 the description, 6 the
    ''' account name, 7 the transaction number and 8 to 13 the identifiers, which stay hidden.
    ''' </summary>
    Public Sub Ridimensiona()
        sql = "SELECT "
        sql = sql & vbCrLf & " T.DataReport,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " V.descrizione,"
        sql = sql & vbCrLf & " T.ImportoPrelievi,"
        sql = sql & vbCrLf & " T.EuroPrelievi,"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.numerotransazione, "
        sql = sql & vbCrLf & " T.IdValuta,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " T.idsede, "
        sql = sql & vbCrLf & " T.idsedeamm, "
        sql = sql & vbCrLf & " T.idsedelocale, "
        sql = sql & vbCrLf & " T.id "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((busteTestaPagamento AS T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " left JOIN "
        sql = sql & vbCrLf & " valute AS V ON T.IDvaluta = V.Id"
        ' Id_Busta is concatenated into the text, so the grid holds only the rows of that one
        ' envelope.
        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " T.DataReport,"
        sql = sql & vbCrLf & " T.Datapagamento, "
        sql = sql & vbCrLf & " V.descrizione,"
        sql = sql & vbCrLf & " T.ImportoPrelievi,"
        sql = sql & vbCrLf & " T.EuroPrelievi,"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.Ref_nr,"
        sql = sql & vbCrLf & " T.IDConto,"
        sql = sql & vbCrLf & " T.idsede, "
        sql = sql & vbCrLf & " T.idsedeamm, "
        sql = sql & vbCrLf & " T.idsedelocale, "
        sql = sql & vbCrLf & " T.id "

        Apri_Cs()
        Dim dtPagamenti As New DataTable
        Command02 = cs.CreateCommand()
        Command02.CommandText = sql
        ' The query text is stored in StringaExportDataGrid2 for use outside this method.
        StringaExportDataGrid2 = Command02.CommandText
        dtPagamenti.Clear()
        ' Load reads the whole result into the table before the command is disposed and the
        ' connection is closed by Cs_close.
        dtPagamenti.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        ' Binding through a BindingSource lets each header be swapped for an auto-filter header
        ' cell below, which wraps the existing header cell.
        Dim bsPagamenti As New BindingSource(dtPagamenti, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bsPagamenti
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        ' The grid is made read-only after binding, and each column is then made read-only too, so
        ' rows cannot be edited in place.
        DataGrid2.ReadOnly = True

        ' From here on errors are skipped, so a missing column index or an out-of-range scroll
        ' position does not stop the rest of the layout.
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next

        With DataGrid2
            .Columns(0).Width = 70
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).Width = 70
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).Width = 50
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).HeaderText = "Valuta"
            .Columns(3).Width = 100
            .Columns(3).HeaderText = "Importo"
            .Columns(4).Width = 80
            .Columns(4).HeaderText = "  €"
            .Columns(5).Width = 220
            .Columns(6).Width = 190
            .Columns(7).HeaderText = "N.Reg."
            .Columns(7).Width = 70
            .Columns(8).Visible = False
            .Columns(9).Visible = False
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(12).Visible = False
            .Columns(13).Visible = False
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Amounts show with digit grouping and two decimals; for example, 1234.5 displays as
            ' 1.234,50 under a comma-decimal culture.
            .Columns(3).DefaultCellStyle.Format = "#,##0.00"
            .Columns(4).DefaultCellStyle.Format = "#,##0.00"
            On Error Resume Next
            ' When a saved position PosStart2 exists, the grid scrolls back to it and clears the
            ' selection on the first visible row, on row 0 and on row PosDgv2.
            If Not IsNt(PosStart2) Then
                .FirstDisplayedScrollingRowIndex = PosStart2
                .Rows(.FirstDisplayedScrollingRowIndex).Selected = False
                .Rows(0).Selected = False
                .Rows(PosDgv2).Selected = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Load fills the combos, reads the detail row to find the project, shows the envelope through
    ''' Visualizza and Ridimensiona, computes the spent budget and finally checks the envelope dates
    ''' against the project.
    ''' </summary>
    Private Sub GestioneBustePagaLocoCorrezione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormGestioneBustePagaLocoCorrezione()
        Errore_Dati = False
        percentualeprogetto = 100

        On Error Resume Next

        ComboLingua.Visible = False
        ' The language combo stays hidden but still carries the client language in its text.
        ComboLingua.Text = Id_LinguaClient

        ' Only the visibility of the administrative-site combo and its label depends on
        ' UsaSedeAmm; the combo is enabled in both branches.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Enabled = True
            ComboSedeAmm.Visible = True
            LabelSa.Visible = True
        Else
            ComboSedeAmm.Enabled = True
            ComboSedeAmm.Visible = False
            LabelSa.Visible = False
        End If

        CaricaCB(DataCombo1, "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica From contatti Where (((IdTipoAnagrafica) = 7)) ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next
        C_Fornitore = 0


        ' With no envelope selected the form closes before it loads the site, project and currency
        ' lists.
        If IsNt(Id_Busta) Then
            Me.Close()
            Exit Sub
        End If

        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next

        C_Irpef = Id_ContoOneriLocali()


        CaricaCB(DataCombo1, "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica From contatti Where IdTipoAnagrafica = 7  ORDER BY NomeSocietà, IdTipoAnagrafica", "nomesocietà", "idcontatto")

        CaricaCB(DcProgetto, "SELECT ID, TitoloBreve,Description, Type From progetti where chiuso =0 or chiuso is null ORDER BY titolobreve", "TitoloBreve", "id")

        Combo1.Items.Clear()
        Combo1.Items.Add("Debito")
        Combo1.Items.Add("Credito")


        ' Both currency combos get the currency list for the site C_SedeCompetenza.
        CaricaCB(DataCombo4, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")

        CaricaCB(CampoDes, "Select * from descrizione_buste_paga order by description", "description", "description")

        sql = "SELECT "
        sql = sql & vbCrLf & " T.idbusta, "
        sql = sql & vbCrLf & " T.IdProgetto,"
        sql = sql & vbCrLf & " P.titolobreve,"
        sql = sql & vbCrLf & " T.IDConto, "
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.PercentualeProgetto,"
        sql = sql & vbCrLf & " T.importoDepositi,"
        sql = sql & vbCrLf & " T.EuroDepositi,"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " T.Ref_nr,"
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " T.id, "
        sql = sql & vbCrLf & " T.IdProgettoAdmin,"
        sql = sql & vbCrLf & " P.id as idprog"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((bustedettaglio AS T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Progetti AS P ON T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " left JOIN "
        sql = sql & vbCrLf & " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
        ' The detail query is keyed on the same Id_Busta; its joins add the project title and the
        ' budget group of the account.
        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta

        ' Errors while reading the detail row jump to ERR_PARAMETRI, which resumes at the next
        ' statement, so a missing field does not stop the remaining load steps.
        On Error GoTo ERR_PARAMETRI

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Only the first detail row is read. It sets Cd_Progetto, which the budget and date checks
        ' below use.
        If rrcd0.EOF = False Then
            Cd_Progetto = rrcd0!idprogetto
            DcProgetto.Text = rrcd0!TitoloBreve

            Visualizza_dettaglio()
        End If
        ' rrcd0 is closed here so it can be opened again later, for example by totale_busta's sum
        ' query.
        rrcd0.Close()

        Visualizza()

        On Error Resume Next
        Dim Nrreg As Double

        ' The transaction number is converted to a number so that F_NrPr can build NrPr for the
        ' site Sede_Passaggio.
        Nrreg = NumeroTransazione.Text

        NrPr.Text = F_NrPr(Nrreg, Sede_Passaggio)

        CaricaControlli()
        CaricaDcBitem()
        Frame1.Visible = True
        Frame2.Visible = True
        Frame3.Visible = True
        Ridimensiona()
        ' The spent budget is computed only when an account Cd_conto is known, and it is shown
        ' with two decimals.
        If Not IsNt(Cd_conto) Then
            S_budget.Text = "0,00"

            CaricaParametri()

            Dim result As Double
            result = Speso_budget(0, Cd_conto, Cd_Progetto, 0, 0)
            Saldo1.Text = FormatNumber(result, 2)
        End If

        Combo1.Enabled = False

        Errore_Dati = False

        If UsaSedeAmm() = True Then
            ComboSedeAmm.Enabled = True
            LabelSa.Visible = True
        End If
        If Not IsNt(Id_Busta) Then
            If Not IsNt(datareport.Text) Then
                ' A report date outside the project's validity only raises a warning; the form
                ' stays editable.
                If DataValiditaProgetto(CDate(datareport.Text), Cd_Progetto) = False Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                End If
            End If

            If Not IsNt(databusta.Text) Then
                If IsDate(databusta.Text) = True Then
                    Dim d1 As DateTime
                    Dim d2 As DateTime

                    ' Both bounds take the same envelope date, so ControllaDate checks that single
                    ' day for the project and site. On failure it locks the controls, disables
                    ' Command2 and exits before the focus reaches databusta.
                    d1 = databusta.Text
                    d2 = databusta.Text
                    If ControllaDate(d1, d2, Cd_Progetto, Sede_Passaggio) = False Then
                        MsgBox(S_WrongDate())
                        LockaControls()
                        Command2.Enabled = False
                        Exit Sub
                    End If
                End If
            End If
            databusta.Focus()
        End If

        Exit Sub
ERR_PARAMETRI:
        Resume Next
    End Sub

    ''' <summary>
    ''' Closing resets the transaction number and the site shared with other forms, then calls
    ''' Back_Form.
    ''' </summary>
    Private Sub GestioneBustePagaLocoCorrezione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Back_Form()
    End Sub
    Private Sub IrpefLorda_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IrpefLorda.Enter
        With IrpefLorda
            ' Selecting all the text on entry means typed digits replace the old amount.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub IrpefLorda_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IrpefLorda.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) triggers the update, and setting Handled keeps that key from reaching
        ' the text box.
        If KeyAscii = 13 Then

            eventArgs.Handled = True
            ' Valid input passes through ControllaVirgola before formatting; anything non-numeric
            ' becomes "0,00".
            If IsNumeric(IrpefLorda.Text) Then
                ImportoConVirgola = IrpefLorda.Text

                ControllaVirgola(ImportoConVirgola)
                IrpefLorda.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                IrpefLorda.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            If Not IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"

            ' Net pay is lowered by the IRPEF, so 1.000,00 minus 150,00 gives 850,00; totale_busta
            ' then recomputes net from the deposits and replaces this value.
            EmolumentoNetto.Text = FormatNumber(CDbl(EmolumentoNetto.Text) + 0 - CDbl(IrpefLorda.Text) + 0, 2)
            EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            totale_busta()
            DcContoCp.Focus()
        End If

    End Sub
    ''' <summary>
    ''' totale_busta recomputes gross, net, total payments and balance. Under On Error Resume Next,
    ''' a text box that cannot be converted makes its step be skipped rather than stopping the
    ''' routine.
    ''' </summary>
    Private Sub totale_busta()

        On Error Resume Next

        ' Gross is reset first, so it stays "0,00" unless the C_Personalizza branch sets it.
        EmolumentoLordo.Text = "0,00"
        If Not IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
        If Not IsNumeric(IrpefLorda.Text) Then IrpefLorda.Text = "0,00"

        If IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
        If IsNumeric(Acconti.Text) Then Acconti.Text = FormatNumber(Acconti.Text, 2)

        If IsNumeric(IrpefLorda.Text) Then IrpefLorda.Text = FormatNumber(IrpefLorda.Text, 2)

        If IsNt(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
        If IsNt(Acconti.Text) Then Acconti.Text = "0,00"
        Dim importoEurodepositi As Decimal = 0

        Dim tot_oneri As Decimal = 0
        Dim tot_oneriong As Decimal = 0

        ' The deposit total comes from eurodepositi and is the base for both gross and net.
        importoEurodepositi = CDbl(eurodepositi.Text) + 0
        ' With C_Personalizza each of the ten charge boxes is added only when it is not empty, so
        ' blank boxes count as zero.
        If C_Personalizza = True Then
            tot_oneri = 0
            If Not IsNt(Oneri0.Text) Then tot_oneri = tot_oneri + CDbl(Oneri0.Text) + 0
            If Not IsNt(Oneri1.Text) Then tot_oneri = tot_oneri + CDbl(Oneri1.Text) + 0
            If Not IsNt(Oneri2.Text) Then tot_oneri = tot_oneri + CDbl(Oneri2.Text) + 0
            If Not IsNt(Oneri3.Text) Then tot_oneri = tot_oneri + CDbl(Oneri3.Text) + 0
            If Not IsNt(Oneri4.Text) Then tot_oneri = tot_oneri + CDbl(Oneri4.Text) + 0

            If Not IsNt(OneriOng0.Text) Then tot_oneriong = tot_oneriong + CDbl(OneriOng0.Text) + 0
            If Not IsNt(OneriOng1.Text) Then tot_oneriong = tot_oneriong + CDbl(OneriOng1.Text) + 0
            If Not IsNt(OneriOng2.Text) Then tot_oneriong = tot_oneriong + CDbl(OneriOng2.Text) + 0
            If Not IsNt(OneriOng3.Text) Then tot_oneriong = tot_oneriong + CDbl(OneriOng3.Text) + 0
            If Not IsNt(OneriOng4.Text) Then tot_oneriong = tot_oneriong + CDbl(OneriOng4.Text) + 0

            EmolumentoLordo.Text = FormatNumber(importoEurodepositi + tot_oneri + tot_oneriong, 2)
        Else
            tot_oneri = CDbl(IrpefLorda.Text) + 0
        End If


        ' Net pay is deposits minus the five standard charges only; the five OneriOng charges
        ' raise the gross but are never deducted here. Worked example with deposits 1.000,00,
        ' charges 100,00 and OneriOng 50,00: gross is 1.150,00 and net is 900,00. When
        ' C_Personalizza is False the IRPEF takes the charges' place, so deposits 1.000,00 with
        ' IRPEF 100,00 give a net of 900,00, and gross stays "0,00".
        EmolumentoNetto.Text = FormatNumber(importoEurodepositi - tot_oneri, 2)


        Dim sql As String = "SELECT "
        sql = sql & " sum(ImportoPrelievi) as valuta,"
        sql = sql & " Sum(EuroPrelievi) as euro"
        sql = sql & " FROM "
        sql = sql & " busteTestaPagamento "
        ' The sums cover every payment row of the envelope.
        sql = sql & " where idbusta=" & Id_Busta

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            On Error Resume Next
            ' The currency sum is used when present; when it is null, the euro sum is used
            ' instead.
            If Not IsNt(rrcd0!valuta.Value) Then
                TotaleAcconti.Text = rrcd0!valuta.Value
            Else
                TotaleAcconti.Text = rrcd0!Euro.Value
            End If
        Else
            TotaleAcconti.Text = "0,00"

        End If
        TotaleAcconti.Text = FormatNumber(TotaleAcconti.Text, 2)
        rrcd0.Close()
        Balance.Text = "0,00"
        Dim t1 As Double

        ' Balance is net pay minus total payments; for example, a net of 900,00 with payments of
        ' 600,00 gives 300,00, and a negative value means the payments exceed the net.
        If Not IsNt(EmolumentoNetto.Text) Then t1 = CDbl(EmolumentoNetto.Text) + 0
        If Not IsNt(TotaleAcconti.Text) Then t1 = t1 - (CDbl(TotaleAcconti.Text) + 0)
        Balance.Text = FormatNumber(t1, 2)

    End Sub
End Class
