' Loads and shows the payment rows of one payment list (Id_Distinta) and emits that list as a
' temporary XML file, in a SEPA and a non-SEPA variant. RidimensionaCsv queries
' FornitoriEmettiPagamenti together with its creditor, project and currency. It keeps only rows
' marked Emetti that match P_Sepa, and lays them out in DataGridCVS by column position. The two
' button handlers validate the form and stamp the dates on rows not yet presented. They then call
' AggiornaTassoCambio and StampaDistinta, ask for a folder and export a file named from the
' account, date, time and list number. All three share form state such as Id_Distinta,
' C_ContoBanca, sql and the connection objects.
Imports System.Data.SqlClient

Partial Friend Class PagamentiEmissione2
    Inherits Form

    ''' <summary>
    ''' Rebuilds DataGridCVS from scratch. It runs the query, binds a new DataTable, then sets
    ''' widths, headers and formats by column ordinal and finally restores the previous scroll
    ''' position and selection.
    ''' </summary>
    Private Sub RidimensionaCsv()
        'ricarica i dati
        On Error Resume Next

        ' The order of this select list fixes the grid ordinals used below: 0 is CreditorePD and
        ' 26 is NumCVS. Adding or moving a field shifts every index after it.
        sql = " SELECT"
        sql = sql & vbCrLf & " C.Nomesocietà  AS CreditorePD"
        sql = sql & vbCrLf & " , FEPT.Intestatario  "
        sql = sql & vbCrLf & " , P.Titolobreve as progetto"
        sql = sql & vbCrLf & " , FEPT.NumeroFattura  "
        sql = sql & vbCrLf & " , FEPT.DataFattura  "
        sql = sql & vbCrLf & " , FEPT.Description  "
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , FEPT.ImportoPagamento  "
        sql = sql & vbCrLf & " , FEPT.ImportoRitenuta  "
        sql = sql & vbCrLf & " , FEPT.TassoC  "
        sql = sql & vbCrLf & " , FEPT.ImportoPagamentoVal  "
        sql = sql & vbCrLf & " , FEPT.ImportoRitenutaVal  "
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & "  , BancaCVS  "
        sql = sql & vbCrLf & "  , TipoDocS  "
        sql = sql & vbCrLf & "  , CausCVS  "
        sql = sql & vbCrLf & "  , PaeseBen  "
        sql = sql & vbCrLf & "  , DataDocCVS  "
        sql = sql & vbCrLf & "  , DataDogana  "
        sql = sql & vbCrLf & "  , TariffaDog  "
        sql = sql & vbCrLf & "  , IndDechiarazione  "
        sql = sql & vbCrLf & "  , TipoResa  "
        sql = sql & vbCrLf & "  , ImpScaricoCVS  "
        sql = sql & vbCrLf & "  , SpeseCif  "
        sql = sql & vbCrLf & "  , NumCVS  "
        ' The Id fields from here on become ordinals 27 and up, which are hidden after loading but
        ' remain in Elenco.
        sql = sql & vbCrLf & " , FEPT.IdFornitore"
        sql = sql & vbCrLf & " , FEPT.IdStato  "
        sql = sql & vbCrLf & " , FEPT.IdAutonumber  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdSedeCompetenza  "
        sql = sql & vbCrLf & " , FEPT.IdContoRF  "
        sql = sql & vbCrLf & " , FEPT.IdContoD  "
        sql = sql & vbCrLf & " , FEPT.IdContoF  "

        sql = sql & vbCrLf & " , FEPT.IdScadenziario  "
        sql = sql & vbCrLf & " , FEPT.Iddebito  "
        sql = sql & vbCrLf & " , FEPT.idTransazione  "

        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " FornitoriEmettiPagamenti FEPT"
        ' Left joins keep payment rows whose supplier, project or currency is missing; those cells
        ' come back as DBNull instead of the row being dropped.
        sql = sql & vbCrLf & " Left JOIN Contatti C ON C.IdContatto = FEPT.IdFornitore"

        'Nuova gestione progetto per riga
        sql = sql & vbCrLf & " Left Join Progetti P On P.Id=FEPT.idprogettorendiconto"

        sql = sql & vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"

        sql = sql & vbCrLf & " Where FEPT.numerodistinta = " & Id_Distinta

        ' Only rows with Emetti = 1 are listed, and the Sepa condition splits them so the SEPA
        ' view and the non-SEPA view never mix.
        sql = sql & vbCrLf & " AND Emetti =1"
        'SE IN GESTIONI ABBINATE AL CLIENTE C’È LA SPUNTA DI SEPA, NELLA CREAZIONE DELLE DISTINTE DI PAGAMENTO DOVRà APPARIRE UNA SPUNTA SULLA RIGA DI PAGAMENTO. LE RIGHE SELEZIONABILI NELLA CREAZIONE DELLA DISTINTA SEPA DOVRANNO ESSERE SOLO QUELLE CON LA SPUNTA CORRISPONDENTE AL CLIENTE E SCELTA LA DISTINTA CORRISPONDENTE RIFERITA ALLA BANCA.
        If P_Sepa Then sql = sql & vbCrLf & " AND  Sepa = 1" Else sql = sql & vbCrLf & " AND  Sepa = 0"


        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.Nomesocietà  "
        sql = sql & vbCrLf & " , FEPT.DataFattura  "
        sql = sql & vbCrLf & " , FEPT.NumeroFattura  "
        sql = sql & vbCrLf & " , P.Titolobreve"

        Apri_Cs()
        Elenco = New DataTable
        Command03 = cs.CreateCommand
        Command03.CommandText = sql

        ' Keeps a copy of the exact query text in the form-level StringaExportDataGridCVS.
        StringaExportDataGridCVS = Command03.CommandText

        Elenco.Clear()
        Elenco.Load(Command03.ExecuteReader())
        ' With On Error Resume Next active, a failure in Apri_Cs, CreateCommand or ExecuteReader
        ' does not stop execution but stays in Err. The message is shown here, the connection
        ' closed, and the grid keeps its previous data source.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.OkOnly)
            Cs_close(cs, Command03)
            Exit Sub
        End If
        Command03.Dispose()
        DataGridCVS.InitializeLifetimeService()
        ' The grid is bound through a BindingSource over Elenco, so edits made in the grid land in
        ' Elenco; this method sets up nothing that writes them back.
        Dim source1 As New BindingSource(Elenco, Nothing)

        DataGridCVS.ReadOnly = False
        DataGridCVS.DataSource = source1

        Dim colonna As DataGridViewColumn
        If Not DataGridCVS.DataSource Is Nothing Then

            For Each colonna In DataGridCVS.Columns

                ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell built from
                ' the existing header cell, adding a filter drop-down per column.
                colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(colonna.HeaderCell)
                ' The size is 10.2 in GraphicsUnit.Pixel, not points.
                colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)


            Next
        End If

        DataGridCVS.RowTemplate.ReadOnly = False
        DataGridCVS.RowTemplate.Height = 19

        ' The connection is closed only after Elenco is fully loaded; the grid then works from the
        ' in-memory table.
        Cs_close(cs, Command03)

        DataGridCVS.ReadOnly = False


        ' FormattaDataGridCVS runs first, so the widths, visibility and headers set after it take
        ' precedence on the properties they touch.
        FormattaDataGridCVS()
        DataGridCVS.Columns(0).Visible = False
        DataGridCVS.Columns(1).Width = 180
        DataGridCVS.Columns(2).Width = 150
        DataGridCVS.Columns(3).Width = 80
        DataGridCVS.Columns(4).Width = 70

        DataGridCVS.Columns(5).Visible = False
        DataGridCVS.Columns(6).Width = 40

        DataGridCVS.Columns(7).Visible = False
        DataGridCVS.Columns(8).Visible = False

        DataGridCVS.Columns(9).Width = 90
        DataGridCVS.Columns(10).Width = 90
        DataGridCVS.Columns(11).Width = 90
        DataGridCVS.Columns(12).Visible = False
        DataGridCVS.Columns(13).Visible = False
        DataGridCVS.Columns(14).Visible = False

        DataGridCVS.Columns(15).Width = 80
        DataGridCVS.Columns(16).Visible = False
        DataGridCVS.Columns(17).Width = 80

        DataGridCVS.Columns(18).Width = 80
        DataGridCVS.Columns(19).Width = 70
        DataGridCVS.Columns(20).Width = 70
        DataGridCVS.Columns(21).Width = 80
        DataGridCVS.Columns(22).Width = 80
        DataGridCVS.Columns(23).Width = 80
        DataGridCVS.Columns(24).Width = 90
        DataGridCVS.Columns(25).Width = 90
        DataGridCVS.Columns(26).Width = 80

        ' Headers follow the SELECT order: 5 is Description and 6 is the currency Descrizione from
        ' Valute. Columns 13 and 14 keep their field names. Some of these columns are hidden
        ' above, so their text only shows if they are made visible.
        DataGridCVS.Columns(0).HeaderText = "Creditore"
        DataGridCVS.Columns(1).HeaderText = "Intestatario"
        DataGridCVS.Columns(2).HeaderText = "Progetto"
        DataGridCVS.Columns(3).HeaderText = "N.Fatt."
        DataGridCVS.Columns(4).HeaderText = "Data F."
        DataGridCVS.Columns(5).HeaderText = "Descrizione"
        DataGridCVS.Columns(6).HeaderText = "Val."
        DataGridCVS.Columns(7).HeaderText = "Imp.Pag.to"
        DataGridCVS.Columns(8).HeaderText = "Ritenuta"
        DataGridCVS.Columns(9).HeaderText = "Cambio"
        DataGridCVS.Columns(10).HeaderText = "Imp Pag. in Valuta"
        DataGridCVS.Columns(11).HeaderText = "Ritenuta in Valuta"
        DataGridCVS.Columns(12).HeaderText = "Nr. Temp. Distinta"
        DataGridCVS.Columns(15).HeaderText = "Banca CVS"
        DataGridCVS.Columns(16).HeaderText = "Tipo DCS"
        DataGridCVS.Columns(17).HeaderText = "Caus."
        DataGridCVS.Columns(18).HeaderText = "Paese Or."
        DataGridCVS.Columns(19).HeaderText = "Data Doc."
        DataGridCVS.Columns(20).HeaderText = "Data Dog."
        DataGridCVS.Columns(21).HeaderText = "Tariffa"
        DataGridCVS.Columns(22).HeaderText = "Dich. Emessa(D/N)"
        DataGridCVS.Columns(23).HeaderText = "Cif/Fob"
        DataGridCVS.Columns(24).HeaderText = "Importo Dic Val."
        DataGridCVS.Columns(25).HeaderText = "Spese Cif"
        DataGridCVS.Columns(26).HeaderText = "Num Cvs"

        ' Columns 15 to 26 get their headers a second time. These later texts, such as
        ' "Dich.Emessa(D/N)" without the space, are the ones displayed.
        DataGridCVS.Columns(15).HeaderText = "Banca CVS"
        DataGridCVS.Columns(16).HeaderText = "Tipo DCS"
        DataGridCVS.Columns(17).HeaderText = "Caus."
        DataGridCVS.Columns(18).HeaderText = "Paese Or."
        DataGridCVS.Columns(19).HeaderText = "Data Doc."
        DataGridCVS.Columns(20).HeaderText = "Data Dog."
        DataGridCVS.Columns(21).HeaderText = "Tariffa"
        DataGridCVS.Columns(22).HeaderText = "Dich.Emessa(D/N)"
        DataGridCVS.Columns(23).HeaderText = "Cif/Fob"
        DataGridCVS.Columns(24).HeaderText = "Importo Dic. Val."
        DataGridCVS.Columns(25).HeaderText = "Spese Cif"
        DataGridCVS.Columns(26).HeaderText = "Num Cvs"

        'solo in visualizazione
        For i = 27 To DataGridCVS.ColumnCount - 1
            ' Hides every column from ordinal 27 onward, that is all the Id fields; their values
            ' remain in Elenco and in each row's cells.
            DataGridCVS.Columns(i).Visible = False
        Next

        ' Columns 7 and 8 get a width and the amount format here but stay hidden from the earlier
        ' Visible = False. "#,##0.00" shows 1234.5 as 1,234.50, with separators from the current
        ' culture, so 1.234,50 under Italian settings.
        For i = 7 To 8
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' TassoC gets four decimals, so 1.08 shows as 1.0800, and its width drops from the 90 set
        ' above to 60.
        For i = 9 To 9
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 60
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next

        For i = 10 To 11
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        ' ImpScaricoCVS and SpeseCif are the only CVS columns formatted as amounts.
        For i = 24 To 25
            DataGridCVS.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridCVS.Columns(i).Width = 90
            DataGridCVS.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        'Rev 1.9
        'aggiorno la riga selezionata
        On Error Resume Next
        ' Clears the first-row selection. On Error Resume Next lets this and the restore below
        ' skip silently on an empty grid or an out-of-range PosStart1 or PosDgv1.
        DataGridCVS.Rows(0).Selected = False
        ' Unless IsNt holds for PosDgv1, the grid scrolls back to PosStart1 and reselects row
        ' PosDgv1, so a reload keeps the user's place.
        If IsNt(PosDgv1) = False Then
            DataGridCVS.FirstDisplayedScrollingRowIndex = PosStart1
            DataGridCVS.Rows(DataGridCVS.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCVS.Rows(0).Selected = False
            DataGridCVS.Rows(PosDgv1).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Emits the non-SEPA temporary list: only Sepa = 0 rows are dated, and the file is written by
    ''' EmissioneEsteroTemp. Failed checks return silently, except the two date boxes, which take
    ''' the focus.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If IsNt(C_ContoBanca) Then Exit Sub
        If IsNt(Id_Distinta) Then Exit Sub
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        ' ImportoEmissione.Text is compared with 0 by implicit conversion; a negative total stops
        ' the emission, and zero passes.
        If ImportoEmissione.Text < 0 Then Exit Sub

        ' Both boxes must hold a date. TextBox2 feeds DataPresentazione and the file name, and
        ' TextBox1 feeds DataValuta.
        If IsDate(TextBox2.Text) = False Then
            TextBox2.Focus()
            Exit Sub
        End If
        If IsNt(TextBox2.Text) Then
            TextBox2.Focus()
            Exit Sub
        End If


        If IsDate(TextBox1.Text) = False Then
            TextBox1.Focus()
            Exit Sub
        End If
        If IsNt(TextBox1.Text) Then
            TextBox1.Focus()
            Exit Sub
        End If


        ' From here on, a runtime error shows its message and resumes at CercaSalva. The folder
        ' prompt and export are therefore still offered after a failed update, AggiornaTassoCambio
        ' or StampaDistinta.
        On Error GoTo errSql1
        ' Answering No returns before any update, so the database stays untouched.
        If MsgBox(S_Sicuro() & vbCrLf & "Sarà emessa la distinta di pagamento TEMPORANEA " & vbCrLf & "ed i valori NON saranno contabilizzati!!!", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        'chiussura chiusura rrcd
        Close_rrcd()

        If Not IsNt(TextBox2.Text) Then
            ' Only rows marked Emetti and not yet presented (Presentata = 0) get the presentation
            ' date, in both FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva. Rows already
            ' presented keep theirs.
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa = 0"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa = 0"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)
        End If


        If Not IsNt(TextBox1.Text) Then
            ' The value date goes only to PagamentiDistintaDefinitiva, under the same filter.
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa = 0"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)
        End If


        ' Id_banca takes the chosen account before AggiornaTassoCambio and StampaDistinta run.
        Id_banca = C_ContoBanca

        AggiornaTassoCambio()

        StampaDistinta(Id_Distinta)


' Loop target, reached again when the file-name prompt is cancelled or after an error; an empty
' folder choice leaves the method.
CercaSalva:

        dirSelected = BrowseFolderNew(FolderBrowserDialog1)

        If IsNt(dirSelected) Then Exit Sub

        Stringa = Replace(dirSelected, "\\", "\")

        ' ContoReport of account C_ContoBanca is read through CaricaValore. Its dots become
        ' underscores, so the only dot in the file name is the one before XML.
        Dim NomeConto As String : NomeConto = CaricaValore("conti", "ContoReport", "idconto", C_ContoBanca)

        'Faccio esporta 
        NomeConto = Replace(NomeConto, ".", "_")

        StringaDistinta = "NONSEPA_"

        StringaDistinta = StringaDistinta & NomeConto & "_"
        ' Date and time parts are appended without zero padding. Month 3 and day 5 give "35", and
        ' 9:07:04 gives "974". So with account ACC and list 42 the name reads
        ' NONSEPA_ACC_<year>35974_42.XML.
        StringaDistinta = StringaDistinta & Year(TextBox2.Text) & Month(TextBox2.Text) & Day(TextBox2.Text)
        'ora rev 1.6
        StringaDistinta = StringaDistinta & Hour(Now()) & Minute(Now()) & Second(Now())
        StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"

        If MsgBox("Nome Distinta:" & StringaDistinta, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then GoTo CercaSalva


        ' The full path joins dirSelected and the name with a backslash. The progress bar is
        ' visible only while EmissioneEsteroTemp writes the file.
        Dim PercorsoDistinta As String = dirSelected & "\" & StringaDistinta
        ProgressBar1.Visible = True
        EmissioneEsteroTemp(PercorsoDistinta)
        ProgressBar1.Visible = False

        On Error Resume Next
        Exit Sub

errSql1:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Resume CercaSalva

    End Sub

    ''' <summary>
    ''' SEPA counterpart of Button2_Click, with the same checks, confirmation and order of steps. It
    ''' dates only Sepa = 1 rows, uses the SEPA_ prefix and writes the file through EmissioneTemp.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If IsNt(C_ContoBanca) Then Exit Sub
        If IsNt(Id_Distinta) Then Exit Sub
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        If ImportoEmissione.Text < 0 Then Exit Sub

        If IsDate(TextBox2.Text) = False Then
            TextBox2.Focus()
            Exit Sub
        End If
        If IsNt(TextBox2.Text) Then
            TextBox2.Focus()
            Exit Sub
        End If


        If IsDate(TextBox1.Text) = False Then
            TextBox1.Focus()
            Exit Sub
        End If
        If IsNt(TextBox1.Text) Then
            TextBox1.Focus()
            Exit Sub
        End If

        ' Errors from here jump to errSql2, which shows the message and resumes at the folder
        ' prompt, as errSql1 does.
        On Error GoTo errSql2
        If MsgBox(S_Sicuro() & vbCrLf & "Sarà emessa la distinta di pagamento TEMPORANEA " & vbCrLf & "ed i valori NON saranno contabilizzati!!!", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        'chiussura chiusura rrcd
        Close_rrcd()

        ' Same updates as the non-SEPA path, restricted to Sepa = 1, so emitting one kind of list
        ' never dates rows of the other.
        If Not IsNt(TextBox2.Text) Then
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa=1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa=1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)
        End If


        If Not IsNt(TextBox1.Text) Then
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa = 1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)
        End If
        Id_banca = C_ContoBanca

        AggiornaTassoCambio()

        StampaDistinta(Id_Distinta)

