''' <summary>
''' Issues a batch of supplier payments from the per-workstation working table
''' FornitoriPreparaPagamenti plus NomePc. When the form is shown it reads the chosen bank account's
''' currency, sets the PagInEuro and Sepa flags, then loads the grid (Ridimensiona) and the total
''' (CalcolaTotale). The user ticks rows through the Emetti cell or the Z/X keys; each change is
''' written to the table, and then the grid and total are reloaded. Command2 numbers the ticked
''' rows, copies them into FornitoriEmettiPagamenti under a new batch number, fills in derived
''' columns, resets the bloccata locks, prints, drops the working table and closes. Command4 does
''' the unlocking and the drop without issuing anything.
''' </summary>
Friend Class PagamentiEmissione1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced on every Ridimensiona call by a command created from cs, so the instance created
    ''' here is only a placeholder until the first reload.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Index of the selected grid row, saved before each reload and selected again at the end of
    ''' Ridimensiona so a click or key press does not lose the user's place.
    ''' </summary>
    Private PosDgv1 As Integer
    ''' <summary>
    ''' Index of the first visible grid row, saved together with PosDgv1 and restored as
    ''' FirstDisplayedScrollingRowIndex after a reload.
    ''' </summary>
    Private PosStart1 As Integer
    ''' <summary>
    ''' Holds the text of the last query used to fill the grid.
    ''' </summary>
    Private StringaExportDataGrid1 As String

    Dim C_Stato As Double
    Dim valida As Boolean
    Dim dirSelected As String
    Dim NumeroPagamento As Double
    Dim NumeroPagamentoDistinta As Double

    Dim PP As Decimal
    Dim P As Decimal
    Dim NumeroPagamentoInizio As Double
    Dim NumeroDistinta As Double
    Dim NumeroFattura As String
    Dim QuantePagamento As Double
    Dim ccorrente As String
    Dim CodAbi As String
    Dim CodCab As String
    Dim CodiceSia As String

    Dim idCliente As String

    Dim DataComodo As Date
    Dim iii As Double

    Dim StringaFattura As String
    Dim Firma As String
    Dim StringaDistinta As String
    ''' <summary>
    ''' Cell value captured in CellBeginEdit and cleared to an empty string in CellEndEdit.
    ''' </summary>
    Dim SalvaValore As String

    ''' <summary>
    ''' Currency id of the selected bank account, read from Banchesedi when the form is shown; it
    ''' stays 0 when that column is NULL. Shown and both checkbox handlers compare it with 1001 to
    ''' decide PagInEuro.
    ''' </summary>
    Dim C_val As Double
    ''' <summary>
    ''' All setup happens in Shown rather than here, so the controls are already created and visible
    ''' when the database work runs.
    ''' </summary>
    Private Sub PagamentiEmissione1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' The order matters: the Sepa flags are rewritten before Ridimensiona and CalcolaTotale run,
    ''' because the grid shows the Sepa column and the total is filtered on it according to P_Sepa.
    ''' </summary>
    Private Sub PagamentiEmissione1_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        TraduciFormPagamentiEmissione1()

        ' Cleared here so that the Activated event, which fires as the form appears, does not
        ' reload a grid that Shown is about to load anyway.
        Variabili.Ripeti = False
        If P_Sepa = True Then
            CheckSepa.CheckState = CheckState.Checked
        End If
        ' Shows the text returned by the conti lookup for Id_banca.
        Combo1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Id_banca)
        C_val = 0
        ' rs points to the same object as the shared rrcd0, so closing it here closes rrcd0 as
        ' well. Command2 later calls Close_rrcd and opens rrcd0 again.
        Dim rs As ADODB.Recordset = rrcd0
        rs.Open("SELECT IdValuta from Banchesedi where idconto = " & Id_banca, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs.Fields("IdValuta").Value) Then
            C_val = rs.Fields("IdValuta").Value
        End If
        rs.Close()
        rs = Nothing

        Valuta.Text = CaricaValoriControlli.CaricaValore("Valute", "descrizione", "id", C_val)
        ' Trace: C_val 1001 checks CheckBox2. Any other value, including 0 from a NULL column,
        ' checks CheckBox1. Changing a CheckState also raises that box's CheckedChanged handler,
        ' which runs its own PagInEuro updates while this method is still running.
        If C_val <> 1001 Then
            CheckBox1.CheckState = CheckState.Checked
        Else
            CheckBox2.CheckState = CheckState.Checked
        End If

        'controllo che se è escluso int.pagament non deve esserci il pagamento in Euro se c'è lo tolgo
        If CheckBox1.CheckState <> CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Checked
            'se non è escluso int.pagamenti 
        ElseIf CheckBox1.CheckState = CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Checked
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Unchecked
        End If

    'Se checkBox2 è CheckState marcato PagInEuro = 1 

        If CheckBox2.CheckState = CheckState.Checked Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
        End If

        ' A row is flagged Sepa = 1 only when its IdValuta is 1001 and its IdStato is a country
        ' with Stati.Sepa = 1. Every other row gets 0. The same rule is applied to four tables.
        ' For FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva it covers all their rows,
        ' not just this batch. A row with NULL IdValuta gets 0 too.
        sql = "update FornitoriEmettiPagamenti   set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts " _
            & "(Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
        cn.Execute(sql)

        ' The WHERE here is the exact opposite of the one in the statement before, so after both
        ' run every row holds 0 or 1 whatever it held before. A NULL IdStato matches no Stati row,
        ' so NOT EXISTS is true and the row gets 0.
        sql = "update FornitoriEmettiPagamenti   set Sepa = 0"
        sql = sql & vbCrLf & "Where   " _
            & "NOT EXISTS " _
            & "(Select idStato From Stati where Sepa = 1 and IdStato=FornitoriEmettiPagamenti.IdStato)  "
        sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "

        cn.Execute(sql)


        ' In the working table these flags decide which ticked rows CalcolaTotale adds up and
        ' which rows Command2 copies, depending on P_Sepa.
        sql = "update FornitoriPreparaPagamenti" & NomePc & " set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamenti" & NomePc & ".IdStato)  "
        cn.Execute(sql)

        sql = "update FornitoriPreparaPagamenti" & NomePc & " set Sepa = 0"
        sql = sql & vbCrLf & "Where   " _
            & "NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamenti" & NomePc & ".IdStato)  "
        sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "
        cn.Execute(sql)

        sql = "update PagamentiDistintaDefinitiva   set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts " _
            & "(Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
        cn.Execute(sql)

        sql = "update PagamentiDistintaDefinitiva   set Sepa = 0"
        sql = sql & vbCrLf & "WHERE (NOT EXISTS " _
            & "(Select idStato From Stati where Sepa = 1 and IdStato=PagamentiDistintaDefinitiva.IdStato)  "
        sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001 ) "
        cn.Execute(sql)


        ' This table name has no NomePc suffix, so every workstation that opens the form rewrites
        ' the same shared table.
        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        cn.Execute(sql)

        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
        sql = sql & vbCrLf & "Where   " _
            & "NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        sql = sql & vbCrLf & "OR IdValuta IS NULL OR NOT IdValuta = 1001  "
        cn.Execute(sql)

        ' Grid first, then total, both reading the flags written above.
        Ridimensiona()
        CalcolaTotale()

        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Reloads the grid only when the shared Variabili.Ripeti flag is set, then clears it so that
    ''' later activations do not reload again.
    ''' </summary>
    Private Sub PagamentiEmissione1_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If Variabili.Ripeti = True Then
            Variabili.Ripeti = False
            Ridimensiona()
        End If

    End Sub
    ''' <summary>
    ''' With Resume Next, Back_Form still runs even if releasing the shared recordsets fails.
    ''' </summary>
    Private Sub PagamentiEmissione1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()

        Back_Form()
    End Sub
    ''' <summary>
    ''' Issues the batch. It checks the inputs, takes a new batch number, numbers and annotates each
    ''' ticked row in place, and copies the rows that match the P_Sepa filter into
    ''' FornitoriEmettiPagamenti. It then completes their derived columns, recomputes the locks,
    ''' prints, drops the working table and closes the form.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' The three current group keys start at 0 and mark which supplier, project and site the
        ' payment number in use belongs to.
        Dim FornitoreCorrente As Double
        Dim ProgettoCorrente As Double
        Dim SedeCorrente As Double
        Dim DataappoggioSql As Date
        Dim Copiata As Boolean

        ' Any missing bank, date or amount ends the click without a message. The amount must be
        ' numeric and not negative; OrElse makes sure the comparison with 0 is only reached after
        ' IsNumeric has passed.
        If IsNt(Id_banca) Then Exit Sub

        If IsNt(Data.Text) Then Exit Sub
        If IsNt(ImportoEmissione.Text) Then Exit Sub
        If Not IsNumeric(ImportoEmissione.Text) OrElse ImportoEmissione.Text < 0 Then Exit Sub

        If Not IsDate(Data.Text) Then Exit Sub

        ' Called before rrcd0 is opened again below, because Shown has already used that shared
        ' recordset.
        Close_rrcd()

        ' The handler is set only after validation, so failures from here on go to ErrGestione.
        On Error GoTo ErrGestione

        ' Taken once before any row is touched; every row copied in this run gets this same batch
        ' number.
        NumeroDistinta = F_NumeroDistintaPagamento()

        ' Keyset cursor with pessimistic locking, so each .Update below writes the new numbers and
        ' note straight back to the working table.
        rrcd0.Open("select * from FornitoriPreparaPagamenti" & NomePc & " where emetti =1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True

        ' When no row is ticked, the locks of rows that stay unticked are released and the method
        ' ends. The working table is kept and the form stays open.
        If rrcd0.EOF Then
            sql = "update fornitoripagamenti set bloccata = 0 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
            sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id and NOT Emetti = 1) "
            cn.Execute(sql)
            Exit Sub
        End If

        ' MoveLast comes before RecordCount so the count is complete. The bar step is Maximum
        ' divided by the count: with Maximum 100 and 8 rows, P is 12.5.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PP = 0
            P = 0
            P = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        With rrcd0
            Dim Descrizione As String = ""

            ' The query has no ORDER BY, so payment-number groups follow the order in which the
            ' provider returns the rows. Supplier rows that are not next to each other get
            ' separate numbers.
            Do While rrcd0.EOF = False
                'inserisco il numero di pagamento
                'PROBLEMA DEL NUMERO DI PAGAMENTO
                'BISOGNA VEDERE SE CAMBIANO anche il conto corrente e l'istituto
                If IsNt(FornitoreCorrente) Then NumeroPagamento = .Fields("NumeroPagamento").Value
                ' The first group starts here. The group uses the row's own NumeroPagamento, or a
                ' new F_NumeroPagamento value when IsNt finds that empty, and the note starts
                ' again from "Fatt. ".
                If IsNt(FornitoreCorrente) Then
                    If IsNt(NumeroPagamento) Then NumeroPagamento = F_NumeroPagamento()
                    FornitoreCorrente = .Fields("IdFornitore").Value
                    ProgettoCorrente = .Fields("idprogettoRendiconto").Value
                    SedeCorrente = .Fields("idSedeCompetenza").Value
                    Descrizione = "Fatt. "
                End If
                ' A change in supplier, project or site starts a new group in the same way. Or
                ' evaluates all three comparisons. Rows in the same group reuse the number, and
                ' their notes keep growing: the second invoice of a supplier gets a note that
                ' starts with the first invoice's text.
                If Not FornitoreCorrente = .Fields("IdFornitore").Value _
                        Or Not ProgettoCorrente = .Fields("idprogettoRendiconto").Value Or Not SedeCorrente = .Fields("idSedeCompetenza").Value Then
                    NumeroPagamento = .Fields("NumeroPagamento").Value
                    If IsNt(NumeroPagamento) Then NumeroPagamento = F_NumeroPagamento()
                    FornitoreCorrente = .Fields("IdFornitore").Value
                    ProgettoCorrente = .Fields("idprogettoRendiconto").Value
                    SedeCorrente = .Fields("idSedeCompetenza").Value
                    Descrizione = ""
                    Descrizione = "Fatt. "
                End If
                If Not IsNt(.Fields("NumeroFattura").Value) Then
                    Descrizione = Descrizione & "Nr. " & .Fields("NumeroFattura").Value
                End If
                ' DataappoggioSql keeps Date's default value, so the invoice date is added
                ' whenever DataFattura differs from that default.
                If Not (DataappoggioSql = .Fields("DataFattura").Value) Then
                    Descrizione = Descrizione & " del " & .Fields("DataFattura").Value
                End If
                Descrizione = Trim(Descrizione)

                ' A last fallback, so no row is written back without a payment number.
                If IsNt(NumeroPagamento) Then
                    NumeroPagamento = F_NumeroPagamento()
                End If
                .Fields("NumeroPagamento").Value = NumeroPagamento

                .Fields("NumeroDistinta").Value = NumeroDistinta

                ' The presentation date is written as the text typed in the box; the provider
                ' converts it to the field's type.
                .Fields("Datapresentazione").Value = Data.Text
                .Fields("Note").Value = Descrizione
                .Update()

                'avanzo barra
                If PP + P > ProgressBar1.Maximum Then
                    PP = 0
                End If
                PP += P
                ProgressBar1.Value = Convert.ToInt32(PP)

                rrcd0.MoveNext()
            Loop
            ' The recordset is closed before the bulk SQL below runs against the same table.
            .Close()
        End With

        ' The SIA code is placed as raw text into the SELECT list below, so every copied row gets
        ' the same value.
        CodiceSia = F_CodSia()
        ' Column lists of the INSERT and the SELECT must stay aligned position by position. Four
        ' positions take values from the code instead of columns: the batch number, Estero,
        ' Manuale (0) and CodiceSia. Adding a column to one list without adding it to the other
        ' shifts every value after it.
        sql = "INSERT INTO FornitoriEmettiPagamenti (  "
        sql += vbCrLf & " IdScadenziario   "
        sql += vbCrLf & "  , Iddebito   "
        sql += vbCrLf & "  , idTransazione   "
        sql += vbCrLf & "  , IdFornitore   "
        sql += vbCrLf & "  , idprogettoRendiconto   "
        sql += vbCrLf & "  , IdSedeCompetenza   "
        sql += vbCrLf & "  , NumeroFattura   "
        sql += vbCrLf & "  , DataFattura"
        sql += vbCrLf & "  , DataEmissione"
        sql += vbCrLf & "  , DataPresentazione"
        sql += vbCrLf & "  , DataScadenza"
        sql += vbCrLf & "  , ImportoPagamento"
        sql += vbCrLf & "  , ImportoRitenuta"
        sql += vbCrLf & "  , ImportoPagamentoVal"
        sql += vbCrLf & "  , ImportoRitenutaVal"
        sql += vbCrLf & "  , IDValuta   "
        sql += vbCrLf & "  , IDValutaOr   "
        sql += vbCrLf & "  , PagInEuro   "
        sql += vbCrLf & "  , TassoC   "
        sql += vbCrLf & "  , IDBanca   "
        sql += vbCrLf & "  , Pagato"
        sql += vbCrLf & "  , Presentata"
        sql += vbCrLf & "  , NumeroPagamento   "
        sql += vbCrLf & "  , NumeroDistinta   "
        sql += vbCrLf & "  , Abi   "
        sql += vbCrLf & "  , Cab   "
        sql += vbCrLf & "  , CCorrente   "
        sql += vbCrLf & "  , Cin   "
        sql += vbCrLf & "  , Iban   "
        sql += vbCrLf & "  , SWIFT   "
        sql += vbCrLf & "  , Banca   "
        sql += vbCrLf & "  , Intestatario"
        sql += vbCrLf & "  , Emetti "
        sql += vbCrLf & "  , Note "
        sql += vbCrLf & "  , Estero "
        sql += vbCrLf & "  , Manuale "

        sql += vbCrLf & "  , NomeSocietà "
        sql += vbCrLf & "  , Indirizzo "
        sql += vbCrLf & "  , Città "
        sql += vbCrLf & "  , StatoOProvincia "
        sql += vbCrLf & "  , CAP "
        sql += vbCrLf & "  , IdStato "
        sql += vbCrLf & "  , Codicefiscale "
        sql += vbCrLf & "  , PartitaIva "

        sql += vbCrLf & "  , MioIBAN "
        sql += vbCrLf & "  , MioAbi "
        sql += vbCrLf & "  , MioCab "
        sql += vbCrLf & "  , MioCin "
        sql += vbCrLf & "  , MioCCorrente "
        sql += vbCrLf & "  , MIOSwift "
        sql += vbCrLf & "  , CodiceSia "
        sql += vbCrLf & "  , ContoAnticipi "
        sql += vbCrLf & "  , IdContoF   "
        sql += vbCrLf & "  , IdContoRF   "
        sql += vbCrLf & "  , Sepa   "
        sql += vbCrLf & ")"
        sql += vbCrLf & " SELECT     "
        sql += vbCrLf & " IdScadenziario   "
        sql += vbCrLf & "  , Iddebito   "
        sql += vbCrLf & "  , idTransazione   "
        sql += vbCrLf & "  , IdFornitore   "
        sql += vbCrLf & "  , idprogettoRendiconto   "
        sql += vbCrLf & "  , IdSedeCompetenza   "
        sql += vbCrLf & "  , NumeroFattura   "
        sql += vbCrLf & "  , DataFattura"
        sql += vbCrLf & "  , DataEmissione"
        sql += vbCrLf & "  , DataPresentazione"
        sql += vbCrLf & "  , DataScadenza"
        sql += vbCrLf & "  , ImportoPagamento"
        sql += vbCrLf & "  , ImportoRitenuta"
        sql += vbCrLf & "  , ImportoPagamentoVal"
        sql += vbCrLf & "  , ImportoRitenutaVal"
        sql += vbCrLf & "  , IDValuta   "
        sql += vbCrLf & "  , IDValutaOR   "
        sql += vbCrLf & "  , PagInEuro   "
        sql += vbCrLf & "  , TassoC   "
        sql += vbCrLf & "  , IDBanca   "
        sql += vbCrLf & "  , Pagato"
        sql += vbCrLf & "  , Presentata"
        sql += vbCrLf & "  , NumeroPagamento   "
        ' The batch number is inserted as a literal instead of read from the column, so the copies
        ' match the number used in every WHERE below.
        sql += vbCrLf & "  ,    " & NumeroDistinta
        sql += vbCrLf & "  , Abi   "
        sql += vbCrLf & "  , Cab   "
        sql += vbCrLf & "  , CCorrente   "
        sql += vbCrLf & "  , Cin   "
        sql += vbCrLf & "  , Iban   "
        sql += vbCrLf & "  , SWIFT   "
        sql += vbCrLf & "  , Banca   "
        sql += vbCrLf & "  , Intestatario"
        sql += vbCrLf & "  , Emetti "
        sql += vbCrLf & "  , Note "
        ' P_Estero becomes 1 or 0 in the Estero column of every copied row.
        Dim Estero As Integer
        If P_Estero = False Then
            Estero = 0
        Else
            Estero = 1
        End If

        sql += vbCrLf & "  , " & Estero
        sql += vbCrLf & "  , 0 "

        sql += vbCrLf & "  , NomeSocietà "
        sql += vbCrLf & "  , Indirizzo "
        sql += vbCrLf & "  , Città "
        sql += vbCrLf & "  , StatoOProvincia "
        sql += vbCrLf & "  , CAP "
        sql += vbCrLf & "  , IdStato "
        sql += vbCrLf & "  , Codicefiscale "
        sql += vbCrLf & "  , PartitaIva "

        sql += vbCrLf & "  , MioIBAN "
        sql += vbCrLf & "  , MioAbi "
        sql += vbCrLf & "  , MioCab "
        sql += vbCrLf & "  , MioCin "
        sql += vbCrLf & "  , MioCCorrente "
        sql += vbCrLf & "  , MIOSwift "
        sql += vbCrLf & "  , " & CodiceSia
        sql += vbCrLf & "  ,  ContoAnticipi "
        sql += vbCrLf & "  , IdContoF   "
        sql += vbCrLf & "  , IdContoRF   "
        sql += vbCrLf & "  , Sepa   "
        sql += vbCrLf & "  from FornitoriPreparaPagamenti" & NomePc
        sql += vbCrLf & " where  emetti =1     "

        ' Same Sepa filter as CalcolaTotale, so the rows copied are the ones counted in the total
        ' shown. Ticked rows with the other Sepa value stay only in the working table.
        If P_Sepa = True Then
            sql += vbCrLf & " AND  Sepa =1     "
        Else
            sql += vbCrLf & " AND NOT Sepa =1     "
        End If
        cn.Execute(sql)
        ' From here on the batch rows exist, and ErrGestione keeps going instead of stopping.
        Copiata = True

        ' Locks every scadenziario row that has an issued row in FornitoriEmettiPagamenti, from
        ' any batch, and then unlocks the ones whose working row is not ticked.
        sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id and Emetti = 1) "
        cn.Execute(sql)

        sql = "update fornitoripagamenti set bloccata = 0 where Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
        sql = sql & vbCrLf & " where  IdScadenziario = fornitoripagamenti.Id and NOT Emetti = 1) "
        cn.Execute(sql)

        'qui debbo riportare le informazioni necessarioe alla stampa del bonifico
        sql = "update fornitoripagamenti set NumeroDistinta = " & NumeroDistinta
        sql = sql & vbCrLf & "where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti where  IdScadenziario = fornitoripagamenti.Id and NumeroDistinta = " & NumeroDistinta & ") "
        ' Only the rows copied into this batch get the batch number in fornitoripagamenti.
        cn.Execute(sql)

        ' Every row of this batch takes the bank's currency from Banchesedi; a bank missing from
        ' that table gives NULL.
        sql = "UPDATE   FornitoriEmettiPagamenti set  IdValuta = (Select IdValuta From Banchesedi where IdConto = FornitoriEmettiPagamenti.idBanca)"
        sql = sql & vbCrLf & " Where   numerodistinta = " & NumeroDistinta
        cn.Execute(sql)

        ' Exchange rate as ImportoPagamentoVal / ImportoPagamento rounded to 4 places: 1100 over
        ' 1000 gives 1.1. Copiata is already True, so if this statement fails the error is
        ' reported and the next step still runs.
        sql = "UPDATE   FornitoriEmettiPagamenti set  TassoC = Round(ImportoPagamentoVal/ImportoPagamento,4)"
        sql = sql & vbCrLf & " Where   numerodistinta = " & NumeroDistinta
        cn.Execute(sql)

        ' Account of the supplier's contact type. The subquery is used as a single value, so it
        ' must return at most one row for each supplier.
        sql = "UPDATE   FornitoriEmettiPagamenti set  IdContoF = (Select T.IdConto "
        sql = sql & vbCrLf & " From TipoAnagrafica T Inner Join Contatti C ON T.IdTipoAnagrafica = C.IdTipoanagrafica"
        sql = sql & vbCrLf & " where IdContatto = FornitoriEmettiPagamenti.idFornitore)"
        sql = sql & vbCrLf & " Where   numerodistinta = " & NumeroDistinta
        cn.Execute(sql)

        ' Runs after IdContoF has been filled, so IdContoD gets the new value.
        sql = "UPDATE   FornitoriEmettiPagamenti set  IdContoD = IdContoF "
        sql = sql & vbCrLf & " Where   numerodistinta = " & NumeroDistinta
        cn.Execute(sql)

        ' Fills IdContoRF only where it is still 0 and the supplier's contact type has a non-NULL
        ' idIrpef. Non-zero values already there, and suppliers with no match, are left unchanged.
        sql = " UPDATE FornitoriEmettiPagamenti Set IdContoRF = "
        sql = sql & vbCrLf & " (Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore )"
        sql = sql & vbCrLf & " WHERE IdContoRF  =0"
        sql = sql & vbCrLf & " AND   numerodistinta = " & NumeroDistinta
        sql = sql & vbCrLf & " AND NOT(Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore ) IS NULL"

        cn.Execute(sql)

        ' Stores the bank's currency next to the payment and sets TasscCBanca to 1 for every row
        ' of the batch.
        sql = " UPDATE FornitoriEmettiPagamenti  SET IdValutaB =(SELECT IdValuta from Banchesedi where idConto =FornitoriEmettiPagamenti.IdBanca)"
        sql = sql & vbCrLf & ", TasscCBanca= 1"
        sql = sql & vbCrLf & " WHERE   numerodistinta = " & NumeroDistinta
        cn.Execute(sql)

        ProgressBar1.Visible = False

        ' Printed only after all the derived columns above are filled, so the printout shows them.
        StampaDistinta(NumeroDistinta)

        ' Final lock state: first every scadenziario row present in the working table is unlocked,
        ' then every row with an issued entry is locked again. In the other order the issued rows
        ' would end up unlocked.
        sql = "update fornitoripagamenti set bloccata = 0 where  Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
        sql = sql & vbCrLf & " where   IdScadenziario =fornitoripagamenti.id) "
        cn.Execute(sql)

        sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " where   IdScadenziario = fornitoripagamenti.id  and Emetti =1) "
        cn.Execute(sql)

        ' Removes this workstation's working table. Everything else in the form expects it to
        ' exist, which is why the form closes right after.
        sql = " DROP TABLE FornitoriPreparaPagamenti" & NomePc
        cn.Execute(sql)

        ' Sets the shared Ripeti flag that the Activated handlers check.
        Ripeti = True

        ProgressBar1.Visible = False
        Me.Close()
        Exit Sub
