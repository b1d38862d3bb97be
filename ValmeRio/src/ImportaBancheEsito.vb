' Windows form that loads a bank statement file into per-machine work tables, shows the loaded
' movements in DataGrid3 and posts them as rows of partitadoppia. Button2_Click runs the import:
' ImportaFilePG passes the file's lines to Leggi_TrTipoRigaRH while rrcd1 is open on the table PG_
' plus NomePc, then RidimensionaPiede reloads the grid from RH_ plus NomePc and FormattaPiede
' colours and locks its columns. Command8_Click refuses to post while an RH row with an amount
' lacks an account; otherwise it calls LggRegistraA from a loop over the RH rows that have a
' NomeSocietà, copies the RH rows into FattureElettroniche with SalvaRH and rebuilds the grid.
' State is shared through module-level names such as sql, cn, rrcd0, rrcd4, NomePc and
' Id_SedeGlobale. Most routines use On Error with Resume Next, so a failing statement is reported
' or skipped and the next one still runs.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class ImportaBancheEsito
    ''' <summary>
    ''' Combo column named BLine for choosing an account on each grid row; AddComboConti fills it
    ''' from DtBLine, with IDConto as the stored value and the account label as the text shown.
    ''' </summary>
    Private ColBLine As New DataGridViewComboBoxColumn
    Private ColBLineD As New DataGridViewComboBoxColumn
    ''' <summary>
    ''' Combo column named CBTraiva for the VAT treatment, filled by AddComboIdTraiva from DtTipoIva
    ''' with IdAutoNumber as the stored value and Descrizione as the text shown.
    ''' </summary>
    Private ColTipoIva As New DataGridViewComboBoxColumn
    ''' <summary>
    ''' Lookup tables behind the combo columns. Each Add routine replaces its table with a new
    ''' DataTable every time it runs, before checking whether the column already exists.
    ''' </summary>
    Private DtBLine As New DataTable
    Private DtTipoIva As New DataTable
    Private BsBLine As New BindingSource
    Private BsTipoIva As New BindingSource

    ''' <summary>
    ''' Combo column named CBadge that lists contacts by company name and badge, keyed by
    ''' IDContatto; AddComboBadge builds it.
    ''' </summary>
    Private ColBadge As New DataGridViewComboBoxColumn
    Private DtBadge As New DataTable
    Private BsBadge As New BindingSource
    ''' <summary>
    ''' When True, AddComboConti also adds the CBadge column and runs FillCella, which presets the
    ''' combo cells from the Check1 and Check2 fields.
    ''' </summary>
    Private L_BadgeCol As Boolean
    Private C_BadgeO As String

    Private C_Pagamento As Double
    Private C_Tipo_Contatto As Double
    Private Sezionale_Iva As Double

    Private C_DataDef As Date
    ''' <summary>
    ''' Project used by AddComboConti to filter the account list. The value 10000001 selects the
    ''' Idmastro = 4 accounts of that project instead of the accounts of a project of its own.
    ''' </summary>
    Private C_ProgettoR As Double
    Private C_SedeComp As Double
    Private C_SedeAmm As Double
    ''' <summary>
    ''' Contact passed to IdContoRiLeggi to find the header account, and to F_Badge when a line
    ''' account uses badges.
    ''' </summary>
    Private C_Contatto As Double
    Private C_Conto As Double
    Private C_Valuta As Double
    Private PosDgv3 As Double
    Private PosStart3 As Double
    Private NomeCella As String
    ''' <summary>
    ''' First 60 characters of the document's Causale. LggRegistraA sets it and writes it as
    ''' Description on every cost and VAT row of the same posting.
    ''' </summary>
    Private C_Description As String
    Private RigDG As Double
    Private C_Riga As Integer
    ''' <summary>
    ''' Command that RidimensionaPiede uses to read the RH rows into the grid. It is created again
    ''' from cs2 on each reload and disposed as soon as its reader has been loaded.
    ''' </summary>
    Private Command03 As New SqlCommand
    Private C_Codice As String

    ''' <summary>
    ''' Sets the translated captions first, then stores the default date and runs InitFE, so the
    ''' form is already labelled when any data step shows a message.
    ''' </summary>
    Private Sub ImportaBancheEsito_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Fino As String
        Fino = ".0"


        TraduciFormImportaBancheEsito()

        ' Stores the value of LaDataDef() in C_DataDef when the form loads.
        C_DataDef = LaDataDef()

        InitFE()
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps DataGrid3 filling the form, with a 25-pixel margin on the right and 50 pixels at the
    ''' bottom. Example: a form 1000 wide with the grid at Left 12 gives a width of 1000 - 25 - 12 =
    ''' 963; a form 700 high with the grid at Top 120 gives a height of 530.
    ''' </summary>
    Private Sub ImportaBancheEsito_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Any error raised while setting the size is skipped, so resizing never interrupts the
        ' form.
        On Error Resume Next

        DataGrid3.Width = Me.Width - 25 - DataGrid3.Left
        DataGrid3.Height = Me.Height - DataGrid3.Top - 50

    End Sub

    ''' <summary>
    ''' Resets the cursor to the default and then hands control to Back_Form as the form closes.
    ''' </summary>
    Private Sub ImportaBancheEsito_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Cursor.Current = Cursors.Default

        Back_Form()
    End Sub
    ''' <summary>
    ''' Wraps CreaEsitoPG. On failure it shows the error, saves the current text of the shared sql
    ''' variable with SalvaInTxtComando and resumes after the failing call, so callers carry on.
    ''' </summary>
    Private Sub InitFE()
        On Error GoTo ErrH

        CreaEsitoPG()
        Exit Sub