CercaSalva:

        dirSelected = BrowseFolderNew(FolderBrowserDialog1)

        If IsNt(dirSelected) Then Exit Sub

        Stringa = Replace(dirSelected, "\\", "\")

        Dim NomeConto As String : NomeConto = CaricaValore("conti", "ContoReport", "idconto", C_ContoBanca)

        'Faccio esporta 
        NomeConto = Replace(NomeConto, ".", "_")


        StringaDistinta = "SEPA_"

        StringaDistinta = StringaDistinta & NomeConto & "_"
        StringaDistinta = StringaDistinta & Year(TextBox2.Text) & Month(TextBox2.Text) & Day(TextBox2.Text)
        'ora rev 1.6
        StringaDistinta = StringaDistinta & Hour(Now()) & Minute(Now()) & Second(Now())
        StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"

        ' Cancelling goes back to the folder choice, and the name is then rebuilt with the new
        ' current time.
        If MsgBox("Nome Distinta:" & StringaDistinta, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then GoTo CercaSalva


        Dim PercorsoDistinta As String = dirSelected & "\" & StringaDistinta
        ProgressBar1.Visible = True
        ' EmissioneTemp writes the SEPA file to PercorsoDistinta while the progress bar is shown.
        EmissioneTemp(PercorsoDistinta)
        ProgressBar1.Visible = False

        On Error Resume Next
        Exit Sub

errSql2:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly)
        Resume CercaSalva

    End Sub



    'Rev 1.1

End Class
