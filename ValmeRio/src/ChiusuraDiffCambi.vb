' Posts exchange-difference closing entries. It finds account groupings, from after the balance
' date up to a chosen date, whose currency balance is zero while a euro balance remains, and lists
' them in a work table named per workstation. For each ticked row it then writes a two-line
' double-entry transaction that moves the euro residue to the exchange-difference account.
' CaricaChiusure fills the work table from partitadoppia, Ridimensiona reloads it into DataGrid1,
' and CalcolaTotali shows the euro total of the ticked rows; grid clicks and shortcuts change the
' Spunta flags in the table directly. Command3_Click validates the dates and walks the ticked rows
' through ChiudiSaldi, which reads the current row of rrcd0 and the fields Euro and DValuta and
' appends to rrcd4. It then deletes each work row unless that row's first line failed to save.
Option Strict Off
Option Explicit On
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Windows.Forms.ComboBox
Imports Microsoft.Office.Interop
Imports ADODB
Partial Friend Class ChiusuraDiffCambi
Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by Formatta_data to say whether the typed date was accepted; shared by the Data, DataReg
    ''' and DcProgettoL key handlers.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' SqlClient command used by Ridimensiona to read the work table; it is disposed after each
    ''' load and recreated from cs the next time.
    ''' </summary>
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Index of the current grid row, saved by the click and key handlers before a reload so
    ''' Ridimensiona can restore the view.
    ''' </summary>
    Private PosDgv1 As Integer
    ''' <summary>
    ''' First visible row index, saved together with PosDgv1 and written back to
    ''' FirstDisplayedScrollingRowIndex after a reload.
    ''' </summary>
    Private PosStart1 As Integer
    ''' <summary>
    ''' Text of the last grid query; EsportaInExcel passes it to ExportRsetInXls to rebuild the
    ''' sheet from the work table.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Work table name, "ChiusuraAutoOng" followed by NomePc, so each workstation has its own
    ''' table; every query in this form builds its SQL from this field.
    ''' </summary>
    Dim NomeTabella As String
    ''' <summary>
    ''' Current filters and row keys: C_Progetto and C_Contatto at 0 mean no project or contact
    ''' filter in CaricaChiusure. iii holds the transaction number taken from
    ''' AggiornaProgressivoPrimaNota.
    ''' </summary>
    Dim C_Amm, C_Contatto, C_Progetto, C_Valuta, C_Comp, iii As Double
    Dim N_riga As Integer
    ''' <summary>
    ''' N_Trans1 keeps the last transaction number; PassiBarra is the progress bar step per record,
    ''' the bar maximum divided by the record count.
    ''' </summary>
    Dim N_Trans1, PassiBarra As Double
    Dim PosizioneBarra As Decimal
    ''' <summary>
    ''' Amounts of the current work row, handed from Command3_Click to ChiudiSaldi through these
    ''' fields rather than through parameters.
    ''' </summary>
    Dim Euro, importo, DValuta As Double
    ''' <summary>
    ''' First and last transaction numbers posted in one run of Command3_Click, shown in its closing
    ''' message.
    ''' </summary>
    Dim Inizio, Fine As Integer
    ''' <summary>
    ''' Set by ChiudiSaldi when the first line of a pair cannot be saved, so Command3_Click keeps
    ''' that work row instead of deleting it.
    ''' </summary>
    Dim PrimaRigaFallita As Boolean
    ''' <summary>
    ''' Rebuilds the grid from the work table. Later code addresses columns by index, so those
    ''' indexes depend on the order of the select list built here.
    ''' </summary>
    Sub Ridimensiona()
        ' Any failing step, such as a column index the grid does not have, is skipped, and the
        ' rest of the layout still runs.
        On Error Resume Next
        NomeTabella = "ChiusuraAutoOng" & NomePc
        sql = "select IDTransazione,"
        sql = sql & vbCrLf & "  conti.contoreport ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        ' Spunta is cast to bit so the loaded column is Boolean and the grid shows it as a check
        ' box.
        sql = sql & vbCrLf & " Cast (( " & NomeTabella & ".Spunta) as Bit) As Spunta ,"
        sql = sql & vbCrLf & "  valute.descrizione as Curr,"
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        sql = sql & vbCrLf & "  DValuta ,"
        sql = sql & vbCrLf & "  AValuta , "
        sql = sql & NomeTabella & ".idgruppo ,"
        sql = sql & NomeTabella & ".IDConto,"
        sql = sql & NomeTabella & ".IDContatto ,"
        sql = sql & NomeTabella & ".IdValuta,"
        sql = sql & NomeTabella & ".idprogettorendiconto ,"
        sql = sql & NomeTabella & ".IdSedeCompetenza,"
        sql = sql & NomeTabella & ".IdSedeamm"
        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città as Competenza"
        sql = sql & vbCrLf & ", EE.Città as Field,"
        sql = sql & NomeTabella & ".badge"
        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        ' The inner joins to conti, gruppicoge and valute leave out work rows with no match there;
        ' the left joins keep rows with no contact, project or site.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  left join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        ' elencosedi is joined twice under two aliases, once for the competence site (E) and once
        ' for the administrative site (EE).
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  conti.contoreport ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città"
        sql = sql & vbCrLf & ", EE.Città"

      ' Reading uses the SqlClient connection cs, while the posting code uses the ADODB connection
      ' cn and recordsets.
      Call Apri_Cs()
      Dim rs As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        rs.Clear()
        ' The whole result is loaded into a DataTable, so the reader is done before the grid binds
        ' and the command can be disposed straight after.
        rs.Load(Command01.ExecuteReader)
        Command01.Dispose()
        Me.DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(rs, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        ' Each header cell is wrapped in an auto-filter header cell so every column offers a
        ' drop-down filter; the cell font size is given in pixels.
        If Not DataGrid1.DataSource Is Nothing Then
            ' Attach custom header cell to each visible column
            Dim column As DataGridViewColumn
            For Each column In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next column
        End If
        ' Height 19 is the same value the F12 shortcut in DataGrid1_KeyUp puts back.
        DataGrid1.RowTemplate.Height = 19
        Call Cs_close(cs, Command01)
        ' The grid stays read-only; ticks are changed by DataGrid1_CellMouseClick writing Spunta
        ' to the table and reloading, not by editing cells.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Index map from the select list: 0 IDTransazione, 1 contoreport, 2 nomeconto, 3
        ' NomeSocietà, 4 Spunta, 5 Curr, 6 to 9 the currency and euro deposit and withdrawal
        ' amounts, 10 DValuta, 11 AValuta, 12 to 18 keys, 19 titolobreve, 20 Competenza, 21 Field,
        ' 22 badge.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 120
        DataGrid1.Columns(2).Width = 350
        DataGrid1.Columns(3).Width = 255
        DataGrid1.Columns(4).HeaderText = "Chiudi"
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100

        ' Columns 6 to 9 hold the deposit and withdrawal amounts and are relabelled as debit and
        ' credit balances, in currency and in euro.
        DataGrid1.Columns(6).HeaderText = "Saldo D Val"
        DataGrid1.Columns(7).HeaderText = "Saldo A Val"
        DataGrid1.Columns(8).HeaderText = "Saldo D €"
        DataGrid1.Columns(9).HeaderText = "Saldo A €"
        ' DValuta and AValuta are hidden but stay in the bound table.
        For i = 10 To 11
            DataGrid1.Columns(i).Visible = False
        Next
        ' Key columns 12 to 18 are hidden; the handlers still read idContatto from these hidden
        ' cells by name.
        For i = 12 To 18
            DataGrid1.Columns(i).Visible = False
        Next
        ' Column 20 is the Competenza alias (competence site city), shown under the header "Sede".
        DataGrid1.Columns(20).HeaderText = "Sede"
        DataGrid1.Columns(20).Width = 270
        DataGrid1.Columns(21).Width = 150
        DataGrid1.Columns(22).Width = 150
        ' The amount format covers 6 to 11, including the hidden 10 and 11, and sets the width of
        ' 6 to 9 to 100 again.
        For i = 6 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        On Error Resume Next
        ' The highlight is cleared so no row appears selected after a reload.
        DataGrid1.Rows(0).Selected = False
        ' When a row position has been saved, the scroll position saved by a click or key handler
        ' is put back, and the first, restored and current rows are shown without selection.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = False

        End If
    End Sub
    ''' <summary>
    ''' Writes one two-line transaction for the current rrcd0 row: the first line reverses the euro
    ''' residue on the original account, the second puts it on the exchange-difference account, and
    ''' both lines share number iii. rrcd4 must already be open for appending, and the parameters
    ''' are not read. Example: Euro 12.50 gives the first line europrelievi 12.50 and the second
    ''' eurodepositi 12.50; Euro -8.00 gives eurodepositi 8.00 and europrelievi 8.00.
    ''' </summary>
    Sub ChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
        PrimaRigaFallita = False
        ' Nothing to post when none of the three amounts has a value; PrimaRigaFallita is already
        ' false, so the caller still deletes the work row.
        If IsNt(Euro) And IsNt(importo) And IsNt(DValuta) Then
            Exit Sub
        End If
        On Error GoTo Errore
        '
        Call AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        ' Command3_Click sets Inizio to 0 before its loop, so only the first posting of a run
        ' records its number here; Fine moves on with every posting.
        If IsNt(Inizio) Then
            Inizio = iii
        End If
        N_Trans1 = iii
        Fine = iii
        '
        rrcd4.AddNew()
        ' Transaction, invoice and report dates are all taken from the registration date field.
        rrcd4.Fields("dataTransazione").Value = DataReg.Text
        rrcd4.Fields("dataFattura").Value = DataReg.Text
        rrcd4.Fields("DataReport").Value = DataReg.Text

        ' The description is the Descrizione text, a space and the account name, cut to 60
        ' characters.
        rrcd4.Fields("Description").Value = Strings.Left(Descrizione.Text & " " & CaricaValore("conti", "nomeconto", "idconto", rrcd0.Fields("idconto").Value), 60)
        rrcd4.Fields("Ref_Nr").Value = ""
        '
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
        '
        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        ' Group and project are derived from the account; the reporting project and sites are
        ' copied from the work row.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        ' All amounts start at 0 and the euro residue goes to withdrawals, opposite to how Euro
        ' was computed as deposits minus withdrawals. Example: eurodepositi 12.50 in the work row
        ' gives Euro 12.50 and europrelievi 12.50 here.
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = Euro

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' The currency-side difference is put on the credit side, mirroring the euro amount.
        rrcd4.Fields("AValuta").Value = DValuta
        ' Sign normalisation: any negative amount moves to the opposite column as a positive and
        ' its own column becomes 0. Example: europrelievi -8.00 becomes eurodepositi 8.00 with
        ' europrelievi 0. The currency-amount checks find 0 here, because the currency amounts
        ' stay at 0.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If

        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If


        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        ' Definito marks the line as a final posting; idsede comes from Sede_Passaggio, set from
        ' Id_SedeGlobale at the start.
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii
        ' From here on, errors are passed over without a message, except a failed save of the first
        ' line, which stops the pair. A failing badge or ISO call does not stop the second line.
        On Error Resume Next
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If
        ' For currency id 1001 the currency amounts are copied from the euro amounts after
        ' normalisation.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' The ISO code comes from the report currency of the reporting project, with a fixed
            ' rate of 1 and zero reporting amounts.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' Clearing first makes Err.Number reflect only the save that follows, not a skipped badge
        ' or ISO error.
        Err.Clear()
        Call Cn_rcd1Update(rrcd4)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd4.CancelUpdate()
            rrcd4.Close()
            PrimaRigaFallita = True
            Exit Sub
        End If

        ' Second line, on the exchange-difference account, with the euro and currency amounts on
        ' the sides opposite to the first line, so the pair balances.
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = DataReg.Text
        rrcd4.Fields("dataFattura").Value = DataReg.Text
        rrcd4.Fields("DataReport").Value = DataReg.Text

        rrcd4.Fields("Description").Value = Strings.Left(Descrizione.Text & " " & CaricaValore("conti", "nomeconto", "idconto", rrcd0.Fields("idconto").Value), 60)
        rrcd4.Fields("Ref_Nr").Value = ""
        '
        rrcd4.Fields("idContatto").Value = 0
        '
        rrcd4.Fields("idconto").Value = Id_contoDiffCambioP()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeCompetenza").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Euro goes to deposits here; with the normalisation below, a negative Euro such as -8.00
        ' ends up as europrelievi 8.00.
        rrcd4.Fields("eurodepositi").Value = Euro
        rrcd4.Fields("europrelievi").Value = 0

        ' The currency difference is put on the debit side, the mirror of AValuta on the first
        ' line.
        rrcd4.Fields("DValuta").Value = DValuta
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("AValuta").Value < 0 Then
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("AValuta").Value * (-1)
            rrcd4.Fields("AValuta").Value = 0
        End If

        If rrcd4.Fields("DValuta").Value < 0 Then
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("DValuta").Value * (-1)
            rrcd4.Fields("DValuta").Value = 0
        End If


        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii

        On Error Resume Next
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If
        With rrcd4
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' A failure of this save is passed over without a message, because of the Resume Next set
        ' above.
        Call Cn_rcd1Update(rrcd4)
        ' rrcd4 is closed after each pair; Command3_Click opens it again for the next work row.
        rrcd4.Close()

        rrcd4.Close()

        ' The counters are updated with the number just used and the global site, after both
        ' lines.
        Call P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)
        Call P_AggiornaNrPr(iii, Identificasede.Id_SedeGlobale)

        Exit Sub