ErrH:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Reads the chosen text file line by line and gives each line that IsNt does not reject to
    ''' Leggi_TrTipoRigaRH, while rrcd1 is open with a keyset cursor and pessimistic locking on the
    ''' table PG_ plus NomePc. NomeTabella and Mem_rec are reset before reading starts.
    ''' </summary>
    Public Sub ImportaFilePG(ByRef Nometxt As String)

        ' The work table name is built from NomePc, so each workstation loads into its own table.
        NomeTabella = "PG_" & NomePc
        Mem_rec = 0


        Dim MyStringa1 As String

        ' rs and rrcd1 refer to the same recordset object, so opening rs opens rrcd1, and the
        ' rrcd1.Close at the end closes the same recordset.
        Dim rs As ADODB.Recordset = rrcd1
        rs.Open(NomeTabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error GoTo ErrH
        objStreamReader = New System.IO.StreamReader(Nometxt)

        While Not (objStreamReader.EndOfStream)
            ' Inside the loop the error handler becomes Der1, so an error while reading or
            ' handling a line jumps to the cleanup and the rest of the file is not read. The
            ' earlier ErrH handler covers only the creation of the reader.
            On Error GoTo Der1
            MyStringa1 = objStreamReader.ReadLine()

            ' Lines that IsNt rejects are skipped and never reach Leggi_TrTipoRigaRH.
            If IsNt(MyStringa1) Then Continue While

            Leggi_TrTipoRigaRH(MyStringa1)
        End While
' Reached both when the file ends normally and after an error inside the loop. It closes the
' reader if the variable holds one, then drops rs and closes the recordset on the PG table.
Der1:
        If objStreamReader IsNot Nothing Then objStreamReader.Close()
        rs = Nothing
        rrcd1.Close()

        Exit Sub
ErrH:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub FineImport()
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds DataGrid3 from RH_ plus NomePc. It clears the old columns, reads the movement
    ''' fields through cs2 into a new DataTable, binds that table, gives each column an auto-filter
    ''' header and the grid font, and then calls FormattaPiede to set colours and read-only flags.
    ''' </summary>
    Public Sub RidimensionaPiede()
        On Error Resume Next


        ' Clearing the columns also removes any combo columns (BLine, CBTraiva, CBadge) added
        ' earlier. Each Add routine checks whether its column exists, so those routines will build
        ' them again if they are called.
        DataGrid3.Columns.Clear()

        On Error GoTo ErrH

        If Option10.Checked = True Then
            sql = sql & vbNewLine & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql = sql & vbNewLine & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If

        ' The fields are listed explicitly, and their order fixes the grid column indexes that
        ' FormattaPiede uses: NumeroProgr is the seventh field, which is index 6.
        sql = " Select"
        sql = sql & vbNewLine & " AbiMittente"
        sql = sql & vbNewLine & "       ,SiaRicevente"
        sql = sql & vbNewLine & "       ,DataDoc"
        sql = sql & vbNewLine & "       ,NomeDoc"
        sql = sql & vbNewLine & "       ,NrRendzioniEF"
        sql = sql & vbNewLine & "       ,NrRcdEF"
        sql = sql & vbNewLine & "       ,NumeroProgr"
        sql = sql & vbNewLine & "       ,DescrizioneTipoConto"
        sql = sql & vbNewLine & "       ,CheckIban"
        sql = sql & vbNewLine & "       ,IBANMio"
        sql = sql & vbNewLine & "       ,IsoValuta"
        sql = sql & vbNewLine & "       ,DataContab61"
        sql = sql & vbNewLine & "       ,Segno61"
        sql = sql & vbNewLine & "       ,SaldoInit61"
        sql = sql & vbNewLine & "       ,Paese"
        sql = sql & vbNewLine & "       ,ProgrMovimento"
        sql = sql & vbNewLine & "       ,DataValuta"
        sql = sql & vbNewLine & "       ,DataContab"
        sql = sql & vbNewLine & "       ,SegnoMov"
        sql = sql & vbNewLine & "       ,Importo"
        sql = sql & vbNewLine & "       ,CausaleCBI62"
        sql = sql & vbNewLine & "       ,CausaleBanca62"
        sql = sql & vbNewLine & "       ,NumAssegno"
        sql = sql & vbNewLine & "       ,CroCriBanca62"
        sql = sql & vbNewLine & "       ,RifCliente62"
        sql = sql & vbNewLine & "       ,DescrMovCliente62"
        sql = sql & vbNewLine & "       ,IbanCParte"
        sql = sql & vbNewLine & "       ,DataOrdine"
        sql = sql & vbNewLine & "       ,CFiscOrdinante"
        sql = sql & vbNewLine & "       ,DatiOrdinante"
        sql = sql & vbNewLine & "       ,LocalitaOrdinante"
        sql = sql & vbNewLine & "       ,IndirizzoOrdinante"
        sql = sql & vbNewLine & "       ,IBANOrdinante"
        sql = sql & vbNewLine & "       ,ImportoTot"
        sql = sql & vbNewLine & "       ,CodiceValOR"
        sql = sql & vbNewLine & "       ,ImportoRegolato"
        sql = sql & vbNewLine & "       ,CodiceValPrec"
        sql = sql & vbNewLine & "       ,ImportoNegoziato"
        sql = sql & vbNewLine & "       ,CodiceValNegoziata"
        sql = sql & vbNewLine & "       ,TassoCambio"
        sql = sql & vbNewLine & "       ,Commissioni"
        sql = sql & vbNewLine & "       ,Spese"
        sql = sql & vbNewLine & "       ,CodPaeseProvenienza"
        sql = sql & vbNewLine & "       ,OrdinantePag63_E2"
        sql = sql & vbNewLine & "       ,Beneficiaro"
        sql = sql & vbNewLine & "       ,WhyPag"
        sql = sql & vbNewLine & "       ,Testo63"
        sql = sql & vbNewLine & "       ,IdMessaggio_63"
        sql = sql & vbNewLine & "       ,IdEtoE_63"
        sql = sql & vbNewLine & "       ,Info63"
        sql = sql & vbNewLine & "       ,Reg"
        sql = sql & vbNewLine & "       ,RegComm"
        sql = sql & vbNewLine & "       ,RegSpese"
        sql = sql & vbNewLine & "       ,IdConto"
        sql = sql & vbNewLine & "       ,IdContoCp"
        sql = sql & vbNewLine & "       ,IdProgetto"
        sql = sql & vbNewLine & "       ,IdContatto"
        sql = sql & vbNewLine & "       ,IdSedeAmm"
        sql = sql & vbNewLine & "       ,NumeroTransazione"
        sql = sql & vbNewLine & "       ,IdSede"

        ' Rows are ordered by NumeroProgr and then by ProgrMovimento, which is the order the grid
        ' shows before any filter is applied.
        sql = sql & vbNewLine & " FROM RH_" & NomePc
        sql = sql & vbNewLine & " ORDER BY"
        sql = sql & vbNewLine & " NumeroProgr"
        sql = sql & vbNewLine & ", ProgrMovimento"

        ' Apri_Cs2 opens the connection cs2, which the command is created from; cs2 is closed
        ' again once the table has been bound.
        Apri_Cs2()
        Dim dt As New System.Data.DataTable

        Command03 = cs2.CreateCommand

        Command03.CommandText = sql
        dt.Clear()
        ' dt.Load reads the whole result into memory, so the grid works on a disconnected copy and
        ' cs2 can be closed below.
        dt.Load(Command03.ExecuteReader)
        Command03.Dispose()

        DataGrid3.InitializeLifetimeService()

        ' A BindingSource with no data member exposes the DataTable's default view to the grid,
        ' and the grid columns are generated from the query fields.
        Dim bindingSource1 As New BindingSource(dt, Nothing)

        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = bindingSource1

        ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built from the
        ' old header cell, and every column gets a 10.2-pixel Microsoft Sans Serif font.
        If DataGrid3.DataSource IsNot Nothing Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid3.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        ' Sets the row template height to 19 pixels; it applies to rows created from the template
        ' after this point.
        DataGrid3.RowTemplate.Height = 19

        cs2.Close()
        DataGrid3.Refresh()
        ' FormattaPiede runs only after the columns exist, because it addresses them by index and
        ' by name.
        FormattaPiede()
        On Error Resume Next

        Exit Sub
