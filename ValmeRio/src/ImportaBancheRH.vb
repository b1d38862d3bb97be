' Bank statement lines are read from a text file into a table named RH_ followed by NomePc, shown
' in DataGrid3 for review, and then posted as double-entry rows in partitadoppia and copied into
' FattureElettroniche. Button2_Click calls InitFE (AzzeraRH then CreaRH), passes each non-empty
' file line to Leggi_TrTipoRigaRH through ImportaFileRH, then calls RidimensionaPiede to query
' that table, bind the grid and have FormattaPiede color and lock its columns. Command8_Click
' first refuses to post while a taxable row lacks an account; otherwise it calls LggRegistraA once
' per row with a company name, then runs SalvaRH, InitFE and RidimensionaPiede. The methods share
' the module-level sql string, the ADO recordsets rrcd0, rrcd1 and rrcd4 on connection cn, and the
' SqlClient connections cs and cs2. LggRegistraA reads the row that rrcd0 is positioned on, then
' closes rrcd0 and reuses it for its own query.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataGridViewAutoSizeColumnMode
Imports System.Runtime.InteropServices
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Public Class ImportaBancheRH
    ''' <summary>
    ''' ColBLine is the account combo column that AddComboConti fills from Conti and adds to
    ''' DataGrid3 under the name BLine; FillCella preloads its cells from the Check1 column.
    ''' </summary>
    Dim ColBLine, ColBLineD As New DataGridViewComboBoxColumn
    Dim ColTipoIva As New DataGridViewComboBoxColumn
    ''' <summary>
    ''' Account rows (IDConto plus the display text BLine) loaded by AddComboConti; they are both
    ''' the combo's data source and BsBLine's.
    ''' </summary>
    Dim DtBLine As New DataTable
    ''' <summary>
    ''' VAT treatment rows from IvaTrattamento loaded by AddComboIdTraiva, keyed by IdAutoNumber and
    ''' shown by Descrizione.
    ''' </summary>
    Dim DtTipoIva As New DataTable
    Dim BsBLine As New BindingSource
    Dim BsTipoIva As New BindingSource

    ''' <summary>
    ''' Contact combo column named CBadge, added by AddComboBadge only when L_BadgeCol is True.
    ''' </summary>
    Dim ColBadge As New DataGridViewComboBoxColumn
    Dim DtBadge As New DataTable
    Dim BsBadge As New BindingSource
    ''' <summary>
    ''' When True, AddComboConti goes on to add the CBadge column and run FillCella after adding the
    ''' account column.
    ''' </summary>
    Dim L_BadgeCol As Boolean
    Dim C_BadgeO As String
    Dim C_Pagamento As Double
    Dim C_Tipo_Contatto As Double
    Dim Sezionale_Iva As Double
    ''' <summary>
    ''' Filled once in the Load handler from LaDataDef.
    ''' </summary>
    Dim C_DataDef As Date
    ''' <summary>
    ''' Project used by AddComboConti to filter the accounts; if IsNt returns True for it,
    ''' AddComboConti adds no combo columns at all.
    ''' </summary>
    Dim C_ProgettoR As Double
    Dim C_SedeComp As Double
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Contact for the posting: LggRegistraA derives the header account from it through
    ''' IdContoRiLeggi and reads the badge text from it through F_Badge.
    ''' </summary>
    Dim C_Contatto As Double
    Dim C_Conto As Double
    Dim C_Valuta As Double
    Dim PosDgv3 As Double
    Dim PosStart3 As Double

    Dim NomeCella As String
    ''' <summary>
    ''' Holds the first 60 characters of the current row's Causale; LggRegistraA writes it into the
    ''' Description of every detail and VAT row it adds.
    ''' </summary>
    Dim C_Description As String
    Dim RigDG As Double
    Dim C_Riga As Integer

    ''' <summary>
    ''' Command reused by RidimensionaPiede on cs2 and disposed right after its reader has been
    ''' loaded into a DataTable.
    ''' </summary>
    Dim Command03 As New SqlCommand
    Dim C_Codice As String

    ''' <summary>
    ''' Errors jump to L0, which resumes at the next statement, so a failing step is skipped and the
    ''' rest of the setup still runs.
    ''' </summary>
    Private Sub ImportaBancheRH_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0

        Dim Id As String = ".0"

        C_DataDef = LaDataDef()

        ' Labels are translated before InitFE, so the form shows the client language while the
        ' table is being prepared.
        TraduciFormImportaBancheRH()
        ' InitFE prepares the RH_ table through AzzeraRH and CreaRH before any file is chosen.
        InitFE()
        Exit Sub
L0:
        Resume Next
    End Sub

    Private Sub ImportaBancheRH_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Keeps the grid's right edge 25 pixels inside the form and its bottom 50 pixels above the
        ' form's bottom; errors from the resize are ignored.
        DataGrid3.Width = Me.Width - 25 - DataGrid3.Left
        DataGrid3.Height = Me.Height - DataGrid3.Top - 50
    End Sub

    Private Sub ImportaBancheRH_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' The cursor is reset because posting and importing can leave it changed when the form
        ' closes; Back_Form then runs.
        Cursor.Current = Cursors.Default
        Back_Form()
    End Sub
    ''' <summary>
    ''' Every import and every completed posting calls this, so the RH_ table is rebuilt through
    ''' AzzeraRH and then CreaRH in that order.
    ''' </summary>
    Private Sub InitFE()
        On Error GoTo L0

        Call AzzeraRH()
        Call CreaRH()

        Exit Sub