' Covers the steps before the first Resume Next: shows the error and goes on with the next
' statement.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets the project filter and row counter after a run, unless the global Errore flag set by
    ''' validation in Command3_Click is raised.
    ''' </summary>
    Private Sub Prepara_inserimento()
        If Errore Then
            Exit Sub
        End If

        C_Progetto = 0
        DcProgettoL.Text = "Seleziona"
        N_riga = 0
    End Sub
    ''' <summary>
    ''' Switching the site and project grouping rebuilds the table. CaricaChiusure asks for
    ''' confirmation first; if the user declines, the table is unchanged but totals and grid still
    ''' reload.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        CaricaChiusure()
        CalcolaTotali()
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Switches between contact mode, grouped by contact, and account mode, limited to idmastro 2
    ''' to 3 and grouped by badge, then rebuilds the same way as Check1.
    ''' </summary>
    Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
        CaricaChiusure()
        CalcolaTotali()
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Opens the movements filter form for the contact picked in DataCombo2 or by double-clicking a
    ''' grid row, and hides this form meanwhile.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click

        If IsNt(C_Contatto) Then Exit Sub
        Id_Fornitore = C_Contatto
        LoadForm("MovimentiFiltri_Pd", True)
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Posting run: validates the description and both dates, checks the registration date against
    ''' every ticked row's project, and only then posts the rows.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(Descrizione.Text) Then
            Errore = True
            Descrizione.Focus()
            Exit Sub
        End If
        '
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)

            Data.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            DataReg.Focus()
            Exit Sub
        End If
        ' These checks repeat the two above and lead to the same exits.
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            Data.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            Data.Focus()
            Exit Sub
        End If
        On Error Resume Next
        ' Reloading first makes sure NomeTabella is set before the queries below use it.
        Call Ridimensiona()

        ' The date is checked against project id 10000001, the value CaricaChiusure gives rows
        ' that are not grouped by project.
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) Then
            Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
            DataReg.Focus()
            Exit Sub
        End If
        ' Pre-scan: a date rejected for any ticked row's project stops the run before anything is
        ' written.
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do Until rrcd0.EOF
            If rrcd0.Fields("Spunta").Value = True And Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), rrcd0.Fields("idprogettorendiconto").Value, Id_SedeGlobale) Then
                Call MsgBox(S_WrongDate() & " " & CaricaValore("progetti", "titolobreve", "id", rrcd0.Fields("idprogettorendiconto").Value), MsgBoxStyle.OkOnly)
                DataReg.Focus()
                rrcd0.Close()
                Exit Sub
            End If
            rrcd0.MoveNext()

        Loop

        ' Zero so that ChiudiSaldi records the first number of this run in Inizio.
        Inizio = 0
        rrcd0.Close()
        ProgressBar1.Visible = True

        ' Ticked rows are opened again with a keyset, pessimistic cursor so the loop can delete
        ' each one after posting.
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With nothing ticked, the recordsets are closed, the inputs reset and no transaction is
        ' written.
        If rrcd0.EOF Then
            Call Close_rrcd()
            Call Prepara_inserimento()
            Exit Sub
        End If
        ' Moving to the last record before reading RecordCount makes the count cover all rows; the
        ' cursor then goes back to the first row.
        rrcd0.MoveLast()

        ' Example: maximum 100 and 3 rows give a step of 33.33; the bar shows 33.33, then 66.67,
        ' and the third step reaches 100, which is not below the maximum, so it drops back to 0.
        PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        Do Until rrcd0.EOF
            ' Inside the loop, errors go to the handler, which shows them and carries on with the
            ' next statement.
            On Error GoTo Errore
            C_Valuta = rrcd0.Fields("IdValuta").Value
            C_Progetto = rrcd0.Fields("idprogettorendiconto").Value
            ' Both site values come from IdSedeCompetenza; ChiudiSaldi reads the sites from rrcd0
            ' directly.
            C_Amm = rrcd0.Fields("IdSedeCompetenza").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            importo = 0
            ' Euro is positive for a euro debit residue; importo stays 0 because the work table
            ' holds no currency amount to close.
            Euro = rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value
            DValuta = 0
            ' rrcd4 is opened on partitadoppia filtered to idtransazione 0, a selection used only
            ' to append the new lines.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            '---
            If Not IsNt(rrcd0.Fields("Dvaluta").Value) And Not IsNt(rrcd0.Fields("Avaluta").Value) Then
                DValuta = rrcd0.Fields("Dvaluta").Value - rrcd0.Fields("Avaluta").Value
            End If
            '-----
            Call ChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            ' Posted rows leave the work table so a later run cannot post them twice; a row whose
            ' first line failed stays for another try.
            If Not PrimaRigaFallita Then
                rrcd0.Delete(AffectEnum.adAffectCurrent)
            End If
            rrcd0.MoveNext()
        Loop
        Call Close_rrcd()
        ' Reports the range from the first to the last transaction number posted in this run, then
        ' resets and reloads the grid.
        MsgBox(S_InfoRegTra() & CStr(Inizio) & S_InfoAnd() & CStr(Fine))
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        Call Prepara_inserimento()
        Call Ridimensiona()
        Exit Sub

