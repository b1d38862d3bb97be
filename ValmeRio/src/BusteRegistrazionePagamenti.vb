' Lists unpaid euro payslips from a temporary table for this workstation (tmpStampaBuste plus
' NomePc), lets the user tick them and adjust balances, and records their payment against a chosen
' bank account. Ridimensiona reads that table into the grid and totals the ticked balances. Ticks
' and balance edits are written straight back to the table, and the grid is then reloaded.
' Command1 checks the dates and the account. Registra_PrimaNota then posts two ledger rows and one
' payment row for each ticked payslip, and Azera_reg rebuilds the table from BusteTesta. F10
' passes the current payslip to Correggi_Contabilità through shared variables and hides the form,
' and the Activated handler then refreshes that one payslip.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ADODB

Friend Class BusteRegistrazionePagamenti
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' SqlClient command used by Ridimensiona to fill the grid; each reload replaces it with a new
    ''' command created from cs.
    ''' </summary>
    Dim Command As SqlCommand = New SqlCommand
    Dim Command01 As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Index of the first visible grid row, saved before a reload so Ridimensiona can scroll back
    ''' to it.
    ''' </summary>
    Dim PosStart1 As Double
    ''' <summary>
    ''' Index of the current grid row, saved before a reload; Ridimensiona reselects this row
    ''' whenever it holds a value.
    ''' </summary>
    Dim PosDgv1 As Double

    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Holds the text of the last query used to fill the grid.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim Val_Data As String
    Dim Val_data1 As Date
    Dim tblinput4 As String
    Dim Valore As String
    Dim SaveText As String
    Dim sql As String
    Dim valore_1 As String
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Bank account id chosen in DCBItem. Command1_Click refuses to post while it is empty, and
    ''' Registra_PrimaNota charges every payment to it.
    ''' </summary>
    Dim C_IdConto As Double
    Dim C_IdGruppo As Double
    Dim N_riga As Double
    ''' <summary>
    ''' Payslip id taken from the current row on F10; the Activated handler refreshes only that
    ''' payslip and then sets this back to 0.
    ''' </summary>
    Dim C_busta As Double
    ''' <summary>
    ''' Cell value saved in CellBeginEdit, so that CellEndEdit can put it back when an edit leaves
    ''' the cell null.
    ''' </summary>
    Dim SalvaValore As String

    Private Sub BusteRegistrazionePagamenti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormBusteRegistrazionePagamenti()
        ' Until the DimErr handler is set below, errors while building and loading the account
        ' list are skipped, so the form still opens even if the list stays empty.
        On Error Resume Next
        ' Cleared so that the first activation of the form does not run the post-correction
        ' refresh in the Activated handler.
        Ripeti = False

        Valore = ".0"

        valore_1 = " conti.idgruppi like 'C.IV%.1' and idmastro = 3"

        sql = "SELECT "
        sql &= vbCrLf & " IdConto, NomeConto, number,idgruppocoge "
        sql &= vbCrLf & "From conti WHERE "

        ' Keeps accounts whose IdChiave does not end in Valore and that either match the group
        ' filter in valore_1 or are one of the advance accounts added below. Example: with advance
        ' accounts 120 and 121 the condition reads not(IdChiave Like '%.0') And ( conti.idgruppi
        ' like 'C.IV%.1' and idmastro = 3 or Conti.idconto = 120 or Conti.idconto = 121 ).
        sql &= vbCrLf & "not(IdChiave Like '%" & Valore & "') And (" & valore_1
        If IsNt(F_AnticipiEspatriati()) = False Then
            sql &= vbCrLf & "  or Conti.idconto = " & F_AnticipiEspatriati()
        End If
        If IsNt(F_AnticipiItalia()) = False Then
            sql &= vbCrLf & "  or Conti.idconto = " & F_AnticipiItalia()
        End If
        sql &= vbCrLf & ") "

        sql &= vbCrLf & " ORDER BY nomeconto"
        ' DCBItem shows NomeConto and carries idconto as its value, which SelectionChangeCommitted
        ' reads.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")

        ' From here on, any error, including one raised inside Ridimensiona, is shown in a message
        ' box and the load ends.
        On Error GoTo DimErr

        Ridimensiona()



        Iddata.Focus()
        Exit Sub
