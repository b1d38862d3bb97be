' Lists VAT-register entries whose deposits and withdrawals do not balance, and opens an editing
' form for the entry the user picks. Each time the form is activated, CaricaDati calls CreaTemp
' and then Ridimensiona, which queries PartitaDoppia grouped by transaction, site, VAT section,
' VAT type and invoice number, and binds the unbalanced groups to DataGrid1. Double-clicking a row
' stores that row's keys in module-level variables declared outside this class. It then copies the
' transaction's rows into the temporary table named by NomeTemp, loads an editor form chosen by
' F_Version and hides this form. Closing the form hands control back through Back_Form.
Option Explicit On
Imports System.Windows.Forms


Imports System.Runtime.InteropServices.marshal
Imports System.Data.SqlClient
Imports Syvabex.ModuliUniversali

''' <summary>
''' Grid form for VAT imbalances; its data is reloaded on every activation rather than only once at
''' load time.
''' </summary>
Friend Class Find_error_Iva
Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Holds the grid's query result; Ridimensiona replaces it with a new DataTable on every
    ''' reload, so references taken earlier point at stale data.
    ''' </summary>
    Public WithEvents Errori As New DataTable

    ''' <summary>
    ''' Reused for each grid query; Ridimensiona recreates it from the cs connection, so its earlier
    ''' value is never used.
    ''' </summary>
    Dim Command01 As New SqlCommand()
	
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	
	
	''' <summary>
	''' Keeps the text of the last grid query.
	''' </summary>
	Dim StringaExportDataGrid1 As String
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
	

    ''' <summary>
    ''' Closing raises FormClosed, which runs Back_Form.
    ''' </summary>
    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click

        Me.Close()
	End Sub

    ''' <summary>
    ''' Opens the selected imbalance for correction; rows with no transaction number do nothing.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick

        If DataGrid1.CurrentRow Is Nothing Then Exit Sub

        ' IsNt guards the cell read, so the assignment below only runs on a non-null value.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) = True Then
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value

            ' A row with no site falls back to site 1, which then filters the copy into the
            ' temporary table.
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) = True Then
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            Else
                Sede_Passaggio = 1
            End If
            ' The temporary table is created and emptied before the row's VAT keys are read, so no
            ' leftover rows from a previous selection reach the editor.
            CreaTemp()

            EseguiSqlComm("delete from " & NomeTemp)
            ' Section, VAT type (trimmed) and invoice number go into module-level variables that
            ' outlive this form, which is hidden rather than closed below.
            C_Sezionale_Iva = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value)
            C_TipoIva = Trim(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("tipoiva").Value)
            C_fattura = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroFattura").Value)
            If Not IsNt(Sede_Passaggio) And Not IsNt(N_transizione) Then
                If Not IsNt(N_transizione) Then
                    CreaTemp()
                    ' Turns null payment ids into 0 for this transaction, section and invoice;
                    ' unlike the copy below, this filter does not include the site.
                    cn.Execute("update    partitadoppia set idpagamento =0 where idpagamento is null and NumeroTransazione = " & N_transizione & "  and seziva = " & C_Sezionale_Iva & " and numerofattura = " & C_fattura)

                    ' CreaTemp ran again just above, so the table is emptied again before it is
                    ' filled.
                    EseguiSqlComm("delete  from " & NomeTemp)

                    ' The ALTER TABLE fails once idsedeamm already exists; that error is ignored
                    ' and execution carries on to the copy.
                    On Error Resume Next
                    EseguiSqlComm("alter table  " & NomeTemp & " add idsedeamm int null")
                    ' From here on, any failure jumps to ErroreCopia, which resets the cursor and
                    ' shows the error text; the editor is then not opened.
                    On Error GoTo ErroreCopia
                    ' OKEn is passed to F_Version as an argument; the branch depends only on
                    ' whether the returned value equals 4.
                    Dim OKEn As Double = 0
                    ' When F_Version returns 4, the copy takes DValuta and AValuta; otherwise it
                    ' takes EuroDepositi and EuroPrelievi. All other columns are the same in both
                    ' branches.
                    If F_Version(OKEn) = 4 Then
                        TblInput = "INSERT "
                        TblInput = TblInput & " INTO " & NomeTemp & " "
                        TblInput = TblInput & " ("
                        TblInput = TblInput & " NumeroTransazione, "
                        TblInput = TblInput & " Aliquota, "
                        TblInput = TblInput & " IdConto, "
                        TblInput = TblInput & " idcontatto, "
                        TblInput = TblInput & " DataTransazione, "
                        TblInput = TblInput & " IdValuta,"
                        TblInput = TblInput & " Description,"
                        TblInput = TblInput & " QuotaDeduzione,"
                        TblInput = TblInput & " ImportoDepositi, "
                        TblInput = TblInput & " ImportoPrelievi, "
                        TblInput = TblInput & " DValuta,"
                        TblInput = TblInput & " AValuta,"
                        TblInput = TblInput & " IdGruppo,"
                        TblInput = TblInput & " IdSede,"
                        TblInput = TblInput & " IdProgettoRendiconto,"
                        TblInput = TblInput & " IdProgetto, "
                        TblInput = TblInput & " DataReport, "
                        TblInput = TblInput & " Ref_Nr, "
                        TblInput = TblInput & " TraIva,"
                        TblInput = TblInput & " SezIva,"
                        TblInput = TblInput & " NumeroFattura, "
                        TblInput = TblInput & " tipoiva, "
                        TblInput = TblInput & " DataFattura,"
                        TblInput = TblInput & " NumeroFatturaAcquisto,"
                        TblInput = TblInput & " TassoCambio,"
                        ' Columns are matched by position, so source idtransazione lands in the
                        ' temporary table's idautonumber; both lists must keep the same order and
                        ' count.
                        TblInput = TblInput & " idautonumber,"
                        TblInput = TblInput & " idpagamento,"
                        TblInput = TblInput & " idsedecompetenza "

                        TblInput = TblInput & ", idsedeamm "

                        TblInput = TblInput & " )"
                        TblInput = TblInput & " SELECT "
                        TblInput = TblInput & " NumeroTransazione,"
                        TblInput = TblInput & " Aliquota, "
                        TblInput = TblInput & " IDConto, "
                        TblInput = TblInput & " idcontatto, "
                        TblInput = TblInput & " DataTransazione,"
                        TblInput = TblInput & " IdValuta, "
                        TblInput = TblInput & " Description, "
                        TblInput = TblInput & " QuotaDeduzione, "
                        TblInput = TblInput & " ImportoDepositi,"
                        TblInput = TblInput & " ImportoPrelievi, "
                        TblInput = TblInput & " DValuta,"
                        TblInput = TblInput & " AValuta, "
                        TblInput = TblInput & " idgruppo, "
                        TblInput = TblInput & " IdSede,"
                        TblInput = TblInput & " idprogettorendiconto, "
                        TblInput = TblInput & " IdProgetto, "
                        TblInput = TblInput & " DataReport, "
                        TblInput = TblInput & " Ref_Nr, "
                        TblInput = TblInput & " TraIva, SezIva, "
                        TblInput = TblInput & " NumeroFattura,"
                        TblInput = TblInput & " tipoiva, "
                        TblInput = TblInput & " DataFattura, "
                        TblInput = TblInput & " NumeroFatturaAcquisto, "
                        TblInput = TblInput & " TassoCambio, "
                        TblInput = TblInput & " idtransazione, "
                        TblInput = TblInput & " idpagamento,"
                        TblInput = TblInput & " idsedecompetenza "

                        TblInput = TblInput & ", idsedeamm "

                        TblInput = TblInput & " From  partitadoppia"
                        ' Copies every row of the transaction at the chosen site, not only the
                        ' rows of the clicked VAT section and invoice.
                        TblInput = TblInput & " where NumeroTransazione = " & N_transizione
                        TblInput = TblInput & " and idsede = " & Sede_Passaggio
                        ' Rows are inserted in traiva order.
                        TblInput = TblInput & " order by traiva"
                    Else
                        ' Same statement as the branch above, except that EuroDepositi and
                        ' EuroPrelievi replace DValuta and AValuta.
                        TblInput = "INSERT "
                        TblInput = TblInput & " INTO " & NomeTemp & " "
                        TblInput = TblInput & " ("
                        TblInput = TblInput & " NumeroTransazione, "
                        TblInput = TblInput & " Aliquota, "
                        TblInput = TblInput & " IdConto, "
                        TblInput = TblInput & " idcontatto, "
                        TblInput = TblInput & " DataTransazione, "
                        TblInput = TblInput & " IdValuta,"
                        TblInput = TblInput & " Description,"
                        TblInput = TblInput & " QuotaDeduzione,"
                        TblInput = TblInput & " ImportoDepositi, "
                        TblInput = TblInput & " ImportoPrelievi, "
                        TblInput = TblInput & " EuroDepositi, "
                        TblInput = TblInput & " EuroPrelievi, "
                        TblInput = TblInput & " IdGruppo,"
                        TblInput = TblInput & " IdSede,"
                        TblInput = TblInput & " IdProgettoRendiconto,"
                        TblInput = TblInput & " IdProgetto, "
                        TblInput = TblInput & " DataReport, "
                        TblInput = TblInput & " Ref_Nr, "
                        TblInput = TblInput & " TraIva,"
                        TblInput = TblInput & " SezIva,"
                        TblInput = TblInput & " NumeroFattura, "
                        TblInput = TblInput & " tipoiva, "
                        TblInput = TblInput & " DataFattura,"
                        TblInput = TblInput & " NumeroFatturaAcquisto,"
                        TblInput = TblInput & " TassoCambio,"
                        TblInput = TblInput & " idautonumber,"
                        TblInput = TblInput & " idpagamento,"
                        TblInput = TblInput & " idsedecompetenza "
                        TblInput = TblInput & ", idsedeamm "

                        TblInput = TblInput & " )"
                        TblInput = TblInput & " SELECT "
                        TblInput = TblInput & " NumeroTransazione,"
                        TblInput = TblInput & " Aliquota, "
                        TblInput = TblInput & " IDConto, "
                        TblInput = TblInput & " idcontatto, "
                        TblInput = TblInput & " DataTransazione,"
                        TblInput = TblInput & " IdValuta, "
                        TblInput = TblInput & " Description, "
                        TblInput = TblInput & " QuotaDeduzione, "
                        TblInput = TblInput & " ImportoDepositi,"
                        TblInput = TblInput & " ImportoPrelievi, "
                        TblInput = TblInput & " EuroDepositi,"
                        TblInput = TblInput & " EuroPrelievi, "
                        TblInput = TblInput & " idgruppo, "
                        TblInput = TblInput & " IdSede,"
                        TblInput = TblInput & " idprogettorendiconto, "
                        TblInput = TblInput & " IdProgetto, "
                        TblInput = TblInput & " DataReport, "
                        TblInput = TblInput & " Ref_Nr, "
                        TblInput = TblInput & " TraIva, SezIva, "
                        TblInput = TblInput & " NumeroFattura,"
                        TblInput = TblInput & " tipoiva, "
                        TblInput = TblInput & " DataFattura, "
                        TblInput = TblInput & " NumeroFatturaAcquisto, "
                        TblInput = TblInput & " TassoCambio, "
                        TblInput = TblInput & " idtransazione, "
                        TblInput = TblInput & " idpagamento,"
                        TblInput = TblInput & " idsedecompetenza "
                        TblInput = TblInput & ", idsedeamm "

                        TblInput = TblInput & " From  partitadoppia"
                        TblInput = TblInput & " where NumeroTransazione = " & N_transizione
                        TblInput = TblInput & " and idsede = " & Sede_Passaggio
                        TblInput = TblInput & " order by traiva"
                    End If

                    ' Runs on cn, while the temporary-table statements around it use
                    ' EseguiSqlComm.
                    cn.Execute(TblInput)
                    ' Zeroes both amount columns on rows whose traiva matches the code returned by
                    ' Tipo_Iva, Tipo_IvaND or Tipo_IvaPD. That is six separate updates, one per
                    ' column and code.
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
                    ' Errors are ignored from here, so failures while closing the record set or
                    ' loading the editor never reach ErroreCopia.
                    On Error Resume Next
                    Close_rrcd()

                    ' Reset before the second F_Version call, so it receives the same argument as
                    ' the first one.
                    OKEn = 0
                    If F_Version(OKEn) = 4 Then
                        ' The editor form name depends on the same F_Version test that chose the
                        ' copied columns.
                        Call LoadForm("I_Iva_ModificaModificaEN", True)
                    Else
                        Call LoadForm("I_Iva_ModificaModifica", True)
                    End If

                    ' Hide does not raise FormClosed, so Back_Form is not called; the next
                    ' activation reruns CaricaDati and refreshes the list.
                    Me.Hide()

                End If
            End If
            ' Also reached after a row without a transaction number, where nothing else has run.
            Me.Cursor = Cursors.Default
        End If
        ' Keeps normal completion from falling into the error handler below.
        Exit Sub

