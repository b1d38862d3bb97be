' Shows ledger rows from PartitaDoppia whose TraIva is 1 and whose date is after LaDataDef in
' DataGrid1, alongside DataGrid2, which lists the contacts that have such rows. It also shows euro
' debit and credit totals. Ridimensiona runs both queries, binds the results, lays out the columns
' by position and then calls Calcola_totali. C_Contatto and C_Valuta are filters shared by the
' grid query and the totals query. Double-clicking a contact sets C_Contatto and reloads.
' Double-clicking a ledger row copies its transaction into a per-user temp table and hands over to
' the edit form.
Option Explicit On
Imports ADODB
Partial Friend Class Iva_Visualizza
    Inherits System.Windows.Forms.Form

    Dim Pagato_euro, Ricevuto_euro, Saldo_euro As Object

#Region "EsportaDgv"
    ''' <summary>
    ''' Replaced by a command from cs each time Ridimensiona runs.
    ''' </summary>
    Dim Command02 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Set by the DataGrid2 double-click to the current row index and the first displayed row
    ''' index.
    ''' </summary>
    Private PosDgv2, PosStart2 As Integer
    ''' <summary>
    ''' Holds the SQL text last run for DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2 As String

    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Set by the DataGrid1 double-click. Ridimensiona scrolls back to PosStart1 when PosDgv1 is
    ''' set.
    ''' </summary>
    Private PosDgv1, PosStart1 As Integer

    ''' <summary>
    ''' Holds the SQL text last run for DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
#End Region

    Dim Saldo_locale, Ricevuto_locale, Pagato_locale As Object


    ''' <summary>
    ''' Contact filter, set from the idContatto cell of the contact double-clicked in DataGrid2, or
    ''' to 0 when that row's first cell is empty.
    ''' </summary>
    Dim C_Contatto As Object
    ''' <summary>
    ''' Currency filter, appended to both the grid query and the totals query when IsNt reports it
    ''' as set.
    ''' </summary>
    Dim C_Valuta As Double


    ''' <summary>
    ''' The definitive VAT date for the double-clicked row's section and VAT type; rows dated on or
    ''' before it are not opened for editing.
    ''' </summary>
    Dim DataDefinitiva As Date
    ''' <summary>
    ''' Sums EuroDepositi and EuroPrelievi into the debit and credit boxes, using the same date,
    ''' contact and currency filters as the grid. Unlike the grid query, it selects on SezIva &gt; 0
    ''' rather than TraIva = 1.
    ''' </summary>
    Private Sub Calcola_totali()

        TblInput = "Select sum(EuroDepositi) as EuroDare, " &
            " sum(Europrelievi) as EuroAvere from PartitaDoppia " & _
            " where  " & _
            " SezIva > 0 and datatransazione > " & StringaData(LaDataDef)

        If IsNt(C_Contatto) = False Then

            TblInput = TblInput & " and idcontatto = " & C_Contatto


        End If

        If IsNt(C_Valuta) = False Then

            TblInput = TblInput & " and idValuta = " & C_Valuta

        End If

        ' Cleared first so that a failed query leaves the boxes blank rather than showing the
        ' previous totals.
        s_Dare_euro.Text = ""
        S_Avere_Euro.Text = ""

        ' rrcd0 and cn are shared; Close_rrcd releases the recordset afterwards.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' If the sums come back empty or an error is raised, it is skipped and the boxes stay
        ' empty.
        On Error Resume Next
        rrcd0.MoveFirst()
        ' With two decimals and no leading digit, a sum of 0.5 shows as ".50".
        s_Dare_euro.Text = FormatNumber(rrcd0.Fields("eurodare").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        S_Avere_Euro.Text = FormatNumber(rrcd0.Fields("euroavere").Value, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)

        Close_rrcd()

    End Sub
    ''' <summary>
    ''' Reads the hidden IDTransazione from column 0 of the current row into Id_Transazione, opens
    ''' M_Partitadoppia_Ripartisci and hides this form.
    ''' </summary>
    Private Sub Command1_Click()


        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) = True Then Exit Sub

        Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value

        LoadForm("M_Partitadoppia_Ripartisci", True)

        Me.Hide()

    End Sub

    Private Sub Command18_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command18.Click

        Me.Close()

    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick

        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub


        On Error Resume Next
        ' Remembers the scroll position and the current row so that Ridimensiona can scroll back
        ' to them.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value


        ' The row's date is passed as both bounds; when ControllaDate reports False, no edit is
        ' started.
        If ControllaDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value, 10000001.0#, 0) = False Then

            Exit Sub

        End If

        'Salviamo i dati della precedente modifica in modo da ripristinarli nel caso di tentativo
        'di modifica a ritroso
        'Devo salvare solo i dati della transazione originale
        C_Sezionale_Iva = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value
        C_TipoIva = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("tipoiva").Value 'V1.4
        C_fattura = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroFattura").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value


        DataDefinitiva = F_DataIvaDef(C_Sezionale_Iva, C_TipoIva)

        ' Example: if DataDefinitiva is 31/03, a row dated 31/03 is refused and one dated 01/04
        ' goes on. The shared values are reset to 0 so no later form picks up a half-set
        ' transaction.
        If DataDefinitiva > CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) Or DataDefinitiva = CDate(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) Then

            C_Sezionale_Iva = 0
            C_TipoIva = 0
            C_fattura = 0
            Sede_Passaggio = 0
            N_transizione = 0
            Exit Sub

        End If


        ' The copy happens only when all five values read from the row are non-empty according to
        ' IsNt.
        If IsNt(C_Sezionale_Iva) = False And IsNt(C_TipoIva) = False And IsNt(C_fattura) = False And IsNt(Sede_Passaggio) = False And IsNt(N_transizione) = False Then


            ' Each user has their own temp table; it is emptied first so that it ends up holding
            ' only this transaction's rows.
            NomeTemp = "TempLgg" & UserName

            EseguiSqlComm("delete from " & NomeTemp)

            ' Copies every PartitaDoppia row with this transaction number at this site.
            ' idtransazione is stored in the idautonumber column.
            TblInput = "INSERT INTO " & NomeTemp & " (NumeroTransazione, Aliquota, IdConto, idcontatto, DataTransazione, IdValuta, Description, QuotaDeduzione, ImportoDepositi," & _
                " ImportoPrelievi, IdGruppo, IdSede, IdProgettoRendiconto, IdProgetto, DataReport, Ref_Nr, EuroDepositi,EuroPrelievi, TraIva, SezIva, NumeroFattura," & _
                " tipoiva, DataFattura, NumeroFatturaAcquisto, TassoCambio, idautonumber, idsedecompetenza )"

            TblInput = TblInput & "   SELECT NumeroTransazione, Aliquota, IDConto, idcontatto, DataTransazione, IdValuta, Description, QuotaDeduzione," & _
                " ImportoDepositi, ImportoPrelievi, idgruppo, IdSede, idprogettorendiconto, IdProgetto, DataReport, Ref_Nr, EuroDepositi,EuroPrelievi, TraIva, SezIva," & _
                " NumeroFattura, tipoiva, DataFattura, NumeroFatturaAcquisto, TassoCambio, idtransazione, idsedecompetenza "

            TblInput = TblInput & " From  partitadoppia"
            TblInput = TblInput & " where NumeroTransazione = " & N_transizione

            TblInput = TblInput & " and idsede = " & Sede_Passaggio

            TblInput = TblInput & " order by traiva"


            EseguiSqlComm(TblInput)

            ' These six updates zero both euro columns on rows whose traiva equals Tipo_Iva,
            ' Tipo_IvaND or Tipo_IvaPD. Rows with other traiva values keep their amounts. The
            ' order of the updates does not matter, because each one only sets values to 0.
            TblInput = "update  " & NomeTemp & " set europrelievi = 0 where traiva = " & Tipo_Iva()
            EseguiSqlComm(TblInput)

            TblInput = "update  " & NomeTemp & " set europrelievi = 0 where traiva = " & Tipo_IvaND()
            EseguiSqlComm(TblInput)

            TblInput = "update  " & NomeTemp & " set europrelievi = 0 where traiva = " & Tipo_IvaPD()
            EseguiSqlComm(TblInput)

            TblInput = "update  " & NomeTemp & " set eurodepositi = 0 where traiva = " & Tipo_Iva()
            EseguiSqlComm(TblInput)

            TblInput = "update  " & NomeTemp & " set eurodepositi = 0 where traiva = " & Tipo_IvaND()
            EseguiSqlComm(TblInput)

            TblInput = "update  " & NomeTemp & " set eurodepositi = 0 where traiva = " & Tipo_IvaPD()
            EseguiSqlComm(TblInput)

            Close_rrcd()

            LoadForm("I_Iva_ModificaModifica", True)

            Me.Hide()

        End If

    End Sub

    ''' <summary>
    ''' Selects the double-clicked contact as the filter and rebuilds both grids and the totals. The
    ''' contact list itself is not filtered, so it stays complete.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick


        If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub

        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index

        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = False Then

            C_Contatto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
            On Error Resume Next
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        Else
            C_Contatto = 0

        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Ridimensiona()


    End Sub

    ''' <summary>
    ''' Sets the title from ApriDbSede.F_Versione, translates the labels and then loads the data.
    ''' </summary>
    Private Sub Iva_Visualizza_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Me.Text = ApriDbSede.F_Versione

        On Error Resume Next

        TraduciFormIva_visualizza()

        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Rebuilds both grids from the database, formats their columns, recomputes the totals and
    ''' restores DataGrid1's scroll position.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        sql = "SELECT P.IDTransazione,"
        sql = sql & vbCrLf & " P.TipoIva, "
        sql = sql & vbCrLf & "  P.DataTransazione,"
        sql = sql & vbCrLf & "  P.Numerofattura,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & " P.NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & "  P.Description,"
        sql = sql & vbCrLf & "  P.Ref_Nr,"

        sql = sql & vbCrLf & "  P.IdValuta,"
        sql = sql & vbCrLf & "  V.Descrizione,"
        ' Withdrawals minus deposits: with europrelievi 122 and EuroDepositi 0 this gives 122;
        ' with deposits of 100 and no withdrawals it gives -100.
        sql = sql & vbCrLf & " [europrelievi]-[EuroDepositi] AS [TotaleFattura], "
        sql = sql & vbCrLf & "  P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "  Progetti.TitoloBreve as Progetto,"
        ' A stored value of 1 or -1 becomes a true bit and anything else becomes false, so the
        ' column binds as a checkbox.
        sql = sql & vbCrLf & "  CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta,"
        sql = sql & vbCrLf & "  P.IdSede,"
        sql = sql & vbCrLf & "  E.Città,"
        sql = sql & vbCrLf & "  P.seziva, P.idcontatto, P.NumeroTransazione  "

        sql = sql & vbCrLf & " FROM (((PartitaDoppia AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id) "
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID) "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede)  "
        sql = sql & vbCrLf & " LEFT JOIN contatti ON P.IDContatto = contatti.IdContatto  "
        sql = sql & vbCrLf & " where  ((P.TraIva) = 1)"

        ' The comparison is strict, so rows dated exactly on LaDataDef are left out;
        ' Calcola_totali and the contact query use the same rule.
        sql = sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef)

        If IsNt(C_Contatto) = False Then

            ' The filter values are concatenated into the SQL text as they are.
            sql = sql & vbCrLf & " and  P.idcontatto = " & C_Contatto


        End If

        If IsNt(C_Valuta) = False Then

            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            sql = sql & vbCrLf & " and P.idValuta = " & C_Valuta

        End If

        ' The column order of this SELECT fixes the indexes used in the layout code further down.
        sql = sql & vbCrLf & " ORDER BY P.tipoiva,  P.DataTransazione,P.Numerofattura"


        Apri_Cs()

        Elenco = New DataTable

        ' From here on, an error shows its description in a message box, and Resume Next carries
        ' on with the following statement.
        On Error GoTo L0
        Command01 = cs.CreateCommand


        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader())

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' Elenco is my DataTable
        Dim bs As New BindingSource(Elenco, Nothing)

        ' The grid is made editable only while it is bound, then set back to read-only.
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If Not DataGrid1.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns

                ' Each header is wrapped in an auto-filter header cell, and every cell uses a
                ' 10.2-pixel font.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)

        DataGrid1.ReadOnly = True
        On Error Resume Next

        '**************************************************************************************************
        '*******************************************  contatti    ****************************************
        '**************************************************************************************************

        Apri_Cs()

        progetti = New DataTable

        Command02 = cs.CreateCommand

        ' Lists each contact with at least one TraIva = 1 row after LaDataDef once, sorted by
        ' name. It ignores C_Contatto and C_Valuta.
        Command02.CommandText = "SELECT  partitadoppia.idcontatto, Nomesocietà    " & _
            "From partitadoppia  INNER JOIN contatti ON partitadoppia.IDContatto = contatti.IdContatto  " & _
            " where TraIva = 1 and datatransazione > " & StringaData(LaDataDef) & _
            " group by  partitadoppia.idcontatto, Nomesocietà   ORDER BY Nomesocietà"


        StringaExportDataGrid2 = Command02.CommandText


        progetti.Clear()
        progetti.Load(Command02.ExecuteReader())


        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()


        Dim bs2 As New BindingSource(progetti, Nothing)

        DataGrid2.ReadOnly = False

        DataGrid2.DataSource = bs2


        If Not DataGrid2.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns

                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)

        DataGrid2.ReadOnly = True
        On Error Resume Next

        '**************************************************************************************************
        '**************  Data Grid         **********************************
        '**************************************************************************************************

        On Error Resume Next

        ' Columns from index 1 onward are marked read-only; column 0 is hidden below.
        For i = 1 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns.Item(i).ReadOnly = True

        Next


        For i = 1 To DataGrid2.Columns.Count - 1

            DataGrid2.Columns.Item(i).ReadOnly = True

        Next

        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 450

        ' The indexes follow the SELECT: 0 IDTransazione, 10 TotaleFattura, 13 Spunta, 16 seziva,
        ' 17 idcontatto and 18 NumeroTransazione. Adding or moving a selected column shifts all of
        ' these settings.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 390
        DataGrid1.Columns(2).Width = 100  'Data
        DataGrid1.Columns(3).Width = 100  'Numero Fattura
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(4).Width = 250
        DataGrid1.Columns(5).Width = 100
        DataGrid1.Columns(6).Width = 200
        DataGrid1.Columns(7).Visible = False
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Width = 120  'Valuta
        DataGrid1.Columns(10).Width = 120  'Totale fattura
        DataGrid1.Columns(10).HeaderText = "Tot.Fattura"
        DataGrid1.Columns(11).Visible = 0
        DataGrid1.Columns(12).Width = 220  'Progetto
        DataGrid1.Columns(13).Width = 70  'Spunta

        DataGrid1.Columns(14).Visible = False  'Sede
        DataGrid1.Columns(15).Width = 80
        DataGrid1.Columns(16).Width = 80 'sezionale
        DataGrid1.Columns(17).Visible = False
        ' Only column 10 is formatted; with "#,##0.00", 1234.5 shows as 1,234.50.
        For i = 10 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"

            DataGrid1.Columns(i).Width = 100

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        On Error Resume Next
        Calcola_totali()
        On Error Resume Next

        ' The selection is cleared after loading. When a row was double-clicked earlier, the grid
        ' scrolls back to the remembered first row.
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = False


        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub


' Reached only from errors raised after On Error GoTo L0.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Stretches the title label and sizes the grid to the form. Example: a 1000×700 form with the
    ''' grid's Top at 120 gives a grid 973 wide and 531 high.
    ''' </summary>
    Private Sub Iva_Visualizza_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize


        On Error Resume Next

        Label21.Width = Me.Width

        Label21.SetBounds(0, 0, 0, 0, Windows.Forms.BoundsSpecified.X)

        DataGrid1.Width = Me.Width - 27
        DataGrid1.Height = Me.Height - 49 - DataGrid1.Top

    End Sub
    ''' <summary>
    ''' Back_Form runs whenever the form closes, including through Command18.
    ''' </summary>
    Private Sub Iva_Visualizza_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        Back_Form()

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next

        Else

        End If

    End Sub

    ''' <summary>
    ''' F12 works the same way as in DataGrid2_KeyUp, putting every row and the row template back to
    ''' height 19.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

        End If

    End Sub

    ''' <summary>
    ''' Sets the label texts from Id_LinguaClient for EN, ES, PO and FR. Any other code falls to the
    ''' Italian texts. Label5 reads "Euro" in every case.
    ''' </summary>
    Private Sub TraduciFormIva_visualizza()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN" 'Inglese
                Label13.Text = "Debit"
                Label14.Text = "Credit"

                Label21.Text = "VAT Accounting records"

                Label5.Text = "Euro"

            Case "ES" 'Spagnolo
                Label13.Text = "Débito"
                Label14.Text = "Haber"

                Label21.Text = "Registros contables"

                Label5.Text = "Euro"
            Case "PO"       '  PORTOGHESE
                Label13.Text = "Débito"
                Label14.Text = "Have"

                Label21.Text = "Transacções contábeis"

                Label5.Text = "Euro"
            Case "FR"       '  FRANCESE
                Label13.Text = "Donner"
                Label14.Text = "Crédit"

                Label21.Text = "Mouvements Comptables"

                Label5.Text = "Euro"
            Case Else
                Label13.Text = "Dare"
                Label14.Text = "Avere"

                Label21.Text = "Movimenti Contabili IVA"

                Label5.Text = "Euro"
        End Select

    End Sub

End Class