DimErr:
        MsgBox(Err.Description)
    End Sub


    Private Sub BusteRegistrazionePagamenti_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Ripeti is set only by the F10 path in DataGrid1_KeyUp after a successful correction, so
        ' this block runs when the form is shown again after Correggi_Contabilità.
        If Ripeti Then

            ' With no payslip to refresh, the shared hand-off values are cleared and nothing else
            ' runs.
            If IsNt(C_busta) Then
                N_transizione = 0
                Sede_Passaggio = 0

                C_busta = 0
                Exit Sub
            End If


            ' Recomputes the paid amount of every euro payslip (IdValuta 1001) dated after
            ' Id_DataBilancio as the sum of its euro withdrawals. A payslip with no payment rows
            ' gets NULL here, which the third statement turns into 0.
            sql = "Update BusteTesta Set  AccontiPagamenti = "
            sql &= vbCrLf & "(Select Sum(EuroPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )"
            sql &= vbCrLf & " Where IdValuta = 1001 "
            sql &= vbCrLf & "and DataBusta> " & StringaData(Id_DataBilancio)
            cn.Execute(sql)

            ' Same recomputation for payslips in other currencies, summing withdrawals in the
            ' payslip's own currency instead.
            sql = "Update BusteTesta Set  AccontiPagamenti = "
            sql &= vbCrLf & "(Select Sum(ImportoPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )"
            sql &= vbCrLf & " Where IdValuta > 1001"
            sql &= vbCrLf & "and DataBusta> " & StringaData(Id_DataBilancio)
            cn.Execute(sql)

            sql = "Update BusteTesta Set  AccontiPagamenti = 0  Where AccontiPagamenti Is NULL "
            cn.Execute(sql)

            ' Resets the euro balance of the corrected payslip in the temporary table to its net
            ' amount, before payments are deducted below.
            sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro = "
            sql &= vbCrLf & " (Select  "
            sql &= vbCrLf & " BT.nettoinbusta  As Saldo"
            sql &= vbCrLf & " FROM  bustetesta BT "
            sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta)"
            sql &= vbCrLf & " WHERE  tmpStampaBuste" & NomePc & ".IdBusta = " & C_busta
            EseguiSqlComm(sql)


            ' Deducts the euro payments. The NOT ... IS NULL condition skips a payslip with no
            ' payment rows, so its balance stays at the net amount instead of becoming NULL.
            ' Example: net 1500 with payments of 500 and 300 leaves 700.
            sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro =  SaldoBustaEuro-"
            sql &= vbCrLf & " (Select  "
            sql &= vbCrLf & " Sum(EuroPrelievi)  As Saldo"
            sql &= vbCrLf & " FROM  BusteTestaPagamento BT "
            sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta)"
            sql &= vbCrLf & " WHERE NOT (Select  "
            sql &= vbCrLf & " Sum(EuroPrelievi)  As Saldo"
            sql &= vbCrLf & " FROM  BusteTestaPagamento BT "
            sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta) IS NULL"
            sql &= vbCrLf & " AND  tmpStampaBuste" & NomePc & ".IdBusta = " & C_busta
            EseguiSqlComm(sql)


            ' Credit rows with a positive gross amount of this payslip are made negative. The > 0
            ' test keeps rows that are already negative from flipping back.
            sql = "Select * from tmpStampaBuste" & NomePc & " where Debito_Credito =  'Credito'"
            sql &= vbCrLf & " AND  tmpStampaBuste" & NomePc & ".IdBusta = " & C_busta & " AND ImportoLordo > 0"

            ' Runtime errors from here to the end of the handler are skipped rather than raised.
            On Error Resume Next
            rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do While Not (rrcd10.EOF)
                rrcd10.Fields("ImportoLordo").value = rrcd10.Fields("ImportoLordo").value * - 1
                Cn_rrcd1Update(rrcd10)

                rrcd10.MoveNext()
            Loop
            rrcd10.Close()

            ' Clears the hand-off values and reloads the grid so the refreshed payslip and the new
            ' total are shown.
            N_transizione = 0
            Sede_Passaggio = 0
            C_busta = 0
            Ridimensiona()

        End If
    End Sub

    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub

        ' Stores the chosen account id; in this class this is the only place that sets C_IdConto.
        C_IdConto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        Ref_Nr.Focus()
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        Dim Stringa As Boolean
        ' On entry, shows the name of the account already chosen, read fresh from conti, or clears
        ' the box when none is set. The text is then selected so typing replaces it.
        Stringa = Not IsNt(C_IdConto)
        If Stringa Then
            DCBItem.Text = CaricaValore("conti", "NomeConto", "idconto", C_IdConto)
        Else
            DCBItem.Text = ""
        End If

        DCBItem.Select(0, VB.Len(DCBItem.Text))

    End Sub
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) moves on to the reference number field.
        If KeyAscii = 13 Or KeyAscii = 9 Then Ref_Nr.Focus()


    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Both dates must parse before anything is posted; each failed check returns focus to the
        ' field at fault.
        If IsDate(Iddata.Text) = False Then
            MsgBox(S_EnterDate)
            Iddata.Focus()
            Exit Sub
        End If

        If IsDate(Data_report.Text) = False Then
            MsgBox(S_EnterDate)
            Data_report.Focus()
            Exit Sub
        End If

        ' DataDefinitivaLeggi must accept the payment date before the account and range checks
        ' run.
        If DataDefinitivaLeggi(CDate(Iddata.Text)) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            Iddata.Focus()
            Exit Sub
        End If

        If IsNt(C_IdConto) Then
            MsgBox(S_MancaConto, MsgBoxStyle.Exclamation)

            DCBItem.Focus()
            Exit Sub
        End If

        Dim Stringa As Boolean
        ' ControllaDate is called twice, with project 10000001 and the global site: first for the
        ' span from payment date to report date, then for the payment date alone. Either failure
        ' stops the posting.
        Stringa = ControllaDate(CDate(Iddata.Text), CDate(Data_report.Text), 10000001, Identificasede.Id_SedeGlobale)
        If Stringa = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Stringa = ControllaDate(CDate(Iddata.Text), CDate(Iddata.Text), 10000001, Identificasede.Id_SedeGlobale)
        If Stringa = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The busy cursor stays on while payments are posted and the table is rebuilt, and is
        ' reset only after both finish.
        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Posting has to come before the rebuild, because Registra_PrimaNota reads the ticked rows
        ' that Azera_reg deletes.
        Registra_PrimaNota()

        Azera_reg()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Azera_reg()
        ' Empties this workstation's temporary table before refilling it with every euro payslip
        ' that still has an unpaid balance.
        EseguiSqlComm("delete from tmpStampaBuste" & NomePc & " ")
        ' Groups BusteTesta left-joined to importolordobustedettaglio, giving one row per distinct
        ' gross amount of a payslip. It keeps only euro payslips whose net amount minus
        ' AccontiPagamenti is above zero; SaldoBusta is that difference, and every row starts
        ' unticked. Example: net 1500 with 1000 already paid gives 500. After Registra_PrimaNota
        ' adds the remaining 500, the difference is 0 and the payslip drops out.
        sql = "INSERT INTO "
        sql &= vbCrLf & " tmpStampaBuste" & NomePc & "  "
        sql &= vbCrLf & " ( "
        sql &= vbCrLf & " IDContatto, "
        sql &= vbCrLf & " Debito_Credito, "
        sql &= vbCrLf & " Debito_CreditoConguaglio, "
        sql &= vbCrLf & " DataBusta, "
        sql &= vbCrLf & " DataReport, "
        sql &= vbCrLf & " DataPagamento, "
        sql &= vbCrLf & " IdValuta, "
        sql &= vbCrLf & " NumeroTransazione, "
        sql &= vbCrLf & " SaldoBusta, "
        sql &= vbCrLf & " BusteTesta_IdBusta, "
        sql &= vbCrLf & " IdBusta, "
        sql &= vbCrLf & " ImportoLordo "
        sql &= vbCrLf & ", IdProgetto, pagamentosino "
        sql &= vbCrLf & " )"
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " BusteTesta.IDContatto, "
        sql &= vbCrLf & " BusteTesta.Debito_Credito, "
        sql &= vbCrLf & " Debito_CreditoConguaglio,"
        sql &= vbCrLf & " BusteTesta.DataBusta, "
        sql &= vbCrLf & " BusteTesta.DataReport, "
        sql &= vbCrLf & " BusteTesta.DataPagamento, "
        sql &= vbCrLf & " BusteTesta.IdValuta, "
        sql &= vbCrLf & " BusteTesta.NumeroTransazione, "
        sql &= vbCrLf & " (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) AS SaldoBusta,"
        sql &= vbCrLf & " BusteTesta.IdBusta AS BusteTesta_IdBusta, "
        sql &= vbCrLf & " importolordobustedettaglio.IdBusta, "
        sql &= vbCrLf & " importolordobustedettaglio.ImportoLordo"
        sql &= vbCrLf & ",  BusteTesta.IdProgetto, 0"
        sql &= vbCrLf & " FROM BusteTesta "
        sql &= vbCrLf & " left JOIN importolordobustedettaglio "
        sql &= vbCrLf & " ON  BusteTesta.IdBusta = importolordobustedettaglio.IdBusta"
        sql &= vbCrLf & " GROUP BY  "
        sql &= vbCrLf & " BusteTesta.IDContatto, "
        sql &= vbCrLf & " BusteTesta.Debito_Credito, "
        sql &= vbCrLf & " Debito_CreditoConguaglio,"
        sql &= vbCrLf & " BusteTesta.DataBusta, "
        sql &= vbCrLf & " BusteTesta.DataPagamento, "
        sql &= vbCrLf & " BusteTesta.DataReport, "
        sql &= vbCrLf & " BusteTesta.IdValuta, "
        sql &= vbCrLf & " BusteTesta.NumeroTransazione, "
        sql &= vbCrLf & " (BusteTesta.nettoinbusta-BusteTesta.AccontiPagamenti) ,"
        sql &= vbCrLf & " BusteTesta.IdBusta , "
        sql &= vbCrLf & " importolordobustedettaglio.IdBusta, "
        sql &= vbCrLf & " importolordobustedettaglio.ImportoLordo "
        sql &= vbCrLf & " ,BusteTesta.IdProgetto"
        sql &= vbCrLf & " having "
        sql &= vbCrLf & "("
        sql &= vbCrLf & " BusteTesta.nettoinbusta-"
        sql &= vbCrLf & " BusteTesta.Accontipagamenti)"
        sql &= vbCrLf & " >0  "
        sql &= vbCrLf & " AND BusteTesta.IdValuta=1001 "

        EseguiSqlComm(sql)

        ' AccontiPagamenti is then rebuilt from BusteTestaPagamento, as in the Activated handler:
        ' euro payslips sum EuroPrelievi and others sum ImportoPrelievi, both only after
        ' Id_DataBilancio, and NULL becomes 0. The insert above has already read the stored
        ' values.
        sql = "Update BusteTesta Set  AccontiPagamenti = "
        sql &= vbCrLf & "(Select Sum(EuroPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )"
        sql &= vbCrLf & " Where IdValuta = 1001 "
        sql &= vbCrLf & "and DataBusta> " & StringaData(Id_DataBilancio)
        cn.Execute(sql)

        sql = "Update BusteTesta Set  AccontiPagamenti = "
        sql &= vbCrLf & "(Select Sum(ImportoPrelievi) from BusteTestaPagamento where BusteTestaPagamento.IdBusta= bustetesta.IdBusta )"
        sql &= vbCrLf & " Where IdValuta > 1001"
        sql &= vbCrLf & "and DataBusta> " & StringaData(Id_DataBilancio)
        cn.Execute(sql)

        sql = "Update BusteTesta Set  AccontiPagamenti = 0  Where AccontiPagamenti Is NULL "
        cn.Execute(sql)

        ' Unlike the Activated handler, these two updates cover every row of the table.
        ' SaldoBustaEuro becomes the net amount less the sum of euro payments, and rows without
        ' payments keep the net amount.
        sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro = "
        sql &= vbCrLf & " (Select  "
        sql &= vbCrLf & " BT.nettoinbusta  As Saldo"
        sql &= vbCrLf & " FROM  bustetesta BT "
        sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta)"
        EseguiSqlComm(sql)


        sql = "UPDATE tmpStampaBuste" & NomePc & " Set SaldoBustaEuro =  SaldoBustaEuro-"
        sql &= vbCrLf & " (Select  "
        sql &= vbCrLf & " Sum(EuroPrelievi)  As Saldo"
        sql &= vbCrLf & " FROM  BusteTestaPagamento BT "
        sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta)"
        sql &= vbCrLf & " WHERE NOT (Select  "
        sql &= vbCrLf & " Sum(EuroPrelievi)  As Saldo"
        sql &= vbCrLf & " FROM  BusteTestaPagamento BT "
        sql &= vbCrLf & " WHERE Bt.IdBusta =tmpStampaBuste" & NomePc & ".IdBusta) IS NULL"
        EseguiSqlComm(sql)

        ' Flips the sign of the gross amount on every credit row, with no sign test. The table was
        ' just refilled, so each row is flipped exactly once.
        sql = "Select * from tmpStampaBuste" & NomePc & " where Debito_Credito =  'Credito'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While Not (rrcd1.EOF)
            rrcd1.Fields("ImportoLordo").value = rrcd1.Fields("ImportoLordo").value * - 1
            Cn_rrcd1Update(rrcd1)

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Clears the correction hand-off values and reloads the grid from the rebuilt table.
        N_transizione = 0
        Sede_Passaggio = 0
        C_busta = 0
        Ridimensiona()

    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ' Closes the shared recordsets before closing the form; FormClosed then runs Close_rrcd
        ' again, followed by Back_Form.
        Close_rrcd()
        Me.Close()
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        ' The report date cannot be entered before there is a valid payment date, so focus is sent
        ' back to Iddata.
        If IsDate(Iddata.Text) = False Then
            Iddata.Focus()
            Exit Sub
        End If

        With Data_report
            .Select(0, VB.Len(.Text))
        End With

    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Stringa As String
        Dim Corretta As Boolean = False
        ' On Enter or Tab, Formatta_data normalises the text and reports through Corretta whether
        ' it is a valid date. A valid date is written back, and focus moves to the account list,
        ' which is enabled and shown here.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Stringa = Data_report.Text
            Formatta_data(Stringa, Corretta)
            If Corretta = False Then
                With Data_report
                    .Select(0, VB.Len(.Text))
                End With
                Data_report.Focus()
            Else
                Data_report.Text = Stringa
                DCBItem.Enabled = True
                DCBItem.Visible = True
                DCBItem.TabStop = True
                DCBItem.Focus()
                Exit Sub
            End If

            DCBItem.Enabled = True
            DCBItem.Visible = True
            DCBItem.TabStop = True
            DCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the grid from the temporary table, shows the sum of the ticked balances and restores
    ''' the saved scroll position and row. Every tick and every saved edit calls it.
    ''' </summary>
    Private Sub Ridimensiona()
        Dim Dg As DataTable
        Dim i As Integer
        Dim conta As DataGridViewColumn
        Dim Bs As BindingSource

        With rrcd1
            ' Totals only ticked rows. When none is ticked the SUM is NULL and the box shows
            ' zero.
            .Open(" SELECT sum(SaldoBusta) as Totale FROM tmpStampaBuste" & NomePc & "   where not pagamentosino =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

            ' A SUM with no GROUP BY always returns one row, so EOF is false and rrcd1 is closed
            ' here.
            If .EOF = False Then
                If IsNt(.Fields("Totale").value) = False Then
                    TotalePagamento.Text = FormatNumber(.Fields("Totale").value, 2)
                Else
                    TotalePagamento.Text = FormatNumber(0, 2)
                End If


                .Close()
            End If
        End With
        ' Errors are skipped for the rest of the method, so a failed query or a missing column
        ' index leaves the grid as far as it got instead of stopping the caller.
        On Error Resume Next
        ' The column order of this SELECT fixes the indexes used below: 0 payslip id, 1 contact, 2
        ' name, 3 debit or credit, 4 date, 5 currency id, 6 currency name, 7 transaction number, 8
        ' gross, 9 SaldoBusta, 10 SaldoBustaEuro, 11 tick flag, 12 project id, 13 project title,
        ' 14 report date, 15 IdAutonumber, 16 idSede. Adding or moving a column shifts every later
        ' index.
        sql = "SELECT "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".BusteTesta_IdBusta, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".IDContatto, "
        sql &= vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".Debito_Credito, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".DataBusta, "

        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".IdValuta, "
        sql &= vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".NumeroTransazione, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".ImportoLordo, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".SaldoBusta, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".SaldoBustaEuro, "
        ' The tick flag is cast to bit so the grid shows it as a check box column.
        sql = sql & vbCrLf & " cast((tmpStampaBuste" & NomePc & ".PagamentoSiNo) as Bit) as PagamentoSiNo, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".IDprogetto,"
        sql &= vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".Datareport,"
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".idautonumber, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".idSede "
        sql = sql & vbCrLf & " FROM  tmpStampaBuste" & NomePc & ""
        sql = sql & vbCrLf & " LEFT JOIN contatti ON tmpStampaBuste" & NomePc & ".IDContatto = contatti.IdContatto  "

        sql = sql & vbCrLf & " LEFT JOIN valute ON tmpStampaBuste" & NomePc & ".IdValuta = valute.Id "

        sql = sql & vbCrLf & " left join progetti AS P on P.id=tmpStampaBuste" & NomePc & ".idprogetto "


        ' Excludes contacts of type 7. Because comparing NULL gives no match, rows with no
        ' matching contact are dropped as well.
        sql &= vbCrLf & " where not contatti.Idtipoanagrafica =7 "

        sql &= vbCrLf & " order by "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".DataBusta, "
        sql &= vbCrLf & " contatti.NomeSocietà"


        Apri_Cs()

        Dg = New DataTable

        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Dg.Clear()

        ' The grid is read through the SqlClient connection cs opened by Apri_Cs, while the
        ' updates elsewhere go through the ADO connection cn.
        Dg.Load(Command.ExecuteReader())


        Command.Dispose()

        DataGrid1.InitializeLifetimeService()


        Bs = New BindingSource(Dg, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Bs


        If DataGrid1.DataSource IsNot Nothing Then
            For Each conta In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell built from the original
                ' one.
                conta.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(conta.HeaderCell)
                conta.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.AutoResizeColumns()

        DataGrid1.RowTemplate.Height = 19
        DataGrid1.AutoResizeRows()

        Cs_close(cs, Command)

        On Error Resume Next

        ' This loop runs once and hides the last column, idSede (index 16).
        For i = DataGrid1.Columns.Count - 1 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i
        ' FormattaDatagrid sets colours and read-only flags using the same column indexes as the
        ' settings below.
        FormattaDatagrid()

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False

        DataGrid1.Columns(2).HeaderText = "Collaboratore"
        DataGrid1.Columns(2).Width = 160

        DataGrid1.Columns(3).HeaderText = "Debito o Storno"
        DataGrid1.Columns(3).Width = 70

        DataGrid1.Columns(4).HeaderText = "Data Busta"
        DataGrid1.Columns(4).Width = 90

        DataGrid1.Columns(5).Visible = False

        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(6).HeaderText = "Valuta"

        DataGrid1.Columns(7).Width = 70
        DataGrid1.Columns(7).HeaderText = "N. Reg.Prima nota"

        DataGrid1.Columns(8).HeaderText = "Importo Lordo"

        DataGrid1.Columns(9).HeaderText = "Saldo Busta"

        DataGrid1.Columns(10).HeaderText = "Saldo Busta Euro"

        DataGrid1.Columns(11).HeaderText = "Pagamento?"

        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).HeaderText = "Progetto"
        ' Index 15 is IdAutonumber. It stays hidden but is still read by name when ticks and edits
        ' are saved.
        DataGrid1.Columns(15).Visible = False


        DataGrid1.Columns(8).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(8).Width = 85
        DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(9).Width = 85
        DataGrid1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(10).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(10).Width = 85
        DataGrid1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        ' The grid handlers set PosStart1 and PosDgv1 before calling this method, so after a tick
        ' or an edit the view scrolls back and the same row is selected again.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        TraduciFormDataGrid_BusteRegistrazionePagamenti()
    End Sub
    ''' <summary>
    ''' Only column 9 (SaldoBusta) and column 11 (the tick flag) get a white background and stay
    ''' writable; every other column is yellow and read-only.
    ''' </summary>
    Private Sub FormattaDatagrid()

        Dim i As Integer

        On Error Resume Next
        With DataGrid1

            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 9 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 11 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

        End With


        DataGrid1.ReadOnly = False

        With DataGrid1

            ' The read-only loops overlap at column 9; the later loop for 9 is the one that leaves
            ' it editable.
            For i = 0 To 9
                .Columns(i).ReadOnly = True
            Next

            For i = 9 To 9
                .Columns(i).ReadOnly = False
            Next
            For i = 10 To 10
                .Columns(i).ReadOnly = True
            Next

            For i = 11 To 11
                .Columns(i).ReadOnly = False
            Next

            For i = 12 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With


    End Sub
    Private Sub Registra_PrimaNota()


        ' rrcd25 stays open for the whole loop and receives one BusteTestaPagamento row per
        ' payslip.
        TblInput = "select * from BustetestaPagamento "
        rrcd25.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Only ticked rows are posted; rows whose flag is 0 or NULL are skipped.
        TblInput = "select * from tmpStampaBuste" & NomePc & "  where not PagamentoSiNo = 0 and not PagamentoSiNo is null"
        rrcd11.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim Conta As Double, C_Passaggio As Double, C_Passaggio2 As Double
        Dim C_IdProgetto As Double
        Dim MySede As String
        Dim c_numerotransazione As Double
        Dim C_TipoAnagrafica As Double
        Dim C_Conto_Contatto As Double
        Dim C_sedeamm As Double

        Do While rrcd11.EOF = False
            ' Conta, passed to AggiornaProgressivoPrimaNotaserie, is used as the transaction
            ' number of both ledger rows and of the payment row for this payslip.
            AggiornaProgressivoPrimaNotaserie(Conta)
            ' C_Passaggio keeps the first number of the run and C_Passaggio2 the latest one; the
            ' pair goes to P_AggiornaLocoSerie after the loop.
            If IsNt(C_Passaggio) Then C_Passaggio = Conta
            C_Passaggio2 = Conta
            C_IdProgetto = rrcd11.Fields("idprogetto").value

            TblInput = "select * from contatti where idcontatto = "
            TblInput = TblInput & rrcd11.Fields("idContatto").value
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            MySede = rrcd21.Fields("nomesocietà").value
            ' One message is shown per payslip, with the contact name and its transaction number,
            ' so posting several payslips waits for a confirmation on each.
            MsgBox(S_I_Nome & MySede & vbCrLf & S_InfoRcdNr & Conta)



            C_SedeCompetenza = rrcd21.Fields("idsede").value
            C_TipoAnagrafica = rrcd21.Fields("idtipoanagrafica").value

            rrcd21.Close()

            TblInput = "select * from TipoAnagrafica where IdTipoAnagrafica = "
            TblInput = TblInput & C_TipoAnagrafica
            rrcd12.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The contact's ledger account comes from its contact type, not from the contact
            ' record itself.
            C_Conto_Contatto = rrcd12.Fields("idconto").value
            rrcd12.Close()

            ' Filtering on idtransazione 0 opens partitadoppia only to get an updatable recordset
            ' to add rows to.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd14.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd14.AddNew()

            ' Competence site: the project's site when a project above 10000001 is set, otherwise
            ' the site stored on the payslip, with the global site as the last fallback. The
            ' administrative site comes from the payslip's idsedeamm and falls back to the
            ' competence site.
            If IsNt(C_IdProgetto) = False And C_IdProgetto > 10000001 Then
                C_sedeamm = Sede_progetto(C_IdProgetto)
                C_SedeCompetenza = C_sedeamm
            Else
                C_sedeamm = CaricaValore("Bustetesta", "idsede", "idbusta", rrcd11.Fields("BusteTesta_IdBusta").value)

                C_SedeCompetenza = C_sedeamm
            End If
            If IsDBNull(C_SedeCompetenza) Then C_SedeCompetenza = Id_SedeGlobale


            C_sedeamm = 0
            If IsDBNull(rrcd11.Fields("BusteTesta_IdBusta").value) = False Then
                C_sedeamm = CaricaValore("Bustetesta", "idsedeamm", "idbusta", rrcd11.Fields("BusteTesta_IdBusta").value)
            End If
            If IsNt(C_sedeamm) Then C_sedeamm = C_SedeCompetenza

            'Costo

            rrcd14.Fields("idsedecompetenza").value = C_SedeCompetenza
            rrcd14.Fields("idsedeamm").value = C_sedeamm

            rrcd14.Fields("dataTransazione").value = Iddata.Text
            rrcd14.Fields("dataFattura").value = Iddata.Text
            rrcd14.Fields("Ref_Nr").value = Ref_Nr.Text
            rrcd14.Fields("importodepositi").value = 0
            ' First ledger row, on the contact's account. For euro, the copy below leaves
            ' importodepositi and eurodepositi at SaldoBusta and both withdrawal fields at 0.
            ' Example: SaldoBusta 1200 becomes a 1200 deposit on the contact's account.
            rrcd14.Fields("importoprelievi").value = rrcd11.Fields("SaldoBusta").value
            rrcd14.Fields("europrelievi").value = 0

            rrcd14.Fields("eurodepositi").value = rrcd11.Fields("SaldoBusta").value
            rrcd14.Fields("IdValuta").value = rrcd11.Fields("IdValuta").value
            rrcd14.Fields("idContatto").value = rrcd11.Fields("idContatto").value
            rrcd14.Fields("idconto").value = C_Conto_Contatto
            rrcd14.Fields("IdGruppo").value = Conto_Collegato(rrcd14.Fields("idconto").value)
            ' idprogetto comes from the account through Progetto_Collegato, while
            ' idprogettorendiconto holds the payslip's own project.
            rrcd14.Fields("idprogetto").value = Progetto_Collegato(rrcd14.Fields("idconto").value)

            rrcd14.Fields("idprogettorendiconto").value = C_IdProgetto
            rrcd14.Fields("DataReport").value = Data_report.Text
            rrcd14.Fields("Description").value = "Pagamento emolumento " & rrcd11.Fields("DataReport").value & " " & VB.Left(MySede, 25)
            rrcd14.Fields("idsede").value = Id_SedeGlobale

            rrcd14.Fields("numerotransazione").value = Conta
            rrcd14.Fields("DValuta").value = 0
            rrcd14.Fields("AValuta").value = 0
            ' For euro (1001) the currency amounts are overwritten with the euro amounts, so the
            ' importoprelievi value set from SaldoBusta above becomes 0.
            If rrcd14.Fields("IdValuta").value = 1001 Then
                rrcd14.Fields("importodepositi").value = rrcd14.Fields("eurodepositi").value
                rrcd14.Fields("importoprelievi").value = rrcd14.Fields("europrelievi").value
            End If
            rrcd14.Fields("DValuta").value = 0
            rrcd14.Fields("AValuta").value = 0
            rrcd14.Fields("Loco").value = 0
            rrcd14.Update()

            'track the payment
            rrcd14.AddNew()
            rrcd14.Fields("idsedecompetenza").value = C_SedeCompetenza
            rrcd14.Fields("idsedeamm").value = C_sedeamm

            rrcd14.Fields("idprogettorendiconto").value = rrcd11.Fields("idprogetto").value
            rrcd14.Fields("dataTransazione").value = Iddata.Text
            rrcd14.Fields("dataFattura").value = Iddata.Text
            rrcd14.Fields("Ref_Nr").value = Ref_Nr.Text

            ' Second ledger row, on the chosen bank account C_IdConto, with no contact and project
            ' 10000001. SaldoBusta goes on the withdrawal side, so the two rows balance. Example:
            ' a 1200 deposit on the contact's account against a 1200 withdrawal from the bank.
            rrcd14.Fields("importodepositi").value = 0
            rrcd14.Fields("importoprelievi").value = rrcd11.Fields("saldobusta").value
            rrcd14.Fields("europrelievi").value = rrcd11.Fields("SaldoBusta").value
            rrcd14.Fields("eurodepositi").value = 0
            rrcd14.Fields("IdValuta").value = rrcd11.Fields("IdValuta").value
            rrcd14.Fields("idContatto").value = 0
            rrcd14.Fields("idconto").value = C_IdConto
            rrcd14.Fields("IdGruppo").value = Conto_Collegato(rrcd14.Fields("idconto").value)
            rrcd14.Fields("idprogetto").value = 10000001
            rrcd14.Fields("idprogettorendiconto").value = C_IdProgetto
            rrcd14.Fields("idsedecompetenza").value = C_SedeCompetenza
            rrcd14.Fields("idsedeamm").value = C_sedeamm
            rrcd14.Fields("DataReport").value = Data_report.Text
            rrcd14.Fields("Description").value = "Pagamento emolumento " & rrcd11.Fields("DataReport").value & " " & VB.Left(MySede, 25)
            rrcd14.Fields("idsede").value = Id_SedeGlobale
            rrcd14.Fields("numerotransazione").value = Conta
            rrcd14.Fields("DValuta").value = 0
            rrcd14.Fields("AValuta").value = 0
            If rrcd14.Fields("IdValuta").value = 1001 Then
                rrcd14.Fields("importodepositi").value = rrcd14.Fields("eurodepositi").value
                rrcd14.Fields("importoprelievi").value = rrcd14.Fields("europrelievi").value
            End If
            rrcd14.Fields("DValuta").value = 0
            rrcd14.Fields("AValuta").value = 0
            rrcd14.Fields("Loco").value = 0
            rrcd14.Update()

            ' Stamps the payment date on the payslip.
            sql = "update bustetesta set datapagamento= " & StringaData(Iddata.Text) & " where idbusta=" & rrcd11.Fields("BusteTesta_IdBusta").value
            EseguiSqlComm(sql)

            ' Adds this payment to AccontiPagamenti, treating NULL as 0; Azera_reg uses this value
            ' right after the loop to drop fully paid payslips. Example: 1000 already paid plus
            ' 500 gives 1500.
            sql = "select idbusta,AccontiPagamenti from  bustetesta  where idbusta=" & rrcd11.Fields("BusteTesta_IdBusta").value
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' From here on, for the rest of the procedure and every later pass of the loop,
            ' runtime errors are skipped instead of raised.
            On Error Resume Next
            rrcd1.MoveFirst()
            If IsNt(rrcd1.Fields("AccontiPagamenti").value) Then
                rrcd1.Fields("AccontiPagamenti").value = 0
            End If
            rrcd1.Fields("AccontiPagamenti").value = rrcd1.Fields("AccontiPagamenti").value + rrcd11.Fields("SaldoBusta").value
            rrcd1.Update()
            rrcd1.Close()

            ' Payment row linking the payslip to the bank account, with SaldoBusta as both the
            ' currency and the euro withdrawal. The Activated handler and Azera_reg sum these rows
            ' to rebuild AccontiPagamenti.
            rrcd25.AddNew()

            rrcd25.Fields("IdBusta").value = rrcd11.Fields("BusteTesta_IdBusta").value

            rrcd25.Fields("idconto").value = C_IdConto
            rrcd25.Fields("IdGruppo").value = Conto_Collegato(rrcd25.Fields("idconto").value)

            rrcd25.Fields("importoprelievi").value = rrcd11.Fields("SaldoBusta").value
            rrcd25.Fields("europrelievi").value = rrcd11.Fields("SaldoBusta").value
            rrcd25.Fields("numerotransazione").value = Conta
            rrcd25.Fields("idsedelocale").value = Id_SedeGlobale
            rrcd25.Fields("idsede").value = C_SedeCompetenza
            rrcd25.Fields("idsedeamm").value = C_sedeamm

            rrcd25.Fields("DataPagamento").value = Iddata.Text
            rrcd25.Fields("IdValuta").value = rrcd11.Fields("IdValuta").value

            rrcd25.Fields("idprogettorendiconto").value = rrcd11.Fields("idprogetto").value


            rrcd25.Fields("DataReport").value = Data_report.Text
            rrcd25.Fields("Description").value = "Pagamento emolumento  " & rrcd11.Fields("databusta").value
            rrcd25.Update()

            rrcd11.MoveNext()

        Loop

        rrcd25.Close()

        rrcd11.Close()
        Close_rrcd()
        ' P_AggiornaLocoSerie receives the first and last transaction numbers of this run together
        ' with the global site; with no ticked rows both values stay 0.
        P_AggiornaLocoSerie(C_Passaggio, C_Passaggio2, Id_SedeGlobale)

        On Error Resume Next
    End Sub
    Private Sub Iddata_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Iddata.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Stringa As String
        Dim Corretta As Boolean = False
        ' On Enter or Tab, an invalid format reselects the text. A valid date is written back and
        ' must then pass ControllaDate for that single day before focus moves on.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            Stringa = Iddata.Text
            Formatta_data(Stringa, Corretta)
            If Corretta = False Then
                With Iddata
                    .Select(0, VB.Len(.Text))
                End With
                Iddata.Focus()
            Else
                Iddata.Text = Stringa
                If ControllaDate(CDate(Iddata.Text), CDate(Iddata.Text), 10000001, Identificasede.Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddata.Focus()
                    With Iddata
                        .Select(0, VB.Len(.Text))
                    End With

                    Exit Sub
                Else
                    ' The report date takes the payment date when IsNt reports it empty.
                    If IsNt(Data_report.Text) Then
                        Data_report.Text = Iddata.Text
                    End If
                    Data_report.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub BusteRegistrazionePagamenti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Releases the shared recordsets and then calls Back_Form when the form closes by any
        ' route.
        Close_rrcd()
        Back_Form()
    End Sub

    Private Sub Iddata_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddata.Enter
        With Iddata
            ' Selecting the whole text on entry lets typing replace the date.
            .Select(0, VB.Len(.Text))
        End With
    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' The new height applies to the rows shown and to rows created later.
            DataGrid1.RowTemplate.Height = 18
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 18
            Next
        ElseIf eventArgs.KeyCode = Keys.F10 Then
            ' F10 passes the current row's transaction number, site and payslip id to
            ' Correggi_Contabilità through shared variables.
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            C_busta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("BusteTesta_IdBusta").Value
            Errore = False
            Correggi_Contabilità()
            ' If the correction sets Errore, the hand-off is cleared and the form stays open.
            ' Otherwise Ripeti is set and the form hides, so the Activated handler refreshes this
            ' payslip when the form is shown again.
            If Errore Then
                N_transizione = 0
                Sede_Passaggio = 0
                C_busta = 0
                Ripeti = False
                Exit Sub
            End If
            Ripeti = True
            Me.Hide()

        End If

    End Sub

    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        Dim StringaCol As String

        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' The column name decides the action: SaldoBusta opens the cell for editing, and the tick
        ' column saves the new flag at once.
        StringaCol = DataGrid1.Columns(e.ColumnIndex).Name



        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".SaldoBusta, "
        sql = sql & vbCrLf & " tmpStampaBuste" & NomePc & ".SaldoBustaEuro, "
        sql = sql & vbCrLf & " cast((tmpStampaBuste" & NomePc & ".PagamentoSiNo) as Bit) as PagamentoSiNo, "

        If StringaCol = "SaldoBusta" Then
            DataGrid1.BeginEdit(True)
        ElseIf StringaCol = "PagamentoSiNo" Then
            Dim Valore As Integer


            ' ControllaCheckCell gives the flag value to store for the clicked check box column.
            Valore = ControllaCheckCell(DataGrid1, e.ColumnIndex)

            ' Saves the scroll and row position so Ridimensiona can restore them after the reload.
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            On Error Resume Next

            ' The tick is written to the temporary table row with this IdAutonumber, and the grid
            ' is reloaded, which also recomputes the total of ticked balances.
            sql = "update tmpStampaBuste" & NomePc & " set PagamentoSiNo = " & Valore
            sql = sql & vbCrLf & " where IdAutonumber = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

            EseguiSqlComm(sql)

            Ridimensiona()

        End If

    End Sub

    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim Stringa As String
        '// We are replacing the DataError Event and NOT throwing an exception to avoid error messages.

        Stringa = e.ToString

        ' Conversion errors from grid cells, such as text typed into a number cell, are swallowed
        ' without raising an exception.
        e.ThrowException = False
    End Sub

    Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        Dim NomeCol As String


        ' Saves the position and the cell's current value before editing; C_rig receives the row
        ' index too.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1

        ' Rows without IdAutonumber keep no saved value.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub

        NomeCol = DataGrid1.Columns(e.ColumnIndex).Name

        On Error Resume Next

        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value

    End Sub
    Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit


        Dim NomeCol As String
        Dim i As Integer
        Dim importo As Decimal
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        NomeCol = DataGrid1.Columns(e.ColumnIndex).Name
        i = e.ColumnIndex
        ' Only SaldoBusta edits are saved. An edit in any other column just records the position
        ' and clears SalvaValore.
        Select Case NomeCol
            Case "SaldoBusta"
            Case Else
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                Exit Sub
        End Select

        ' A cleared cell gets back the value saved in CellBeginEdit, and nothing is written.
        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value) Then
            DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        ' The new value is written to the same column of the table row with this IdAutonumber, and
        ' the grid is reloaded so the total follows. Registra_PrimaNota posts SaldoBusta from this
        ' table, so an edited balance is the amount that gets paid. Example: changing 500 to 300
        ' on a ticked row lowers the total by 200.
        importo = DataGrid1.Rows(PosDgv1).Cells(NomeCol).Value

        With rrcd1
            sql = "Select  " & NomeCol & " from tmpStampaBuste" & NomePc & "" & ""
            sql = sql & vbCrLf & " where  IdAutonumber=" & DataGrid1.Rows(PosDgv1).Cells("IdAutonumber").Value

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                .Fields(0).value = importo
                .Update()

            End If
            .Close()
        End With

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Ridimensiona()

        SalvaValore = ""

    End Sub

    Private Sub TraduciFormBusteRegistrazionePagamenti()

        On Error Resume Next

        ' Captions follow Id_LinguaClient; any code other than EN, ES, PO or FR gets the Italian
        ' captions.
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Payment Date"
                Label2.Text = "Bank to charge"
                Label21.Text = "Enter payslip payments"
                Label4.Text = "Report Date"
                Label5.Text = "Total Payment"
                Label6.Text = "Ref. Nr"
                Label7.Text = "F10 to amend the pay slip"

            Case "ES"
                Label1.Text = "Fecha de pago"
                Label2.Text = "Bancos a cargar"
                Label21.Text = "Entrar pago Boleta de pago"
                Label4.Text = "Informe Fecha"
                Label5.Text = "Total Pago"
                Label6.Text = "Ref. Nº"
                Label7.Text = "F10 para corregir Salario"

            Case "PO"
                Label1.Text = "Data De Pagamento"
                Label2.Text = "Banco de cobrar"
                Label21.Text = "Pagamentos de folha de pagamento"
                Label4.Text = "Data do relatório"
                Label5.Text = "Total de Pag.to"
                Label6.Text = "Ref. Nº"
                Label7.Text = "F10 para corrigir Salario"

            Case "FR"
                Label1.Text = "Date de Paiement"
                Label2.Text = "Banque à appliquer"
                Label21.Text = "Entrez Paiement Bulletin paie"
                Label4.Text = "Date du rapport"
                Label5.Text = "Paiement total"
                Label6.Text = "Réf. N°"
                Label7.Text = "F10 pour corriger la Salaire"

            Case Else
                Label1.Text = "Data pagamento"
                Label2.Text = "Banca da addebitare"
                Label21.Text = "Registrazione pagamenti buste paga"
                Label4.Text = "Data report"
                Label5.Text = "Totale Pag.to"
                Label6.Text = "Ref. Nr"
                Label7.Text = "F10 per correggere la busta paga"


        End Select

    End Sub

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
End Class