' Errors inside the loop are shown and the run continues with the next statement.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Clears the project and contact filters in memory and reloads the grid; the work table keeps
    ''' its rows until CaricaChiusure runs again.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        C_Progetto = 0
        C_Contatto = 0
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Saves the scroll position and current row, and takes the row's contact from the hidden
    ''' idContatto cell for Command24.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        C_Contatto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value

    End Sub
    ''' <summary>
    ''' Needs both dates before the project filter is applied; it then rebuilds the work table,
    ''' totals and grid for that project.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then
            Exit Sub
        End If
        If IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)

        CaricaChiusure()
        CalcolaTotali()
        Call Ridimensiona()

    End Sub
    ''' <summary>
    ''' The local NomeTabella hides the form field of the same name, so this lookup does not replace
    ''' the work table name the other queries use.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        Dim NomeCampoRitorno As String
        Dim NomeTabella As String
        Dim NomeCampoRiferimento As String

        ' Entering the combo clears the project filter; its text shows the lookup for id 0 until a
        ' project is picked.
        C_Progetto = 0
        NomeTabella = "progetti"
        NomeCampoRitorno = "titolobreve"
        NomeCampoRiferimento = "id"

        DcProgettoL.Text = CaricaValore(NomeTabella, NomeCampoRitorno, NomeCampoRiferimento, C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))


    End Sub
    ''' <summary>
    ''' Clears the shared transaction and site values before closing.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        N_Transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        Me.Close()
    End Sub
    ''' <summary>
    ''' Exports the grid through the clipboard: the grid is copied, pasted at A1 of the ExpForm
    ''' sheet, row heights and widths are set, column A is removed by shifting left, and the file is
    ''' saved under the form's name.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Dim MyNome As String
        Dim Filtro As String
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        Filtro = NomeFolderTemp & "\ExpForm.xlsx"
        Call GetExcel(Filtro)
        MyXl.Application.Visible = True
        Filtro = "ExpForm"
        Call FocusSheet(Filtro)
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells().RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        MyNome = Me.Name

        Call SalvaXls(MyNome)
    End Sub
    ''' <summary>
    ''' An empty closing date defaults to 31 December of the year after the balance date; a balance
    ''' date in year Y gives 31 December of Y+1.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(Data.Text) Then
            Data.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
        End If
        With Data
            .Select(0, Len(.Text))
        End With

    End Sub
    '
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNt(Data.Text) Then
                Exit Sub
            End If
            Val_Data = Data.Text
            Call Formatta_data(Val_Data, valida)
            If Not valida Then
                Data.SelectionStart = 0
                Data.SelectionLength = Len(Data.Text)
                Data.Focus()
                Exit Sub
            End If

            Data.Text = Val_Data
            DataReg.Text = Val_Data
            '
            If Data.Text <= F_DataBilancio() Then
                Data.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
                Exit Sub
            End If
            CaricaChiusure()
            CalcolaTotali()
            Ridimensiona()
            DataReg.Focus()

        End If
    End Sub
    ''' <summary>
    ''' Sets the contact filter; CaricaChiusure only applies it in contact mode (Check3 ticked).
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub

        End If
        On Error Resume Next
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        CaricaChiusure()
        CalcolaTotali()
        Ridimensiona()
        Data.Focus()

    End Sub
    ''' <summary>
    ''' Selects the whole text so typing replaces it.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter rebuilds only when a contact is already chosen.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If IsNt(C_Contatto) Then
                Exit Sub
            End If
            CaricaChiusure()
            CalcolaTotali()

            Ridimensiona()
            Data.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only clicks on the Spunta column act. ControllaCheckCell returns the new flag value, which
    ''' is written to every work row with the same contact, not just the clicked row. In account
    ''' mode all rows hold idcontatto 0, so one click ticks or unticks them all.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick      '
        ' Spunta 
        '
        Dim IdTransazione As Integer
        Dim NomeColonna As String
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        NomeColonna = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(NomeColonna) <> "spunta" Then Exit Sub
        IdTransazione = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        '
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The new value goes to the table and the grid is rebuilt from it, since the grid itself
        ' is read-only.
        sql = "update " & NomeTabella & " set spunta = " & IdTransazione
        sql = sql & vbCrLf & "  where idcontatto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value
        Call EseguiSqlComm(sql)
        On Error Resume Next
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Saves the scroll position and current row before any shortcut, for the reload that may
    ''' follow.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        '
        If eventArgs.KeyCode = Keys.C And eventArgs.Control = True Then
            Exit Sub
        End If

        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index


        ' Ctrl+X, after confirmation, unticks every row and refreshes totals and grid.
        If eventArgs.Control = True And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "update " & NomeTabella & " set spunta = 0 "
            Call EseguiSqlComm(sql)
            Call CalcolaTotali()
            Call Ridimensiona()
        End If

        '
        If eventArgs.Control = True And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
            sql = "update " & NomeTabella & " set spunta = 0 "
            Call EseguiSqlComm(sql)
            sql = "update " & NomeTabella & " set spunta = 1 "

            sql = sql & vbCrLf & " where exists ("
            sql = sql & vbCrLf & " Select Count(idcontatto) as Conta from " & NomeTabella & " P "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " P.idcontatto =" & NomeTabella & ".idcontatto "
            sql = sql & vbCrLf & " group by idcontatto"
            sql = sql & vbCrLf & " having Count(idcontatto)> 1 "

            sql = sql & vbCrLf & " ) "
            Call EseguiSqlComm(sql)

            Call Ridimensiona()
            Call CalcolaTotali()
        End If
    End Sub

    ''' <summary>
    ''' The registration date needs a closing date first and defaults to it when empty.
    ''' </summary>
    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter
        If IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Then
            DataReg.Text = Data.Text
        End If
        With DataReg
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' On Enter, formats the registration date, checks it with ControllaDate for project 10000001
    ''' and the global site, then moves to the posting button.
    ''' </summary>
    Private Sub DataReg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNt(DataReg.Text) Then
                Exit Sub
            End If
            Val_Data = DataReg.Text
            Call Formatta_data(Val_Data, valida)
            If Not valida Then
                DataReg.SelectionStart = 0
                DataReg.SelectionLength = Len(DataReg.Text)
                DataReg.Focus()
                Exit Sub
            End If
            DataReg.Text = Val_Data
            If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) Then
                Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
                DataReg.Focus()
                Exit Sub
            End If
            Command3.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab walks the user to whatever input is missing (contact, closing date,
    ''' registration date) and then checks the registration date as DataReg_KeyPress does.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_Contatto) Then
                DataCombo2.Focus()
                Exit Sub
            End If
            If IsNt(Data.Text) Then
                Data.Focus()
                Exit Sub
            End If
            If IsNt(DataReg.Text) Then
                Exit Sub
            End If

            Val_Data = DataReg.Text
            Call Formatta_data(Val_Data, valida)
            If Not valida Then
                DataReg.SelectionStart = 0
                DataReg.SelectionLength = Len(DataReg.Text)
                DataReg.Focus()
                Exit Sub
            End If
            DataReg.Text = Val_Data
            If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) Then
                Call MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
                DataReg.Focus()
                Exit Sub
            End If

            Command3.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Delete without Shift clears the project filter and rebuilds the table, totals and grid.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then

            C_Progetto = 0
            CaricaChiusure()
            CalcolaTotali()
            Ridimensiona()
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab in the description goes straight to the posting button.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            On Error Resume Next
            Command3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Start-up: fills both lookups, recreates an empty work table for this workstation, applies
    ''' the language, sets the default date, and closes when either transitory account is not
    ''' configured.
    ''' </summary>
    Private Sub ChiusuraDiffCambi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        C_Progetto = 0
        C_Contatto = 0
        CaricaCB(DcProgettoL, "SELECT ID, titolobreve From progetti ORDER BY Titolobreve", "Titolobreve", "ID")
        On Error Resume Next
        ' The contact list holds only contacts that have rows in partitadoppia, each listed once
        ' through the GROUP BY.
        sql = "SELECT     P.IdContatto, Nomesocietà AS nomeconto"
        sql = sql & vbCrLf & " FROM        contatti AS P"
        sql = sql & vbCrLf & " inner join partitadoppia PP on PP.idcontatto = p.idcontatto "
        sql = sql & vbCrLf & " GROUP BY P.IdContatto, Nomesocietà"
        sql = sql & vbCrLf & " order by  Nomesocietà "
        Call CaricaCB(DataCombo2, sql, "nomeconto", "idcontatto")

        On Error Resume Next
        On Error Resume Next
        NomeTabella = "ChiusuraAutoOng" & NomePc
        ' The drop runs under Resume Next, so a table that does not exist yet does not stop the
        ' load.
        sql = "drop TABLE [" & NomeTabella & "] "
        Call EseguiSqlComm(sql)
        ' Columns match those CaricaChiusure fills and Ridimensiona reads; IDTransazione is an
        ' identity key.
        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        ' Spunta cannot be null and starts at 0 when a row is inserted without it.
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "

        ' A failed create is shown in a message, and the load then goes on.
        On Error GoTo Errore
        Call EseguiSqlComm(sql)
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraDiffCambi()

        If IsNt(Me.Data.Text) Then
            Me.Data.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
        End If
        '
        If IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco())
            Me.Close()
            Exit Sub
        End If
        '
        If IsNt(F_IdContoTransitorio) Then
            MsgBox(S_WarnTransitorioPatr())
            Me.Close()
            Exit Sub
        End If

        Call Ridimensiona()
        Call CalcolaTotali()
        Me.Data.Focus()

        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps the grid 29 pixels narrower than the form and 42 pixels short of its bottom, with
    ''' Label21 spanning the top.
    ''' </summary>
    Private Sub ChiusuraDiffCambi_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Height = Me.Height - DataGrid1.Top - 42
    End Sub
    ''' <summary>
    ''' Also closes the movements form opened by Command24 and returns to the previous form through
    ''' Back_Form.
    ''' </summary>
    Private Sub ChiusuraDiffCambi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        MovimentiFiltri_Pd.Close()

        Back_Form()

    End Sub

    ''' <summary>
    ''' Shows the euro balance of the ticked rows in saldoProgetti, using the rrcd0 recordset object
    ''' through rs.
    ''' </summary>
    Private Sub CalcolaTotali()
        On Error Resume Next
        Dim rs As Recordset
        rs = rrcd0
        '
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(ImportoDepositi - ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(EuroDepositi - EuroPrelievi) AS [SaldoEuro]"
        sql = sql & vbCrLf & " from " & NomeTabella & " where not spunta = 0"

        ' An aggregate without GROUP BY returns one row even when nothing is ticked, with a null
        ' sum; formatting that null fails under Resume Next, and this preset 0.00 stays.
        saldoProgetti.Text = FormatNumber(0, 2, TriState.False)

        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            saldoProgetti.Text = FormatNumber(rs.Fields("saldoeuro").Value, 2, TriState.False)
            '
        Else
            saldoProgetti.Text = FormatNumber(0, 2, TriState.False)
        End If
        rs.Close()
        rs = Nothing

    End Sub
    ''' <summary>
    ''' Rebuilds the work table after confirmation. It aggregates partitadoppia from after the
    ''' balance date up to Data, keeps groupings whose currency balance is zero but euro balance is
    ''' not, and stores each as one row with the euro and currency differences split into their two
    ''' columns; the remaining rows start ticked.
    ''' </summary>
    Private Sub CaricaChiusure()

        If IsNt(Data.Text) Then
            Exit Sub
        End If
        If MsgBox(S_Ricalcolo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If


        sql = " SELECT"
        sql = sql & vbCrLf & " P.IDgruppo "
        sql = sql & vbCrLf & " ,P.IDConto "
        sql = sql & vbCrLf & " ,P.IDValuta "
        ' Account mode groups by badge with contact fixed at 0; contact mode groups by contact
        ' with an empty badge.
        If Check3.CheckState <> CheckState.Checked Then
            sql = sql & vbCrLf & " ,P.Badge "
            sql = sql & vbCrLf & " ,0 as IDContatto "
        Else
            sql = sql & vbCrLf & " , '' as Badge "
            sql = sql & vbCrLf & " , P.IDContatto "
        End If
        ' With Check1 ticked, site and reporting project are grouped; otherwise every row gets
        ' site 1 and project 10000001.
        If Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " ,P.IDsedecompetenza "
            sql = sql & vbCrLf & " ,P.IdProgettorendiconto "
        Else
            sql = sql & vbCrLf & " , 1 as IDsedecompetenza "
            sql = sql & vbCrLf & " , 10000001 as IdProgettorendiconto "
        End If
        sql = sql & vbCrLf & " ,SUM(P.ImportoDepositi - P.ImportoPrelievi) AS [SaldoValuta] "
        sql = sql & vbCrLf & " ,SUM(P.EuroDepositi - P.EuroPrelievi)AS [SaldoEuro] "
        sql = sql & vbCrLf & " ,SUM(P.DValuta - P.AValuta)AS [DValuta]"
        sql = sql & vbCrLf & " from partitadoppia P "
        sql = sql & vbCrLf & " INNER JOIN CONTI C ON C.idconto = P.idconto  "

        sql = sql & vbCrLf & " where "

        ' The lower bound is built by MinoreStringaData from the balance date; the upper bound is
        ' the closing date in Data.
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Data.Text))
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_Progetto
        End If

        ' Contact mode takes only rows with a contact, optionally one contact; account mode takes
        ' accounts with idmastro 2 to 3 that have no contact.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and idcontatto > 0 and not  idcontatto is null"
            If Not IsNt(C_Contatto) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " ( P.idcontatto =" & C_Contatto
                sql = sql & vbCrLf & " ) "
            End If

        Else
            sql = sql & vbCrLf & " and C.idmastro between 2 and 3"
            sql = sql & vbCrLf & " and (not p.idcontatto > 0 or  p.idcontatto is null) "
        End If


        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " P.IDgruppo "
        sql = sql & vbCrLf & " ,P.IDConto "
        sql = sql & vbCrLf & " ,P.IDValuta "
        If Check3.CheckState <> CheckState.Checked Then
            sql = sql & vbCrLf & " ,P.Badge "
        Else
            sql = sql & vbCrLf & " ,P.IDContatto "
        End If
        If Check1.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " ,P.IDsedecompetenza "
            sql = sql & vbCrLf & " ,P.IdProgettorendiconto "
        End If
        ' Example: currency deposits 1000 and withdrawals 1000 with euro 905.00 against 900.00
        ' give SaldoValuta 0 and SaldoEuro 5.00, so the grouping is kept.
        sql = sql & vbCrLf & " having "
        sql = sql & vbCrLf & " (SUM(P.ImportoDepositi - P.ImportoPrelievi) =0  "
        sql = sql & vbCrLf & " and SUM(P.EuroDepositi - P.EuroPrelievi)<>0"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " order BY "
        sql = sql & vbCrLf & " P.IDgruppo "
        sql = sql & vbCrLf & " ,P.IDConto "
        sql = sql & vbCrLf & " ,IDContatto "
        Me.Cursor = Cursors.AppStarting

        On Error Resume Next
        ' Open recordsets are closed first so rrcd0 and rrcd1 can be opened again.
        Call Close_rrcd()
        On Error GoTo Ripristina
Ripristina:
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        On Error GoTo ErrAdd
        ' The table is emptied before filling, so rows from an earlier load do not remain.
        EseguiSqlComm("delete from " & NomeTabella)

        ' rrcd1 is opened on the bare table name and used only to add rows.
        rrcd1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no grouping found, the empty table is shown and the method stops before the tick
        ' steps.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            PosizioneBarra = 0
            rrcd0.MoveFirst()
            ProgressBar1.Visible = True
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Call Ridimensiona()
            Call Close_rrcd()
            Exit Sub
        End If
        On Error GoTo ErrAdd
        Do Until rrcd0.EOF
            ' Label8 shows the contact of the row being copied as progress feedback.
            Label8.Text = rrcd0.Fields("idContatto").Value  ' Spunta al Counter
            With rrcd1
                .AddNew()
                ' Every key starts at 0 and is then overwritten, so a field whose copy fails is
                ' left 0 (ErrAdd shows the error and continues).
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value

                ' Badge is copied only for accounts that use badges.
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                ' Contact mode forces project 10000001 and site 1; with Check1 ticked the grouped
                ' values from the query take over in either mode.
                If Check3.CheckState <> CheckState.Checked Then
                    .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                    .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                Else
                    .Fields("idprogettorendiconto").Value = 10000001
                    .Fields("IdSedeCompetenza").Value = 1
                End If
                If Check1.CheckState = CheckState.Checked Then
                    .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                    .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                End If

                ' Currency amounts stay 0; the euro balance goes to the column matching its sign.
                ' Example: SaldoEuro -5.00 gives europrelievi 5.00.
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * (-1)
                End If


                ' The currency difference is split the same way; a null DValuta leaves both
                ' columns 0.
                If Not IsNt(rrcd0.Fields("DValuta").Value) Then
                    If rrcd0.Fields("DValuta").Value > 0 Then
                        .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    Else
                        .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * (-1)
                    End If
                End If

                .Update()
            End With
            ' The progress step wraps to 0 when the next step would reach the maximum, as in
            ' Command3_Click.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop

        Call Close_rrcd()

        Label8.Text = ""
        ProgressBar1.Visible = False
        ' Null contacts become 0 so the equality filters in the grid handlers match those rows.
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        Call EseguiSqlComm(sql)
        sql = "update " & NomeTabella & " set spunta = 0 "
        Call EseguiSqlComm(sql)
        ' With the currency columns stored as 0, this ticks every row whose euro columns differ.
        sql = "update " & NomeTabella & " set spunta = 1 "
        sql = sql & vbCrLf & " where (importodepositi-importoprelievi)=0 and not (Eurodepositi-europrelievi)=0"
        Call EseguiSqlComm(sql)

        ProgressBar1.Visible = False
        ' Unticked rows, then rows with no balance at all, are removed, leaving only ticked rows
        ' with a euro residue.
        sql = "delete from  " & NomeTabella & " where spunta = 0 "
        Call EseguiSqlComm(sql)
        '
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
        sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"
        Call EseguiSqlComm(sql)

        Me.Cursor = Cursors.Default

        Exit Sub
ErrAdd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the Mastri sheet: sets the font, shades row 2 across the grid's column count,
    ''' rebuilds the data at A3 from the stored grid query, writes headers in row 2, and narrows the
    ''' columns of hidden grid columns to 0 before saving under the form's name.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim s As Integer
        Dim r As Integer
        Dim rs As New Recordset
        Dim mynome As String
        Dim filtro As String
        filtro = NomeFolderTemp & "\Mastri.xlsx"
        Call GetExcel(filtro)
        MyXl.Application.Visible = True
        filtro = "Mastri"
        Call FocusSheet(filtro)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
        End With
        On Error Resume Next
        r = 2
        s = 0
        ' Row 2 is shaded across as many sheet columns as the grid has columns.
        For i = 1 To DataGrid1.Columns.Count
            MyXl.Application.Cells(r, i).Select()
            With MyXl.Application.Selection.Interior
                .ColorIndex = 37
                .Pattern = Excel.Constants.xlGray16
            End With
        Next
        '
        If Not IsNt(StringaExportDataGrid1) Then
            MyXl.Application.Cells.Select()
            xlSheet.Range("A3").Activate()
            MyXl.Application.Visible = True
            MyXl.Application.Cells.Select()
            xlSheet.Range("A3").Activate()
            ' The stored query text is passed, not the grid rows, so the grid's drop-down filters
            ' do not limit the sheet.
            Call ExportRsetInXls("A3", StringaExportDataGrid1)
            '
            With MyXl.Application.Selection.Font
                .Name = "Times New Roman"
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            End With
            r = 2
            For i = 0 To DataGrid1.Columns.Count - 1
                s = i + 1
                ' Headers go to row 2, one sheet column for each grid column.
                xlBook.Cells(r, s).Value = DataGrid1.Columns(s).HeaderText
                ' Grid columns that are hidden get zero width in the sheet.
                If DataGrid1.Columns(i).Visible = False Then
                    s = i + 1
                    xlSheet.Columns(Lettera(s) & ":" & Lettera(s)).ColumnWidth = 0
                End If
            Next
        End If
        '    
        mynome = Me.Name
        Call SalvaXls(mynome)
    End Sub
    ''' <summary>
    ''' Sets the label texts and the default posting description for EN, ES, PO and FR; any other
    ''' code gets the Italian texts. Descrizione.Text set here becomes the description prefix that
    ''' ChiudiSaldi writes on both lines.
    ''' </summary>
    Private Sub TraduciFormChiusuraDiffCambi() '
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Descrizione.Text = "Exchange difference"
                Label1.Text = "Record Date"
                Label10.Text = "Project"
                Label2.Text = "Description"
                Label21.Text = "Enter Exchange Differences"
                Label3.Text = "Only Deb/Creditors"
                Label4.Text = "Dff. Exchange"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Group By Project"
                Label7.Text = "Date"
                Label9.Text = "Last Rcd. Number"
            Case "ES"
                Descrizione.Text = "Diferencia de cambio"
                Label1.Text = "Fecha de Registro"
                Label10.Text = "Proyecto"
                Label2.Text = "Descripción"
                Label21.Text = "Entrar diferencias de cambio"
                Label3.Text = "Sólo Deudas/Acreedores"
                Label4.Text = "Dff. Cambio"
                Label5.Text = "Deu/Acreedore"
                Label6.Text = "Grupo por proyecto"
                Label7.Text = "Fecha"
                Label9.Text = "Último Número de inscripción."
            Case "PO"
                Descrizione.Text = "Diferença de câmbio"
                Label1.Text = "Data de Entrada"
                Label10.Text = "Projeto"
                Label2.Text = "Descrição"
                Label21.Text = "Insira diferenças cambiais"
                Label3.Text = "Apenas Débitos/Credores"
                Label4.Text = "Dff. Câmbio"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Grupo por projeto"
                Label7.Text = "Data"
                Label9.Text = "Último Número Reg."
            Case "FR"
                Descrizione.Text = "L'écart de change"
                Label1.Text = "Date d'inscription"
                Label10.Text = "Projet"
                Label2.Text = "Description"
                Label21.Text = "Entrez les différences de change"
                Label3.Text = "Uniquement les dettes/créanciers"
                Label4.Text = "Dff. Échange"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Groupe par projet"
                Label7.Text = "Date"
                Label9.Text = "Dernière Nombre Reg."
            Case Else
                ' Default zugreifen
                Descrizione.Text = "Differenza Cambio"
                Label1.Text = "Data Registrazione"
                Label10.Text = "Progetto"
                Label2.Text = "Descrizione"
                Label21.Text = "Registrazione Differenze Cambio"
                Label3.Text = "Solo Deb/Creditori"
                Label4.Text = "Dff. Cambio"
                Label5.Text = "Contatto"
                Label6.Text = "Raggruppa per progetto"
                Label7.Text = "Data"
                Label9.Text = "Ultimo Numero Reg."
        End Select
        '
    End Sub
End Class