ErroreCopia:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)

    End Sub
	
    ''' <summary>
    ''' Runs on every activation, including a return from another window, so the temporary table is
    ''' recreated and the grid query runs each time.
    ''' </summary>
    Private Sub Find_error_Iva_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated

        CaricaDati()
	End Sub
	
    Private Sub Find_error_Iva_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load

        TraduciFormFind_error_iva()
        ' The title comes from F_Versione rather than from the translated captions.
        Me.Text = F_Versione()

    End Sub
    ''' <summary>
    ''' Builds and binds the imbalance list. With On Error Resume Next, any failed step is skipped
    ''' and the grid may be left partly set up.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        TblOutput = "SELECT "
        TblOutput = TblOutput & " E.NumeroTransazione,"
        TblOutput = TblOutput & " E.IdSede,"
        TblOutput = TblOutput & " ES.Città,"
        TblOutput = TblOutput & " progetti.titolobreve,"
        ' Per group, differenza is total deposits minus total withdrawals. For example, 122.00 in
        ' and 100.00 out gives 22.00.
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) as differenza,"
        TblOutput = TblOutput & " E.SezIva,"
        TblOutput = TblOutput & " E.TipoIva,"
        TblOutput = TblOutput & " E.numerofattura"
        TblOutput = TblOutput & " FROM PartitaDoppia as E "

        TblOutput = TblOutput & " LEFT JOIN ElencoSedi AS ES "
        TblOutput = TblOutput & " ON E.IdSede = ES.IdSede"

        TblOutput = TblOutput & " LEFT JOIN progetti  "
        TblOutput = TblOutput & " ON E.idprogettorendiconto = progetti.Id "

        ' Only rows with a positive VAT section are examined.
        TblOutput = TblOutput & " where  e.seziva > 0  "
        TblOutput = TblOutput & " group BY "
        TblOutput = TblOutput & " E.NumeroTransazione,"
        TblOutput = TblOutput & " E.IdSede,"
        TblOutput = TblOutput & " ES.Città,"
        TblOutput = TblOutput & " progetti.titolobreve,"
        TblOutput = TblOutput & " E.NumeroTransazione, "
        TblOutput = TblOutput & " E.IdSede, "
        TblOutput = TblOutput & " E.SezIva, "
        TblOutput = TblOutput & " E.TipoIva,"
        TblOutput = TblOutput & " E.numerofattura"
        TblOutput = TblOutput & " having"
        ' Keeps non-zero totals of either sign: 22.00 and -22.00 are listed, while 100.00 in
        ' against 100.00 out (total 0) is dropped, as is a group whose sum is null.
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) > 0 "
        TblOutput = TblOutput & " or "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) < 0 "

        TblOutput = TblOutput & " ORDER BY "
        TblOutput = TblOutput & " E.NumeroTransazione,"
        TblOutput = TblOutput & " E.idsede"
        Apri_Cs()
        Errori = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = TblOutput
        StringaExportDataGrid1 = Command01.CommandText
        Errori.Clear()
        ' The reader's rows are loaded into the fresh table before the command is disposed.
        Errori.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' Binding goes through a BindingSource over Errori, so the grid shows the table just
        ' loaded.
        Dim bindingSource As New BindingSource(Errori, Nothing)

        ' The grid is writable while the header cells are replaced, and set back to read-only
        ' further down.
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bindingSource
        If Not DataGrid1.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns

                ' Each column's header is wrapped in an auto-filter header cell built from the
                ' existing header.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        ' The template height applies to rows created afterwards.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        ' Column indices follow the SELECT order: 0 transaction, 1 site id (hidden), 2 city, 3
        ' project title, 4 differenza, then section, VAT type and invoice number.
        DataGrid1.Columns(0).Width = 100
        DataGrid1.Columns(0).HeaderText = "NumRegistrazione"
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).HeaderText = "Sede"
        DataGrid1.Columns(3).Width = 300
        DataGrid1.Columns(4).HeaderText = "Errore"

        ' Only column 4, the imbalance amount, gets thousands separators and two decimals.
        For i = 4 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 150

        Next

        ' With the eight selected columns this centres columns 5 and 6 (section and VAT type),
        ' leaving the last column, the invoice number, right-aligned.
        For i = 5 To DataGrid1.Columns.Count - 2

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Next

        For i = DataGrid1.Columns.Count - 1 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' Runs after the headers set here, so any header text it assigns takes precedence.
        TraduciFormDataGrid_Find_error_iva()
    End Sub
	
    ''' <summary>
    ''' Back_Form runs with errors ignored, so a failure there does not stop the form from closing.
    ''' </summary>
    Private Sub Find_error_Iva_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        Back_Form()
	End Sub
	
    ''' <summary>
    ''' Recreates the temporary table before the grid is reloaded.
    ''' </summary>
    Private Sub CaricaDati()

        Call CreaTemp()

        Call Ridimensiona()

        ' The cursor is reset even if Ridimensiona skipped over errors.
        Me.Cursor = Cursors.Default

    End Sub


    ''' <summary>
    ''' F12 puts the height of the rows shown, and of rows created later, back to 19.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If Not DataGrid1 Is Nothing Then
            Select Case eventArgs.KeyCode
                Case Windows.Forms.Keys.F12
                    DataGrid1.RowTemplate.Height = 19
                    ' Rows already shown keep their own height, so each one is set as well as the
                    ' template.
                    For Each r As DataGridViewRow In DataGrid1.Rows
                        r.Height = 19
                    Next
                Case Else
            End Select
        End If

    End Sub
	
    ''' <summary>
    ''' Sets the button and title captions from Id_LinguaClient. "EN", "ES", "PO" and "FR" have
    ''' their own text, and any other value, empty included, gets the Italian captions.
    ''' </summary>
    Public Sub TraduciFormFind_error_iva()
        ' If a control is missing or an assignment fails, the error is skipped and the remaining
        ' captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Edit"
                Label21.Text = "Find Errors in VAT Registers"

            Case "ES"
                Command1.Text = "Enmendar"
                Label21.Text = "Solución Errores de Iva"
            Case "PO"
                Command1.Text = "Fixar"
                Label21.Text = "Solução Erros em Iva"
            Case "FR"
                Command1.Text = "Fixer"
                Label21.Text = "Dépannage Iva"
            Case Else
                Command1.Text = "Correggi"
                Label21.Text = "Ricerca errori in Iva"

        End Select

    End Sub
	
End Class