L0:
        ' On failure the error is shown, the current module-level sql text goes to
        ' SalvaInTxtComando, and execution resumes at the next statement.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads the chosen file line by line and hands each line to Leggi_TrTipoRigaRH, keeping rrcd1
    ''' open on the RH_ table the whole time and closing it, with the reader, when the loop ends or
    ''' a line fails.
    ''' </summary>
    Public Sub ImportaFileRH(ByRef Nometxt As String)
        Dim linea As String
        ' NomeTabella and Mem_rec are module-level; both are set here before any line is parsed so
        ' Leggi_TrTipoRigaRH sees the current table and a zero counter.
        NomeTabella = "RH_" & NomePc
        Mem_rec = 0
        ' The keyset, pessimistic-lock recordset stays open across the loop and is closed at L0
        ' after the last line.
        rrcd1.Open(NomeTabella, cn, adOpenKeyset, adLockPessimistic)

        ' L1 covers opening the file: a failure shows the message and resumes at the next
        ' statement.
        On Error GoTo L1          'Errore alla FINE del file 

        objStreamReader = New System.IO.StreamReader(Nometxt)
        Do While objStreamReader.EndOfStream = False
            ' Inside the loop any error jumps to L0, which ends the import early with no message;
            ' the lines read so far stay processed.
            On Error GoTo L0        'errore per record diverso o di lunghezza diversa 
            linea = objStreamReader.ReadLine()
            ' Lines for which IsNt returns True are skipped instead of being parsed.
            If IsNt(linea) Then Continue Do
            Call Leggi_TrTipoRigaRH(linea)
        Loop
' The loop falls through to L0 when the file ends, so the normal and the failing paths share this
' cleanup.
L0:
        ' The Nothing check lets the cleanup run even when the reader was never created.
        If objStreamReader IsNot Nothing Then objStreamReader.Close()
        rrcd1.Close()
        Exit Sub
L1:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Resume Next
    End Sub

    Private Sub FineImport()
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds DataGrid3 from the RH_ table: it clears every column, including combo columns added
    ''' earlier, reloads all rows through cs2, wraps each header in a filter header cell and then
    ''' applies FormattaPiede.
    ''' </summary>
    Public Sub RidimensionaPiede()
        On Error Resume Next
        Dim conta As Double
        ' Clearing happens under Resume Next so an empty or unbound grid does not stop the
        ' rebuild.
        DataGrid3.Columns.Clear()
        On Error GoTo L0

        If Option10.Checked = True Then
            sql = sql & vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql & vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If

        ' The select starts over here with all bank-record fields of the RH_ table, sorted by
        ' NumeroProgr then ProgrMovimento so each statement's movements stay together in the grid.
        sql = " Select"
        sql = sql & vbCrLf & " AbiMittente"
        sql = sql & vbCrLf & "       ,SiaRicevente"
        sql = sql & vbCrLf & "       ,DataDoc"
        sql = sql & vbCrLf & "       ,NomeDoc"
        sql = sql & vbCrLf & "       ,NrRendzioniEF"
        sql = sql & vbCrLf & "       ,NrRcdEF"
        sql = sql & vbCrLf & "       ,NumeroProgr"
        sql = sql & vbCrLf & "       ,DescrizioneTipoConto"
        sql = sql & vbCrLf & "       ,CheckIban"
        sql = sql & vbCrLf & "       ,IBANMio"
        sql = sql & vbCrLf & "       ,IsoValuta"
        sql = sql & vbCrLf & "       ,DataContab61"
        sql = sql & vbCrLf & "       ,Segno61"
        sql = sql & vbCrLf & "       ,SaldoInit61"
        sql = sql & vbCrLf & "       ,Paese"
        sql = sql & vbCrLf & "       ,ProgrMovimento"
        sql = sql & vbCrLf & "       ,DataValuta"
        sql = sql & vbCrLf & "       ,DataContab"
        sql = sql & vbCrLf & "       ,SegnoMov"
        sql = sql & vbCrLf & "       ,Importo"
        sql = sql & vbCrLf & "       ,CausaleCBI62"
        sql = sql & vbCrLf & "       ,CausaleBanca62"
        sql = sql & vbCrLf & "       ,NumAssegno"
        sql = sql & vbCrLf & "       ,CroCriBanca62"
        sql = sql & vbCrLf & "       ,RifCliente62"
        sql = sql & vbCrLf & "       ,DescrMovCliente62"
        sql = sql & vbCrLf & "       ,IbanCParte"
        sql = sql & vbCrLf & "       ,DataOrdine"
        sql = sql & vbCrLf & "       ,CFiscOrdinante"
        sql = sql & vbCrLf & "       ,DatiOrdinante"
        sql = sql & vbCrLf & "       ,LocalitaOrdinante"
        sql = sql & vbCrLf & "       ,IndirizzoOrdinante"
        sql = sql & vbCrLf & "       ,IBANOrdinante"
        sql = sql & vbCrLf & "       ,ImportoTot"
        sql = sql & vbCrLf & "       ,CodiceValOR"
        sql = sql & vbCrLf & "       ,ImportoRegolato"
        sql = sql & vbCrLf & "       ,CodiceValPrec"
        sql = sql & vbCrLf & "       ,ImportoNegoziato"
        sql = sql & vbCrLf & "       ,CodiceValNegoziata"
        sql = sql & vbCrLf & "       ,TassoCambio"
        sql = sql & vbCrLf & "       ,Commissioni"
        sql = sql & vbCrLf & "       ,Spese"
        sql = sql & vbCrLf & "       ,CodPaeseProvenienza"
        sql = sql & vbCrLf & "       ,OrdinantePag63_E2"
        sql = sql & vbCrLf & "       ,Beneficiaro"
        sql = sql & vbCrLf & "       ,WhyPag"
        sql = sql & vbCrLf & "       ,Testo63"
        sql = sql & vbCrLf & "       ,IdMessaggio_63"
        sql = sql & vbCrLf & "       ,IdEtoE_63"
        sql = sql & vbCrLf & "       ,Info63"
        sql = sql & vbCrLf & "       ,Reg"
        sql = sql & vbCrLf & "       ,RegComm"
        sql = sql & vbCrLf & "       ,RegSpese"
        sql = sql & vbCrLf & "       ,IdConto"
        sql = sql & vbCrLf & "       ,IdContoCp"
        sql = sql & vbCrLf & "       ,IdProgetto"
        sql = sql & vbCrLf & "       ,IdContatto"
        sql = sql & vbCrLf & "       ,IdSedeAmm"
        sql = sql & vbCrLf & "       ,NumeroTransazione"
        sql = sql & vbCrLf & "       ,IdSede"
        sql = sql & vbCrLf & " FROM RH_" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " NumeroProgr"
        sql = sql & vbCrLf & ", ProgrMovimento"
        ' Apri_Cs2 must run before cs2.CreateCommand; cs2 is closed again once the rows are
        ' loaded.
        Apri_Cs2()

        Dim dt As New DataTable
        Command03 = cs2.CreateCommand
        Command03.CommandText = sql
        dt.Clear()
        ' DataTable.Load consumes the whole reader, which is why the command can be disposed and
        ' cs2 closed before the grid is formatted.
        dt.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGrid3.InitializeLifetimeService()
        ' Binding through a BindingSource over the loaded table lets the auto-filter header cells
        ' filter the rows shown.
        Dim bs As New BindingSource(dt, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = bs
        If DataGrid3.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid3.Columns
                ' Each column's existing header cell is wrapped in a
                ' DataGridViewAutoFilterColumnHeaderCell, giving every column a filter drop-down;
                ' the cell font is set to 10.2 pixels.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        ' The template height applies to rows the grid creates from now on.
        DataGrid3.RowTemplate.Height = 19

        cs2.Close()
        DataGrid3.Refresh()

        ' Formatting runs after binding because FormattaPiede reaches the columns by index and by
        ' name.
        FormattaPiede()
        On Error Resume Next
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Resume Next
    End Sub
    ''' <summary>
    ''' Colors and locks the grid columns; Resume Next means a column name the grid does not have,
    ''' or an index past the last column, is passed over and the remaining columns are still
    ''' formatted.
    ''' </summary>
    Private Sub FormattaPiede()
        On Error Resume Next
        With DataGrid3
            ' Every column starts light yellow; the later steps then override single columns.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            ' Only index 6 is painted gray; with the column order of RidimensionaPiede's select
            ' that is NumeroProgr (AbiMittente is 0, SiaRicevente 1, DataDoc 2, NomeDoc 3,
            ' NrRendzioniEF 4, NrRcdEF 5).
            For i = 6 To 6
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next

            .Columns("ImponibileImporto").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns("Imposta").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns("Totale").DefaultCellStyle.BackColor = Color.LightGray
            ' White marks the two combo columns as the cells the user may edit; the Nothing checks
            ' skip them when they have not been added.
            If Not DataGrid3.Columns("BLine") Is Nothing Then
                .Columns("BLine").DefaultCellStyle.BackColor = Color.White
            End If
            If Not DataGrid3.Columns("CBTraiva") Is Nothing Then
                .Columns("CBTraiva").DefaultCellStyle.BackColor = Color.White
            End If
        End With
        ' The grid is left editable as a whole so that the per-column ReadOnly flags below decide
        ' which cells accept input.
        DataGrid3.ReadOnly = False
        With DataGrid3
            ' All columns are locked first and only BLine and CBTraiva are reopened, so any other
            ' column added later starts read-only.
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

            If Not DataGrid3.Columns("BLine") Is Nothing Then
                .Columns("BLine").ReadOnly = False
            End If
            If Not DataGrid3.Columns("CBTraiva") Is Nothing Then
                .Columns("CBTraiva").ReadOnly = False
            End If

        End With

    End Sub

    ''' <summary>
    ''' Adds the account combo column BLine to DataGrid3, filtered by project, then optionally the
    ''' badge column and always the VAT treatment column.
    ''' </summary>
    Private Sub AddComboConti()
        Dim Stringa As String

        If IsNt(C_ProgettoR) Then Exit Sub
        Apri_Cs()
        DtBLine = New DataTable
        Stringa = ""
        ' A BLine column already on the grid ends the method, so it is never added twice.
        If Not DataGrid3.Columns("BLine") Is Nothing Then Exit Sub

        Stringa = "Select "
        Stringa = Stringa & vbCrLf & " IDConto"
        ' Option10 decides whether the display text puts ContoReport or NomeConto first; the same
        ' order is used for Check1 in RidimensionaPiede and for the ORDER BY below.
        If Option10.Checked = True Then
            Stringa = Stringa & vbCrLf & "  , ContoReport  + ' ' + NomeConto "
        Else
            Stringa = Stringa & vbCrLf & "  , NomeConto + ' ' + ContoReport "
        End If

        Stringa = Stringa & vbCrLf & " as BLine "
        Stringa = Stringa & vbCrLf & " FROM  Conti  "
        Stringa = Stringa & vbCrLf & " where "
        ' A specific project gets its own accounts; when C_ProgettoR equals 10000001 the filter is
        ' project 10000001 with Idmastro 4.
        If Not IsNt(C_ProgettoR) And C_ProgettoR <> 10000001 Then
            Stringa = Stringa & vbCrLf & " (IdProgetto = " & C_ProgettoR & ")"
        Else
            Stringa = Stringa & vbCrLf & " (IdProgetto = 10000001 and Idmastro = 4)"
        End If
        ' With Option12 checked the shared accounts are added to a specific project's list, e.g.
        ' C_ProgettoR 5 gives "(IdProgetto = 5) OR (IdProgetto = 10000001 and Idmastro = 4)".
        If Option12.Checked = True And Not IsNt(C_ProgettoR) And C_ProgettoR <> 10000001 Then
            Stringa = Stringa & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 4)"
        End If

        Stringa = Stringa & vbCrLf & " ORDER by "
        If Option10.Checked = True Then
            Stringa = Stringa & vbCrLf & " ContoReport  + ' ' + NomeConto "
        Else
            Stringa = Stringa & vbCrLf & " NomeConto + ' ' + ContoReport "
        End If
        Dim cmd3 As New SqlCommand(Stringa, cs)
        Dim adp3 As New SqlDataAdapter(cmd3)
        DtBLine.Clear()
        ' The reader is loaded into DtBLine before the column is configured, so the combo has its
        ' item list when it is added to the grid.
        DtBLine.Load(cmd3.ExecuteReader)
        ' The cell value binds to the grid column named BLine, the list shows the BLine text and
        ' the stored value is IDConto.
        ColBLine.Name = "BLine"
        ColBLine.DataSource = DtBLine
        ColBLine.DisplayMember = "BLine"
        ColBLine.DataPropertyName = "BLine"
        ColBLine.ValueMember = "IDConto"
        ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        BsBLine.DataSource = DtBLine
        ' Cs_close releases cs and the command once the data is in DtBLine.
        Cs_close(cs, cmd3)
        DataGrid3.Columns.Add(ColBLine)
        ColBLine.Width = 300
        DataGrid3.Columns("BLine").Visible = True
        ' The badge column and its cell values are added only when L_BadgeCol is True; FillCella
        ' needs both BLine and CBadge to exist.
        If L_BadgeCol = True Then
            AddComboBadge()
            FillCella()
        End If

        ' The VAT treatment column is always added last, whatever the badge setting.
        AddComboIdTraiva()

    End Sub

    ''' <summary>
    ''' Adds the CBTraiva combo column listing VAT treatments from IvaTrattamento; the Nothing check
    ''' stops it from being added twice.
    ''' </summary>
    Private Sub AddComboIdTraiva()

        Dim Stringa As String

        Dim CheckDescrizione As String
        Apri_Cs()
        DtTipoIva = New DataTable
        If Not DataGrid3.Columns("CBTraiva") Is Nothing Then Exit Sub

        sql = "SELECT IdAutoNumber, Descrizione, Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        sql = sql & vbCrLf & " From IvaTrattamento AS IT"
        ' SQL gives AND precedence over OR, so the list holds treatments of Tipo 2 to 89 whose
        ' Aliquota appears as AliquotaIVAT in the RH_ table, plus every treatment with Articolo
        ' above '0' whatever its Tipo.
        sql = sql & vbCrLf & " WHERE Tipo between 2 and 89"
        sql = sql & vbCrLf & " AND  EXISTS"
        sql = sql & vbCrLf & "  (SELECT AliquotaIVAT From dbo.RH_" & NomePc & " AS F  "
        sql = sql & vbCrLf & "          Where (AliquotaIVAT = IT.Aliquota)) Or (Articolo > '0')"
        sql = sql & vbCrLf & "  ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

        Dim cmd5 As New SqlCommand(sql, cs)
        Dim adp3 As New SqlDataAdapter(cmd5)
        DtTipoIva.Clear()
        DtTipoIva.Load(cmd5.ExecuteReader)
        ColTipoIva.Name = "CBTraiva"
        ColTipoIva.DataSource = DtTipoIva
        ColTipoIva.DisplayMember = "Descrizione"
        ' The cell binds to a Descrizione column of the data source, shows Descrizione and stores
        ' IdAutoNumber.
        ColTipoIva.DataPropertyName = "Descrizione"
        ColTipoIva.ValueMember = "IdAutoNumber"
        ColTipoIva.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        BsTipoIva.DataSource = DtTipoIva
        Cs_close(cs, cmd5)
        DataGrid3.Columns.Add(ColTipoIva)
        ColTipoIva.Width = 150
        DataGrid3.Columns("CBTraiva").Visible = True

    End Sub

    ''' <summary>
    ''' Adds the CBadge combo column listing every contact as company name plus badge, keyed by
    ''' IDContatto.
    ''' </summary>
    Private Sub AddComboBadge()
        Dim Stringa As String

        Apri_Cs()
        DtBadge = New DataTable
        Stringa = ""

        If Not DataGrid3.Columns("CBadge") Is Nothing Then Exit Sub
        Stringa = "SELECT "
        Stringa = Stringa & vbCrLf & " IDContatto"
        ' ISNULL turns a missing company name or badge into an empty string so the display text is
        ' never NULL.
        Stringa = Stringa & vbCrLf & "  , ISNULL(NomeSocietà, '') + ' ' + ISNULL(Badge, '') "
        Stringa = Stringa & vbCrLf & " as CBadge "
        Stringa = Stringa & vbCrLf & " FROM  Contatti  "
        Stringa = Stringa & vbCrLf & " ORDER by "
        ' The ORDER BY concatenates without ISNULL, so a contact missing either part has a NULL
        ' sort key and SQL Server puts it first in ascending order.
        Stringa = Stringa & vbCrLf & " NomeSocietà + ' ' + Badge "
        Dim cmd3 As New SqlCommand(Stringa, cs)
        Dim adp3 As New SqlDataAdapter(cmd3)
        DtBadge.Clear()
        DtBadge.Load(cmd3.ExecuteReader)
        ColBadge.Name = "CBadge"
        ColBadge.DataSource = DtBadge
        ColBadge.DisplayMember = "CBadge"
        ColBadge.DataPropertyName = "CBadge"
        ColBadge.ValueMember = "IDContatto"
        ColBadge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        BsBadge.DataSource = DtBadge

        Cs_close(cs, cmd3)
        DataGrid3.Columns.Add(ColBadge)
        ColBadge.Width = 180
        DataGrid3.Columns("CBadge").Visible = True
    End Sub

    ''' <summary>
    ''' Walks every grid row, copying the Check1 text into the BLine combo and, when the CBadge
    ''' column exists, the Check2 text into it; for rows whose account does not use badges it paints
    ''' the badge cell and clears the badge in the RH_ table.
    ''' </summary>
    Private Sub FillCella()
        Dim j As Integer
        Dim NomeConto_C As String
        Dim Rigac4 As Double
        Dim Stmp As String
        Dim riga As DataGridViewRow

        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub

        ' Resume Next lets a row go on being processed when one of its cells or columns is
        ' missing.
        On Error Resume Next

        DataGrid3.Rows(0).Selected = True
        j = 0

        ' Each row is selected while it is processed and deselected at the end of the pass.
        For j = 0 To DataGrid3.RowCount - 1
            DataGrid3.Rows(j).Selected = True
            riga = DataGrid3.Rows(j)

            ' A Check1 value for which IsNt returns True leaves the BLine cell as it is.
            If Not IsNt(DataGrid3.Rows(j).Cells("Check1").Value) Then
                Stringa = DataGrid3.Rows(j).Cells("Check1").Value
                Dim cmb1 As DataGridViewComboBoxCell = riga.Cells("Bline")
                cmb1.Value = Stringa
            End If

            If Not DataGrid3.Columns("CBadge") Is Nothing Then
                ' j is an Integer, so IsDBNull(j) returns False and this block runs for every row.
                If IsDBNull(j) = False Then

                    Rigac4 = DataGrid3.Rows(j).Cells("IdConto").Value
                    ' An account for which F_UsaBadge returns False gets a yellow badge cell, and
                    ' the RH_ row whose ID equals the grid index j has Badge set to NULL and
                    ' IdContattobadge to 0, e.g. grid row 3 updates ID 3.
                    If Not IsNt(Rigac4) And F_UsaBadge(Rigac4) = False Then
                        DataGrid3.Rows(j).Cells("CBadge").Style.BackColor = Color.LightYellow

                        sql = "Update RH_" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & j

                        cn.Execute(sql)

                    End If

                End If

                ' Check2 is copied into the CBadge combo only inside the CBadge branch, so without
                ' that column no badge values are set.
                If Not IsNt(DataGrid3.Rows(j).Cells("Check2").Value) Then

                    Stringa = DataGrid3.Rows(j).Cells("Check2").Value
                    Dim cmb1 As DataGridViewComboBoxCell = riga.Cells("CBadge")
                    cmb1.Value = Stringa
                End If
            End If

            DataGrid3.Rows(j).Selected = False
        Next


    End Sub


    ''' <summary>
    ''' Posts the RH_ row that rrcd0 is on as one transaction: a header row for the document total
    ''' on the contact's account, then for each RH_ row with a taxable amount a taxable row and,
    ''' when tax is nonzero, one or two VAT rows, all sharing the number Num.
    ''' </summary>
    Private Sub LggRegistraA()
        On Error GoTo L0
        ' The site is looked up only when IsNt returns True for Id_SedeGlobale, so later postings
        ' reuse it.
        If IsNt(Id_SedeGlobale) Then Call IdSedeGlobal()

        Dim Num As Long

        ' Num is passed to AggiornaProgressivoPrimaNota and then shown; every row written below
        ' carries that same value in numerotransazione.
        Call AggiornaProgressivoPrimaNota(Num)
        MsgBox("Num. Reg. " & Num)
        ' When Causale is empty C_Description keeps the text from the previous posting.
        If Not IsNt(rrcd0.Fields("Causale").Value) Then
            C_Description = Microsoft.VisualBasic.Left(rrcd0.Fields("Causale").Value, 60)
        End If

        ' The recordset is opened only to append rows with AddNew; the rows the filter returns are
        ' not read.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, adOpenKeyset, adLockPessimistic)
        rrcd4.AddNew()

        rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
        rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
        rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        rrcd4.Fields("numerotransazione").Value = Num
        ' The header row always has TraIva 1, while detail rows take IdTraiva from the RH_ row.
        rrcd4.Fields("TraIva").Value = 1
        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value

        Dim Idconto As Double
        ' The header account comes from C_Contatto, and the group and project are derived from
        ' that account rather than from the RH_ row.
        Idconto = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("idconto").Value = Idconto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Idconto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Idconto)

        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value

        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

        rrcd4.Fields("Description").Value = rrcd4.Fields("").Value
        rrcd4.Fields("Ref_Nr").Value = rrcd4.Fields("").Value
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0

        ' All four amount columns start at zero so only the side set next carries the total.
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' The header puts the document total on the euro withdrawal side.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value


        ' For IdValuta 1001 the currency withdrawal amount is set to the same total.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        End If
        ' The four checks move a negative amount to the opposite side as a positive one: a total
        ' of -120 gives europrelievi -120, then eurodepositi 120 and europrelievi 0; the later
        ' checks find nothing negative.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For IdValuta 1001 the currency columns are copied from the euro columns after the sign
        ' has been normalized, so both pairs end up equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' Stringa2 is the ISO code of the report currency of the row's reporting project, and
        ' SValuta the currency text of the row's own IdValuta; both feed the rate lookup and the
        ' IsoValuta column.
        Dim Stringa2 As String = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        Dim SValuta As String = StringaValuta(rrcd4.Fields("IdValuta").Value)

        Dim Idprogetto As Double = rrcd4.Fields("idprogettorendiconto").Value

        ' The rate from F_TassoRendiconto is computed once here and reused for every detail and
        ' VAT row of this posting.
        Dim PCambioRend As Double = F_TassoRendiconto(SValuta, CDate(rrcd4.Fields("").Value), Idprogetto)
        Dim Pcambio As Double = PCambioRend
        ' Report amounts are currency amounts times the rate, and TassoCambio stores the
        ' reciprocal: a rate of 0.5 turns a 100 deposit into Darerendiconto 50 with TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

        rrcd4.Fields("IsoValuta").Value = Stringa2
        rrcd4.Fields("TassoCambio").Value = 1 / Pcambio

        ' The header is committed before rrcd0 is closed, because its values come from the row
        ' rrcd0 was on.
        rrcd4.Update()
        ' The caller's recordset is closed here and reopened below on the per-rate query, so on
        ' return rrcd0 no longer points at the row that was posted.
        rrcd0.Close()

        ' The query spans every RH_ row with a non-null ImponibileImporto; Quantita sums and
        ' Prezzo averages the rows whose AliquotaIVA equals the row's AliquotaIVAT.
        sql = " SELECT"
        sql = sql & vbCrLf & "  F.ID"
        sql = sql & vbCrLf & "  , F.EsigibilitaIVA"
        sql = sql & vbCrLf & "  , F.AliquotaIVAT"
        sql = sql & vbCrLf & "  , F.Numero"
        sql = sql & vbCrLf & "  , F.ImponibileImporto"
        sql = sql & vbCrLf & "  , F.Imposta"
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , (Select sum(Quantita) from RH_" & NomePc & " AS F2"
        sql = sql & vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql & vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbCrLf & "  , (Select AVG(PrezzoUnitario) from RH_" & NomePc & " AS F2"
        sql = sql & vbCrLf & "               Where AliquotaIVA = F.AliquotaIVAT) as Prezzo"

        sql = sql & vbCrLf & "  , F.IdProgetto"
        sql = sql & vbCrLf & "  , F.idprogettorendiconto"
        sql = sql & vbCrLf & "  , F.IdConto"
        sql = sql & vbCrLf & "  , F.IdValuta"
        sql = sql & vbCrLf & "  , F.IdGruppo"
        sql = sql & vbCrLf & "  , F.IdPagamento"
        sql = sql & vbCrLf & "  , F.IdSedeComp"
        sql = sql & vbCrLf & "  , F.IdSedeamm"
        sql = sql & vbCrLf & "  , F.SezIva"
        sql = sql & vbCrLf & "  , F.TipoIva"
        sql = sql & vbCrLf & "  , F.IdTraiva"
        sql = sql & vbCrLf & "  , F.IdContoIva"
        sql = sql & vbCrLf & "  , F.QuotaDeduzione"
        sql = sql & vbCrLf & "  , F.Deducibile "
        sql = sql & vbCrLf & "  , F.QuotaIvaDed "
        sql = sql & vbCrLf & "  , F.NumeroFatturaIVA "
        sql = sql & vbCrLf & "  FROM RH_" & NomePc & " AS F"

        sql = sql & vbCrLf & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql & vbCrLf & "  ORDER BY F.ID"

        rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        Dim Importo As Decimal
        Dim defdetraibiltà As Boolean
        Dim deduzione As Double
        ' For each row a taxable entry is written, then VAT entries chosen by Imposta, Deducibile
        ' and QuotaDeduzione.
        While rrcd0.EOF = False
            rrcd4.AddNew()

            rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
            rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
            rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("numerotransazione").Value = Num
            rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
            rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
            rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
            rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

            rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
            rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
            rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value


            ' On accounts for which F_UsaBadge returns True the contact's badge is written and
            ' idContatto stays 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                rrcd4.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0
            End If
            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            rrcd4.Fields("Ref_Nr").Value = rrcd4.Fields("").Value
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
            rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
            ' The taxable amount goes on the deposit side; the sign checks below move a negative
            ' amount across, e.g. -50 ends up as europrelievi 50.
            Importo = rrcd0.Fields("ImponibileImporto").Value

            rrcd4.Fields("IdProgettoAdmin").Value = 0
            rrcd4.Fields("importodepositi").Value = Importo
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Importo
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = Importo
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then

                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then

                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If


            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

            rrcd4.Fields("IsoValuta").Value = Stringa2
            rrcd4.Fields("TassoCambio").Value = 1 / Pcambio
            rrcd4.Update()

            ' VAT entries are added only when Imposta is nonzero; a zero-tax row yields just the
            ' taxable entry.
            If rrcd0.Fields("Imposta").Value <> 0 Then
                defdetraibiltà = rrcd0.Fields("Deducibile").Value
                deduzione = 0
                ' deduzione stays 0 when IsNt returns True for QuotaDeduzione, which sends a
                ' deductible row into the split branch below.
                If Not IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then deduzione = rrcd0.Fields("QuotaDeduzione").Value

                ' Deductible rows with a deduction above 99 post the full tax to the purchase VAT
                ' account; deductible rows with a deduction of 99 or less split it; non-deductible
                ' rows post the full tax to the row's own account.
                If defdetraibiltà = True Then
                    If deduzione > 99 Then
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = Num
                        ' The description reads "IVA al " plus the rate and a percent sign, e.g.
                        ' "IVA al 22%".
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value

                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = deduzione
                        ' TraIva written here from Tipo_Iva replaces the IdTraiva value set a few
                        ' lines above.
                        rrcd4.Fields("TraIva").Value = Tipo_Iva()
                        rrcd4.Fields("idContatto").Value = 0

                        ' The full tax of a fully deductible row goes to the account returned by
                        ' F_IvaAcuisti.
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()

                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value


                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If
                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The amount for this entry is the whole Imposta of the row.
                        Importo = rrcd0.Fields("Imposta").Value

                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("europrelievi").Value < 0 Then

                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                            rrcd4.Fields("europrelievi").Value = 0
                        End If
                        If rrcd4.Fields("eurodepositi").Value < 0 Then

                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("eurodepositi").Value = 0
                        End If
                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                            rrcd4.Fields("importodepositi").Value = 0
                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

                        rrcd4.Fields("IsoValuta").Value = Stringa2
                        rrcd4.Fields("TassoCambio").Value = 1 / Pcambio
                        rrcd4.Update()

                    Else
                        ' First half of the split: the deductible part QuotaIvaDed goes to
                        ' F_IvaAcuisti with TraIva from Tipo_IvaPD and QuotaDeduzione equal to
                        ' deduzione.
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = Num
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = deduzione
                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD()
                        rrcd4.Fields("idContatto").Value = 0

                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()

                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value

                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If
                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        ' The deductible part carries no quantity or price; the non-deductible
                        ' entry below carries them.
                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        Importo = rrcd0.Fields("QuotaIvaDed").Value

                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("europrelievi").Value < 0 Then

                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                            rrcd4.Fields("europrelievi").Value = 0
                        End If
                        If rrcd4.Fields("eurodepositi").Value < 0 Then

                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("eurodepositi").Value = 0
                        End If
                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                            rrcd4.Fields("importodepositi").Value = 0
                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

                        rrcd4.Fields("IsoValuta").Value = Stringa2
                        rrcd4.Fields("TassoCambio").Value = 1 / Pcambio
                        rrcd4.Update()

                        'sezione 2
                        rrcd4.AddNew()

                        rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
                        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                        rrcd4.Fields("Description").Value = C_Description
                        rrcd4.Fields("idsede").Value = Id_SedeGlobale
                        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd4.Fields("numerotransazione").Value = Num
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value

                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - deduzione
                        rrcd4.Fields("TraIva").Value = Tipo_IvaND()
                        rrcd4.Fields("idContatto").Value = 0

                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value

                        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                            rrcd4.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If
                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' Example: Imposta 22 with QuotaIvaDed 8.8 and deduzione 40 gives a first
                        ' entry of 8.8 at 40 and this entry of 13.2 at 60.
                        Importo = rrcd0.Fields("Imposta").Value - rrcd0.Fields("QuotaIvaDed").Value

                        rrcd4.Fields("IdProgettoAdmin").Value = 0
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = Importo
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = Importo
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("europrelievi").Value < 0 Then

                            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                            rrcd4.Fields("europrelievi").Value = 0
                        End If
                        If rrcd4.Fields("eurodepositi").Value < 0 Then

                            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                            rrcd4.Fields("eurodepositi").Value = 0
                        End If
                        If rrcd4.Fields("importoprelievi").Value < 0 Then
                            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                            rrcd4.Fields("importodepositi").Value = 0
                        End If


                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

                        rrcd4.Fields("IsoValuta").Value = Stringa2
                        rrcd4.Fields("TassoCambio").Value = 1 / Pcambio
                        rrcd4.Update()

                    End If
                Else
                    ' Non-deductible tax: the full Imposta stays on the row's own account with
                    ' TraIva from Tipo_IvaND.
                    rrcd4.AddNew()

                    rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
                    rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
                    rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value
                    rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
                    rrcd4.Fields("Description").Value = C_Description
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                    rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
                    rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                    rrcd4.Fields("numerotransazione").Value = Num
                    rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"

                    rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value

                    rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                    rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                    rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value

                    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                    rrcd4.Fields("QuotaDeduzione").Value = deduzione

                    rrcd4.Fields("TraIva").Value = Tipo_IvaND()
                    rrcd4.Fields("idContatto").Value = 0

                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                    rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                    rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value

                    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
                        rrcd4.Fields("Badge").Value = Funzioni_leggi_conto_fornitori.F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0
                    End If
                    rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                    rrcd4.Fields("Ref_Nr").Value = ""
                    rrcd4.Fields("NrPr").Value = ""
                    rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    Importo = rrcd0.Fields("Imposta").Value

                    rrcd4.Fields("IdProgettoAdmin").Value = 0
                    rrcd4.Fields("importodepositi").Value = Importo
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = Importo
                    rrcd4.Fields("europrelievi").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = Importo
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If
                    If rrcd4.Fields("europrelievi").Value < 0 Then

                        rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If
                    If rrcd4.Fields("eurodepositi").Value < 0 Then

                        rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                        rrcd4.Fields("eurodepositi").Value = 0
                    End If
                    If rrcd4.Fields("importoprelievi").Value < 0 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If
                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                        rrcd4.Fields("importodepositi").Value = 0
                    End If


                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0
                    rrcd4.Fields("Correzione").Value = 0

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Pcambio
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Pcambio

                    rrcd4.Fields("IsoValuta").Value = Stringa2
                    rrcd4.Fields("TassoCambio").Value = 1 / Pcambio
                    rrcd4.Update()

                End If
            End If
            ' The next row is taken only after all entries for the current one have been
            ' committed.
            rrcd0.MoveNext()
        End While
        ' The follow-up updates run once, after every row carrying Num has been written, each
        ' keyed by Num and the global site.
        rrcd4.Close()
        P_AggiornaLoco(Num, Identificasede.Id_SedeGlobale)
        Call AggiornaScadenziari(Num, Identificasede.Id_SedeGlobale, False)
        Call CheckDifferenceReportNTransazione(Num, Identificasede.Id_SedeGlobale)
        Me.Cursor = Cursors.Default
        Exit Sub
' The handler shows the error, stores the sql text and resumes at the next statement, so one
' failing field does not stop the remaining rows.
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies every RH_ row into FattureElettroniche in ID order with one INSERT ... SELECT; the
    ''' two column lists must stay in the same order, since values go in by position.
    ''' </summary>
    Private Sub SalvaRH()
        On Error GoTo L0
        sql = " INSERT INTO FattureElettroniche ("
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"
        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"
        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"
        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            , QuotaIvaDed)  "

        sql = sql & vbCrLf & "  SELECT"
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"
        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"
        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"
        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            , QuotaIvaDed "
        ' All rows are copied, posted or not, and the RH_ Id values go into the Id column
        ' unchanged.
        sql = sql & vbCrLf & " FROM RH_" & NomePc
        sql = sql & vbCrLf & " ORDER BY ID"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' InitFE runs before the question, so the RH_ table is reset even if the user then declines
    ''' the import.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Call InitFE()

        If MsgBox(S_AskImport(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            CommonDialog1Open.FileName = "*.*"
            CommonDialog1Open.Filter = "Text files |  *.*"
            ' Importing goes on only when the dialog returns OK and the chosen name is not one for
            ' which IsNt returns True.
            If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso Not IsNt(CommonDialog1Open.FileName) Then

                ' The handler is set only after the dialog; from here on an error resumes at the
                ' next statement.
                On Error GoTo L0
                NomeFileImp.Text = CommonDialog1Open.FileName

                Call ImportaFileRH(CommonDialog1Open.FileName)
                Refresh()


                ' An import that stored no rows ends here with a message and without rebuilding
                ' the grid.
                rrcd0.Open("select * from RH_" & NomePc, cn, adOpenKeyset, adLockPessimistic)
                If rrcd0.EOF Then
                    rrcd0.Close()
                    MsgBox("No records", MsgBoxStyle.OkOnly)
                    Exit Sub
                Else
                    rrcd0.Close()
                End If

            End If

        End If

        ' For TipoLista "EC" the header boxes are filled from the RH* globals and the
        ' liquid-balance controls are hidden; any other list type shows them.
        If TipoLista = "EC" Then

            NomeDoc.Text = RHNomeDoc
            AbiMittente.Text = RHAbiMittente
            DataDoc.Text = RHDataDoc
            CheckIban.Text = RHCheckIban
            IBAN.Text = RHIBANMio
            Sia.Text = RHSiaRicevente

            SegnoSLiquido64.Visible = False
            SaldoLiquido64.Visible = False
            Label6.Visible = False
            Label7.Visible = False
        Else
            SegnoSLiquido64.Visible = True
            SaldoLiquido64.Visible = True
            Label6.Visible = True
            Label7.Visible = True
        End If

        ' The grid is rebuilt on every path that reaches this point, including after a declined
        ' import, when it shows the table just reset.
        Call RidimensionaPiede()
        Exit Sub
L0:
        Resume Next
    End Sub

    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        ' Posting is refused while any row has a nonzero taxable amount and no positive idConto,
        ' a NULL idConto included.
        sql = "SELECT * FROM RH_" & NomePc & " where (idConto Is NULL Or Not idConto > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
        ' rrcd1 is closed on both branches before anything else opens it.
        rrcd1.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        If Not rrcd1.EOF Then
            rrcd1.Close()
            MsgBox(S_MancaConto(), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        rrcd1.Close()

        ' The handler applies only to the posting phase; a failure in the account check above is
        ' not trapped here.
        On Error GoTo L0
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM RH_" & NomePc & " As F"
        ' Each row with a non-null NomeSocietà drives one call to LggRegistraA.
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' LggRegistraA works on the current rrcd0 row and reuses rrcd0 for its own query, so the
        ' loop advances whatever rrcd0 holds after each call.
        While rrcd0.EOF = False
            Call LggRegistraA()
            rrcd0.MoveNext()
        End While

        ' SalvaRH reads the RH_ table, so it runs before InitFE; RidimensionaPiede then shows the
        ' table as InitFE left it.
        Call SalvaRH()
        Call InitFE()
        Call RidimensionaPiede()
        Exit Sub
L0:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub CommandClose_Click(sender As Object, e As EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets label and option texts for the client language code in Id_LinguaClient; EN, ES, PO and
    ''' FR each have their own texts and any other value falls to the Italian ones in Case Else.
    ''' </summary>
    Private Sub TraduciFormImportaBancheRH()
        ' Resume Next keeps one failing assignment from leaving the remaining labels untranslated.
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Total Pending"
                Label10.Text = "Date"
                Label11.Text = "Doc Name"
                Label12.Text = "Bank Code"

                Label2.Text = "Enter Date"
                Label3.Text = "+/-"
                Label39.Text = "File Name"
                Label4.Text = "Total amounts"
                Label5.Text = "Balance"
                Label6.Text = "+/-"
                Label7.Text = "Balance"
                Label8.Text = "SIA"
                Label9.Text = "IBAN"
                Option10.Text = "View: Digit B.Items"
                Option11.Text = "Only B.Items Project A---->Z"
                Option12.Text = "Clear filters"

            Case "ES"
                Label1.Text = "Total Pendente"
                Label10.Text = "Fecha"
                Label11.Text = "Nome do documento"
                Label12.Text = "ABI"
                Label2.Text = "Entrar a Fecha"
                Label3.Text = "+/-"
                Label39.Text = "Nome do arquivo"
                Label4.Text = "Valores totais"
                Label5.Text = "Balanza"
                Label6.Text = "+/-"
                Label7.Text = "Balanza"
                Label8.Text = "SIA"
                Label9.Text = "IBAN"
                Option10.Text = "Ver: Dígito B.Artículos"
                Option11.Text = "Sólo B. Elementos Proyecto A---->Z"
                Option12.Text = "Limpiar Filtros"
            Case "PO"
                Label1.Text = "Total Pendiente"
                Label10.Text = "Data"
                Label11.Text = "Nombre del documento"
                Label12.Text = "Abi"
                Label2.Text = "Introducir fecha"
                Label3.Text = "+/-"
                Label39.Text = "Nombre del archivo"
                Label4.Text = "Montos totales"
                Label5.Text = "Saldo Da Conta"
                Label6.Text = "+/-"
                Label7.Text = "Saldo Da Conta"
                Label8.Text = "SIA"
                Label9.Text = "IBAN"
                Option10.Text = "Visualizar: Dígito B.Itens"
                Option11.Text = "Somente B.Items Projeto A---->Z"
                Option12.Text = "Limpar filtros"

            Case "FR"
                Label1.Text = "Total en attente"
                Label10.Text = "Date"
                Label11.Text = "Nom du document"
                Label12.Text = "Abi"
                Label2.Text = "Entrez la date"
                Label3.Text = "+/-"
                Label39.Text = "Nom de fichier"
                Label4.Text = "Montants totaux"
                Label5.Text = "Solde Comptabilité"
                Label6.Text = "+/-"
                Label7.Text = "Solde Comptabilité"
                Label8.Text = "SIA"
                Label9.Text = "IBAN"
                Option10.Text = "Vue : Chiffre B.Items"
                Option11.Text = "Uniquement le projet B.Items A---->Z"
                Option12.Text = "Effacer les filtres"

            Case Else

                Label1.Text = "Totale da Registrare"
                Label10.Text = "Data"
                Label11.Text = "Nome Doc."
                Label12.Text = "Abi"
                Label2.Text = "Data Contab"
                Label3.Text = "Segno"
                Label39.Text = "Nome File"
                Label4.Text = "Totale Importi"
                Label5.Text = "Saldi"
                Label6.Text = "Segno"
                Label7.Text = "Saldi"
                Label8.Text = "Codice SIA"
                Label9.Text = "IBAN"
                Option10.Text = "Vedi: Digit B.Items"
                Option11.Text = "Solo B.Items Progetto A---->Z"
                Option12.Text = "Clear Filters"

        End Select
    End Sub

End Class