ErrH:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Colours and locks the grid. Every column starts light yellow, the column at index 6
    ''' (NumeroProgr in the query of RidimensionaPiede) turns grey, and every column is read-only
    ''' except BLine and CBTraiva when those combo columns are present. Under Resume Next, a column
    ''' name that is not in the current grid, such as ImponibileImporto, Imposta or Totale, raises
    ''' an error and that statement is skipped.
    ''' </summary>
    Private Sub FormattaPiede()
        On Error Resume Next

        With DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' The loop runs once, so only index 6 is painted grey.
            For i = 6 To 6
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next

            .Columns("ImponibileImporto").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns("Imposta").DefaultCellStyle.BackColor = Color.LightYellow
            .Columns("Totale").DefaultCellStyle.BackColor = Color.LightGray
            If DataGrid3.Columns("BLine") IsNot Nothing Then
                .Columns("BLine").DefaultCellStyle.BackColor = Color.White
            End If
            If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
                .Columns("CBTraiva").DefaultCellStyle.BackColor = Color.White
            End If
        End With

        ' The grid itself stays writable, so the per-column ReadOnly flags below decide which
        ' cells can be edited.
        DataGrid3.ReadOnly = False
        With DataGrid3
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
            ' BLine and CBTraiva are the only columns left editable, so the user can pick an
            ' account and a VAT treatment on each row.
            If DataGrid3.Columns("BLine") IsNot Nothing Then
                .Columns("BLine").ReadOnly = False
            End If
            If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
                .Columns("CBTraiva").ReadOnly = False
            End If
        End With

    End Sub
    ''' <summary>
    ''' Adds the BLine account combo to DataGrid3, listing the accounts of project C_ProgettoR or
    ''' the Idmastro = 4 accounts of project 10000001. It then adds the badge combo and runs
    ''' FillCella when L_BadgeCol is set, and finally tries the VAT treatment combo. If BLine
    ''' already exists it returns at once, so neither of the later combos is added in that call.
    ''' </summary>
    Private Sub AddComboConti()

        ' With no project that IsNt accepts there is nothing to filter on, so no column is added.
        If IsNt(C_ProgettoR) Then Exit Sub

        Apri_Cs()

        DtBLine = New DataTable
        Dim Sql As String = ""

        ' Prevents a second BLine column when the routine runs again on the same grid.
        If DataGrid3.Columns("BLine") IsNot Nothing Then
            Exit Sub
        Else
            Sql = "Select "

            Sql &= vbNewLine & " IDConto"
            ' Option10 sets the label order: ContoReport then NomeConto, or NomeConto then
            ' ContoReport. The ORDER BY below uses the same expression, so the list is sorted by
            ' the text the user sees.
            If Option10.Checked = True Then
                Sql &= vbNewLine & "  , ContoReport  + ' ' + NomeConto "
            Else
                Sql &= vbNewLine & "  , NomeConto + ' ' + ContoReport "

            End If

            Sql = Sql & vbNewLine & " as BLine "
            Sql = Sql & vbNewLine & " FROM  Conti  "
            Sql = Sql & vbNewLine & " where "

            ' Example: C_ProgettoR 25 gives (IdProgetto = 25), while C_ProgettoR 10000001 gives
            ' (IdProgetto = 10000001 and Idmastro = 4).
            If (IsNt(C_ProgettoR) = False) And (C_ProgettoR <> 10000001) Then
                Sql &= vbNewLine & " (IdProgetto = " & C_ProgettoR & ")"
            Else
                Sql &= vbNewLine & " (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            ' When Option12 is checked and the project is not 10000001, the Idmastro = 4 accounts
            ' of project 10000001 are added. For project 25 the filter becomes (IdProgetto = 25)
            ' OR (IdProgetto = 10000001 and Idmastro = 4).
            If (Option12.Checked = True) And (IsNt(C_ProgettoR) = False) And (C_ProgettoR <> 10000001) Then
                Sql &= vbNewLine & " OR (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            Sql &= vbNewLine & " ORDER by "
            If Option10.Checked = True Then
                Sql &= vbNewLine & " ContoReport  + ' ' + NomeConto "
            Else
                Sql &= vbNewLine & " NomeConto + ' ' + ContoReport "

            End If

        End If
        Dim Command24 As New SqlCommand(Sql, cs)
        Dim adpt24 As New SqlDataAdapter(Command24)
        DtBLine.Clear()
        ' The query runs on cs, opened by Apri_Cs above, and its reader fills DtBLine before
        ' Cs_close releases the command and the connection.
        DtBLine.Load(Command24.ExecuteReader)

        ' The combo takes its items from DtBLine, showing the BLine label and storing IDConto,
        ' while DataPropertyName ties the cell to a field named BLine in the grid's data.
        ColBLine.Name = "BLine"
        ColBLine.DataSource = DtBLine
        ColBLine.DisplayMember = "BLine"
        ColBLine.DataPropertyName = "BLine"
        ColBLine.ValueMember = "IDConto"
        ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        BsBLine.DataSource = DtBLine

        Cs_close(cs, Command24)
        ' The column is added after the connection is closed. Its width is set to 300 after the
        ' add, and auto-size is off so that width is kept.
        DataGrid3.Columns.Add(ColBLine)
        ColBLine.Width = 300
        DataGrid3.Columns("BLine").Visible = True

        ' CBadge is added before FillCella runs, because FillCella writes into that column.
        If L_BadgeCol = True Then
            AddComboBadge()

            FillCella()
        End If
        ' Runs whether or not badges were added, so every newly added BLine column is followed by
        ' an attempt to add CBTraiva.
        AddComboIdTraiva()

    End Sub
    ''' <summary>
    ''' Adds the CBTraiva combo, listing VAT treatments from IvaTrattamento with IdAutoNumber as the
    ''' stored value and Descrizione as the text shown. It returns early if the column already
    ''' exists.
    ''' </summary>
    Private Sub AddComboIdTraiva()
        Apri_Cs()

        DtTipoIva = New DataTable

        If DataGrid3.Columns("CBTraiva") IsNot Nothing Then
            Exit Sub
        End If

        sql = "SELECT IdAutoNumber, Descrizione, Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
        sql &= vbNewLine & " From IvaTrattamento"
        ' SQL evaluates AND before OR, so this WHERE reads as (Tipo between 2 and 89 AND the rate
        ' appears in RH) OR Articolo > '0'. Treatments with Articolo above '0' are therefore
        ' listed whatever their Tipo.
        sql &= vbNewLine & " WHERE Tipo between 2 and 89"

        sql &= vbNewLine & " AND  EXISTS"
        ' The EXISTS subquery keeps treatments whose rate matches the AliquotaIVAT of at least one
        ' row in RH_ plus NomePc, tying the list to the rates of the loaded file.
        sql &= vbNewLine & "  (SELECT AliquotaIVAT From dbo.RH_" & NomePc & " AS F  "
        sql &= vbNewLine & "          Where (AliquotaIVAT = IT.Aliquota)) Or (Articolo > '0')"

        ' Sorting by Tipo first keeps treatments of the same type together, then orders them by
        ' article, rate and deduction fields.
        sql &= vbNewLine & "  ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

        Dim Command24 As New SqlCommand(sql, cs)
        Dim adpt24 As New SqlDataAdapter(Command24)
        DtTipoIva.Clear()
        DtTipoIva.Load(Command24.ExecuteReader)

        ' Same setup as BLine: IdAutoNumber is stored, Descrizione is shown, auto-size is off, and
        ' the width is set to 150 after the add.
        ColTipoIva.Name = "CBTraiva"
        ColTipoIva.DataSource = DtTipoIva
        ColTipoIva.DisplayMember = "Descrizione"
        ColTipoIva.DataPropertyName = "Descrizione"
        ColTipoIva.ValueMember = "IdAutoNumber"
        ColTipoIva.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        BsTipoIva.DataSource = DtTipoIva

        Cs_close(cs, Command24)
        DataGrid3.Columns.Add(ColTipoIva)
        ColTipoIva.Width = 150
        DataGrid3.Columns("CBTraiva").Visible = True


    End Sub
    ''' <summary>
    ''' Adds the CBadge combo listing contacts as company name plus badge, keyed by IDContatto. It
    ''' returns early if the column already exists.
    ''' </summary>
    Private Sub AddComboBadge()
        Apri_Cs()

        DtBadge = New DataTable
        Dim Sql As String = ""

        If DataGrid3.Columns("CBadge") IsNot Nothing Then
            Exit Sub
        Else
            Sql = "SELECT "

            Sql &= vbNewLine & " IDContatto"
            ' ISNULL turns a missing company name or badge into an empty string, so a contact with
            ' only one of the two still gets a label instead of NULL.
            Sql &= vbNewLine & "  , ISNULL(NomeSocietà, '') + ' ' + ISNULL(Badge, '') "
            Sql &= vbNewLine & " as CBadge "
            Sql &= vbNewLine & " FROM  Contatti  "

            Sql &= vbNewLine & " ORDER by "
            ' The ORDER BY joins the two parts without ISNULL, so when either part is NULL the
            ' sort key is NULL, and SQL Server places NULL keys first in ascending order.
            Sql &= vbNewLine & " NomeSocietà + ' ' + Badge "


        End If
        Dim Command54 As New SqlCommand(Sql, cs)
        Dim adpt24 As New SqlDataAdapter(Command54)
        DtBadge.Clear()
        DtBadge.Load(Command54.ExecuteReader)

        ' IDContatto is stored and CBadge is shown; auto-size is off and the width is set to 180
        ' after the add.
        ColBadge.Name = "CBadge"
        ColBadge.DataSource = DtBadge
        ColBadge.DisplayMember = "CBadge"
        ColBadge.DataPropertyName = "CBadge"
        ColBadge.ValueMember = "IDContatto"
        ColBadge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

        BsBadge.DataSource = DtBadge

        Cs_close(cs, Command54)
        DataGrid3.Columns.Add(ColBadge)
        ColBadge.Width = 180
        DataGrid3.Columns("CBadge").Visible = True

    End Sub
    ''' <summary>
    ''' Presets the combo cells one row at a time. BLine receives the row's Check1 text. When CBadge
    ''' exists, rows whose IdConto does not use badges are shaded and their RH badge data is
    ''' cleared, and CBadge then receives the Check2 text.
    ''' </summary>
    Private Sub FillCella()

        If DataGrid3 Is Nothing Then
            Exit Sub
        Else
            ' Stops early when IsNt rejects the row count.
            If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        End If

        ' From here on, a failing statement is skipped and execution continues with the next one,
        ' so a row with a missing cell does not stop the loop.
        On Error Resume Next

        DataGrid3.Rows(0).Selected = True

        Dim i As Integer = 0

        Dim r As Integer = DataGrid3.RowCount - 1
        Dim RowB As DataGridViewRow


        Dim cella As DataGridViewComboBoxCell

        For i = 0 To r
            ' Each row is selected while it is processed and deselected at the end of the pass, so
            ' the highlight moves through the grid as the loop runs.
            DataGrid3.Rows(i).Selected = True

            RowB = DataGrid3.Rows(i)

            ' The combo cell takes the display text stored in Check1; when Check1 is null, BLine
            ' is not assigned on that pass.
            If (IsNt(DataGrid3.Rows(i).Cells("Check1").Value) = False) Then
                Stringa = DataGrid3.Rows(i).Cells("Check1").Value

                cella = RowB.Cells("Bline")

                cella.Value = Stringa
            End If


            If DataGrid3.Columns("CBadge") IsNot Nothing Then

                'oppure Null, perczhe Ë deve scrivere 0
                If IsDBNull(i) = False Then
                    ' The row's account decides whether a badge applies. When F_UsaBadge returns
                    ' False, the CBadge cell is shaded light yellow and the RH row is updated to
                    ' Badge NULL and IdContattobadge 0.
                    Dim C_Conto_U As Double = DataGrid3.Rows(i).Cells("IdConto").Value
                    If (IsNt(C_Conto_U) = False) And (F_UsaBadge(C_Conto_U) = False) Then
                        DataGrid3.Rows(i).Cells("CBadge").Style.BackColor = Color.LightYellow

                        ' The update uses ID = i, the grid row index, so it reaches the matching
                        ' RH row only when the RH IDs match the grid positions counted from 0.
                        sql = "Update RH_" & NomePc & " Set Badge = NULL, IdContattobadge=0  " & " where ID = " & i
                        cn.Execute(sql)
                    End If
                End If

                ' CBadge takes the text stored in Check2 whenever Check2 is not null, including on
                ' rows that were just shaded.
                If (IsNt(DataGrid3.Rows(i).Cells("Check2").Value) = False) Then
                    Stringa = DataGrid3.Rows(i).Cells("Check2").Value

                    cella = RowB.Cells("CBadge")

                    cella.Value = Stringa
                End If

            End If

            ' Deselecting after each row leaves the grid with no selected row once the loop
            ' completes.
            DataGrid3.Rows(i).Selected = False
        Next
    End Sub
    ''' <summary>
    ''' Posts the document in the current rrcd0 record as one registration in partitadoppia. It
    ''' takes a registration number and writes a header row for the whole document on the contact's
    ''' account. It then reopens rrcd0 on the RH lines that have an amount and, for the current
    ''' line, writes a cost row plus one or two VAT rows when there is tax, all with the same number
    ''' and reporting rate. Finally it runs P_AggiornaLoco, AggiornaScadenziari and
    ''' CheckDifferenceReportNTransazione for that number.
    ''' </summary>
    Private Sub LggRegistraA()
        Dim Nreg As Long
        Nreg = Nothing

        On Error GoTo ErrH

        ' When IsNt rejects Id_SedeGlobale, IdSedeGlobal is called first, because every row below
        ' stores that value in idsede.
        If IsNt(Id_SedeGlobale) Then IdSedeGlobal()

        ' The number shown to the user and written to numerotransazione on every row of this
        ' posting is whatever Nreg holds after this call.
        AggiornaProgressivoPrimaNota(Nreg)

        MsgBox("Num. Reg. " & Nreg)


        ' Only the first 60 characters of Causale are kept. A null Causale leaves C_Description
        ' holding its previous value.
        If IsNt(rrcd0.Fields("Causale").Value) = False Then
            C_Description = Strings.Left(rrcd0.Fields("Causale").Value, 60)
        End If

        Dim MyCambio, MyRendicnto As Double
        Dim MyValuta, MyValutaMov As String
        ' Opens partitadoppia with a keyset cursor and pessimistic locking for adding rows; each
        ' AddNew and Update pair below writes one row.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()

        rrcd4.Fields("dataTransazione").Value = rrcd4.Fields("").Value
        rrcd4.Fields("dataFattura").Value = rrcd4.Fields("").Value
        rrcd4.Fields("DataReport").Value = rrcd4.Fields("").Value

        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Id_SedeGlobale


        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

        rrcd4.Fields("numerotransazione").Value = Nreg

        ' The header row carries TraIva 1 together with the document's SezIva, TipoIva and
        ' NumeroFatturaIVA.
        rrcd4.Fields("TraIva").Value = 1
        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value

        Dim IdConto As Double
        ' The header row is booked on the account that IdContoRiLeggi returns for C_Contatto, with
        ' IdGruppo and idprogetto taken from that account through Conto_Collegato and
        ' Progetto_Collegato.
        IdConto = IdContoRiLeggi(C_Contatto)

        rrcd4.Fields("idconto").Value = IdConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(IdConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(IdConto)

        ' idPagamento is first set from C_Pagamento and then replaced with the document's own
        ' value, so the document's value is the one stored.
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


        rrcd4.Fields("Description").Value = rrcd4.Fields("").Value
        rrcd4.Fields("Ref_Nr").Value = rrcd4.Fields("").Value
        rrcd4.Fields("NrPr").Value = ""

        rrcd4.Fields("Quantita").Value = 0

        rrcd4.Fields("IdProgettoAdmin").Value = 0


        ' All four amount fields are zeroed first, so the sign checks below always compare
        ' assigned values.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' The whole document total goes to europrelievi. Only IdValuta 1001 also fills
        ' importoprelievi at this stage.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        End If

        ' Sign normalisation: a negative amount moves to the opposite side as a positive one.
        ' Example: a total of -122 sets europrelievi to -122, this check turns it into
        ' eurodepositi 122 and europrelievi 0, and the next check finds nothing negative.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        ' The same swap is applied to the movement-currency pair; for example, importoprelievi -50
        ' becomes importodepositi 50 with importoprelievi 0.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        ' New rows start with Spunta, definito and Correzione at 0, and with DValuta and AValuta
        ' at 0.
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For IdValuta 1001 the importo fields are copied from the already normalised eurodepositi
        ' and europrelievi, so both pairs end up equal.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        'Calcola il TassoRendiconto
        MyValuta = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        MyValutaMov = StringaValuta(rrcd4.Fields("IdValuta").Value)
        MyCambio = rrcd4.Fields("idprogettorendiconto").Value
        ' MyRendicnto is computed once here and reused for every later row: Darerendiconto and
        ' AvereRendiconto are the amounts multiplied by it, and TassoCambio stores its inverse.
        ' Example: importodepositi 100 at a rate of 0.8 gives Darerendiconto 80 and TassoCambio
        ' 1.25. A rate of 0 makes the Double division produce Infinity.
        MyRendicnto = F_TassoRendiconto(MyValutaMov, CDate(rrcd4.Fields("").Value), MyCambio)
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
        rrcd4.Fields("IsoValuta").Value = MyValuta
        rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto

        ' The header row is written before rrcd0 is closed, because all of its document data comes
        ' from that record.
        rrcd4.Update()
        ' rrcd0 is closed and reopened on the RH lines, which replaces the caller's document
        ' recordset. When this method returns, rrcd0 holds the lines recordset, and that is what
        ' the caller's loop advances.
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbNewLine & "  F.ID"
        sql = sql & vbNewLine & "  , F.EsigibilitaIVA"
        sql = sql & vbNewLine & "  , F.AliquotaIVAT"
        sql = sql & vbNewLine & "  , F.Numero"
        sql = sql & vbNewLine & "  , F.ImponibileImporto"
        sql = sql & vbNewLine & "  , F.Imposta"
        sql = sql & vbNewLine & "  , F.ImponibileImporto+F.Imposta As Totale"

        ' Quantita and Prezzo are per-rate aggregates: the sum of Quantita and the average of
        ' PrezzoUnitario over all RH rows whose AliquotaIVA equals this row's AliquotaIVAT.
        ' Example: two rows at rate 22 with quantities 2 and 3 and prices 10 and 20 give Quantita
        ' 5 and Prezzo 15.
        sql = sql & vbNewLine & "  , (Select sum(Quantita) from RH_" & NomePc & " AS F2"
        sql = sql & vbNewLine & "               Where AliquotaIVA = F.AliquotaIVAT) as Quantita "
        sql = sql & vbNewLine & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql = sql & vbNewLine & "  , (Select AVG(PrezzoUnitario) from RH_" & NomePc & " AS F2"
        sql = sql & vbNewLine & "               Where AliquotaIVA = F.AliquotaIVAT) as Prezzo"
        sql = sql & vbNewLine & "  , F.IdProgetto"
        sql = sql & vbNewLine & "  , F.idprogettorendiconto"
        sql = sql & vbNewLine & "  , F.IdConto"
        sql = sql & vbNewLine & "  , F.IdValuta"
        sql = sql & vbNewLine & "  , F.IdGruppo"
        sql = sql & vbNewLine & "  , F.IdPagamento"
        sql = sql & vbNewLine & "  , F.IdSedeComp"
        sql = sql & vbNewLine & "  , F.IdSedeamm"
        sql = sql & vbNewLine & "  , F.SezIva"
        sql = sql & vbNewLine & "  , F.TipoIva"
        sql = sql & vbNewLine & "  , F.IdTraiva"
        sql = sql & vbNewLine & "  , F.IdContoIva"
        sql = sql & vbNewLine & "  , F.QuotaDeduzione"
        sql = sql & vbNewLine & "  , F.Deducibile "
        sql = sql & vbNewLine & "  , F.QuotaIvaDed "
        sql = sql & vbNewLine & "  , F.NumeroFatturaIVA "
        sql = sql & vbNewLine & "  FROM RH_" & NomePc & " AS F"
        ' Only lines with a non-null ImponibileImporto are read, in ID order.
        sql = sql & vbNewLine & "  WHERE NOT F.ImponibileImporto IS NULL"
        sql = sql & vbNewLine & "  ORDER BY F.ID"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The body books the current line: first its taxable amount as a debit on the line's own
        ' account, then, when Imposta is not 0, the VAT rows selected by Deducibile and
        ' QuotaDeduzione.
        Do While rrcd0.EOF = False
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

            rrcd4.Fields("numerotransazione").Value = Nreg

            ' The cost row keeps the line's own treatment IdTraiva, rate and deduction share, and
            ' it has no contact.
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
            ' For accounts that F_UsaBadge flags, Badge is set from F_Badge(C_Contatto) and
            ' idContatto stays 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                rrcd4.Fields("idContatto").Value = 0
            End If

            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


            rrcd4.Fields("Ref_Nr").Value = rrcd4.Fields("").Value
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
            rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
            Dim ImpD As Decimal
            ' ImpD is a Decimal, so the taxable amount keeps its exact decimal value when it is
            ' written to both depositi fields.
            ImpD = rrcd0.Fields("ImponibileImporto").Value
            rrcd4.Fields("IdProgettoAdmin").Value = 0

            ' A positive taxable amount is a debit. A negative one is moved to the prelievi side
            ' by the checks below; for example, -40 becomes importoprelievi 40 and eurodepositi
            ' swaps the same way.
            rrcd4.Fields("importodepositi").Value = ImpD
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = ImpD
            rrcd4.Fields("europrelievi").Value = 0
            ' The importo fields already hold ImpD from the lines above, so the IdValuta 1001
            ' branch assigns the same values again.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = ImpD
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
                rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' The reporting amounts use the rate and currency computed for the header, so all rows
            ' of one registration share MyRendicnto and MyValuta.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
            rrcd4.Fields("IsoValuta").Value = MyValuta
            rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto
            rrcd4.Update()

            ' Tax handling has three cases. Deductible with QuotaDeduzione above 99 books the
            ' whole tax on the purchase VAT account. Deductible with a smaller share splits the
            ' tax between that account and the line's own account. Not deductible books the whole
            ' tax on the line's own account.
            If rrcd0.Fields("Imposta").Value <> 0 Then
                Dim MyDeduc As Boolean = rrcd0.Fields("Deducibile").Value
                Dim QuotaDe As Double = 0
                ' A null QuotaDeduzione counts as 0, which sends a deductible line into the split
                ' branch.
                If IsNt(rrcd0.Fields("QuotaDeduzione").Value) = False Then
                    QuotaDe = rrcd0.Fields("QuotaDeduzione").Value
                End If
                If MyDeduc = True Then
                    ' Any share above 99, such as 100 or 99.5, counts as fully deductible and
                    ' produces one row for the whole Imposta.
                    If QuotaDe > 99 Then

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
                        rrcd4.Fields("numerotransazione").Value = Nreg
                        ' descrizione gets a label built from the rate, for example "IVA al 22%"
                        ' for AliquotaIVAT 22, while Description keeps the document causale.
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"


                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDe
                        ' TraIva was set from the line just above and is overwritten here, so this
                        ' row always carries Tipo_Iva.
                        rrcd4.Fields("TraIva").Value = Tipo_Iva
                        rrcd4.Fields("idContatto").Value = 0
                        ' The tax is booked on the account that F_IvaAcuisti returns rather than
                        ' the line's account, and the badge rule is checked against that account.
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                        ' The amount is the full Imposta; it is moved to the prelievi side when
                        ' negative, as for the cost row.
                        ImpD = rrcd0.Fields("Imposta").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = ImpD
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = ImpD
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = ImpD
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
                            rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
                            rrcd4.Fields("importodepositi").Value = 0
                        End If
                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
                        rrcd4.Fields("IsoValuta").Value = MyValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto
                        rrcd4.Update()
                    Else
                        ' Partial deduction, first row: the deductible part QuotaIvaDed goes on
                        ' the F_IvaAcuisti account with treatment Tipo_IvaPD and with Quantita and
                        ' Prezzo set to 0. The second row carries the line's quantity and price.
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
                        rrcd4.Fields("numerotransazione").Value = Nreg
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"


                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = QuotaDe
                        rrcd4.Fields("TraIva").Value = Tipo_IvaPD
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = F_IvaAcuisti()
                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = 0
                        rrcd4.Fields("Prezzo").Value = 0
                        ' Example: with Imposta 22, QuotaIvaDed 8.8 and QuotaDeduzione 40, this
                        ' row books 8.8 with QuotaDeduzione 40.
                        ImpD = rrcd0.Fields("QuotaIvaDed").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = ImpD
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = ImpD
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = ImpD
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
                            rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
                            rrcd4.Fields("importodepositi").Value = 0
                        End If
                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
                        rrcd4.Fields("IsoValuta").Value = MyValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto
                        rrcd4.Update()

                        ' Second row: the non-deductible remainder goes on the line's own account
                        ' with treatment Tipo_IvaND and QuotaDeduzione 100 - QuotaDe. In the
                        ' example above it books 22 - 8.8 = 13.2 with QuotaDeduzione 60.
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
                        rrcd4.Fields("numerotransazione").Value = Nreg
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"


                        rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                        rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                        rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                        rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                        rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                        rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                        rrcd4.Fields("QuotaDeduzione").Value = 100 - QuotaDe
                        rrcd4.Fields("TraIva").Value = Tipo_IvaND
                        rrcd4.Fields("idContatto").Value = 0
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                        rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value
                        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                            rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                            rrcd4.Fields("idContatto").Value = 0
                        End If

                        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd4.Fields("Ref_Nr").Value = ""
                        rrcd4.Fields("NrPr").Value = ""
                        rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                        rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value

                        ' The remainder is Imposta minus the stored QuotaIvaDed, not a value
                        ' computed from the percentage, so the two rows together equal Imposta.
                        ImpD = rrcd0.Fields("Imposta").Value - rrcd0.Fields("QuotaIvaDed").Value
                        rrcd4.Fields("IdProgettoAdmin").Value = 0

                        rrcd4.Fields("importodepositi").Value = ImpD
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = ImpD
                        rrcd4.Fields("europrelievi").Value = 0
                        If rrcd4.Fields("IdValuta").Value = 1001 Then
                            rrcd4.Fields("importodepositi").Value = ImpD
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
                            rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
                            rrcd4.Fields("importoprelievi").Value = 0
                        End If
                        If rrcd4.Fields("importodepositi").Value < 0 Then
                            rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
                            rrcd4.Fields("importodepositi").Value = 0
                        End If
                        rrcd4.Fields("Spunta").Value = 0
                        rrcd4.Fields("definito").Value = 0
                        rrcd4.Fields("Correzione").Value = 0

                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = 0
                        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
                        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
                        rrcd4.Fields("IsoValuta").Value = MyValuta
                        rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto
                        rrcd4.Update()
                    End If
                Else
                    ' Not deductible: the whole Imposta goes on the line's own account with
                    ' treatment Tipo_IvaND, and QuotaDeduzione keeps QuotaDe.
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
                    rrcd4.Fields("numerotransazione").Value = Nreg
                    rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                    rrcd4.Fields("TraIva").Value = rrcd0.Fields("IdTraiva").Value
                    rrcd4.Fields("descrizione").Value = "IVA al " & rrcd0.Fields("AliquotaIVAT").Value & "%"
                    rrcd4.Fields("SezIva").Value = rrcd0.Fields("Seziva").Value
                    rrcd4.Fields("TipoIva").Value = rrcd0.Fields("TipoIva").Value
                    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFatturaIVA").Value
                    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("AliquotaIvaT").Value
                    rrcd4.Fields("QuotaDeduzione").Value = QuotaDe
                    rrcd4.Fields("TraIva").Value = Tipo_IvaND
                    rrcd4.Fields("idContatto").Value = 0
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd4.Fields("idGruppo").Value = rrcd0.Fields("idGruppo").Value
                    rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idProgetto").Value
                    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                        rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)
                        rrcd4.Fields("idContatto").Value = 0
                    End If

                    rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
                    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                    rrcd4.Fields("Ref_Nr").Value = ""
                    rrcd4.Fields("NrPr").Value = ""
                    rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                    rrcd4.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                    ImpD = rrcd0.Fields("Imposta").Value
                    rrcd4.Fields("IdProgettoAdmin").Value = 0

                    rrcd4.Fields("importodepositi").Value = ImpD
                    rrcd4.Fields("importoprelievi").Value = 0
                    rrcd4.Fields("eurodepositi").Value = ImpD
                    rrcd4.Fields("europrelievi").Value = 0
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = ImpD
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
                        rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value * -1)
                        rrcd4.Fields("importoprelievi").Value = 0
                    End If
                    If rrcd4.Fields("importodepositi").Value < 0 Then
                        rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value * -1)
                        rrcd4.Fields("importodepositi").Value = 0
                    End If
                    rrcd4.Fields("Spunta").Value = 0
                    rrcd4.Fields("definito").Value = 0
                    rrcd4.Fields("Correzione").Value = 0

                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * MyRendicnto
                    rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * MyRendicnto
                    rrcd4.Fields("IsoValuta").Value = MyValuta
                    rrcd4.Fields("TassoCambio").Value = 1 / MyRendicnto
                    rrcd4.Update()

                End If
            End If
        Loop
        ' The recordset for adding rows is closed only after all rows of the posting have been
        ' written.
        rrcd4.Close()


        ' The follow-up steps receive the registration number and the branch: P_AggiornaLoco, then
        ' AggiornaScadenziari with False, then CheckDifferenceReportNTransazione.
        P_AggiornaLoco(Nreg, Id_SedeGlobale)

        AggiornaScadenziari(Nreg, Id_SedeGlobale, False)
        CheckDifferenceReportNTransazione(Nreg, Id_SedeGlobale)

        Me.Cursor = Cursors.Default
        Exit Sub
' An error shows the message and saves the last sql text, then execution resumes after the failing
' statement, so one bad field does not stop the rest of the posting.
ErrH:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next

    End Sub
    ''' <summary>
    ''' Copies every row of RH_ plus NomePc into FattureElettroniche with a single INSERT ...
    ''' SELECT. The two column lists pair up by position, so a field added to one list must be added
    ''' at the same place in the other.
    ''' </summary>
    Private Sub SalvaRH()
        On Error GoTo ErrH

        sql = " INSERT INTO FattureElettroniche ("
        sql = sql & vbNewLine & "            Id"
        sql = sql & vbNewLine & "            ,IdPaese"
        sql = sql & vbNewLine & "            ,IdCodice"
        sql = sql & vbNewLine & "            ,FormatoTrasmissione"
        sql = sql & vbNewLine & "            ,CodiceDestinatario"
        sql = sql & vbNewLine & "            ,PartitaIva"
        sql = sql & vbNewLine & "            ,CodiceFiscale"
        sql = sql & vbNewLine & "            ,NomeSocietà"
        sql = sql & vbNewLine & "            ,Indirizzo"
        sql = sql & vbNewLine & "            ,CAP"
        sql = sql & vbNewLine & "            ,Città"
        sql = sql & vbNewLine & "            ,StatoOProvincia"
        sql = sql & vbNewLine & "            ,Nazione"
        sql = sql & vbNewLine & "            ,IdPaesePIVA"
        sql = sql & vbNewLine & "            ,IdParIvaC"
        sql = sql & vbNewLine & "            ,TipoDocumento"
        sql = sql & vbNewLine & "            ,ISOVal"
        sql = sql & vbNewLine & "            ,Data"
        sql = sql & vbNewLine & "            ,Numero"
        sql = sql & vbNewLine & "            ,ImportoTotaleDocumento"
        sql = sql & vbNewLine & "            ,Causale"
        sql = sql & vbNewLine & "            ,NumeroLinea"
        sql = sql & vbNewLine & "            ,Descrizione"
        sql = sql & vbNewLine & "            ,Quantita"
        sql = sql & vbNewLine & "            ,PrezzoUnitario"
        sql = sql & vbNewLine & "            ,PrezzoTotale"
        sql = sql & vbNewLine & "            ,AliquotaIVA"
        sql = sql & vbNewLine & "            ,QuotaIVA"
        sql = sql & vbNewLine & "            ,AliquotaIVAT"
        sql = sql & vbNewLine & "            ,ImponibileImporto"
        sql = sql & vbNewLine & "            ,Imposta"
        sql = sql & vbNewLine & "            ,EsigibilitaIVA"
        sql = sql & vbNewLine & "            ,RiferimentoNormativo"
        sql = sql & vbNewLine & "            ,CondizioniPagamento"
        sql = sql & vbNewLine & "            ,ModalitaPagamento"
        sql = sql & vbNewLine & "            ,DataScadenzaPagamento"
        sql = sql & vbNewLine & "            ,ImportoPagamento"
        sql = sql & vbNewLine & "            ,IBAN"
        sql = sql & vbNewLine & "            ,DataTransazione"
        sql = sql & vbNewLine & "            ,DataReport"
        sql = sql & vbNewLine & "            ,NumeroFatturaIva"
        sql = sql & vbNewLine & "            ,SezIva"
        sql = sql & vbNewLine & "            ,NumeroTransazione"
        sql = sql & vbNewLine & "            ,IdSede"
        sql = sql & vbNewLine & "            ,IdContatto"
        sql = sql & vbNewLine & "            ,IdValuta"
        sql = sql & vbNewLine & "            ,IdProgettoRendiconto"
        sql = sql & vbNewLine & "            ,IdProgetto"
        sql = sql & vbNewLine & "            ,IdConto"
        sql = sql & vbNewLine & "            ,IdGruppo"
        sql = sql & vbNewLine & "            ,IdContoIva"
        sql = sql & vbNewLine & "            ,IdTraiva"
        sql = sql & vbNewLine & "            ,IdSedeComp"
        sql = sql & vbNewLine & "            ,IdSedeAmm"
        sql = sql & vbNewLine & "            ,IdPagamento"
        sql = sql & vbNewLine & "            ,TipoIva"
        sql = sql & vbNewLine & "            ,QuotaDeduzione"
        sql = sql & vbNewLine & "            ,Deducibile"
        sql = sql & vbNewLine & "            , QuotaIvaDed)  "
        sql = sql & vbNewLine & "  SELECT"
        sql = sql & vbNewLine & "            Id"
        sql = sql & vbNewLine & "            ,IdPaese"
        sql = sql & vbNewLine & "            ,IdCodice"
        sql = sql & vbNewLine & "            ,FormatoTrasmissione"
        sql = sql & vbNewLine & "            ,CodiceDestinatario"
        sql = sql & vbNewLine & "            ,PartitaIva"
        sql = sql & vbNewLine & "            ,CodiceFiscale"
        sql = sql & vbNewLine & "            ,NomeSocietà"
        sql = sql & vbNewLine & "            ,Indirizzo"
        sql = sql & vbNewLine & "            ,CAP"
        sql = sql & vbNewLine & "            ,Città"
        sql = sql & vbNewLine & "            ,StatoOProvincia"
        sql = sql & vbNewLine & "            ,Nazione"
        sql = sql & vbNewLine & "            ,IdPaesePIVA"
        sql = sql & vbNewLine & "            ,IdParIvaC"
        sql = sql & vbNewLine & "            ,TipoDocumento"
        sql = sql & vbNewLine & "            ,ISOVal"
        sql = sql & vbNewLine & "            ,Data"
        sql = sql & vbNewLine & "            ,Numero"
        sql = sql & vbNewLine & "            ,ImportoTotaleDocumento"
        sql = sql & vbNewLine & "            ,Causale"
        sql = sql & vbNewLine & "            ,NumeroLinea"
        sql = sql & vbNewLine & "            ,Descrizione"
        sql = sql & vbNewLine & "            ,Quantita"
        sql = sql & vbNewLine & "            ,PrezzoUnitario"
        sql = sql & vbNewLine & "            ,PrezzoTotale"
        sql = sql & vbNewLine & "            ,AliquotaIVA"
        sql = sql & vbNewLine & "            ,QuotaIVA"
        sql = sql & vbNewLine & "            ,AliquotaIVAT"
        sql = sql & vbNewLine & "            ,ImponibileImporto"
        sql = sql & vbNewLine & "            ,Imposta"
        sql = sql & vbNewLine & "            ,EsigibilitaIVA"
        sql = sql & vbNewLine & "            ,RiferimentoNormativo"
        sql = sql & vbNewLine & "            ,CondizioniPagamento"
        sql = sql & vbNewLine & "            ,ModalitaPagamento"
        sql = sql & vbNewLine & "            ,DataScadenzaPagamento"
        sql = sql & vbNewLine & "            ,ImportoPagamento"
        sql = sql & vbNewLine & "            ,IBAN"
        sql = sql & vbNewLine & "            ,DataTransazione"
        sql = sql & vbNewLine & "            ,DataReport"
        sql = sql & vbNewLine & "            ,NumeroFatturaIva"
        sql = sql & vbNewLine & "            ,SezIva"
        sql = sql & vbNewLine & "            ,NumeroTransazione"
        sql = sql & vbNewLine & "            ,IdSede"
        sql = sql & vbNewLine & "            ,IdContatto"
        sql = sql & vbNewLine & "            ,IdValuta"
        sql = sql & vbNewLine & "            ,IdProgettoRendiconto"
        sql = sql & vbNewLine & "            ,IdProgetto"
        sql = sql & vbNewLine & "            ,IdConto"
        sql = sql & vbNewLine & "            ,IdGruppo"
        sql = sql & vbNewLine & "            ,IdContoIva"
        sql = sql & vbNewLine & "            ,IdTraiva"
        sql = sql & vbNewLine & "            ,IdSedeComp"
        sql = sql & vbNewLine & "            ,IdSedeAmm"
        sql = sql & vbNewLine & "            ,IdPagamento"
        sql = sql & vbNewLine & "            ,TipoIva"
        sql = sql & vbNewLine & "            ,QuotaDeduzione"
        sql = sql & vbNewLine & "            ,Deducibile"
        sql = sql & vbNewLine & "            , QuotaIvaDed "
        ' The RH Id is copied as well, so the rows in FattureElettroniche keep the IDs they had in
        ' RH.
        sql = sql & vbNewLine & " FROM RH_" & NomePc
        sql = sql & vbNewLine & " ORDER BY ID"

        ' Runs on the same ADO connection cn that the postings used. A failure is shown, the
        ' statement is saved with SalvaInTxtComando, and the routine then ends.
        cn.Execute(sql)

        Exit Sub
