' Re-expresses the ledger in a new currency from a chosen start date. The form collects the old
' currency, the new currency, the start date, an exchange rate and a contra account, and
' Command1_Click rewrites stored rows and then posts conversion entries. First it fills NULL
' amount columns with 0 and moves rows dated after the start date from the old currency id to the
' new one, in partitadoppia and five related tables. Then it groups partitadoppia balances up to
' the start date and calls Aggiorna_Lgg once per group through the shared recordset rrcd1. The
' combo and text-box handlers only set the form fields C_ValutaVecchia, C_Valuta and
' C_ContoAppoggio, which Command1_Click reads, and keep the displayed text in step with them.
Option Strict Off
Option Explicit On
Friend Class CambiaIsoValuta
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Id of the currency being replaced. It is set only by DcValute0_SelectionChangeCommitted, or
	''' to 0 by CaricaDcValute, and every update and the balance query in Command1_Click filter on
	''' it.
	''' </summary>
	Dim C_ValutaVecchia As Double
	''' <summary>
	''' Id of the target currency. It is set by DcValute1_SelectionChangeCommitted, written into the
	''' converted rows, and used by the reopening lines in Aggiorna_Lgg.
	''' </summary>
	Dim C_Valuta As Double
	Dim P_Arr As Double
	''' <summary>
	''' Scratch copy of Tasso.Text, passed to ControllaVirgola before it is reformatted with six
	''' decimals.
	''' </summary>
	Dim ImportoConVirgola As String
    ''' <summary>
    ''' Filled by Formatta_data in DataInizio_Leave; it decides whether the reformatted date is
    ''' written back or the field keeps focus.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' Running progress value, reset to 0 before the loop in Command1_Click and wrapped back to 0
    ''' when another step would pass the bar's Maximum.
    ''' </summary>
    Dim PP As Double
	''' <summary>
	''' Progress step per grouped record: ProgressBar1.Maximum divided by the record count.
	''' </summary>
	Dim P As Double
	
	''' <summary>
	''' Inizio and Fine are form fields; Command1 clears them before each run's postings on the
	''' same form.
	''' </summary>
	Dim Inizio As Integer
	Dim Fine As Integer
	''' <summary>
	''' Contra account for every conversion line. Load and Check2 pick a default only while IsNt
	''' reports it unset, so a chosen account survives toggling Check2.
	''' </summary>
	Dim C_ContoAppoggio As Double
    ''' <summary>
    ''' Runs the conversion. The IsNt checks return silently, except for the contra account, which
    ''' moves focus to DCBItem first. A start date not later than LaDataDef() is refused. Nothing is
    ''' written until the user answers Yes to S_Salvo.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Until ErrorHandler is armed below, failing statements such as the CDate conversions are
        ' skipped, not reported.
        On Error Resume Next
        P_Arr = -1
        If IsNt(DataInizio.Text) Then
            Exit Sub

        End If
        If IsNt(C_Valuta) Then
            Exit Sub
        End If
        If IsNt(C_ValutaVecchia) Then
            Exit Sub
        End If
        If IsNt(Tasso.Text) Then
            Exit Sub
        End If
        If IsNt(C_ContoAppoggio) Then
            DCBItem.Focus()
            Exit Sub
        End If
        ' The date is compared as a Date, so an unparsable DataInizio.Text raises here and, under
        ' Resume Next, execution carries on with the following statement.
        If CDate(Me.DataInizio.Text) <= LaDataDef() Then

            MsgBox(S_WrongDate)
            Me.DataInizio.Focus()
        Else
            If MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then


                ' The six NULL-to-0 updates touch only old-currency rows dated after the start
                ' date. They run before IdValuta is changed, because they select on the old id.
                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set ImportoDepositi= 0"
                sql = sql & vbNewLine & " WHERE     "
                ' MaggioreStringaData supplies the bound for every update. Each update uses a
                ' strict ">", while the balance query below uses the same bound as the upper end
                ' of BETWEEN, so no row is both moved and summed.
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND ImportoDepositi IS NULL"

                ' From here, any failing statement shows its description, calls Close_rrcd and
                ' ends the run. Later updates and the postings do not run after an
                ' error.
                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set ImportoPrelievi= 0"
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND ImportoPrelievi IS NULL"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)

                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set EuroDepositi= 0"
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND EuroDepositi IS NULL"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)

                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set Europrelievi= 0"
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND Europrelievi IS NULL"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set DareRendiconto= 0"
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND DareRendiconto IS NULL"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)

                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set AvereRendiconto= 0"
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                sql = sql & vbNewLine & " AND AvereRendiconto IS NULL"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)

                ' This must be the last partitadoppia update. Once IdValuta holds C_Valuta, the
                ' WHERE clauses above would no longer match these rows.
                sql = " update"
                sql = sql & vbNewLine & " partitadoppia"
                sql = sql & vbNewLine & " set IdValuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                ' The same date bound and currency swap are applied to the header and payment
                ' tables. Each table uses its own date column: DataBusta, Datapagamento or
                ' DataTransazione.
                sql = " update"
                sql = sql & vbNewLine & " bustetesta"
                sql = sql & vbNewLine & " set IdValuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataBusta > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " bustetestapagamento"
                sql = sql & vbNewLine & " set IdValuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " Datapagamento > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " acquisti"
                sql = sql & vbNewLine & " set IdValuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " DataTransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " acquistipagamenti"
                sql = sql & vbNewLine & " set IdValuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " Datapagamento > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                ' Transfershq keeps the currency in two columns, ValutaCaricata and Valuta. Each
                ' is moved by its own update, filtered on its own column and keyed on IdDate.
                sql = " update"
                sql = sql & vbNewLine & " Transfershq"
                sql = sql & vbNewLine & " set ValutaCaricata=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " IdDate > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (ValutaCaricata = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
                sql = " update"
                sql = sql & vbNewLine & " Transfershq"
                sql = sql & vbNewLine & " set Valuta=  " & C_Valuta
                sql = sql & vbNewLine & " WHERE     "
                sql = sql & vbNewLine & " IdDate > " & MaggioreStringaData(CDate(DataInizio.Text))
                sql = sql & vbNewLine & " and  "
                sql = sql & vbNewLine & " (Valuta = " & C_ValutaVecchia & ")"

                On Error GoTo ErrorHandler
                EseguiSqlComm(sql)
            Else
                ' Answering No leaves every table untouched and posts nothing.
                Exit Sub
            End If
            ' The two counters are reset so that the closing message reports only the transaction
            ' numbers taken in this run.
            Inizio = 0
            Fine = 0
            ' This balance query and the postings run only when the answer to
            ' S_Salvo is Yes.
            sql = " select"
            ' There is one group per account, contact, currency, project, group, site, Loco and
            ' badge combination. Reendiconto sums DareRendiconto minus AvereRendiconto, and
            ' Aggiorna_Lgg reads each alias by name, so renaming an alias breaks the lookups
            ' there.
            sql = sql & vbNewLine & " IDConto, " & vbNewLine & " IDContatto, " & vbNewLine & " IdValuta, " & vbNewLine & " SUM(ImportoDepositi) AS importodepositi, " & vbNewLine & " SUM(ImportoPrelievi) AS ImportoPrelievi, " & vbNewLine & " SUM(Europrelievi) AS EuroPrelievi, " & vbNewLine & " SUM(EuroDepositi) AS Eurodepositi, " & vbNewLine & " SUM(DareRendiconto -AvereRendiconto) AS Reendiconto, " & vbNewLine & " IsoValuta, " & vbNewLine & " IdProgetto, " & vbNewLine & " idProgettoRendiconto," & vbNewLine & " idgruppo, " & vbNewLine & " IdSedeCompetenza, " & vbNewLine & " idSedeAmm, " & vbNewLine & " Loco, " & vbNewLine & " badge"

            sql = sql & vbNewLine & " From partitadoppia"
            sql = sql & vbNewLine & " WHERE     "
            ' The period runs from Id_DataEsercizio up to the start date. The conversion lines are
            ' later written with the start date itself, so they fall on the upper bound.
            sql = sql & vbNewLine & " DataTransazione between  " & StringaData(Id_DataEsercizio) & " and " & MaggioreStringaData(CDate(DataInizio.Text))

            ' Only accounts whose conti row has idmastro between 2 and 3 are carried over.
            sql = sql & vbNewLine & " and  exists (select idconto from conti C where " & _
            "c.idconto = partitadoppia.idconto" & vbNewLine & " and c.idmastro between 2 and 3)"

            sql = sql & vbNewLine & " GROUP BY " & vbNewLine & " IDConto, " & vbNewLine & " IDContatto, " & vbNewLine & " IdValuta, " & vbNewLine & " IdProgetto, " & vbNewLine & " idProgettoRendiconto," & _
            vbNewLine & " idgruppo, " & vbNewLine & " IdSedeCompetenza, " & _
           vbNewLine & " idSedeAmm, " & vbNewLine & " IsoValuta, " & vbNewLine & " Loco, " & vbNewLine & " badge"

            ' The HAVING clause can test IdValuta because IdValuta is one of the GROUP BY columns.
            ' Only old-currency groups reach Aggiorna_Lgg.
            sql = sql & vbNewLine & " Having "
            sql = sql & vbNewLine & " (IdValuta = " & C_ValutaVecchia & ")"

            ' rrcd1 is a form-level recordset shared with Aggiorna_Lgg, which reads the current
            ' row's fields. It is closed here after the loop, or by Close_rrcd on error.
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = False Then
                Me.ProgressBar1.Visible = True
                PP = 0

                ' The cursor moves to the end and back before RecordCount is read, then returns to
                ' the first row for the loop. For example, with a Maximum of 100 and 8 groups, P
                ' is 12.5.
                rrcd1.MoveLast()
                P = CDbl(ProgressBar1.[Maximum]) / CDbl(rrcd1.RecordCount)
                rrcd1.MoveFirst()

            End If
            Do Until rrcd1.EOF
                Call Aggiorna_Lgg()
                ' Continuing the example, PP goes 12.5, 25, … 100. CInt rounds the fractional
                ' values shown on the bar. If a step would exceed Maximum, PP restarts from 0.
                If PP + P > ProgressBar1.[Maximum] Then PP = 0
                PP = PP + P
                ProgressBar1.Value = CInt(PP)
                rrcd1.MoveNext()

            Loop
            rrcd1.Close()
            ' Inizio and Fine are the first and last transaction numbers taken by Aggiorna_Lgg.
            ' Both stay 0 if no group was posted.
            MsgBox(S_InfoRegTra & CStr(Inizio) & S_InfoAnd & CStr(Fine))
            Call Close_rrcd()
        End If
        Exit Sub

' The error handler is reached only from the statements after the Yes answer. Rows already updated
' or posted before the failing statement stay written.
ErrorHandler:
        MsgBox(Err.Description)
        Call Close_rrcd()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Posts the conversion for the current rrcd1 group. It uses two transaction numbers: one for a
    ''' closing pair in the old currency and one for a reopening pair in C_Valuta. Each pair is the
    ''' account line plus a mirror line on C_ContoAppoggio. Errors raised before the On Error Resume
    ''' Next below go to whatever setting Command1_Click has active at the call. With ErrorHandler
    ''' active, the run ends there, so this group's remaining records are not
    ''' written.
    ''' </summary>
    Private Sub Aggiorna_Lgg()
        ' rrcd0 is local to this method and is opened and closed once per group, so the four lines
        ' of a group are appended through a single recordset.
        Dim rrcd0 As ADODB.Recordset = New ADODB.Recordset
        Dim importo1 As Double = 0
        Dim ProgressivoPnSerie As Double

        ' importo1 is minus the group balance in the old currency, with NULL sums counted as 0.
        ' For example, deposits of 1500 and withdrawals of 400 give 1100, so importo1 is -1100.
        If IsDBNull(rrcd1.Fields("importodepositi").Value) = False Then
            importo1 = rrcd1.Fields("importodepositi").Value
        End If
        If IsDBNull(rrcd1.Fields("importoprelievi").Value) = False Then
            importo1 = importo1 - rrcd1.Fields("importoprelievi").Value

        End If
        importo1 = importo1 * -1
        Dim importoE As Double = 0

        ' importoE is built the same way from the euro columns. Unlike importo1, it is not divided
        ' by Tasso below.
        If IsDBNull(rrcd1.Fields("eurodepositi").Value) = False Then
            importoE = rrcd1.Fields("eurodepositi").Value
        End If
        If IsDBNull(rrcd1.Fields("europrelievi").Value) = False Then
            importoE = importoE - rrcd1.Fields("europrelievi").Value

        End If
        importoE = importoE * -1

        Dim importoR As Double = 0

        ' importoR is minus the grouped Dare-minus-Avere total. Like importoE, it is carried into
        ' the reopening pair unchanged.
        If IsDBNull(rrcd1.Fields("Reendiconto").Value) = False Then
            importoR = rrcd1.Fields("Reendiconto").Value
        End If
        importoR = importoR * -1
        ' The return comes before a transaction number is taken, so a group that IsNt rejects
        ' writes nothing and leaves Inizio and Fine as they were.
        If IsNt(importo1) Then
            Exit Sub
        End If
        ' ProgressivoPnSerie, after this call, numbers both lines of the closing pair. Inizio
        ' keeps the first number of the run and Fine the latest.
        AggiornaProgressivoPrimaNotaserie(ProgressivoPnSerie)
        If IsNt(Inizio) Then
            Inizio = ProgressivoPnSerie
        End If
        Fine = ProgressivoPnSerie

        ' The recordset is opened on Partitadoppia and serves the AddNew/Update calls below.
        rrcd0.Open("select * from Partitadoppia where idtransazione =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The first line closes the balance on the original account, with the group's keys and the
        ' old currency.
        rrcd0.AddNew()

        rrcd0.Fields("idContatto").Value = rrcd1.Fields("idContatto").Value
        rrcd0.Fields("idconto").Value = rrcd1.Fields("idconto").Value
        rrcd0.Fields("IdGruppo").Value = Conto_Collegato(rrcd0.Fields("idconto").Value)
        rrcd0.Fields("idprogetto").Value = rrcd1.Fields("idprogetto").Value
        rrcd0.Fields("idprogettorendiconto").Value = rrcd1.Fields("idprogettorendiconto").Value

        ' Badge is copied only for accounts that F_UsaBadge accepts. The contra lines never carry
        ' it.
        If F_UsaBadge(rrcd0.Fields("idconto").Value) Then
            rrcd0.Fields("Badge").Value = rrcd1.Fields("Badge").Value
        End If
        rrcd0.Fields("idsedecompetenza").Value = rrcd1.Fields("idsedecompetenza").Value
        rrcd0.Fields("idsedeamm").Value = rrcd1.Fields("idsedeamm").Value
        rrcd0.Fields("idsede").Value = Id_SedeGlobale
        rrcd0.Fields("Loco").Value = rrcd1.Fields("Loco").Value
        rrcd0.Fields("numerotransazione").Value = ProgressivoPnSerie
        rrcd0.Fields("Ref_Nr").Value = ""
        rrcd0.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
        rrcd0.Fields("IsoValuta").Value = rrcd1.Fields("IsoValuta").Value
        rrcd0.Fields("DataReport").Value = DataInizio.Text
        rrcd0.Fields("dataTransazione").Value = DataInizio.Text
        rrcd0.Fields("dataFattura").Value = DataInizio.Text
        rrcd0.Fields("Description").Value = "Conversione Valuta ISO"
        rrcd0.Fields("Correzione").Value = 0
        rrcd0.Fields("Spunta").Value = 0
        rrcd0.Fields("definito").Value = 1

        'registra il dare

        If importo1 > 0 Then

            ' A positive importo1 is a net withdrawal balance, so the closing line posts it as a
            ' deposit, with the euro and Rendiconto amounts on the matching Dare/deposit side.
            rrcd0.Fields("importodepositi").Value = importo1
            rrcd0.Fields("importoprelievi").Value = 0
            rrcd0.Fields("eurodepositi").Value = importoE
            rrcd0.Fields("europrelievi").Value = 0
            rrcd0.Fields("DareRendiconto").Value = importoR
            rrcd0.Fields("AvereRendiconto").Value = 0
        End If
        ' Continuing the example, importo1 of -1100 posts 1100 as a withdrawal, and the negated
        ' euro and Rendiconto amounts go on the Avere/withdrawal side.
        If importo1 < 0 Then
            rrcd0.Fields("importodepositi").Value = 0
            rrcd0.Fields("importoprelievi").Value = importo1 * -1
            rrcd0.Fields("eurodepositi").Value = 0
            rrcd0.Fields("europrelievi").Value = importoE * -1
            rrcd0.Fields("DareRendiconto").Value = 0
            rrcd0.Fields("AvereRendiconto").Value = importoR * -1
        End If

        'registra il dare
        On Error Resume Next
        ' From here to the end of the method, Resume Next is active. A failing assignment or
        ' Update in the remaining lines is skipped instead of stopping the run.
        rrcd0.Fields("DValuta").Value = 0
        rrcd0.Fields("AValuta").Value = 0
        ' For lines in IdValuta 1001, the currency amount columns are overwritten with the euro
        ' amounts.
        If rrcd0.Fields("IdValuta").Value = 1001 Then
            rrcd0.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
            rrcd0.Fields("importoprelievi").Value = rrcd0.Fields("europrelievi").Value
        End If
        rrcd0.Fields("DValuta").Value = rrcd0.Fields("importodepositi").Value * 0
        rrcd0.Fields("AValuta").Value = rrcd0.Fields("importoprelievi").Value * 0

        rrcd0.Update()


        ' The contra line on C_ContoAppoggio carries the same amounts on the opposite side, so the
        ' closing pair nets to zero under one transaction number.
        rrcd0.AddNew()

        rrcd0.Fields("idconto").Value = C_ContoAppoggio
        ' The contra line is written with contact 0, whatever contact the group had.
        rrcd0.Fields("idContatto").Value = 0
        rrcd0.Fields("IdGruppo").Value = Conto_Collegato(rrcd0.Fields("idconto").Value)
        rrcd0.Fields("idprogetto").Value = rrcd1.Fields("idprogetto").Value
        rrcd0.Fields("idprogettorendiconto").Value = rrcd1.Fields("idprogettorendiconto").Value
        rrcd0.Fields("idsedecompetenza").Value = rrcd1.Fields("idsedecompetenza").Value
        rrcd0.Fields("idsedeamm").Value = rrcd1.Fields("idsedeamm").Value
        rrcd0.Fields("Loco").Value = rrcd1.Fields("Loco").Value
        rrcd0.Fields("idsede").Value = Id_SedeGlobale
        rrcd0.Fields("numerotransazione").Value = ProgressivoPnSerie
        rrcd0.Fields("Ref_Nr").Value = ""
        rrcd0.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
        rrcd0.Fields("IsoValuta").Value = rrcd1.Fields("IsoValuta").Value
        rrcd0.Fields("DataReport").Value = DataInizio.Text
        rrcd0.Fields("dataTransazione").Value = DataInizio.Text
        rrcd0.Fields("dataFattura").Value = DataInizio.Text
        rrcd0.Fields("Description").Value = "Conversione Valuta ISO"
        rrcd0.Fields("Correzione").Value = 0
        rrcd0.Fields("Spunta").Value = 0
        rrcd0.Fields("definito").Value = 1

        'registra il dare

        If importo1 > 0 Then
            ' This mirrors the first line: importo1 > 0 becomes a withdrawal on the contra
            ' account, and a negative value becomes a deposit of its absolute amount.
            rrcd0.Fields("importodepositi").Value = 0
            rrcd0.Fields("importoprelievi").Value = importo1
            rrcd0.Fields("eurodepositi").Value = 0
            rrcd0.Fields("europrelievi").Value = importoE
            rrcd0.Fields("DareRendiconto").Value = 0
            rrcd0.Fields("AvereRendiconto").Value = importoR
        End If
        If importo1 < 0 Then

            rrcd0.Fields("importodepositi").Value = importo1 * -1
            rrcd0.Fields("importoprelievi").Value = 0
            rrcd0.Fields("eurodepositi").Value = importoE * -1
            rrcd0.Fields("europrelievi").Value = 0
            rrcd0.Fields("DareRendiconto").Value = importoR * -1
            rrcd0.Fields("AvereRendiconto").Value = 0
        End If

        'registra il dare
        On Error Resume Next
        rrcd0.Fields("DValuta").Value = 0
        rrcd0.Fields("AValuta").Value = 0
        If rrcd0.Fields("IdValuta").Value = 1001 Then
            rrcd0.Fields("importodepositi").Value = rrcd0.Fields("eurodepositi").Value
            rrcd0.Fields("importoprelievi").Value = rrcd0.Fields("europrelievi").Value
        End If
        rrcd0.Fields("DValuta").Value = rrcd0.Fields("importodepositi").Value * 0
        rrcd0.Fields("AValuta").Value = rrcd0.Fields("importoprelievi").Value * 0

        rrcd0.Update()

        'registra il dare
        importo1 = System.Math.Round(importo1 / Tasso.Text, 2) ' Arrotonda su 2 decimali

        ' importo1 has just been divided by Tasso.Text, converted from text under Option Strict
        ' Off, and rounded to 2 decimals. With -1100 and a rate of 2.5 it becomes -440. A new
        ' transaction number is then taken for the reopening pair.
        AggiornaProgressivoPrimaNotaserie(ProgressivoPnSerie)
        If IsNt(Inizio) Then
            Inizio = ProgressivoPnSerie
        End If
        Fine = ProgressivoPnSerie
        ' The reopening line puts the converted amount back on the original account in C_Valuta,
        ' on the side opposite to the closing line.
        rrcd0.AddNew()
        rrcd0.Fields("idContatto").Value = rrcd1.Fields("idContatto").Value
        rrcd0.Fields("idconto").Value = rrcd1.Fields("idconto").Value
        rrcd0.Fields("IdGruppo").Value = Conto_Collegato(rrcd0.Fields("idconto").Value)
        rrcd0.Fields("idprogetto").Value = rrcd1.Fields("idprogetto").Value
        rrcd0.Fields("idprogettorendiconto").Value = rrcd1.Fields("idprogettorendiconto").Value


        If F_UsaBadge(rrcd0.Fields("idconto").Value) Then
            rrcd0.Fields("Badge").Value = rrcd1.Fields("Badge").Value
        End If
        rrcd0.Fields("idsedecompetenza").Value = rrcd1.Fields("idsedecompetenza").Value
        rrcd0.Fields("idsedeamm").Value = rrcd1.Fields("idsedeamm").Value

        rrcd0.Fields("Loco").Value = rrcd1.Fields("Loco").Value
        rrcd0.Fields("idsede").Value = Id_SedeGlobale
        rrcd0.Fields("numerotransazione").Value = ProgressivoPnSerie
        rrcd0.Fields("Ref_Nr").Value = ""
        ' Only the currency id changes. IsoValuta is still copied from the grouped row.
        rrcd0.Fields("IdValuta").Value = C_Valuta
        rrcd0.Fields("IsoValuta").Value = rrcd1.Fields("IsoValuta").Value
        rrcd0.Fields("DataReport").Value = DataInizio.Text
        rrcd0.Fields("dataTransazione").Value = DataInizio.Text
        rrcd0.Fields("dataFattura").Value = DataInizio.Text
        rrcd0.Fields("Description").Value = "Conversione Valuta ISO"
        rrcd0.Fields("Correzione").Value = 0
        rrcd0.Fields("Spunta").Value = 0
        rrcd0.Fields("definito").Value = 1

        'registra il dare

        If importo1 > 0 Then
            ' Here the sides are the reverse of the closing line. Continuing the example, -440
            ' takes the Else branch and is posted as a 440 deposit.
            rrcd0.Fields("importodepositi").Value = 0
            rrcd0.Fields("importoprelievi").Value = importo1
            rrcd0.Fields("eurodepositi").Value = 0
            rrcd0.Fields("europrelievi").Value = importoE
            rrcd0.Fields("DareRendiconto").Value = 0
            rrcd0.Fields("AvereRendiconto").Value = importoR
        Else
            ' The Else branch also takes an importo1 that rounded to exactly 0.
            rrcd0.Fields("importodepositi").Value = importo1 * -1

            rrcd0.Fields("importoprelievi").Value = 0
            rrcd0.Fields("eurodepositi").Value = importoE * -1
            rrcd0.Fields("europrelievi").Value = 0
            rrcd0.Fields("DareRendiconto").Value = importoR * -1
            rrcd0.Fields("AvereRendiconto").Value = 0
        End If


        rrcd0.Update()

        'registra il dare


        rrcd0.AddNew()

        ' The contra line of the reopening pair mirrors the line above in C_Valuta, so this pair
        ' also nets to zero.
        rrcd0.Fields("idconto").Value = C_ContoAppoggio
        rrcd0.Fields("idContatto").Value = 0
        rrcd0.Fields("IdGruppo").Value = Conto_Collegato(rrcd0.Fields("idconto").Value)
        rrcd0.Fields("idprogetto").Value = rrcd1.Fields("idprogetto").Value
        rrcd0.Fields("idprogettorendiconto").Value = rrcd1.Fields("idprogettorendiconto").Value
        rrcd0.Fields("idsedecompetenza").Value = rrcd1.Fields("idsedecompetenza").Value
        rrcd0.Fields("idsedeamm").Value = rrcd1.Fields("idsedeamm").Value
        rrcd0.Fields("Loco").Value = rrcd1.Fields("Loco").Value
        rrcd0.Fields("idsede").Value = Id_SedeGlobale
        rrcd0.Fields("numerotransazione").Value = ProgressivoPnSerie
        rrcd0.Fields("Ref_Nr").Value = ""
        rrcd0.Fields("IdValuta").Value = C_Valuta
        rrcd0.Fields("IsoValuta").Value = rrcd1.Fields("IsoValuta").Value
        rrcd0.Fields("DataReport").Value = DataInizio.Text
        rrcd0.Fields("dataTransazione").Value = DataInizio.Text
        rrcd0.Fields("dataFattura").Value = DataInizio.Text
        rrcd0.Fields("Description").Value = "Conversione Valuta ISO"
        rrcd0.Fields("Correzione").Value = 0
        rrcd0.Fields("Spunta").Value = 0
        rrcd0.Fields("definito").Value = 1


        If importo1 > 0 Then
            rrcd0.Fields("importodepositi").Value = importo1
            rrcd0.Fields("importoprelievi").Value = 0
            rrcd0.Fields("eurodepositi").Value = importoE
            rrcd0.Fields("europrelievi").Value = 0
            rrcd0.Fields("DareRendiconto").Value = importoR
            rrcd0.Fields("AvereRendiconto").Value = 0
        Else
            rrcd0.Fields("importodepositi").Value = 0
            rrcd0.Fields("importoprelievi").Value = importo1 * -1

            rrcd0.Fields("eurodepositi").Value = 0
            rrcd0.Fields("europrelievi").Value = importoE * -1
            rrcd0.Fields("DareRendiconto").Value = 0
            rrcd0.Fields("AvereRendiconto").Value = importoR * -1
        End If

        rrcd0.Update()

        ' Only rrcd0 is closed here. rrcd1 stays open and is advanced by the loop in
        ' Command1_Click.
        rrcd0.Close()

    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        Me.Close()

    End Sub
    ''' <summary>
    ''' A committed selection is the only way C_ValutaVecchia changes. The text is then replaced
    ''' with the description stored for that id, and focus moves to the new-currency combo.
    ''' </summary>
    Private Sub DcValute0_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute0.SelectionChangeCommitted

        If DCValute0.SelectedValue Is Nothing Then
        Else
            C_ValutaVecchia = DCValute0.SelectedValue
            DCValute0.Text = DCValute0.GetItemText(DCValute0.SelectedItem)
            If Not IsNt(C_ValutaVecchia) Then

                DCValute0.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaVecchia)
                DCValute1.Focus()


            End If
        End If
    End Sub

    Private Sub DcValute0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute0.Enter

        With DCValute0
            DCValute0.Select(0, Len(DCValute0.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter does not read the typed text. It redisplays the description for the current
    ''' C_ValutaVecchia, so typing alone never changes the id.
    ''' </summary>
    Private Sub DcValute0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute0.KeyPress

        If Asc(e.KeyChar) = 13 Then

            e.Handled = True
            DCValute0.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaVecchia)
            DCValute1.Focus()


        End If


    End Sub

    ''' <summary>
    ''' On leaving, both combos are refilled and their text is reset from the stored ids.
    ''' </summary>
    Private Sub DcValute0_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute0.Leave
        Call CaricaDcValute()

    End Sub

    ''' <summary>
    ''' C_Valuta changes only here. Without a selected value, the previous id stays.
    ''' </summary>
    Private Sub DcValute1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute1.SelectionChangeCommitted
        If DCValute1.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute1.SelectedValue
        DCValute1.Text = DCValute1.GetItemText(DCValute1.SelectedItem)
        DataInizio.Focus()
    End Sub
    Private Sub DcValute1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute1.Enter
        With DCValute1
            .Select(0, Len(DCValute1.Text))
        End With
    End Sub

    ''' <summary>
    ''' As with DCValute0, Enter redisplays the stored C_Valuta description and moves on to the
    ''' date.
    ''' </summary>
    Private Sub DcValute1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            DCValute1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)
            DataInizio.Focus()

        End If

    End Sub

    ''' <summary>
    ''' Labels are translated first. Under Resume Next, a failure in loading the combos or the
    ''' accounts does not stop the form from opening.
    ''' </summary>
    Private Sub CambiaIsoValuta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.TraduciFormCambiaIsoValuta()
        On Error Resume Next
        CaricaDcValute()
        ' Check2 chooses which default contra account function is used. The default is applied
        ' only while no account is set.
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If IsNt(C_ContoAppoggio) Then
                C_ContoAppoggio = F_IdContoTransitorioE()
            End If
        Else
            If IsNt(C_ContoAppoggio) Then
                C_ContoAppoggio = F_IdContoTransitorio()
            End If
        End If

        ' The checked state lists idmastro 4 accounts in groups D.% or E.%, and the unchecked
        ' state lists idmastro 2 accounts named like TRANSITO above D.XIII.I%. Each list adds its
        ' default contra account via OR.
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = "Select idconto, NomeConto from conti"
            sql = sql & vbNewLine & " where idprogetto = 10000001 "
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ((idmastro = 4) "
            sql = sql & vbNewLine & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' )) "
            sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorioE()
            sql = sql & vbNewLine & " ORDER BY NomeConto"
            CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
        Else
            sql = "Select idconto, NomeConto from conti"
            sql = sql & vbNewLine & " where idprogetto = 10000001 "
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ((idmastro = 2) "
            sql = sql & vbNewLine & " and  (idgruppi > N'D.XIII.I%') AND (NomeConto LIKE N'%TRANSITO%')) "
            sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorio()
            sql = sql & vbNewLine & " ORDER BY NomeConto"
            CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
        End If

        ' The combo shows the name of C_ContoAppoggio instead of the first list item.
        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", C_ContoAppoggio)
    End Sub
    ''' <summary>
    ''' Refills both currency combos and redisplays the stored ids. Unset ids become 0 before they
    ''' are used in lookups.
    ''' </summary>
    Private Sub CaricaDcValute()

        If IsNt(C_Valuta) Then
            C_Valuta = 0
        End If
        If IsNt(C_ValutaVecchia) Then
            C_ValutaVecchia = 0
        End If
        ' The old-currency list leaves out id 1001.
        sql = "select ID, descrizione from Valute where not id = 1001 order by descrizione"
        CaricaValoriControlli.CaricaCB(DCValute0, sql, "Descrizione", "ID")
        On Error Resume Next
        DCValute0.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaVecchia)
        sql = "select ID, descrizione from Valute where not id = " & C_ValutaVecchia & " order by descrizione"
        sql = "select ID, descrizione from Valute   order by descrizione"

        ' The new-currency list is filled from the query that lists every currency.
        CaricaValoriControlli.CaricaCB(DCValute1, sql, "Descrizione", "ID")
        On Error Resume Next
        DCValute1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

    End Sub

    ''' <summary>
    ''' Each time the date field is entered, the rate is reset to "0,000000". Editing the date
    ''' therefore requires the rate to be entered again.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        Tasso.Text = "0,000000"
        With DataInizio
            .Select(0, Len(.Text))
        End With

    End Sub


    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then ' se premi invio o TAB
            eventArgs.Handled = True
            Tasso.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Formatta_data gets the typed text and sets valida. An invalid non-empty date keeps focus
    ''' with its text selected, and a valid one is written back in its reformatted form.
    ''' </summary>
    Private Sub DataInizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Leave

        Val_Data = DataInizio.Text
        Call Formatta_data(Val_Data, valida)

        If valida = False And Not IsNt(Val_Data) Then ' Non E' corretta
            With DataInizio
                .Select(0, Len(.Text))
            End With
            Me.DataInizio.Focus()

        Else
            If valida = True Then DataInizio.Text = Val_Data


        End If

    End Sub

    ''' <summary>
    ''' Back_Form runs when the form closes, whether through Command35 or otherwise.
    ''' </summary>
    Private Sub CambiaIsoValuta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()

    End Sub

    Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter
        With Tasso
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, numeric text passes through ControllaVirgola and is shown with six decimals before
    ''' focus moves to the account. Non-numeric text becomes 0 with six decimals and focus stays.
    ''' </summary>
    Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = 1
            If IsNumeric(Tasso.Text) Then
                ImportoConVirgola = Tasso.Text
                ControllaVirgola(ImportoConVirgola)
                Tasso.Text = FormatNumber(ImportoConVirgola, 6)
                DCBItem.Focus()
            Else
                Tasso.Text = FormatNumber(0, 6)
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' This repeats the account setup from Load. Because of the IsNt guard, toggling the box
    ''' changes the offered list but not an already chosen C_ContoAppoggio.
    ''' </summary>
    Private Sub Check2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.CheckedChanged

        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            If IsNt(C_ContoAppoggio) Then
                C_ContoAppoggio = F_IdContoTransitorioE()
            End If
        Else
            If IsNt(C_ContoAppoggio) Then
                C_ContoAppoggio = F_IdContoTransitorio()
            End If
        End If

        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = "Select idconto, NomeConto from conti"
            sql = sql & vbNewLine & " where idprogetto = 10000001 "
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ((idmastro = 4) "
            sql = sql & vbNewLine & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' )) "
            sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorioE()
            sql = sql & vbNewLine & " ORDER BY NomeConto"
            CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
        Else
            sql = "Select idconto, NomeConto from conti"
            sql = sql & vbNewLine & " where idprogetto = 10000001 "
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ((idmastro = 2) "
            sql = sql & vbNewLine & " and  (idgruppi > N'D.XIII.I%') AND (NomeConto LIKE N'%TRANSITO%')) "
            sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorio()
            sql = sql & vbNewLine & " ORDER BY NomeConto"
            CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
        End If

        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", C_ContoAppoggio)
    End Sub

    ''' <summary>
    ''' F8 filters the accounts by the typed text, passed through Controlla_Likestringa inside a
    ''' LIKE pattern, and then shows the current account's name again.
    ''' </summary>
    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        If e.KeyCode = 119 And e.Shift = 0 Then ' F 8
            sql = "Select idconto, NomeConto from conti"
            sql = sql & vbNewLine & " where idprogetto = 10000001  "
            sql = sql & vbNewLine & " and nomeconto  like '%" & Controlla_Likestringa(DCBItem.Text) & "%' "
            sql = sql & vbNewLine & " ORDER BY NomeConto"
            CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")

            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", C_ContoAppoggio)

        End If
        ' The other key code restores the default list for the current Check2 state.
        If e.KeyCode = 120 And e.Shift = 0 Then
            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = "Select idconto, NomeConto from conti"
                sql = sql & vbNewLine & " where idprogetto = 10000001 "
                sql = sql & vbNewLine & " and "
                sql = sql & vbNewLine & " ((idmastro = 4) "
                sql = sql & vbNewLine & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' )) "
                sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorioE()
                sql = sql & vbNewLine & " ORDER BY NomeConto"
                CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
            Else
                sql = "Select idconto, NomeConto from conti"
                sql = sql & vbNewLine & " where idprogetto = 10000001 "
                sql = sql & vbNewLine & " and "
                sql = sql & vbNewLine & " ((idmastro = 2) "
                sql = sql & vbNewLine & " and  (idgruppi > N'D.XIII.I%') AND (NomeConto LIKE N'%TRANSITO%')) "
                sql = sql & vbNewLine & " OR IdConto =" & F_IdContoTransitorio()
                sql = sql & vbNewLine & " ORDER BY NomeConto"
                CaricaValoriControlli.CaricaCB(DCBItem, sql, "Nomeconto", "idconto")
                DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", C_ContoAppoggio)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Picking an account is the only place C_ContoAppoggio is set from the list. Focus then moves
    ''' to Command1.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_ContoAppoggio = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        Me.Command1.Focus()
    End Sub
    ''' <summary>
    ''' On entry, the text shows the current account's name, or is empty if IsNt reports it unset,
    ''' and is selected for overtyping.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        If Not IsNt(C_ContoAppoggio) Then
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto", "idconto", C_ContoAppoggio)
        Else : DCBItem.Text = ""
        End If
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    ''' <summary>
    ''' Enter or Tab moves on to Command1 only once an account is set.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_ContoAppoggio) Then Me.Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The label texts are chosen by Id_LinguaClient. Any code other than EN, ES, PO or FR gets the
    ''' Italian texts.
    ''' </summary>
    Private Sub TraduciFormCambiaIsoValuta()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label0.Text = "Curr to be replaced"
                Label1.Text = "New Currency"
                Label2.Text = "Commencement Date"
                Label25.Text = "Replace Iso Curr"
                Label3.Text = "Exch. Rate"
                Label4.Text = "Account"
                Label8.Text = "Use P and L C/Account"
            Case "ES"
                Label0.Text = "Moneda reemplazar"
                Label1.Text = "Nueva Moneda"
                Label2.Text = "Fecha De Inicio"
                Label25.Text = "Cambiar Iso"
                Label3.Text = "Tasa cambio"
                Label4.Text = "Cuenta"
                Label8.Text = "Utilice C/transitoria Económico"
            Case "PO"
                Label0.Text = "Moeda para Substituir"
                Label1.Text = "Nova Moeda"
                Label2.Text = "Data de Início"
                Label25.Text = "Câmbios Iso"
                Label3.Text = "Taxa de câmbio"
                Label4.Text = "Conta"
                Label8.Text = "Use C/transitória Economic"
            Case "FR"
                Label0.Text = "Devise à Remplacer"
                Label1.Text = "Nouvelle Devise"
                Label2.Text = "Date De Début"
                Label25.Text = "Changer IsoValuta"
                Label3.Text = "Taux d'utiliser"
                Label4.Text = "Compte"
                Label8.Text = "Utilisez C/transitoire économique"
            Case Else
                Label0.Text = "Valuta da Sostituire"
                Label1.Text = "Valuta Nuova"
                Label2.Text = "Data Decorrenza"
                Label25.Text = "Cambio IsoValuta"
                Label3.Text = "Tasso Conversione"
                Label4.Text = "Conto"
                Label8.Text = "Usa C/transitorio Economico"
        End Select
    End Sub
End Class