' A step that fails before the rows are copied into FornitoriEmettiPagamenti stops the batch: the
' later updates, the print and the DROP TABLE do not run, and the working table stays in place.
' Once they are copied the batch exists, so a failed step is skipped and the rest still runs (a
' second issue of the same working table would copy them again). The handler shows the message
' and saves the failing SQL first.
ErrGestione:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        If Copiata Then Resume Next
        ProgressBar1.Visible = False
        Exit Sub

    End Sub
    ''' <summary>
    ''' Leaves without issuing. It recomputes the locks in the same order as at the end of Command2
    ''' and drops the working table. With Resume Next, each statement that fails is skipped, so the
    ''' form always closes.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        On Error Resume Next

        sql = "update fornitoripagamenti set bloccata = 0 where  Exists (SELECT IdScadenziario from FornitoriPreparaPagamenti" & NomePc
        sql = sql & vbCrLf & " where   IdScadenziario =fornitoripagamenti.id) "
        cn.Execute(sql)

        sql = "update fornitoripagamenti set bloccata = 1 where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " where   IdScadenziario = fornitoripagamenti.id  and Emetti =1) "
        cn.Execute(sql)

        sql = " DROP TABLE FornitoriPreparaPagamenti" & NomePc
        cn.Execute(sql)

        Ripeti = True

        ProgressBar1.Visible = False
        Me.Close()
        Exit Sub
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Adds ImportoPagamento + ImportoRitenuta over the ticked rows, using the same Sepa filter as
    ''' the copy in Command2. In SQL a NULL ImportoRitenuta makes that row's sum NULL, which SUM
    ''' ignores: rows (1000, 200) and (500, NULL) give 1200.
    ''' </summary>
    Private Sub CalcolaTotale()
        Dim rs As ADODB.Recordset = New ADODB.Recordset

        sql = "SELECT     "
        sql = sql & vbCrLf & " Sum(FornitoriPreparaPagamenti" & NomePc & ".ImportoPagamento + FornitoriPreparaPagamenti" & NomePc & ".ImportoRitenuta) as ImportoDistinta"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc

        sql = sql & vbCrLf & " Where  FornitoriPreparaPagamenti" & NomePc & ".Emetti = 1"
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND  FornitoriPreparaPagamenti" & NomePc & ".Sepa = 1"
        Else
            sql = sql & vbCrLf & " AND NOT FornitoriPreparaPagamenti" & NomePc & ".Sepa = 1"
        End If
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim ImportoDistinta As Decimal = 0
        ' The aggregate returns one row. When no row qualifies, SUM is NULL; Resume Next skips
        ' adding that value, so the total stays 0 and the label shows 0.00.
        Do While rs.EOF = False
            With rs
                On Error Resume Next
                ImportoDistinta += .Fields("ImportoDistinta").Value
                .MoveNext()
            End With
        Loop
        rs.Close()
        TotaleDistinta.Text = FormatNumber(ImportoDistinta, 2)

    End Sub

    ''' <summary>
    ''' Reloads the grid from the working table. The inner join to contatti leaves out rows whose
    ''' supplier has no contact. The two left joins to Valute keep rows with no currency, showing a
    ''' blank description. Columns are then set up by position, so a change to the SELECT list
    ''' shifts every index below.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        sql = "SELECT     "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".Description, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".NumeroFattura, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".DataFattura, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".DataScadenza, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".ImportoPagamento , "
        sql = sql & vbCrLf & " V1.Descrizione, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".ImportoPagamentoVal , "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".Emetti,"
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".Sepa,"
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".idautonumber"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & " ON contatti.IdContatto = FornitoriPreparaPagamenti" & NomePc & ".IdFornitore"
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & " Valute V ON V.Id = FornitoriPreparaPagamenti" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & " Valute V1 ON V1.Id = FornitoriPreparaPagamenti" & NomePc & ".IdValutaOR"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".NumeroFattura, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".DataFattura, "
        sql = sql & vbCrLf & " FornitoriPreparaPagamenti" & NomePc & ".DataScadenza"

        ' cs is opened here and closed by Cs_close once the rows are loaded into Elenco.
        Apri_Cs()

        ' A new DataTable is created on every reload, so the grid always shows a fresh copy of the
        ' table.
        Elenco = New DataTable()

        Command01 = cs.CreateCommand

        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()

        ' Load reads every row before the connection is closed below, so the grid keeps no open
        ' reader.
        Elenco.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' Bound through a BindingSource so the auto-filter header cells below have a source they
        ' can filter.
        Dim bS As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bS

        If DataGrid1.DataSource Is Nothing = False Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each reload creates new columns, so the filter header cell is attached again
                ' every time.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' The grid is read-only. Emetti is changed only by the SQL in CellMouseClick and KeyUp,
        ' never by editing a cell.
        DataGrid1.ReadOnly = True
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True

        Next

        DataGrid1.Columns(0).Visible = True
        DataGrid1.Columns(0).Width = 240
        DataGrid1.Columns(1).Width = 280
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(5).Width = 40

        ' Columns 6 and 8 hold ImportoPagamento and ImportoPagamentoVal. The format shows 1234.5
        ' as 1,234.50, with separators from the current culture.
        For i = 6 To 6
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 110
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 8 To 8
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 110
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

        DataGrid1.Columns(0).HeaderText = "Nome "
        DataGrid1.Columns(2).HeaderText = "N.Fatt."
        DataGrid1.Columns(3).HeaderText = "Data F."
        DataGrid1.Columns(4).HeaderText = "Scadenza"
        DataGrid1.Columns(5).HeaderText = "Val.P"
        DataGrid1.Columns(6).HeaderText = "Importo"
        DataGrid1.Columns(7).HeaderText = "Val."
        DataGrid1.Columns(7).Width = 40
        DataGrid1.Columns(8).HeaderText = "Importo Val."
        DataGrid1.Columns(9).HeaderText = "Emetti"
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 50
        ' idautonumber is hidden, but CellMouseClick still reads it by name to find the row to
        ' update.
        DataGrid1.Columns(11).Visible = False
        On Error Resume Next

        ' Removes the default selection of the first row, then scrolls to PosStart1 and selects
        ' PosDgv1. If fewer rows come back than before, the failed assignments are skipped by
        ' Resume Next.
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Reacts only to the Emetti column. It writes the value returned by ControllaCheckCell into
    ''' the clicked working row, found through the hidden idautonumber of CurrentRow. It then
    ''' refreshes the total and the grid.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim ColName As String = DataGrid1.Columns(e.ColumnIndex).Name

        Select Case LCase(ColName)
            Case "emetti"
            Case Else
                Exit Sub
        End Select
        'controllo se è un check
        Dim posizioni As Integer = CaricaValoriControlli.ControllaCheckCell(DataGrid1, e.ColumnIndex)

        ' A negative result is stored as 1; -1 ticks the row.
        If posizioni < 0 Then
            posizioni = 1
        End If
        ' Position is saved before the reload so that Ridimensiona can restore it.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        sql = "update FornitoriPreparaPagamenti" & NomePc & " set Emetti= " & posizioni
        sql = sql & vbCrLf & " where  idautonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idautonumber").Value
        cn.Execute(sql)
        On Error Resume Next
        CalcolaTotale()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' The second block runs after the first and sets every row to 1 when C_val is 1001 and to 0
    ''' otherwise, so that rule decides what stays in the table.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.CheckState = CheckState.Checked Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
        End If

        If CheckBox1.CheckState <> CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
            'se non è escluso int.pagamenti 
        ElseIf CheckBox1.CheckState = CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
        End If

    End Sub

    ''' <summary>
    ''' Same rule as in Shown. Setting CheckBox2 raises CheckBox2_CheckedChanged while this handler
    ''' is running, and the last write leaves PagInEuro at 1 exactly when C_val is 1001.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged


        'controllo che se è escluso int.pagament non deve esserci il pagamento in Euro se c'è lo tolgo
        If CheckBox1.CheckState <> CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Checked
            'se non è escluso int.pagamenti 
        ElseIf CheckBox1.CheckState = CheckState.Checked And C_val = 1001 Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Checked
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
            CheckBox2.CheckState = CheckState.Unchecked
        End If

        If CheckBox2.CheckState = CheckState.Checked Then
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro = 1"
            cn.Execute(sql)
        Else
            sql = "update FornitoriPreparaPagamenti" & NomePc & " set PagInEuro =0"
            cn.Execute(sql)
        End If

    End Sub

    ''' <summary>
    ''' Saves the grid position first. F12 resets every row to height 19. Z ticks and X clears
    ''' Emetti on the whole working table, not just the rows visible under a filter; the grid and
    ''' the total are then reloaded.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If e.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If e.KeyCode = Keys.Z Then
                sql = "update FornitoriPreparaPagamenti" & NomePc & " set emetti = 1 "
                EseguiSqlComm(sql)
                On Error Resume Next
                Ridimensiona()
                CalcolaTotale()

            End If

            If e.KeyCode = Keys.X Then
                sql = "update FornitoriPreparaPagamenti" & NomePc & " set emetti = 0 "
                EseguiSqlComm(sql)
                Ridimensiona()
                On Error Resume Next
                CalcolaTotale()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid raising its own error for a cell value it
    ''' cannot show or convert.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim stringerrore As String = e.ToString
        e.ThrowException = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the grid position, copies the row index into the shared C_rig, and keeps the cell's
    ''' value in SalvaValore.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1

        Dim ColName As String = DataGrid1.Columns(e.ColumnIndex).Name
        On Error Resume Next

        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(ColName).Value

    End Sub

    ''' <summary>
    ''' Saves the grid position again when editing ends and clears the value kept at the start of
    ''' the edit.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idTransazione").Value) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        SalvaValore = ""

    End Sub


    ''' <summary>
    ''' Sets captions from Id_LinguaClient. Any code other than EN, ES, PO or FR gets the default
    ''' captions in the Case Else branch.
    ''' </summary>
    Private Sub TraduciFormPagamentiEmissione1()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                CheckBox1.Text = "Int.Payment"
                CheckBox2.Text = "Payment In €"
                CheckSepa.Text = "SEPA"
                Label1.Text = "Currency"
                Label21.Text = "Compute Payments"
                lblLabels0.Text = "Submission Date"
                lblLabels1.Text = "Account"
                lblLabels2.Text = "Total List"
                lblLabels3.Text = "Disposal amount"
            Case "ES"
                CheckBox1.Text = "Pago al estero"
                CheckBox2.Text = "Pago em Euro"
                CheckSepa.Text = "SEPA"
                Label1.Text = "Moneda"
                Label21.Text = "Calcular Pagos"

                lblLabels0.Text = "Fecha Presentación"
                lblLabels1.Text = "Cuenta"
                lblLabels2.Text = "Total Factura"
                lblLabels3.Text = "Monto Presentación"
            Case "PO"
                CheckBox1.Text = "Pago Internacional"
                CheckBox2.Text = "Pago En €"
                CheckSepa.Text = "SEPA"
                Label1.Text = "Moeda"
                Label21.Text = "Prepare Pagamentos"

                lblLabels0.Text = "Dados Apresentação"
                lblLabels1.Text = "Conta"
                lblLabels2.Text = "Bill total"
                lblLabels3.Text = "Montante Apresentação"

            Case "FR"
                CheckBox1.Text = "Paiement international"
                CheckBox2.Text = "Paiement En €"
                CheckSepa.Text = "SEPA"

                Label1.Text = "Devise"
                Label21.Text = "Préparer paiements"

                lblLabels0.Text = "Présentation de données"
                lblLabels1.Text = "Compte"
                lblLabels2.Text = "Bill total"
                lblLabels3.Text = "Montant Présentation"

            Case Else
                CheckBox1.Text = "Pag. Estero"
                CheckBox2.Text = "Pag. in Euro"
                CheckSepa.Text = "Pag. SEPA"
                Label1.Text = "Valuta"
                Label21.Text = "Prepara Pagamenti"

                lblLabels0.Text = "Data Presentazione"
                lblLabels1.Text = "Conto"
                lblLabels2.Text = "Totale Distinta"
                lblLabels3.Text = "Importo Presentazione"
        End Select

    End Sub
End Class