ErrH:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an import. After InitFE it asks for confirmation, lets the user pick a file and loads
    ''' it with ImportaFilePG, then checks that PG_ plus NomePc has rows. Finally it shows the
    ''' statement header fields when TipoLista is EC and reloads the grid.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        InitFE()

        ' Answering No skips the file step, but the header update and the grid reload below still
        ' run.
        If MsgBox(S_AskImport, vbYesNo) = vbYes Then
            CommonDialog1Open.FileName = "*.*"

            ' The filter accepts any file; the dialog result and the IsNt check on the chosen name
            ' decide whether the import runs.
            CommonDialog1Open.Filter = "Text files |  *.*"
            If CommonDialog1Open.ShowDialog() = System.Windows.Forms.DialogResult.OK AndAlso IsNt(CommonDialog1Open.FileName) = False Then

                ' From here any error jumps to Aggiorna_Err, which resumes with the next statement
                ' without showing a message.
                On Error GoTo Aggiorna_Err
                NomeFileImp.Text = CommonDialog1Open.FileName

                ImportaFilePG(CommonDialog1Open.FileName)
                Me.Refresh()


                ' Checks the PG table right after the import. If it has no rows, the user is told
                ' and the routine stops before the header and grid are touched.
                rrcd0.Open("select * from PG_" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd0.EOF Then
                    rrcd0.Close()

                    MsgBox("No records")
                    Exit Sub
                End If
                rrcd0.Close()

            Else
            End If
        End If

        ' For TipoLista EC, the header boxes are filled from the RH globals and the liquid-balance
        ' fields with their labels are hidden; any other list type shows those fields.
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

        ' Every path that reaches this point rebuilds the grid from the RH table.
        RidimensionaPiede()


        Exit Sub
Aggiorna_Err:
        Resume Next

    End Sub
    ''' <summary>
    ''' Posts the loaded movements. It first refuses when any row with a non-zero ImponibileImporto
    ''' has no usable idConto. It then books the documents with LggRegistraA, copies the rows with
    ''' SalvaRH, and refreshes the form with InitFE and RidimensionaPiede.
    ''' </summary>
    Private Sub Command8_Click(sender As System.Object, e As System.EventArgs) Handles Command8.Click
        Dim rs As ADODB.Recordset
        ' rs refers to rrcd1, so this check opens and closes that shared recordset.
        rs = rrcd1

        ' A NULL, 0 or negative idConto counts as missing an account.
        sql = "SELECT * FROM RH_" & NomePc & " where (idConto Is NULL Or Not idConto > 0) And (ImponibileImporto <>0 ) And Not ImponibileImporto Is NULL"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A single matching row blocks the posting: the user sees S_MancaConto and nothing is
        ' written.
        If Not rs.EOF Then
            rs.Close()
            MsgBox(S_MancaConto)
            Exit Sub

        Else
            rs.Close()
            rs = Nothing
            On Error GoTo ErrH

            sql = " Select "

            sql = sql & vbNewLine & " *"
            sql = sql & vbNewLine & " FROM RH_" & NomePc & " As F"
            ' Only rows with a NomeSocietà are read; LggRegistraA takes the document data from
            ' whichever record rrcd0 is on when it is called.
            sql = sql & vbNewLine & " WHERE Not F.NomeSocietà Is NULL"
            sql = sql & vbNewLine & " ORDER BY ID"

            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' LggRegistraA closes and reopens rrcd0, so this MoveNext advances whatever recordset
            ' rrcd0 holds when that call returns.
            Do While rrcd0.EOF = False
                LggRegistraA()
                rrcd0.MoveNext()
            Loop

            ' The rows are copied to FattureElettroniche only after the posting loop, and then
            ' InitFE and RidimensionaPiede refresh the form.
            SalvaRH()
            InitFE()
            RidimensionaPiede()

            Exit Sub
ErrH:
            MsgBox(Err.Description)
            SalvaInTxtComando(sql)

            Resume Next
        End If


    End Sub

    Private Sub CommandClose_Click(sender As System.Object, e As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the label and option captions for the language in Id_LinguaClient. EN, ES, PO and FR
    ''' each have their own text, and any other value gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormImportaBancheEsito()
        ' A failed assignment is skipped, so the remaining captions are still set.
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
                ' The French caption puts non-breaking spaces (ChrW(160)) around the colon,
                ' following French typography, so the colon never wraps onto a line of its own.
                Option10.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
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
