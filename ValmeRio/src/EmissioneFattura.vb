' Builds the scratch tables, views and rows that the order, offer, delivery-note, credit-note,
' invoice and RiBa batch printouts read, and returns bank text for the company and the current
' customer. Create routines drop and recreate tables either in the main database, named per user
' or per machine, or in the temporary database reached after Apri_SCTemp through EseguiSqlCommTmp
' and cn_temp. Fill routines then read the main database through cn and append rows to those
' tables with the shared recordsets rrcd0 to rrcd3. State passes through globals such as sql,
' Stringa, NomeTemp and Id_Cliente, so each create routine must run before the fill routine that
' writes its table.
Imports ADODB


Module EmissioneFattura
    ''' <summary>
    ''' Set by CreaNotaDescrizione and CreaFatturaDescrizione for every ClientiIncassi row they
    ''' read, so after either loop it holds the IDPagamento of the last row in date order. A null id
    ''' fails the conversion to Double and is skipped under Resume Next, which leaves the previous
    ''' value.
    ''' </summary>
    Private C_Pagamento As Double
    ''' <summary>
    ''' Query text for LeggiBancaCliente only. Every other routine builds its statements in the
    ''' shared sql variable, so the customer bank lookup does not overwrite a statement another
    ''' routine is building.
    ''' </summary>
    Private sqlS As String

    ''' <summary>
    ''' Returns one line describing the company's own bank account, read from the first row of
    ''' datiazienda, which is opened by table name. The line holds the holder, then ' c/o ' and the
    ''' bank, then the ABI, CAB and account codes with their labels, and the account joined to the
    ''' CIN by a hyphen. An empty table gives an empty string. Errors are skipped statement by
    ''' statement under Resume Next rather than raised to the caller.
    ''' </summary>
    Public Function LeggiBanca() As String
        Dim NomeBanc As String
        Dim rsBanz As ADODB.Recordset
        ' Starting from the empty string means an empty table, or a read that is skipped by Resume
        ' Next, still returns a string rather than Nothing.
        NomeBanc = ""
        On Error Resume Next
        rsBanz = New ADODB.Recordset
        rsBanz.Open("datiazienda", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsBanz.EOF Then
            NomeBanc = ""
        Else
            ' With holder H, bank B, ABI 01234, CAB 05678, account 000012345678 and CIN X, the
            ' result reads 'H c/o B ABI 01234 CAB 05678 c/c 000012345678-X'. Codes are used as
            ' stored, with no padding applied here.
            NomeBanc = rsBanz.Fields("Intestatario").Value & " c/o " & rsBanz.Fields("Banca").Value & " ABI " & rsBanz.Fields("Abi").Value & " CAB " & rsBanz.Fields("Cab").Value & " c/c " & rsBanz.Fields("ccorrente").Value & "-" & rsBanz.Fields("Cin").Value
        End If
        ' The recordset is closed and released on every path, including after an empty table, so
        ' repeated calls from the order loops do not leave cursors open.
        rsBanz.Close()
        rsBanz = Nothing
        LeggiBanca = NomeBanc
    End Function
    ''' <summary>
    ''' Returns the bank of the contact whose idcontatto equals the shared Id_Cliente: the bank name
    ''' followed by the ' ABI ' and ' CAB ' codes. It depends on Id_Cliente being set beforehand;
    ''' CreaOrdine and CreaRiepOrdine set it for each line. When IsNt is true for Id_Cliente, the
    ''' function exits before assigning its result, so the caller gets Nothing rather than an empty
    ''' string.
    ''' </summary>
    Public Function LeggiBancaCliente() As String
        Dim NomeBanc As String
        Dim rsBanz As ADODB.Recordset
        On Error Resume Next
        NomeBanc = ""
        ' This exit comes before the recordset is created, so there is nothing to close on this
        ' path.
        If IsNt(Id_Cliente) Then Exit Function
        rsBanz = New ADODB.Recordset
        ' Id_Cliente is concatenated into the statement as it stands, so it must hold a number for
        ' the WHERE clause to parse.
        sqlS = "select * from contatti where idcontatto = " & Id_Cliente
        rsBanz.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When no contact matches, NomeBanc keeps the empty string set above and that is what the
        ' function returns.
        If rsBanz.EOF Then
        Else
            NomeBanc = rsBanz.Fields("Banca").Value & " ABI " & rsBanz.Fields("Abi").Value & " CAB " & rsBanz.Fields("Cab").Value
        End If
        rsBanz.Close()
        rsBanz = Nothing
        LeggiBancaCliente = NomeBanc
    End Function

    ''' <summary>
    ''' Gives the current user a fresh, empty work table named TempImpegni followed by UserName, and
    ''' leaves the name in NomeTableTemp for the code that fills it. The old table is dropped first
    ''' with errors ignored, because on a first run it does not exist. The CREATE then runs under a
    ''' handler that shows the error text and resumes, so a failed create is reported but does not
    ''' stop the caller.
    ''' </summary>
    Public Sub CreaTempImpegni()

        ' Appending UserName keeps each user's table separate, so two users preparing commitments
        ' at the same time do not drop each other's rows.
        NomeTableTemp = "TempImpegni" & UserName
        On Error Resume Next


        sql = "drop TABLE " & NomeTableTemp
        ' The drop runs under Resume Next, so a missing table, or any other failure here, passes
        ' silently and the CREATE is still attempted.
        EseguiSqlComm((sql))

        ' Every id, amount and flag column is not NULL with a default, so an insert that leaves
        ' them out stores 0 (IdValuta gets its own listed default) instead of failing. Only the
        ' text and date columns are nullable.
        sql = "CREATE TABLE " & NomeTableTemp & ""
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IDAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " IdSezionaleIva int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " TipoIva nvarchar(2) NULL,"
        sql = sql & vbCrLf & " DataScadenza smalldatetime NULL,"
        sql = sql & vbCrLf & " IDAutonumberTesta int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IDAutonumberDettaglio int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IDAttivita int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IDContatto int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IdFisco int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IdValuta int not  NULL DEFAULT 1001,"
        sql = sql & vbCrLf & " DescrizioneIntestazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & " IDImpegno decimal(18, 0) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IdPrevidenza int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IdTraIva int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IdPagamento int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Descrizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & " ImportoTotale decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " DataContratto smalldatetime NULL,"
        sql = sql & vbCrLf & " NumeroScadenza nvarchar(30) NULL,"
        sql = sql & vbCrLf & " Numerocontratto nvarchar(50) NULL,"
        sql = sql & vbCrLf & " NR_Ref nvarchar(15) NULL,"
        sql = sql & vbCrLf & " DescrizioneDettaglio nvarchar(255) NULL,"
        sql = sql & vbCrLf & " DescrizioneRiga nvarchar(255) NULL,"
        sql = sql & vbCrLf & " IDConto int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " IDGeoProvenienza int not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Imponibile decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " ImponibileValuta decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Utilizzato decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " UtilizzatoValuta decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Residuo decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " ResiduoValuta decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Utilizzo decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " UtilizzoValuta decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Iva decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " AliquotaIva decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Articolo nvarchar(25)  NULL,"
        sql = sql & vbCrLf & " QuotaDetrazione decimal(18, 2) not  NULL DEFAULT 0,"
        sql = sql & vbCrLf & " Seleziona bit not  NULL DEFAULT 0"
        sql = sql & vbCrLf & " ) "
        On Error GoTo Errore

        ' Only this CREATE runs under the Errore handler, so an error here is the one that reaches
        ' the user as a message.
        EseguiSqlComm((sql))
        Exit Sub
' After the message, Resume Next continues at Exit Sub, the statement after the CREATE, so the
' routine ends normally either way.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Recreates the per-user invoice header and detail work tables in the main database:
    ''' TempTestaFattura and TempDettaglioFattura, each followed by UserName. It also drops the
    ''' per-machine TempDettaglioFattura table named after NomePc. Each drop runs under Resume Next
    ''' because the table may be absent, while each CREATE runs under the Errore handler, which
    ''' shows the error and moves to the next statement. The global names NomeTempTestaFattura,
    ''' NomeTempFattura, NomeTemp and Stringa are left set for the routines that fill these tables.
    ''' </summary>
    Public Sub CreaTempDettaglioFattura()


        On Error Resume Next

        ' The header table name is set before its drop so the global is correct even when the drop
        ' fails.
        NomeTempTestaFattura = "TempTestaFattura" & UserName
        sql = " drop TABLE " & NomeTempTestaFattura
        EseguiSqlComm((sql))

        sql = "CREATE TABLE " & NomeTempTestaFattura
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " IdContatto int NULL,"
        sql = sql & vbCrLf & " NomeSocietà nvarchar(50) NULL,"
        sql = sql & vbCrLf & " Indirizzo nvarchar(255) NULL,"
        sql = sql & vbCrLf & " Città nvarchar(50) NULL,"
        sql = sql & vbCrLf & " StatoOProvincia nvarchar(20) NULL,"
        sql = sql & vbCrLf & " CAP nvarchar(20) NULL,"
        sql = sql & vbCrLf & " IdStato int NULL,"
        sql = sql & vbCrLf & " NumeroTransazione int NULL,"
        sql = sql & vbCrLf & " DataTransazione datetime NULL,"
        sql = sql & vbCrLf & " IDConto int NULL,"
        sql = sql & vbCrLf & " IDValuta int NULL,"
        sql = sql & vbCrLf & " Importofattura decimal(18, 2) NULL,"
        sql = sql & vbCrLf & " ImportofatturaValuta decimal(18, 2) NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " idprogettorendiconto int NULL,"
        sql = sql & vbCrLf & " idgruppo int NULL,"
        sql = sql & vbCrLf & " SezIva int NULL,"
        sql = sql & vbCrLf & " TipoIva nvarchar(2) NULL,"
        sql = sql & vbCrLf & " DataFattura datetime NULL,"
        sql = sql & vbCrLf & " TraIva int NULL,"
        sql = sql & vbCrLf & " TassoCambio float(53) NULL,"
        sql = sql & vbCrLf & " IDPagamento float(53) NULL,"
        sql = sql & vbCrLf & " IdSedeCompetenza int NULL,"
        sql = sql & vbCrLf & " IdAttivita int NULL,"
        sql = sql & vbCrLf & " IdBanca int NULL,"
        sql = sql & vbCrLf & " numerofattura nvarchar(20) NULL,"
        sql = sql & vbCrLf & " IdFattura decimal(18, 0) NULL,"
        ' Autofattura is the only header column declared NOT NULL; it defaults to 0 when an insert
        ' leaves it out.
        sql = sql & vbCrLf & " Autofattura Bit Not null default 0"
        sql = sql & vbCrLf & " )"

        On Error GoTo Errore

        ' This CREATE is under Errore; a failure shows a message and execution resumes with the
        ' per-machine table names below.
        EseguiSqlComm((sql))


        ' Stringa and NomeTemp name the per-machine table (NomePc suffix). That table is only
        ' dropped here; the detail table rebuilt below is the per-user one.
        Stringa = "TempDettaglioFattura" & NomePc
        NomeTemp = Stringa
        On Error Resume Next

        sql = " drop TABLE " & Stringa
        EseguiSqlComm((sql))

        ' Both per-user names are set again here, the header name to the same value as at the top,
        ' so callers find them even when an earlier step errored.
        NomeTempFattura = "TempDettaglioFattura" & UserName
        NomeTempTestaFattura = "TempTestaFattura" & UserName

        On Error Resume Next

        sql = " drop TABLE " & NomeTempFattura
        EseguiSqlComm((sql))

        On Error GoTo Errore

        ' QuotaDeduzione defaults to 100 and TassoCambio to 1. These are the values a row gets
        ' when the inserting code leaves them out, and the id columns default to 0 so they are
        ' never null.
        sql = " CREATE TABLE " & NomeTempFattura & "("
        sql = sql & vbCrLf & "[idAutonumber] int NOT NULL identity(1,1), "
        sql = sql & vbCrLf & "[IdFattura] numeric(18,0) not null default 0, "
        sql = sql & vbCrLf & "[PrezzoUnitarioValuta] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & "[PrezzoUnitario] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & "[AliquotaIva] decimal (19,2) NULL, "
        sql = sql & vbCrLf & "[TraIva] int not null default 0, "
        sql = sql & vbCrLf & "[idProgetto] int not null default 0, "
        sql = sql & vbCrLf & "[IdSede] int not null default 0, "
        sql = sql & vbCrLf & "[IdConto] int not null default 0, "
        sql = sql & vbCrLf & "[QuotaDeduzione] float not NULL default 100, "
        sql = sql & vbCrLf & "[TassoCambio] float not NULL default 1, "
        sql = sql & vbCrLf & "[Description] nvarchar (255) NULL, "
        sql = sql & vbCrLf & "[IdFatturaDettaglio] numeric(18,0) not null default 0, "
        sql = sql & vbCrLf & "[IdRigaImpegno] int not null default 0"
        sql = sql & vbCrLf & ")"

        ' A failure of this CREATE goes to Errore, which shows the text and resumes at Exit Sub.
        EseguiSqlComm((sql))
        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the credit-note detail work table TempDettaglioNota followed by NomePc, so it is
    ''' scoped to the machine rather than the user, and leaves its name in Stringa and NomeTemp.
    ''' Everything runs under Resume Next. Unlike the invoice version, a failed CREATE shows no
    ''' message: the routine returns silently and the caller finds no table.
    ''' </summary>
    Public Sub CreaTempDettaglioNota()

        Stringa = "TempDettaglioNota" & NomePc
        NomeTemp = Stringa
        On Error Resume Next

        sql = " drop TABLE " & Stringa
        EseguiSqlComm((sql))

        ' Same layout as the invoice detail table without the currency price, the description and
        ' the commitment row columns. QuotaDeduzione and TassoCambio keep the 100 and 1 defaults.
        sql = " CREATE TABLE " & Stringa & "("
        sql = sql & vbCrLf & "[idAutonumber] int NOT NULL identity(1,1), "
        sql = sql & vbCrLf & "[IdNota] numeric(18,0) not null default 0, "
        sql = sql & vbCrLf & "[PrezzoUnitario] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & "[AliquotaIva] decimal (19,2) NULL, "
        sql = sql & vbCrLf & "[TraIva] int not null default 0, "
        sql = sql & vbCrLf & "[idProgetto] int not null default 0, "
        sql = sql & vbCrLf & "[IdSede] int not null default 0, "
        sql = sql & vbCrLf & "[IdConto] int not null default 0, "
        sql = sql & vbCrLf & "[QuotaDeduzione] float not NULL default 100, "
        sql = sql & vbCrLf & "[TassoCambio] float not NULL default 1, "
        sql = sql & vbCrLf & "[IdNotaDettaglio] numeric(18,0) not null default 0 "
        sql = sql & vbCrLf & ")"

        EseguiSqlComm((sql))

    End Sub
    ''' <summary>
    ''' Builds the print table for one RiBa batch. It drops and recreates DistintaStampa in the
    ''' temporary database, then copies every RibaDistinte row with the given NumeroDistinta, joined
    ''' to the supplier's contact, in idautonumber order. A number with no rows leaves
    ''' DistintaStampa empty. After the query is built, any error jumps to Err_Rib, which resumes at
    ''' Fine_Rib. A failure partway therefore keeps the rows already added and still reaches
    ''' Close_rrcd.
    ''' </summary>
    Public Sub CreaStampaDistintaRiba(ByRef NumeroDistinta As Double)
        On Error Resume Next
        Dim rstmp As ADODB.Recordset

        ' Apri_SCTemp is called ahead of every EseguiSqlCommTmp and cn_temp use in this module.
        ' Keep that order when adding statements for the temporary database.
        Apri_SCTemp()
        sql = "drop TABLE [DistintaStampa] "
        ' The drop and create run under Resume Next, so failing to build DistintaStampa is silent
        ' and only shows later when the table is opened.
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE [DistintaStampa] ("
        sql = sql & vbCrLf & "[IdAutonumber] int NOT NULL identity(1,1), "
        sql = sql & vbCrLf & "[NomeSocietà] nvarchar (255) NULL, "
        sql = sql & vbCrLf & "[Indirizzo] nvarchar (255) NULL, "
        sql = sql & vbCrLf & "[Città] nvarchar (255) NULL, "
        sql = sql & vbCrLf & "[StatoOProvincia] nvarchar (2) NULL, "
        sql = sql & vbCrLf & "[CAP] nvarchar (5) NULL, "
        sql = sql & vbCrLf & "[idBancaSbf] int null,"
        sql = sql & vbCrLf & "[NumeroDistinta] int NULL, "
        sql = sql & vbCrLf & "[dataDistinta] smalldatetime NULL, "
        ' The bank codes are fixed-width char columns sized to the padding done in the copy loop:
        ' 5 for ABI and CAB, 12 for the account and 1 for CIN.
        sql = sql & vbCrLf & "[MioABI] char (5) NULL, "
        sql = sql & vbCrLf & "[MioCAB] char (5) NULL, "
        sql = sql & vbCrLf & "[MioCCORRENTE] nvarchar (12) NULL, "
        sql = sql & vbCrLf & "[Miocin] char (1) NULL, "
        sql = sql & vbCrLf & "[CodiceSia] nvarchar (5) NULL, "
        sql = sql & vbCrLf & "[NumeroRiba] int NULL, "
        sql = sql & vbCrLf & "[IdFornitore] int NULL, "
        sql = sql & vbCrLf & "[DataFattura] smalldatetime NULL, "
        sql = sql & vbCrLf & "[DataScadenza] smalldatetime NULL, "
        sql = sql & vbCrLf & "[ImportoRiba] Decimal (18,2) NULL , "
        sql = sql & vbCrLf & "[ABI] char (5) NULL, "
        sql = sql & vbCrLf & "[CAB] char (5) NULL, "
        sql = sql & vbCrLf & "[CCORRENTE] nvarchar (12) NULL, "
        sql = sql & vbCrLf & "[Cin] char (1) NULL, "
        sql = sql & vbCrLf & "[Banca] nvarchar (100) NULL, "
        sql = sql & vbCrLf & "[NFatture] nvarchar (500) NULL"
        sql = sql & vbCrLf & ")"
        EseguiSqlCommTmp((sql))

        ' The join is an INNER join, so a batch line whose IdFornitore has no contatti row is left
        ' out of the printout.
        sql = "SELECT     "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " contatti.Indirizzo, "
        sql = sql & vbCrLf & " contatti.Città, "
        sql = sql & vbCrLf & " contatti.StatoOProvincia, "
        sql = sql & vbCrLf & " contatti.CAP, "
        sql = sql & vbCrLf & " RibaDistinte.IdAutonumber, "
        sql = sql & vbCrLf & " RibaDistinte.NumeroDistinta, "
        sql = sql & vbCrLf & " RibaDistinte.dataDistinta, "
        sql = sql & vbCrLf & " RibaDistinte.MioABI, "
        sql = sql & vbCrLf & " RibaDistinte.MioCAB,"
        sql = sql & vbCrLf & " RibaDistinte.MioCCORRENTE, "
        sql = sql & vbCrLf & " RibaDistinte.Miocin, "
        sql = sql & vbCrLf & " RibaDistinte.CodiceSia, "
        sql = sql & vbCrLf & " RibaDistinte.NumeroRiba, "
        sql = sql & vbCrLf & " RibaDistinte.idBancaSbf,"
        sql = sql & vbCrLf & " RibaDistinte.IdFornitore,"
        sql = sql & vbCrLf & " RibaDistinte.NumeroFattura, "
        sql = sql & vbCrLf & " RibaDistinte.DataFattura, "
        sql = sql & vbCrLf & " RibaDistinte.DataScadenza, "
        sql = sql & vbCrLf & " RibaDistinte.ImportoRiba, "
        sql = sql & vbCrLf & " RibaDistinte.ABI,"
        sql = sql & vbCrLf & " RibaDistinte.Cab , "
        sql = sql & vbCrLf & " RibaDistinte.CCorrente, "
        sql = sql & vbCrLf & " RibaDistinte.Cin, "
        sql = sql & vbCrLf & " RibaDistinte.Banca, "
        sql = sql & vbCrLf & " RibaDistinte.NFatture"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " RibaDistinte "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " contatti ON RibaDistinte.IdFornitore = contatti.IdContatto"
        ' NumeroDistinta is concatenated as a number, so the WHERE picks exactly that batch.
        sql = sql & vbCrLf & " Where RibaDistinte.NumeroDistinta = " & NumeroDistinta
        sql = sql & vbCrLf & " order by RibaDistinte.idautonumber"
        On Error GoTo Err_Rib
        ' rrcd0 and rrcd1 are shared module-wide recordsets. If either is still open when this
        ' runs, its Open raises an error that goes to Err_Rib and ends the routine with nothing
        ' copied.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' rstmp is another reference to the shared rrcd1, not a new recordset, so closing one
        ' closes the other.
        rstmp = rrcd1
        rstmp.Open("DistintaStampa", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            rstmp.AddNew()
            rstmp.Fields("idFornitore").Value = rrcd0.Fields("idFornitore").Value
            ' The company name comes from F_RagioneSociale for the supplier id just written, not
            ' from the NomeSocietà column the query returns. The id is read back from the new row,
            ' so it must be assigned before this line.
            rstmp.Fields("nomesocietà").Value =
                F_RagioneSociale(rstmp.Fields("idFornitore").Value)
            rstmp.Fields("Indirizzo").Value = rrcd0.Fields("Indirizzo").Value
            rstmp.Fields("città").Value = rrcd0.Fields("città").Value
            rstmp.Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
            rstmp.Fields("cap").Value = rrcd0.Fields("cap").Value


            rstmp.Fields("NumeroDistinta").Value = rrcd0.Fields("NumeroDistinta").Value
            rstmp.Fields("DataDistinta").Value = rrcd0.Fields("DataDistinta").Value
            ' FormatIntZero is called with '0' as the fill character, width 5 for ABI and CAB and
            ' width 12 for the account, matching the widths of the target columns. The customer's
            ' ABI, CAB and account further down are copied unchanged.
            rstmp.Fields("MioABI").Value = FormatIntZero(rrcd0.Fields("MioABI").Value, 5, "0")
            rstmp.Fields("MioCAB").Value =
                FormatIntZero(rrcd0.Fields("MioCAB").Value, 5, "0")
            rstmp.Fields("MioCCorrente").Value =
                FormatIntZero(rrcd0.Fields("MioCCorrente").Value, 12, "0")
            rstmp.Fields("Miocin").Value = rrcd0.Fields("Miocin").Value
            rstmp.Fields("CodiceSia").Value = rrcd0.Fields("CodiceSia").Value
            rstmp.Fields("idBancaSbf").Value = rrcd0.Fields("idBancaSbf").Value
            rstmp.Fields("NumeroRiba").Value = rrcd0.Fields("NumeroRiba").Value
            rstmp.Fields("NFatture").Value = rrcd0.Fields("NFatture").Value
            rstmp.Fields("DataScadenza").Value = rrcd0.Fields("DataScadenza").Value
            rstmp.Fields("ImportoRiba").Value =
                rrcd0.Fields("ImportoRiba").Value
            rstmp.Fields("Abi").Value =
                rrcd0.Fields("Abi").Value
            rstmp.Fields("Cab").Value =
                rrcd0.Fields("Cab").Value
            rstmp.Fields("ccorrente").Value =
                rrcd0.Fields("ccorrente").Value

            rstmp.Fields("Cin").Value =
                rrcd0.Fields("Cin").Value
            rstmp.Fields("Banca").Value =
                rrcd0.Fields("Banca").Value

            ' Each row is saved before MoveNext. A row whose copy fails sends control to Err_Rib,
            ' so the batch lines after it are not copied.
            rstmp.Update()
            rrcd0.MoveNext()
        Loop

' This is the common exit for both the normal end and the error path; Err_Rib resumes here.
Fine_Rib:
        Close_rrcd()
        Exit Sub
Err_Rib:
        Resume Fine_Rib
    End Sub

    ''' <summary>
    ''' Resets the temporary tables for printing an offer. Offerta holds one row per line with the
    ''' header, three addresses, offer and order quantities, prices, discounts and totals; TotaliIva
    ''' holds the per-rate VAT summary; PiedeOfferta holds the footer lines. Drops run under Resume
    ''' Next because the tables may be missing, and creates run under Errore. TotaliIva is shared
    ''' with the order and invoice print routines, so whichever ran last decides its contents and
    ''' its width. Here TipoTrattamento is 25 characters instead of 5.
    ''' </summary>
    Public Sub CreaStampaOfferta()
        On Error Resume Next

        Apri_SCTemp()
        sql = " drop TABLE Offerta"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE TotaliIva"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE  PiedeOfferta"
        EseguiSqlCommTmp((sql))

        On Error GoTo Errore
        sql = " CREATE TABLE Offerta"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & "     idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & "     IdFattura decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdContatto int NULL,"
        ' Amount and discount columns declared not null default to 0, so a row inserted without
        ' them holds 0 rather than null in arithmetic on that row.
        sql = sql & vbCrLf & "     ScontoCliente decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     NomeSocietà nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Indirizzo nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Città nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvincia nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAP nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStato int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoSpedizione int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoAmministrazione int NULL,"
        ' Ref_Nr and Scadenze are long text columns: 3000 characters here, 4000 in the order and
        ' delivery-note tables.
        sql = sql & vbCrLf & "     Ref_Nr nvarchar(3000) NULL,"
        sql = sql & vbCrLf & "     Scadenze nvarchar(3000) NULL,"
        sql = sql & vbCrLf & "     IDTrasportatore int NULL,"
        sql = sql & vbCrLf & "     IDporto int NULL,"
        sql = sql & vbCrLf & "     NumeroTransazione int NULL,"
        sql = sql & vbCrLf & "     DataTransazione smalldatetime NULL,"
        sql = sql & vbCrLf & "     IDConto int NULL,"
        sql = sql & vbCrLf & "     Importofattura decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoIva decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     idgruppo int NULL,"
        sql = sql & vbCrLf & "     SezIva int NULL,"
        sql = sql & vbCrLf & "     TipoIva nvarchar(2) NULL,"
        sql = sql & vbCrLf & "     NumeroFattura int NULL,"
        sql = sql & vbCrLf & "     Dataordine smalldatetime NULL,"
        sql = sql & vbCrLf & "     DataOfferta smalldatetime NULL,"
        sql = sql & vbCrLf & "     DataScadenza smalldatetime NULL,"
        sql = sql & vbCrLf & "     DataConsegna smalldatetime NULL,"
        sql = sql & vbCrLf & "     TraIva int NULL,"
        sql = sql & vbCrLf & "     TassoCambio float(53) NULL,"
        sql = sql & vbCrLf & "     idpagamento int NULL,"
        sql = sql & vbCrLf & "     IdOfferta decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdOrdine decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdTipoOrdine int NULL,"
        sql = sql & vbCrLf & "     Idlistino int NULL,"
        sql = sql & vbCrLf & "     Idbolla decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     QuantitàOrdine decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     QuantitàOfferta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     PrezzoOfferta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     PrezzoOrdine decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     Peso Money not NULL default 0,"
        sql = sql & vbCrLf & "     GGConsegnaOrdine int not  NULL default 0,"
        sql = sql & vbCrLf & "     GGConsegnaArt int not nULL default 0,"
        sql = sql & vbCrLf & "     PercValoreOfferta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     PercValoreOrdine decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoOrdine decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoOfferta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     AliquotaIva decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     TraIva1 int NULL,"
        sql = sql & vbCrLf & "     QuotaDeduzione decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     idOffertaDettaglio decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     idArticolo int NULL,"
        sql = sql & vbCrLf & "     ScontoOfferta decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     ScontoOrdine decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     DataConsegnaArt smalldatetime  NULL, "
        sql = sql & vbCrLf & "     unmisura nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     descrizione nvarchar(3000) NULL,"
        sql = sql & vbCrLf & " Posizione int NULL,"
        sql = sql & vbCrLf & " Tipo int NULL, "
        sql = sql & vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql & vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql & vbCrLf & " TipoTrattamento nvarchar(5) NULL,"

        sql = sql & vbCrLf & "     Iva decimal(19, 4) NULL,"
        ' Offer and order versions of each reimbursement, customer discount and total are kept
        ' side by side in the same row.
        sql = sql & vbCrLf & "     RmborsoIncassoOfferta decimal(19, 4) not NULL default 0 ,"
        sql = sql & vbCrLf & "     RmborsoSpedizioneOfferta decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     RmborsoIncassoOrdine decimal(19, 4) not NULL default 0 ,"
        sql = sql & vbCrLf & "     RmborsoSpedizioneOrdine decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoScontoClienteOfferta decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoScontoClienteOrdine decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoTotaleOfferta decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoTotaleOrdine decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     BancaAppoggio nvarchar(255) NULL"
        sql = sql & vbCrLf & "     ) "
        EseguiSqlCommTmp((sql))

        ' Each TotaliIva row is one VAT rate and treatment group: Aliquota, its taxable base
        ' Imponibile and the computed Iva, with the treatment codes used to label and filter it.
        ' id is an identity the table fills in.
        sql = "CREATE TABLE TotaliIva "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Iva decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Tipo int NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(25) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        ' Footer lines carry their own description and taxable amount per rate, separate from the
        ' article rows in Offerta.
        sql = "CREATE TABLE  PiedeOfferta "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " descrizione nvarchar(3000) NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so the remaining
        ' tables are still attempted.
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets the temporary tables used to print an order, Ordine, TotaliIva, PiedeOrdine and
    ''' ScadenzeFattura. It then calls CreaFatture to rebuild the invoice summary views, so an order
    ''' print also replaces those views. CreaOrdine and CreaRiepOrdine only append into Ordine and
    ''' TotaliIva, so this drop and create must run first to get a clean printout.
    ''' </summary>
    Public Sub CreaStampaOrdine()
        On Error Resume Next

        Apri_SCTemp()
        sql = " drop TABLE Ordine"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE TotaliIva"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE  PiedeOrdine"
        EseguiSqlCommTmp((sql))

        ' ScadenzeFattura is dropped here as well as in the invoice and credit-note routines, so
        ' whichever print ran last leaves it empty.
        sql = " drop TABLE ScadenzeFattura"
        EseguiSqlCommTmp((sql))

        On Error GoTo Errore
        sql = " CREATE TABLE Ordine"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & "     idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & "     IdFattura decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdContatto int NULL,"
        sql = sql & vbCrLf & "     ScontoCliente decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     NomeSocietà nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Indirizzo nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Città nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvincia nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAP nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStato int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoSpedizione int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoAmministrazione int NULL,"
        sql = sql & vbCrLf & "     Ref_Nr nvarchar(4000) NULL,"
        sql = sql & vbCrLf & "     Scadenze nvarchar(4000) NULL,"
        sql = sql & vbCrLf & "     IDTrasportatore int NULL,"
        sql = sql & vbCrLf & "     DataConsegna smalldatetime NULL,"
        sql = sql & vbCrLf & "     NumeroTransazione int NULL,"
        sql = sql & vbCrLf & "     DataTransazione datetime NULL,"
        sql = sql & vbCrLf & "     IDConto int NULL,"
        sql = sql & vbCrLf & "     Importofattura decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoIva decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     idgruppo int NULL,"
        sql = sql & vbCrLf & "     SezIva int NULL,"
        sql = sql & vbCrLf & "     TipoIva nvarchar(2) NULL,"
        sql = sql & vbCrLf & "     NumeroFattura int NULL,"
        sql = sql & vbCrLf & "     Datafattura datetime NULL,"
        sql = sql & vbCrLf & "     Dataordine datetime NULL,"
        sql = sql & vbCrLf & "     TraIva int NULL,"
        sql = sql & vbCrLf & "     TassoCambio float(53) NULL,"
        sql = sql & vbCrLf & "     idpagamento int NULL,"
        sql = sql & vbCrLf & "     IdOrdine decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdTipoOrdine int NULL,"
        sql = sql & vbCrLf & "     Idlistino int NULL,"
        sql = sql & vbCrLf & "     Idbolla decimal(18, 0) NULL,"
        ' Each line keeps three quantities: ordered, current and delivered. CreaOrdine prices them
        ' separately into ImportoEuro, ImportoConsegna and ImportoConsegnata.
        sql = sql & vbCrLf & "     QuantitàOrdinata decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     Quantità decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     QuantitàConsegnata decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     Prezzo decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     Peso Money not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoValuta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoEuro decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoConsegna decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoConsegnata decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     AliquotaIva decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     TraIva1 int NULL,"
        sql = sql & vbCrLf & "     QuotaDeduzione decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     idOrdineDettaglio decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     idArticolo int NULL,"
        sql = sql & vbCrLf & "     ScontoArt decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     unmisura nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     descrizione nvarchar(4000) NULL,"
        sql = sql & vbCrLf & " Posizione int NULL,"
        sql = sql & vbCrLf & " Tipo int NULL, "
        sql = sql & vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql & vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql & vbCrLf & " TipoTrattamento nvarchar(5) NULL,"

        sql = sql & vbCrLf & "     Iva decimal(19, 4) NULL,"
        ' The reimbursement columns default to 0. The footer step in CreaOrdine overwrites them on
        ' every row when the matching footer description exists.
        sql = sql & vbCrLf & "     RmborsoIncasso decimal(19, 4) not NULL default 0 ,"
        sql = sql & vbCrLf & "     RmborsoSpedizione decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     BancaAppoggio nvarchar(255) NULL"
        sql = sql & vbCrLf & "     ) "
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE TotaliIva "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Iva decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Tipo int NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE  PiedeOrdine "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " descrizione nvarchar(4000) NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE ScadenzeFattura "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " DataScadenza smalldatetime NULL,"
        sql = sql + vbCrLf & " Importo decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " idpagamento int NULL,"
        sql = sql + vbCrLf & " RataNr int NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))
        ' CreaFatture runs after every CREATE here has been attempted. Its own errors are
        ' swallowed, so failures in the views do not surface to this caller.
        CreaFatture()
        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Replaces three views in the temporary database that summarise the Fattura table.
    ''' StampaFatturaRiepilogoDescrizione and StampaFatturaRiepilogo total quantities and amounts
    ''' per article line. FatturaRiepilogo also carries shipping address, transaction, order,
    ''' delivery-note and VAT treatment columns. Each view is dropped, then created. No error is
    ''' ever shown, since the first two run under Resume Next and the last under a handler that only
    ''' resumes. A CREATE VIEW the server rejects therefore leaves that view absent without a
    ''' message.
    ''' </summary>
    Public Sub CreaFatture()

        On Error Resume Next

        Apri_SCTemp()

        EseguiSqlCommTmp((("drop view StampaFatturaRiepilogoDescrizione")))
        ' SQL Server stores the QUOTED_IDENTIFIER and ANSI_NULLS settings in force when a view is
        ' created. Both are switched on in the session just before each CREATE VIEW, and
        ' QUOTED_IDENTIFIER is turned off again afterwards.
        EseguiSqlCommTmp((("SET QUOTED_IDENTIFIER ON")))
        EseguiSqlCommTmp((("SET ANSI_NULLS ON")))

        sql = "Create view StampaFatturaRiepilogoDescrizione"
        sql = sql + vbCrLf & " AS"
        ' TOP 100 PERCENT returns every row; with no ORDER BY in the view it does not change the
        ' result.
        sql = sql + vbCrLf & " SELECT     TOP 100 PERCENT "
        sql = sql + vbCrLf & " Descrizione, "
        ' Inizio and Fine are the earliest and latest DataLavorazione among the rows that collapse
        ' into one group, so a repeated line prints once with its date span.
        sql = sql + vbCrLf & "  MIN(DataLavorazione) AS Inizio, "
        sql = sql + vbCrLf & "  MAX(DataLavorazione) AS Fine, "
        sql = sql + vbCrLf & "  IdFattura, "
        sql = sql + vbCrLf & "  IdContatto, "
        sql = sql + vbCrLf & "  NomeSocietà,"
        sql = sql + vbCrLf & " Indirizzo, "
        sql = sql + vbCrLf & "  Città, "
        sql = sql + vbCrLf & "  StatoOProvincia, "
        sql = sql + vbCrLf & "  CAP, "
        sql = sql + vbCrLf & "  IdStato, "
        sql = sql + vbCrLf & "  NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & "  IndirizzoAmministrazione, "
        sql = sql + vbCrLf & "  CittàAmministrazione,"
        sql = sql + vbCrLf & " StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & "  CAPAmministrazione, "
        sql = sql + vbCrLf & "  IdStatoAmministrazione, "
        sql = sql + vbCrLf & "  Ref_Nr, "
        sql = sql + vbCrLf & "  Scadenze, "
        sql = sql + vbCrLf & "  idporto, "
        sql = sql + vbCrLf & "  SezIva, "
        sql = sql + vbCrLf & "  IDTrasportatore, "
        sql = sql + vbCrLf & "  NumeroFattura,"
        sql = sql + vbCrLf & "  DataFattura, "
        sql = sql + vbCrLf & "  TraIva, "
        sql = sql + vbCrLf & "  idpagamento, "
        sql = sql + vbCrLf & "  IdTipoOrdine, "
        sql = sql + vbCrLf & "  Idlistino, "
        sql = sql + vbCrLf & "  AliquotaIva, "
        sql = sql + vbCrLf & "  TraIva1, "
        sql = sql + vbCrLf & "  idArticolo, "
        sql = sql + vbCrLf & "  Sigla, "
        sql = sql + vbCrLf & "  unmisura, "
        sql = sql + vbCrLf & "  SUM(Quantità) AS Quantità, "
        sql = sql + vbCrLf & "  Prezzo,"
        sql = sql + vbCrLf & "  ScontoArt, "
        sql = sql + vbCrLf & "  ScontoCliente, "
        sql = sql + vbCrLf & "  Importofattura, "
        sql = sql + vbCrLf & "  ImportoIva, "
        sql = sql + vbCrLf & "  SUM(ImportoValuta) AS ImportoValuta, "
        ' Each source row is rounded to cents before summing. 3 units at 10.00 with ScontoArt 10
        ' give 30.00 × 90 / 100 = 27.00, and two such rows give 54.00 on the grouped line.
        sql = sql + vbCrLf & "  CAST(SUM(ROUND((Quantità * Prezzo) * (100 - ScontoArt) / 100, 2))  AS decimal(18, 2)) AS ImportoEuro, "
        sql = sql + vbCrLf & "  ImportoMerce, "
        sql = sql + vbCrLf & "  RmborsoIncasso, "
        sql = sql + vbCrLf & "  RmborsoSpedizione, "
        sql = sql + vbCrLf & "  ImportoScontoCliente, "
        sql = sql + vbCrLf & "  BancaAppoggio, "
        sql = sql + vbCrLf & "  RitIrpef, "
        sql = sql + vbCrLf & "  RivInps,"
        sql = sql + vbCrLf & "  PercRivInps , "
        sql = sql + vbCrLf & "  PercRitIrpef"
        sql = sql + vbCrLf & "  From Fattura"
        ' DataConsegna and Iva appear only in the GROUP BY. Rows that differ in them stay on
        ' separate lines even though the view does not show those columns, and Prezzo is grouped,
        ' so different prices never merge.
        sql = sql + vbCrLf & "  GROUP BY "
        sql = sql + vbCrLf & "  IdFattura, "
        sql = sql + vbCrLf & "  IdContatto, "
        sql = sql + vbCrLf & "  NomeSocietà, "
        sql = sql + vbCrLf & "  Indirizzo, "
        sql = sql + vbCrLf & "  Città, "
        sql = sql + vbCrLf & "  StatoOProvincia, "
        sql = sql + vbCrLf & "  CAP, "
        sql = sql + vbCrLf & "  IdStato, "
        sql = sql + vbCrLf & "  NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & "  IndirizzoAmministrazione,"
        sql = sql + vbCrLf & "  CittàAmministrazione, "
        sql = sql + vbCrLf & "  StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & "  CAPAmministrazione, "
        sql = sql + vbCrLf & "  IdStatoAmministrazione, "
        sql = sql + vbCrLf & "  Ref_Nr, "
        sql = sql + vbCrLf & "  Scadenze, "
        sql = sql + vbCrLf & "  idporto, "
        sql = sql + vbCrLf & "  IDTrasportatore,"
        sql = sql + vbCrLf & "  DataConsegna, "
        sql = sql + vbCrLf & "  NumeroFattura, "
        sql = sql + vbCrLf & "  DataFattura, "
        sql = sql + vbCrLf & "  TraIva, idpagamento, descrizione,IdTipoOrdine, Idlistino, AliquotaIva, TraIva1, idArticolo, Sigla, Iva, unmisura, Prezzo,"
        sql = sql + vbCrLf & "  ScontoArt, ScontoCliente, Importofattura, ImportoIva, ImportoMerce, RmborsoIncasso, RmborsoSpedizione, ImportoScontoCliente, BancaAppoggio,"
        sql = sql + vbCrLf & "  RitIrpef, RivInps, PercRivInps, PercRitIrpef"

        EseguiSqlCommTmp(sql)

        EseguiSqlCommTmp("SET QUOTED_IDENTIFIER OFF")
        EseguiSqlCommTmp("SET ANSI_NULLS ON")



        EseguiSqlCommTmp(("drop view StampaFatturaRiepilogo"))
        EseguiSqlCommTmp(("SET QUOTED_IDENTIFIER ON"))
        EseguiSqlCommTmp(("SET ANSI_NULLS ON"))

        ' Uses the same grouping as the previous view but without descrizione and the date span.
        ' Lines with the same article, price and discount but different descriptions merge into
        ' one, and ImportoValuta is cast to decimal(18,2).
        sql = "Create view StampaFatturaRiepilogo"
        sql = sql + vbCrLf & " AS"
        sql = sql + vbCrLf & " SELECT     TOP 100 PERCENT "
        sql = sql + vbCrLf & " IdFattura, "
        sql = sql + vbCrLf & " IdContatto, "
        sql = sql + vbCrLf & " NomeSocietà, "
        sql = sql + vbCrLf & " Indirizzo, "
        sql = sql + vbCrLf & " Città, "
        sql = sql + vbCrLf & " StatoOProvincia, "
        sql = sql + vbCrLf & " CAP, "
        sql = sql + vbCrLf & " IdStato, "
        sql = sql + vbCrLf & " NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & " IndirizzoAmministrazione, "
        sql = sql + vbCrLf & " CittàAmministrazione, "
        sql = sql + vbCrLf & " StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & " CAPAmministrazione, "
        sql = sql + vbCrLf & " IdStatoAmministrazione, "
        sql = sql + vbCrLf & " Ref_Nr, "
        sql = sql + vbCrLf & " Scadenze, "
        sql = sql + vbCrLf & " idporto, "
        sql = sql + vbCrLf & " IDTrasportatore,"
        sql = sql + vbCrLf & " NumeroFattura, "
        sql = sql + vbCrLf & " DataFattura, "
        sql = sql + vbCrLf & " TraIva, "
        sql = sql + vbCrLf & " idpagamento, "
        sql = sql + vbCrLf & " IdTipoOrdine, "
        sql = sql + vbCrLf & " Idlistino, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " TraIva1, "
        sql = sql + vbCrLf & " idArticolo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " unmisura, "
        sql = sql + vbCrLf & " SUM(Quantità) AS Quantità,"
        sql = sql + vbCrLf & " Prezzo, "
        sql = sql + vbCrLf & " ScontoArt, "
        sql = sql + vbCrLf & " ScontoCliente, "
        sql = sql + vbCrLf & " Importofattura, "
        sql = sql + vbCrLf & " ImportoIva, "
        sql = sql + vbCrLf & " cast(SUM(ImportoValuta) AS decimal(18, 2)) AS ImportoValuta, "
        sql = sql + vbCrLf & " CAST(SUM(ROUND((Quantità * Prezzo)* (100 - ScontoArt) / 100, 2))  AS decimal(18, 2)) AS ImportoEuro, "
        sql = sql + vbCrLf & " ImportoMerce, "
        sql = sql + vbCrLf & " RmborsoIncasso, "
        sql = sql + vbCrLf & " RmborsoSpedizione, "
        sql = sql + vbCrLf & " ImportoScontoCliente, "
        sql = sql + vbCrLf & " BancaAppoggio,"
        sql = sql + vbCrLf & " RitIrpef , "
        sql = sql + vbCrLf & " RivInps, "
        sql = sql + vbCrLf & " PercRivInps, "
        sql = sql + vbCrLf & " PercRitIrpef"
        sql = sql + vbCrLf & " From "
        sql = sql + vbCrLf & " Fattura"
        sql = sql + vbCrLf & " GROUP BY "
        sql = sql + vbCrLf & " IdFattura, "
        sql = sql + vbCrLf & " IdContatto, "
        sql = sql + vbCrLf & " NomeSocietà, "
        sql = sql + vbCrLf & " Indirizzo, "
        sql = sql + vbCrLf & " Città, "
        sql = sql + vbCrLf & " StatoOProvincia, "
        sql = sql + vbCrLf & " CAP, "
        sql = sql + vbCrLf & " IdStato, "
        sql = sql + vbCrLf & " NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & " IndirizzoAmministrazione,"
        sql = sql + vbCrLf & " CittàAmministrazione, "
        sql = sql + vbCrLf & " StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & " CAPAmministrazione, "
        sql = sql + vbCrLf & " IdStatoAmministrazione, "
        sql = sql + vbCrLf & " Ref_Nr, "
        sql = sql + vbCrLf & " Scadenze, "
        sql = sql + vbCrLf & " idporto, "
        sql = sql + vbCrLf & " IDTrasportatore,"
        sql = sql + vbCrLf & " DataConsegna, "
        sql = sql + vbCrLf & " NumeroFattura, "
        sql = sql + vbCrLf & " DataFattura, "
        sql = sql + vbCrLf & " TraIva, "
        sql = sql + vbCrLf & " idpagamento, "
        sql = sql + vbCrLf & " IdTipoOrdine, "
        sql = sql + vbCrLf & " Idlistino, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " TraIva1, "
        sql = sql + vbCrLf & " idArticolo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " Iva, "
        sql = sql + vbCrLf & " unmisura, "
        sql = sql + vbCrLf & " Prezzo,"
        sql = sql + vbCrLf & " ScontoArt, "
        sql = sql + vbCrLf & " ScontoCliente, "
        sql = sql + vbCrLf & " Importofattura, "
        sql = sql + vbCrLf & " ImportoIva, "
        sql = sql + vbCrLf & " ImportoMerce, "
        sql = sql + vbCrLf & " RmborsoIncasso, "
        sql = sql + vbCrLf & " RmborsoSpedizione, "
        sql = sql + vbCrLf & " ImportoScontoCliente, "
        sql = sql + vbCrLf & " BancaAppoggio,"
        sql = sql + vbCrLf & " RitIrpef , "
        sql = sql + vbCrLf & " RivInps, "
        sql = sql + vbCrLf & " PercRivInps, "
        sql = sql + vbCrLf & " PercRitIrpef"
        EseguiSqlCommTmp(sql)


        EseguiSqlCommTmp(("SET QUOTED_IDENTIFIER OFF"))
        EseguiSqlCommTmp(("SET ANSI_NULLS ON"))


        On Error Resume Next

        ' The drop runs under Resume Next because the view may not exist yet.
        sql = "drop view  FatturaRiepilogo "
        EseguiSqlCommTmp((sql))

        On Error GoTo Errore
        ' Sums ImportoEuro as already stored in Fattura rather than recomputing it from quantity
        ' and price, and also sums Peso. It groups by the shipping address and the transaction,
        ' order and delivery-note ids, so each distinct combination gives a separate line.
        sql = "CREATE view  FatturaRiepilogo "
        sql = sql + vbCrLf & " AS"
        sql = sql + vbCrLf & " SELECT     TOP 100 PERCENT "
        sql = sql + vbCrLf & " IdFattura, "
        sql = sql + vbCrLf & " IdContatto, "
        sql = sql + vbCrLf & " NomeSocietà, "
        sql = sql + vbCrLf & " Indirizzo, "
        sql = sql + vbCrLf & " Città, "
        sql = sql + vbCrLf & " StatoOProvincia, "
        sql = sql + vbCrLf & " CAP, "
        sql = sql + vbCrLf & " IdStato, "
        sql = sql + vbCrLf & " NomeSocietàSpedizione, "
        sql = sql + vbCrLf & " IndirizzoSpedizione, "
        sql = sql + vbCrLf & " CittàSpedizione,"
        sql = sql + vbCrLf & " StatoOProvinciaSpedizione, "
        sql = sql + vbCrLf & " CAPSpedizione, "
        sql = sql + vbCrLf & " IdStatoSpedizione, "
        sql = sql + vbCrLf & " NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & " IndirizzoAmministrazione, "
        sql = sql + vbCrLf & " CittàAmministrazione,"
        sql = sql + vbCrLf & " StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & " CAPAmministrazione, "
        sql = sql + vbCrLf & " IdStatoAmministrazione, "
        sql = sql + vbCrLf & " Ref_Nr, "
        sql = sql + vbCrLf & " Scadenze, "
        sql = sql + vbCrLf & " NumeroTransazione, "
        sql = sql + vbCrLf & " DataTransazione, "
        sql = sql + vbCrLf & " IDConto,"
        sql = sql + vbCrLf & " idporto, "
        sql = sql + vbCrLf & " IDTrasportatore,"
        sql = sql + vbCrLf & " DataConsegna, "
        sql = sql + vbCrLf & " idgruppo, "
        sql = sql + vbCrLf & " SezIva, "
        sql = sql + vbCrLf & " TipoIva, "
        sql = sql + vbCrLf & " NumeroFattura, "
        sql = sql + vbCrLf & " DataFattura,"
        sql = sql + vbCrLf & " TraIva, "
        sql = sql + vbCrLf & " idpagamento, "
        sql = sql + vbCrLf & " IdOrdine, "
        sql = sql + vbCrLf & " IdTipoOrdine, "
        sql = sql + vbCrLf & " Idlistino,"
        sql = sql + vbCrLf & " Idbolla, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " TraIva1, "
        sql = sql + vbCrLf & " QuotaDeduzione, "
        sql = sql + vbCrLf & " idOrdineDettaglio, "
        sql = sql + vbCrLf & " idArticolo, "
        sql = sql + vbCrLf & " descrizione, "
        sql = sql + vbCrLf & " Posizione, "
        sql = sql + vbCrLf & " Tipo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " DesTraiva, "
        sql = sql + vbCrLf & " TipoTrattamento, "
        sql = sql + vbCrLf & " Iva,"
        sql = sql + vbCrLf & " unmisura, "
        sql = sql + vbCrLf & " SUM(Quantità) AS Quantità, "
        sql = sql + vbCrLf & " SUM(Peso) AS Peso, "
        sql = sql + vbCrLf & " TassoCambio, "
        sql = sql + vbCrLf & " Prezzo, "
        sql = sql + vbCrLf & " ScontoArt, "
        sql = sql + vbCrLf & " ScontoCliente, "
        sql = sql + vbCrLf & " Importofattura, "
        sql = sql + vbCrLf & " ImportoIva,"
        sql = sql + vbCrLf & " ROUND(CAST(SUM(ImportoEuro)  AS decimal(18, 2)), 2) AS ImportoEuro, "
        sql = sql + vbCrLf & " ImportoMerce, "
        sql = sql + vbCrLf & " RmborsoIncasso, "
        sql = sql + vbCrLf & " RmborsoSpedizione, "
        sql = sql + vbCrLf & " RitIrpef, "
        sql = sql + vbCrLf & " RivInps,"
        sql = sql + vbCrLf & " ImportoScontoCliente , "
        sql = sql + vbCrLf & " BancaAppoggio, "
        sql = sql + vbCrLf & " PercRivInps, "
        sql = sql + vbCrLf & " PercRitIrpef"
        sql = sql + vbCrLf & " From Fattura"
        sql = sql + vbCrLf & " GROUP BY "
        sql = sql + vbCrLf & " IdFattura, "
        sql = sql + vbCrLf & " IdContatto, "
        sql = sql + vbCrLf & " NomeSocietà, "
        sql = sql + vbCrLf & " Indirizzo, "
        sql = sql + vbCrLf & " Città, "
        sql = sql + vbCrLf & " StatoOProvincia, "
        sql = sql + vbCrLf & " CAP, "
        sql = sql + vbCrLf & " IdStato, "
        sql = sql + vbCrLf & " NomeSocietàSpedizione, "
        sql = sql + vbCrLf & " IndirizzoSpedizione, "
        sql = sql + vbCrLf & " CittàSpedizione,"
        sql = sql + vbCrLf & " StatoOProvinciaSpedizione, "
        sql = sql + vbCrLf & " CAPSpedizione, "
        sql = sql + vbCrLf & " IdStatoSpedizione, "
        sql = sql + vbCrLf & " NomeSocietàAmministrazione, "
        sql = sql + vbCrLf & " IndirizzoAmministrazione, "
        sql = sql + vbCrLf & " CittàAmministrazione,"
        sql = sql + vbCrLf & " StatoOProvinciaAmministrazione, "
        sql = sql + vbCrLf & " CAPAmministrazione, "
        sql = sql + vbCrLf & " IdStatoAmministrazione, "
        sql = sql + vbCrLf & " Ref_Nr, "
        sql = sql + vbCrLf & " Scadenze, "
        sql = sql + vbCrLf & " NumeroTransazione, "
        sql = sql + vbCrLf & " DataTransazione, "
        sql = sql + vbCrLf & " IDConto,"
        sql = sql + vbCrLf & " idporto, "
        sql = sql + vbCrLf & " IDTrasportatore, "
        sql = sql + vbCrLf & " DataConsegna, "
        sql = sql + vbCrLf & " idgruppo, "
        sql = sql + vbCrLf & " SezIva, "
        sql = sql + vbCrLf & " TipoIva, "
        sql = sql + vbCrLf & " NumeroFattura, "
        sql = sql + vbCrLf & " DataFattura, "
        sql = sql + vbCrLf & " TraIva, "
        sql = sql + vbCrLf & " idpagamento, "
        sql = sql + vbCrLf & " IdOrdine, "
        sql = sql + vbCrLf & " IdTipoOrdine, "
        sql = sql + vbCrLf & " Idlistino,"
        sql = sql + vbCrLf & " Idbolla, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " TraIva1, "
        sql = sql + vbCrLf & " QuotaDeduzione, "
        sql = sql + vbCrLf & " idOrdineDettaglio,"
        sql = sql + vbCrLf & " idArticolo, "
        sql = sql + vbCrLf & " descrizione, "
        sql = sql + vbCrLf & " Posizione, "
        sql = sql + vbCrLf & " Tipo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " DesTraiva, "
        sql = sql + vbCrLf & " TipoTrattamento, "
        sql = sql + vbCrLf & " Iva,"
        sql = sql + vbCrLf & " unmisura, "
        sql = sql + vbCrLf & " TassoCambio, "
        sql = sql + vbCrLf & " Prezzo, "
        sql = sql + vbCrLf & " ScontoArt, "
        sql = sql + vbCrLf & " ScontoCliente, "
        sql = sql + vbCrLf & " Importofattura, "
        sql = sql + vbCrLf & " ImportoIva, "
        sql = sql + vbCrLf & " ImportoMerce, "
        sql = sql + vbCrLf & " RmborsoIncasso, "
        sql = sql + vbCrLf & " RmborsoSpedizione, "
        sql = sql + vbCrLf & " RitIrpef,"
        sql = sql + vbCrLf & " RivInps , "
        sql = sql + vbCrLf & " ImportoScontoCliente, "
        sql = sql + vbCrLf & " BancaAppoggio, "
        sql = sql + vbCrLf & " PercRivInps, "
        sql = sql + vbCrLf & " PercRitIrpef"

        EseguiSqlCommTmp((sql))


        Exit Sub
' The handler only resumes, so a failed CREATE VIEW here produces no message.
Errore:
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the temporary Ordine table with one row per detail line of the order whose Idordine
    ''' equals NumeroFattura. It then derives the per-rate VAT summary in TotaliIva and the shipping
    ''' and collection reimbursements from the order footer. Ordine and TotaliIva are only appended
    ''' to, so CreaStampaOrdine must have recreated them first. Errors go to Err_Stm, which shows
    ''' the message and resumes. Inside the copy loop the mode switches to Resume Next and stays
    ''' there until the footer query.
    ''' </summary>
    Public Sub CreaOrdine(ByRef NumeroFattura As Double, ByRef DataFattura As Date)
        On Error GoTo Err_Stm
        Dim NumeroRiga As Double
        Dim importo As Decimal
        ' The cleanup runs over every OrdineDettaglio row containing '--', not only this order's
        ' lines, and writes back to the main database. 'Tubo--acciaio-' becomes 'Tubo acciaio-'
        ' after Replace, then 'Tubo acciaio ' once the trailing hyphen is swapped for a space.
        sql = "select descrizione from OrdineDettaglio where descrizione like '%--%'"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            rrcd0.Fields("descrizione").Value = Replace(rrcd0.Fields("descrizione").Value, "--", " ")
            If Right(rrcd0.Fields("descrizione").Value, 1) = "-" Then
                rrcd0.Fields("descrizione").Value = Left(rrcd0.Fields("descrizione").Value, Len(rrcd0.Fields("descrizione").Value) - 1) & " "
            End If
            rrcd0.Update()
            rrcd0.MoveNext()
        Loop
        ' rrcd0 is closed here so the shared recordset can be reopened for the order query below.
        rrcd0.Close()
        ' Prices each line three ways. Imponibile uses the ordered quantity, InConsegna the
        ' current quantity and Consegnata the delivered quantity, each as quantity × price × (100
        ' − ScontoArt) / 100 rounded to 2 decimals. For example, 4 at 12.50 with 20 off gives 50 ×
        ' 80 / 100 = 40.00.
        sql = "Select "
        sql = sql + vbCrLf & " OrdineIntestazione.*,"
        sql = sql + vbCrLf & " OrdineDettaglio.QuantitàOrdinata, "
        sql = sql + vbCrLf & " OrdineDettaglio.Quantità, "
        sql = sql + vbCrLf & " OrdineDettaglio.QuantitàConsegnata, "
        sql = sql + vbCrLf & " OrdineDettaglio.Prezzo,"
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàOrdinata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt)/100 , 2) AS Imponibile, "
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.Quantità * OrdineDettaglio.Prezzo  * (100-OrdineDettaglio.ScontoArt)/100 , 2) As InConsegna, "
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàConsegnata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt)/100, 2) AS Consegnata, "
        sql = sql + vbCrLf & " OrdineDettaglio.AliquotaIva,"
        sql = sql + vbCrLf & " OrdineDettaglio.TraIva AS TrattamentoIva, "
        sql = sql + vbCrLf & " OrdineDettaglio.QuotaDeduzione, "
        sql = sql + vbCrLf & " OrdineDettaglio.descrizione, "
        sql = sql + vbCrLf & " OrdineDettaglio.idArticolo, "
        sql = sql + vbCrLf & " OrdineDettaglio.unmisura,"
        sql = sql + vbCrLf & " OrdineDettaglio.ScontoArt,"
        ' Iva folds both percentages into one division by 10000: 4 × 12.50 × 80 × 22 / 10000 =
        ' 8.80, which is 22% of 40.00. The row copy below stores 0 in Ordine.Iva instead of this
        ' value.
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàOrdinata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt) * OrdineDettaglio.AliquotaIva / 10000, 2) AS Iva, "
        ' Posizione is the constant 1 for every line, so it never splits the VAT totals that are
        ' later grouped by it.
        sql = sql + vbCrLf & " 1 AS Posizione,"
        sql = sql + vbCrLf & " IvaTrattamento.Tipo, "
        sql = sql + vbCrLf & " IvaTrattamento.Sigla,IvaTrattamento.Descrizione as DesTraiva, "
        sql = sql + vbCrLf & " IvaTipoTrattamento.Sigla AS TipoTrattamento"
        ' The joins are inner joins. A line whose TraIva has no IvaTrattamento row, or whose
        ' treatment type has no IvaTipoTrattamento row, appears neither in Ordine nor in the
        ' totals.
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " IvaTipoTrattamento"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " IvaTrattamento "
        sql = sql + vbCrLf & " ON IvaTipoTrattamento.Tipo = IvaTrattamento.Tipo "
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " OrdineIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " OrdineDettaglio "
        sql = sql + vbCrLf & " ON OrdineIntestazione.idordine = OrdineDettaglio.idordine "
        sql = sql + vbCrLf & " ON IvaTrattamento.IdAutoNumber = OrdineDettaglio.TraIva"
        sql = sql + vbCrLf & " where "
        ' NumeroFattura carries the order id here and is concatenated as a number.
        sql = sql + vbCrLf & " OrdineIntestazione.Idordine = " & NumeroFattura
        Apri_SCTemp()
        ' The source query runs on the main connection and the target table is opened on the
        ' temporary one, so both Apri_SCTemp and cn must be ready at this point.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("Ordine", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An order with no matching lines leaves Ordine unchanged and skips the totals and footer
        ' steps entirely.
        If rrcd0.EOF Then
            Close_rrcd()
            Exit Sub
        End If
        Do Until rrcd0.EOF
            With rrcd1
                .AddNew()
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                .Fields("ScontoCliente").Value = rrcd0.Fields("ScontoCliente").Value
                ' The printed name comes from F_RagioneSociale for the contact id just stored on
                ' the new row, so idContatto must be assigned first.
                .Fields("nomesocietà").Value =
                    F_RagioneSociale(.Fields("idContatto").Value)
                .Fields("Indirizzo").Value = rrcd0.Fields("Indirizzo").Value
                .Fields("città").Value = rrcd0.Fields("città").Value
                .Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                .Fields("cap").Value = rrcd0.Fields("cap").Value
                .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                .Fields("NomeSocietàSpedizione").Value =
                    rrcd0.Fields("NomeSocietàSpedizione").Value
                .Fields("IndirizzoSpedizione").Value = rrcd0.Fields("IndirizzoSpedizione").Value
                .Fields("CittàSpedizione").Value = rrcd0.Fields("CittàSpedizione").Value
                .Fields("statooprovinciaSpedizione").Value =
                    rrcd0.Fields("statooprovinciaSpedizione").Value
                .Fields("CapSpedizione").Value = rrcd0.Fields("CapSpedizione").Value
                .Fields("IdStatoSpedizione").Value =
                    rrcd0.Fields("IdStatoSpedizione").Value
                ' Each shipping field falls back on its own to the matching main-address field
                ' when IsNt is true for it. A shipping address with only a street therefore gets
                ' the city, CAP, province and country from the main address. The name falls back
                ' to the order header's nomesocietà, not to the F_RagioneSociale value.
                If IsNt(.Fields("NomeSocietàSpedizione").Value) Then
                    .Fields("NomeSocietàSpedizione").Value =
                                        rrcd0.Fields("nomesocietà").Value
                End If
                If IsNt(.Fields("IndirizzoSpedizione").Value) Then
                    .Fields("IndirizzoSpedizione").Value = rrcd0.Fields("Indirizzo").Value
                End If
                If IsNt(.Fields("CittàSpedizione").Value) Then
                    .Fields("CittàSpedizione").Value = rrcd0.Fields("città").Value
                End If
                If IsNt(.Fields("statooprovinciaSpedizione").Value) Then
                    .Fields("statooprovinciaSpedizione").Value = rrcd0.Fields("statooprovincia").Value
                End If
                If IsNt(.Fields("CapSpedizione").Value) Then
                    .Fields("CapSpedizione").Value = rrcd0.Fields("cap").Value
                End If
                If IsNt(.Fields("IdStatoSpedizione").Value) Then
                    .Fields("IdStatoSpedizione").Value = rrcd0.Fields("IdStato").Value
                End If


                .Fields("NomeSocietàAmministrazione").Value =
                    rrcd0.Fields("NomeSocietàAmministrazione").Value
                .Fields("IndirizzoAmministrazione").Value = rrcd0.Fields("IndirizzoAmministrazione").Value
                .Fields("CittàAmministrazione").Value = rrcd0.Fields("CittàAmministrazione").Value
                .Fields("statooprovinciaamministrazione").Value =
                    rrcd0.Fields("statooprovinciaamministrazione").Value
                .Fields("CapAmministrazione").Value = rrcd0.Fields("CapAmministrazione").Value
                .Fields("IdStatoAmministrazione").Value =
                    rrcd0.Fields("IdStatoAmministrazione").Value
                ' The administration address is completed the same way, field by field, from the
                ' main address of the order header.
                If IsNt(.Fields("NomeSocietàAmministrazione").Value) Then
                    .Fields("NomeSocietàAmministrazione").Value =
                                        rrcd0.Fields("nomesocietà").Value
                End If
                If IsNt(.Fields("IndirizzoAmministrazione").Value) Then
                    .Fields("IndirizzoAmministrazione").Value = rrcd0.Fields("Indirizzo").Value
                End If
                If IsNt(.Fields("CittàAmministrazione").Value) Then
                    .Fields("CittàAmministrazione").Value = rrcd0.Fields("città").Value
                End If
                If IsNt(.Fields("statooprovinciaamministrazione").Value) Then
                    .Fields("statooprovinciaamministrazione").Value = rrcd0.Fields("statooprovincia").Value
                End If
                If IsNt(.Fields("CapAmministrazione").Value) Then
                    .Fields("CapAmministrazione").Value = rrcd0.Fields("cap").Value
                End If
                If IsNt(.Fields("IdStatoAmministrazione").Value) Then
                    .Fields("IdStatoAmministrazione").Value = rrcd0.Fields("IdStato").Value
                End If
                .Fields("DataOrdine").Value = rrcd0.Fields("DataOrdine").Value
                .Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                .Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                ' Orders are written at exchange rate 1 with ImportoValuta 0, so only the
                ' ImportoEuro column carries a line amount.
                .Fields("TassoCambio").Value = 1
                .Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                ' From here the error mode is Resume Next. It is not reset at the top of the next
                ' iteration, so every later line and the first TotaliIva pass also skip failing
                ' statements until the On Error GoTo before the footer query.
                On Error Resume Next
                .Fields("BancaAppoggio").Value = LeggiBanca()
                ' Id_Cliente is the shared current-contact variable read by LeggiBancaCliente and
                ' Misto. Each line sets it, so after the loop it holds the contact of the last
                ' line.
                Id_Cliente = .Fields("idContatto").Value
                .Fields("BancaAppoggio").Value = ""
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("idtrasportatore").Value = rrcd0.Fields("idtrasportatore").Value
                .Fields("DataConsegna").Value = rrcd0.Fields("DataConsegna").Value
                .Fields("idtipoordine").Value = rrcd0.Fields("idtipoordine").Value
                .Fields("idlistino").Value = rrcd0.Fields("idlistino").Value
                .Fields("QuantitàOrdinata").Value = rrcd0.Fields("QuantitàOrdinata").Value
                .Fields("quantità").Value = rrcd0.Fields("quantità").Value
                .Fields("QuantitàConsegnata").Value = rrcd0.Fields("QuantitàConsegnata").Value
                .Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                .Fields("ImportoValuta").Value = 0
                ' ImportoEuro takes the discounted ordered amount (Imponibile), and that column is
                ' what the VAT totals below sum.
                .Fields("ImportoEuro").Value = rrcd0.Fields("Imponibile").Value
                .Fields("ImportoConsegna").Value = rrcd0.Fields("inconsegna").Value
                .Fields("ImportoConsegnata").Value = rrcd0.Fields("Consegnata").Value
                .Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                .Fields("TraIva1").Value = rrcd0.Fields("TrattamentoIva").Value
                .Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                .Fields("idArticolo").Value = rrcd0.Fields("idArticolo").Value
                .Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
                .Fields("ScontoArt").Value = rrcd0.Fields("ScontoArt").Value
                .Fields("Posizione").Value = rrcd0.Fields("Posizione").Value
                .Fields("tipo").Value = rrcd0.Fields("tipo").Value
                .Fields("Sigla").Value = rrcd0.Fields("Sigla").Value
                .Fields("destraiva").Value = rrcd0.Fields("destraiva").Value
                .Fields("TipoTrattamento").Value = rrcd0.Fields("TipoTrattamento").Value
                .Fields("Iva").Value = 0
                .Update()
                NumeroRiga = NumeroRiga + 1
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()
        ' Sums the discounted amounts in the temporary Ordine table per position, rate and
        ' treatment. Ordine is appended to, so rows from any earlier fill still in the table are
        ' summed too.
        sql = "Select "
        sql = sql + vbCrLf & " Round(sum (ImportoEuro),2) as Imponibile, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " Posizione,"
        sql = sql + vbCrLf & " Tipo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " DesTraiva, "
        sql = sql + vbCrLf & " TipoTrattamento"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " Ordine"
        sql = sql + vbCrLf & " group by"
        sql = sql + vbCrLf & " Posizione,"
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " Tipo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " DesTraiva, "
        sql = sql + vbCrLf & " TipoTrattamento"
        sql = sql + vbCrLf & " order by"
        sql = sql + vbCrLf & " Posizione,"
        sql = sql + vbCrLf & " Tipo, "
        sql = sql + vbCrLf & " Sigla, "
        sql = sql + vbCrLf & " AliquotaIva, "
        sql = sql + vbCrLf & " DesTraiva, "
        sql = sql + vbCrLf & " TipoTrattamento"

        ' This query runs on cn_temp because it reads the temporary Ordine table just filled, not
        ' the main database.
        rrcd0.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("TotaliIva", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no rows the insert loop is skipped, but the cleanup and footer steps below still
        ' run.
        If rrcd0.EOF Then GoTo Prosegui
        Do Until rrcd0.EOF
            With rrcd1
                .AddNew()
                .Fields("Aliquota").Value =
                    rrcd0.Fields("AliquotaIva").Value
                .Fields("Imponibile").Value = rrcd0.Fields("Imponibile").Value
                .Fields("tipo").Value = rrcd0.Fields("tipo").Value
                .Fields("Sigla").Value = rrcd0.Fields("Sigla").Value
                .Fields("destraiva").Value = rrcd0.Fields("destraiva").Value
                .Fields("TipoTrattamento").Value = rrcd0.Fields("TipoTrattamento").Value

                ' A first Iva figure is written here for treatment 'I', and 0 otherwise. Every
                ' TotaliIva row is recalculated after the footer step, and that later pass decides
                ' the stored value.
                If .Fields("TipoTrattamento").Value = "I" Then
                    .Fields("Iva").Value = Math.Round(rrcd0.Fields("Imponibile").Value * rrcd0.Fields("AliquotaIva").Value, 2)
                Else
                    .Fields("Iva").Value = 0
                End If
                .Update()
            End With
            rrcd0.MoveNext()
        Loop
Prosegui:
        ' Groups whose IvaTrattamento Sigla or Tipo is null are removed from the summary before it
        ' is printed.
        sql = " delete from TotaliIva where sigla is null or tipo is null"
        EseguiSqlCommTmp((sql))

        rrcd0.Close()
        rrcd1.Close()
        ' Footer amounts are summed per description for this order. Only the two fixed
        ' descriptions below change anything; other footer lines are read and passed over.
        sql = "Select "
        sql = sql + vbCrLf & " sum(ordinepiede.prezzo) as imponibile, "
        sql = sql + vbCrLf & " ordinepiede.Descrizione as Descrizione"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " ordinepiede "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " Idordine = " & NumeroFattura
        sql = sql + vbCrLf & " group by"
        sql = sql + vbCrLf & " ordinepiede.Descrizione"
        On Error GoTo Err_Stm
        ' Errors from here again go to Err_Stm, which reports them and resumes.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            ' A null sum leaves the reimbursement columns at their defaults.
            If IsNt(rrcd0.Fields("Imponibile").Value) Then

            Else
                ' importo holds the footer amount times 100; 12.50 becomes 1250.
                importo = CType(rrcd0.Fields("Imponibile").Value * 100, Decimal)
                If rrcd0.Fields("descrizione").Value = "Rimborso Spese Spedizione" Then
                    ' The amount is written as hundredths and divided by 100 in a second
                    ' statement, restoring 12.50. Neither update has a WHERE, so every row of the
                    ' temporary Ordine table gets the same reimbursement.
                    sql = "update ordine set RmborsoSpedizione = " & CType(importo, String)
                    EseguiSqlCommTmp((sql))

                    sql = "update ordine set RmborsoSpedizione = RmborsoSpedizione/100"
                    EseguiSqlCommTmp((sql))

                End If
                If rrcd0.Fields("descrizione").Value = "Rimborso Spese Incasso" Then

                    sql = "update ordine set RmborsoIncasso = " & CType(importo, String)
                    EseguiSqlCommTmp((sql))

                    sql = "update ordine set RmborsoIncasso = RmborsoIncasso/100"
                    EseguiSqlCommTmp((sql))


                End If
            End If
            rrcd0.MoveNext()
        Loop
        ' Final pass over the whole TotaliIva table. Iva = Imponibile × Aliquota / 100 rounded to
        ' cents for treatment 'I', so 40.00 at 22 gives 8.80; every other treatment gets 0. It
        ' covers every row in the table, including any left from an earlier fill.
        With rrcd1
            sql = " select * from totaliiva "
            .Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                If .Fields("TipoTrattamento").Value = "I" Then
                    .Fields("Iva").Value = Math.Round(.Fields("Imponibile").Value *
                    .Fields("Aliquota").Value / 100, 2)
                Else
                    .Fields("Iva").Value = 0
                End If
                .Update()
                .MoveNext()
            Loop
        End With

        rrcd0.Close()
        rrcd1.Close()
        Close_rrcd()
        Exit Sub
' Shows the error and continues after the failing statement, so the remaining steps still run
' against whatever has been written.
Err_Stm:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Appends into Ordine every line of all orders dated between Datainizio and DataFine,
    ''' optionally limited to one contact. It uses the same per-line figures and address fallbacks
    ''' as CreaOrdine, then applies footer reimbursements totalled over the whole range. Unlike
    ''' CreaOrdine it builds no TotaliIva rows and also copies idbolla. Ordine must already exist
    ''' (CreaStampaOrdine is the routine here that creates it), and rows already in it stay.
    ''' </summary>
    Public Sub CreaRiepOrdine(ByRef Datainizio As Date, ByRef DataFine As Date)
        On Error GoTo Err_Stm
        Dim NumeroRiga As Double
        Dim importo As Decimal
        ' Here '--' is replaced across all OrdineDettaglio rows, but a trailing hyphen is left as
        ' it is.
        sql = "select descrizione from OrdineDettaglio where descrizione like '%--%'"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            rrcd0.Fields("descrizione").Value = Replace(rrcd0.Fields("descrizione").Value, "--", " ")
            rrcd0.Update()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        sql = "Select "
        sql = sql + vbCrLf & " OrdineIntestazione.*,"
        sql = sql + vbCrLf & " OrdineDettaglio.QuantitàOrdinata, "
        sql = sql + vbCrLf & " OrdineDettaglio.Quantità, "
        sql = sql + vbCrLf & " OrdineDettaglio.QuantitàConsegnata, "
        sql = sql + vbCrLf & " OrdineDettaglio.Prezzo,"
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàOrdinata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt)/100 , 2) AS Imponibile, "
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.Quantità * OrdineDettaglio.Prezzo  * (100-OrdineDettaglio.ScontoArt)/100 , 2) As InConsegna, "
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàConsegnata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt)/100, 2) AS Consegnata, "
        sql = sql + vbCrLf & " OrdineDettaglio.AliquotaIva,"
        sql = sql + vbCrLf & " OrdineDettaglio.TraIva AS TrattamentoIva, "
        sql = sql + vbCrLf & " OrdineDettaglio.QuotaDeduzione, "
        sql = sql + vbCrLf & " OrdineDettaglio.descrizione, "
        sql = sql + vbCrLf & " OrdineDettaglio.idArticolo, "
        sql = sql + vbCrLf & " OrdineDettaglio.unmisura,"
        sql = sql + vbCrLf & " OrdineDettaglio.ScontoArt,"
        sql = sql + vbCrLf & " ROUND(OrdineDettaglio.QuantitàOrdinata * OrdineDettaglio.Prezzo * (100-OrdineDettaglio.ScontoArt) * OrdineDettaglio.AliquotaIva / 10000, 2) AS Iva, "
        sql = sql + vbCrLf & " 1 AS Posizione,"
        sql = sql + vbCrLf & " IvaTrattamento.Tipo, "
        sql = sql + vbCrLf & " IvaTrattamento.Sigla,IvaTrattamento.Descrizione as DesTraiva, "
        sql = sql + vbCrLf & " IvaTipoTrattamento.Sigla AS TipoTrattamento"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " IvaTipoTrattamento"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " IvaTrattamento "
        sql = sql + vbCrLf & " ON IvaTipoTrattamento.Tipo = IvaTrattamento.Tipo "
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " OrdineIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " OrdineDettaglio "
        sql = sql + vbCrLf & " ON OrdineIntestazione.idordine = OrdineDettaglio.idordine "
        sql = sql + vbCrLf & " ON IvaTrattamento.IdAutoNumber = OrdineDettaglio.TraIva"
        sql = sql + vbCrLf & " where "
        ' The value 999999999 in Id_Cliente means no contact filter; any other value adds an
        ' IdContatto condition ahead of the date range.
        Dim IdClienteFiltro = Id_Cliente
        If Not (Id_Cliente = 999999999) Then
            sql = sql + vbCrLf & " OrdineIntestazione.IdContatto = " & Id_Cliente
            sql = sql & vbCrLf & " and "

        End If
        ' BETWEEN includes both ends, so orders dated exactly Datainizio or DataFine are taken.
        ' StringaData supplies the date text for the statement.
        sql = sql + vbCrLf & " OrdineIntestazione.Dataordine between " & StringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql + StringaData(DataFine)

        Apri_SCTemp()
        ' There is no early exit on an empty result: the loop adds nothing and the footer step
        ' still runs.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("Ordine", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            With rrcd1
                .AddNew()
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("ScontoCliente").Value = rrcd0.Fields("ScontoCliente").Value
                .Fields("nomesocietà").Value =
                    F_RagioneSociale(.Fields("idContatto").Value)
                .Fields("Indirizzo").Value = rrcd0.Fields("Indirizzo").Value
                .Fields("città").Value = rrcd0.Fields("città").Value
                .Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                .Fields("cap").Value = rrcd0.Fields("cap").Value
                .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                .Fields("NomeSocietàSpedizione").Value =
                    rrcd0.Fields("NomeSocietàSpedizione").Value
                .Fields("IndirizzoSpedizione").Value = rrcd0.Fields("IndirizzoSpedizione").Value
                .Fields("CittàSpedizione").Value = rrcd0.Fields("CittàSpedizione").Value
                .Fields("statooprovinciaSpedizione").Value =
                    rrcd0.Fields("statooprovinciaSpedizione").Value
                .Fields("CapSpedizione").Value = rrcd0.Fields("CapSpedizione").Value
                .Fields("IdStatoSpedizione").Value =
                    rrcd0.Fields("IdStatoSpedizione").Value
                If IsNt(.Fields("NomeSocietàSpedizione").Value) Then
                    .Fields("NomeSocietàSpedizione").Value =
                                        rrcd0.Fields("nomesocietà").Value
                End If
                If IsNt(.Fields("IndirizzoSpedizione").Value) Then
                    .Fields("IndirizzoSpedizione").Value = rrcd0.Fields("Indirizzo").Value
                End If
                If IsNt(.Fields("CittàSpedizione").Value) Then
                    .Fields("CittàSpedizione").Value = rrcd0.Fields("città").Value
                End If
                If IsNt(.Fields("statooprovinciaSpedizione").Value) Then
                    .Fields("statooprovinciaSpedizione").Value = rrcd0.Fields("statooprovincia").Value
                End If
                If IsNt(.Fields("CapSpedizione").Value) Then
                    .Fields("CapSpedizione").Value = rrcd0.Fields("cap").Value
                End If
                If IsNt(.Fields("IdStatoSpedizione").Value) Then
                    .Fields("IdStatoSpedizione").Value = rrcd0.Fields("IdStato").Value
                End If


                .Fields("NomeSocietàAmministrazione").Value =
                    rrcd0.Fields("NomeSocietàAmministrazione").Value
                .Fields("IndirizzoAmministrazione").Value = rrcd0.Fields("IndirizzoAmministrazione").Value
                .Fields("CittàAmministrazione").Value = rrcd0.Fields("CittàAmministrazione").Value
                .Fields("statooprovinciaamministrazione").Value =
                    rrcd0.Fields("statooprovinciaamministrazione").Value
                .Fields("CapAmministrazione").Value = rrcd0.Fields("CapAmministrazione").Value
                .Fields("IdStatoAmministrazione").Value =
                    rrcd0.Fields("IdStatoAmministrazione").Value
                If IsNt(.Fields("NomeSocietàAmministrazione").Value) Then
                    .Fields("NomeSocietàAmministrazione").Value =
                                        rrcd0.Fields("nomesocietà").Value
                End If
                If IsNt(.Fields("IndirizzoAmministrazione").Value) Then
                    .Fields("IndirizzoAmministrazione").Value = rrcd0.Fields("Indirizzo").Value
                End If
                If IsNt(.Fields("CittàAmministrazione").Value) Then
                    .Fields("CittàAmministrazione").Value = rrcd0.Fields("città").Value
                End If
                If IsNt(.Fields("statooprovinciaamministrazione").Value) Then
                    .Fields("statooprovinciaamministrazione").Value = rrcd0.Fields("statooprovincia").Value
                End If
                If IsNt(.Fields("CapAmministrazione").Value) Then
                    .Fields("CapAmministrazione").Value = rrcd0.Fields("cap").Value
                End If
                If IsNt(.Fields("IdStatoAmministrazione").Value) Then
                    .Fields("IdStatoAmministrazione").Value = rrcd0.Fields("IdStato").Value
                End If
                .Fields("DataOrdine").Value = rrcd0.Fields("DataOrdine").Value
                .Fields("idtrasportatore").Value = rrcd0.Fields("idtrasportatore").Value
                .Fields("DataConsegna").Value = rrcd0.Fields("DataConsegna").Value
                .Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                .Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                .Fields("TassoCambio").Value = 1
                .Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                ' Resume Next stays in force for the rest of the loop and the footer step, since
                ' nothing resets the handler in this routine.
                On Error Resume Next
                .Fields("BancaAppoggio").Value = LeggiBanca()
                Id_Cliente = .Fields("idContatto").Value
                .Fields("Idordine").Value = rrcd0.Fields("Idordine").Value
                .Fields("idtipoordine").Value = rrcd0.Fields("idtipoordine").Value
                .Fields("idlistino").Value = rrcd0.Fields("idlistino").Value
                ' idbolla is copied in this range variant only; CreaOrdine leaves it null.
                .Fields("idbolla").Value = rrcd0.Fields("idbolla").Value
                .Fields("QuantitàOrdinata").Value = rrcd0.Fields("QuantitàOrdinata").Value
                .Fields("quantità").Value = rrcd0.Fields("quantità").Value
                .Fields("QuantitàConsegnata").Value = rrcd0.Fields("QuantitàConsegnata").Value
                .Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                .Fields("ImportoValuta").Value = 0
                .Fields("ImportoEuro").Value = rrcd0.Fields("Imponibile").Value
                .Fields("ImportoConsegna").Value = rrcd0.Fields("inconsegna").Value
                .Fields("ImportoConsegnata").Value = rrcd0.Fields("Consegnata").Value
                .Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                .Fields("TraIva1").Value = rrcd0.Fields("TrattamentoIva").Value
                .Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                .Fields("idArticolo").Value = rrcd0.Fields("idArticolo").Value
                .Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
                .Fields("ScontoArt").Value = rrcd0.Fields("ScontoArt").Value
                .Fields("Posizione").Value = rrcd0.Fields("Posizione").Value
                .Fields("tipo").Value = rrcd0.Fields("tipo").Value
                .Fields("Sigla").Value = rrcd0.Fields("Sigla").Value
                .Fields("destraiva").Value = rrcd0.Fields("destraiva").Value
                .Fields("TipoTrattamento").Value = rrcd0.Fields("TipoTrattamento").Value
                .Fields("Iva").Value = 0
                .Update()
                NumeroRiga = NumeroRiga + 1
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()
        ' The footer totals join ordinePiede to the order headers so they can be filtered by
        ' contact and date. Each description is summed across every order in the range.
        sql = "Select "
        sql = sql + vbCrLf & " sum(ordinePiede.prezzo) as imponibile, "
        sql = sql + vbCrLf & " ordinePiede.Descrizione as Descrizione"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " OrdineIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " ordinePiede "
        sql = sql + vbCrLf & " ON OrdineIntestazione.idordine = ordinePiede.idordine "
        sql = sql + vbCrLf & " where "
        ' The footer filter takes the contact chosen by the caller, saved before the loop above
        ' reassigns Id_Cliente for each line.
        If Not (IdClienteFiltro = 999999999) Then
            sql = sql + vbCrLf & " OrdineIntestazione.IdContatto = " & IdClienteFiltro
            sql = sql & vbCrLf & " and "
        End If
        sql = sql + vbCrLf & " OrdineIntestazione.Dataordine between " & StringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql + StringaData(DataFine)
        sql = sql + vbCrLf & " group by"
        sql = sql + vbCrLf & " ordinePiede.Descrizione"
        ' The footer query reads the main database through cn, while the updates below run on the
        ' temporary database.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            If IsNt(rrcd0.Fields("Imponibile").Value) Then

            Else
                ' Uses the same hundredths round trip as CreaOrdine. One range-wide total is
                ' written to every Ordine row, including rows appended before this call.
                importo = CType(rrcd0.Fields("Imponibile").Value * 100, Decimal)
                If rrcd0.Fields("descrizione").Value = "Rimborso Spese Spedizione" Then
                    sql = "update ordine set RmborsoSpedizione = " & CType(importo, String)
                    EseguiSqlCommTmp((sql))

                    sql = "update ordine set RmborsoSpedizione = RmborsoSpedizione/100"
                    EseguiSqlCommTmp((sql))

                End If
                If rrcd0.Fields("descrizione").Value = "Rimborso Spese Incasso" Then

                    sql = "update ordine set RmborsoIncasso = " & CType(importo, String)
                    EseguiSqlCommTmp((sql))

                    sql = "update ordine set RmborsoIncasso = RmborsoIncasso/100"
                    EseguiSqlCommTmp((sql))


                End If
            End If
            rrcd0.MoveNext()
        Loop
        Close_rrcd()

        Exit Sub
Err_Stm:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Resets the delivery-note print tables in the temporary database. Bolla holds one row per
    ''' line with the header, three addresses, quantities, weights and amounts; PiedeBolla holds the
    ''' footer lines. Unlike the order and invoice versions it leaves TotaliIva and ScadenzeFattura
    ''' alone. Drops ignore errors, and a failed CREATE is shown before the routine continues.
    ''' </summary>
    Public Sub CreaStampaBolla()

        On Error Resume Next

        Apri_SCTemp()
        sql = " drop TABLE Bolla"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE PiedeBolla"
        EseguiSqlCommTmp((sql))

        On Error GoTo Errore
        sql = " CREATE TABLE Bolla"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & "     idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & "     IdBolla decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdContatto int NULL,"
        sql = sql & vbCrLf & "     ScontoCliente decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     NomeSocietà nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Indirizzo nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     Città nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvincia nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAP nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStato int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàSpedizione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPSpedizione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoSpedizione int NULL,"
        sql = sql & vbCrLf & "     NomeSocietàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     IndirizzoAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     CittàAmministrazione nvarchar(255) NULL,"
        sql = sql & vbCrLf & "     StatoOProvinciaAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     CAPAmministrazione nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     IdStatoAmministrazione int NULL,"
        sql = sql & vbCrLf & "     Ref_Nr nvarchar(4000) NULL,"
        sql = sql & vbCrLf & "     Scadenze nvarchar(4000) NULL,"
        sql = sql & vbCrLf & "     NumeroTransazione int NULL,"
        sql = sql & vbCrLf & "     DataTransazione datetime NULL,"
        sql = sql & vbCrLf & "     IDConto int NULL,"
        ' idporto defaults to 1 and Numerofattura to 0 when a row is inserted without them.
        sql = sql & vbCrLf & "     idporto int not null default 1,"
        sql = sql & vbCrLf & "     IDTrasportatore int NULL,"
        sql = sql & vbCrLf & "     DataConsegna smalldatetime NULL,"
        sql = sql & vbCrLf & "     Importofattura decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoIva decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     idgruppo int NULL,"
        sql = sql & vbCrLf & "     SezIva int NULL,"
        sql = sql & vbCrLf & "     TipoIva nvarchar(2) NULL,"
        sql = sql & vbCrLf & "     NumeroBolla int NULL,"
        sql = sql & vbCrLf & "     DataBolla datetime NULL,"
        sql = sql & vbCrLf & "     Numerofattura int not NULL default 0,"
        sql = sql & vbCrLf & "     TraIva int NULL,"
        sql = sql & vbCrLf & "     TassoCambio float(53) NULL,"
        sql = sql & vbCrLf & "     idpagamento int NULL,"
        sql = sql & vbCrLf & "     IdOrdine decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     IdTipoOrdine int NULL,"
        sql = sql & vbCrLf & "     Idlistino int NULL,"
        sql = sql & vbCrLf & "     Quantità decimal(19, 4) NULL,"
        ' Quantities and weights have separate rental columns. PesoTotale is stored to 2 decimals,
        ' against 3 for the single weights.
        sql = sql & vbCrLf & "     QuantitàNoleggio decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     Peso decimal(19, 3) not NULL default 0,"
        sql = sql & vbCrLf & "     PesoNoleggio decimal(19, 3) not NULL default 0,"
        sql = sql & vbCrLf & "     PesoTotale decimal(19, 2) not NULL default 0,"
        sql = sql & vbCrLf & "     Prezzo decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     MinimoCiclaggio decimal(19, 2) not NULL default 0,"
        sql = sql & vbCrLf & "     ImportoValuta decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     ImportoEuro decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     AliquotaIva decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     TraIva1 int NULL,"
        sql = sql & vbCrLf & "     QuotaDeduzione decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     idOrdineDettaglio decimal(18, 0) NULL,"
        sql = sql & vbCrLf & "     idArticolo int NULL,"
        sql = sql & vbCrLf & "     ScontoArt decimal(19, 4) not null default 0,"
        sql = sql & vbCrLf & "     unmisura nvarchar(20) NULL,"
        sql = sql & vbCrLf & "     descrizione nvarchar(4000) NULL,"
        sql = sql & vbCrLf & " Posizione int NULL,"
        sql = sql & vbCrLf & " Tipo int NULL, "
        sql = sql & vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql & vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql & vbCrLf & " TipoTrattamento nvarchar(5) NULL,"

        sql = sql & vbCrLf & "     Iva decimal(19, 4) NULL,"
        sql = sql & vbCrLf & "     RmborsoIncasso decimal(19, 4) not NULL default 0 ,"
        sql = sql & vbCrLf & "     RmborsoSpedizione decimal(19, 4) not NULL default 0,"
        sql = sql & vbCrLf & "     BancaAppoggio nvarchar(255) NULL"
        sql = sql & vbCrLf & "     ) "
        ' A failure of this CREATE is reported by Errore, and PiedeBolla is still attempted
        ' afterwards.
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE PiedeBolla "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " descrizione nvarchar(4000) NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Resets the invoice print tables Fattura, TotaliIva, PiedeFattura and ScadenzeFattura in the
    ''' temporary database through EseguiSqlCommTmp. Fattura combines header columns with one set of
    ''' detail columns per row: PrezzoUnitario, AliquotaIvaDet, TraIvaDet and QuotaDeduzionedet.
    ''' CreaFatturaDescrizione fills it with one row per VAT group.
    ''' </summary>
    Public Sub CreaStampaFattura()

        On Error Resume Next

        Apri_SCTemp()
        sql = " drop TABLE Fattura"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE TotaliIva"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE PiedeFattura"
        EseguiSqlCommTmp((sql))

        sql = " drop TABLE ScadenzeFattura"
        EseguiSqlCommTmp((sql))

        On Error GoTo Errore

        sql = " CREATE TABLE Fattura"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & " idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " IdContatto int NULL,"
        ' Company name and city are limited to 50 characters here, against 255 in the order, offer
        ' and delivery-note tables.
        sql = sql & vbCrLf & " NomeSocietà nvarchar (50) NULL,"
        sql = sql & vbCrLf & " Indirizzo nvarchar (255) NULL,"
        sql = sql & vbCrLf & " Città nvarchar (50) NULL,"
        sql = sql & vbCrLf & " StatoOProvincia nvarchar (20) NULL,"
        sql = sql & vbCrLf & " CAP nvarchar (20) NULL,"
        sql = sql & vbCrLf & " IdStato int NULL,"
        sql = sql & vbCrLf & " NumeroTransazione int NULL,"
        sql = sql & vbCrLf & " DataTransazione datetime NULL,"
        sql = sql & vbCrLf & " IDConto int NULL,"
        sql = sql & vbCrLf & " Importofattura decimal (19,2) NULL,"
        sql = sql & vbCrLf & " ImportoIva decimal (19,2) NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " idprogettorendiconto int NULL,"
        sql = sql & vbCrLf & " idgruppo int NULL,"
        sql = sql & vbCrLf & " SezIva int NULL,"
        sql = sql & vbCrLf & " TipoIva nvarchar (2) NULL,"
        ' NumeroFattura is text here. The fill routines store the caller's NumeroFatt string in
        ' it, not a numeric id.
        sql = sql & vbCrLf & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & vbCrLf & " DataFattura datetime NULL,"
        sql = sql & vbCrLf & " TraIva int NULL,"
        sql = sql & vbCrLf & " TassoCambio float NULL,"
        sql = sql & vbCrLf & " IDPagamento float NULL,"
        sql = sql & vbCrLf & " IdSedeCompetenza int NULL,"
        sql = sql & vbCrLf & " IdAttivita int NULL,"
        sql = sql & vbCrLf & " IdBanca int NULL,"
        sql = sql & vbCrLf & " IdFattura decimal (18,0) NULL,"

        sql = sql & vbCrLf & " tipo int NULL,"
        sql = sql & vbCrLf & " Sigla nvarchar (20) NULL,"
        sql = sql & vbCrLf & " destraiva nvarchar (20) NULL,"
        sql = sql & vbCrLf & " descrizione nvarchar(3000) NULL,"
        sql = sql & vbCrLf & " PrezzoUnitario Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " AliquotaIvaDet decimal (19,2) NULL,"
        sql = sql & vbCrLf & " TraIvaDet int  NULL,"
        sql = sql & vbCrLf & " QuotaDeduzionedet float  NULL,"
        sql = sql & vbCrLf & " IdFatturaDettaglio  decimal(18, 0) null"
        sql = sql & vbCrLf & "     )"


        On Error GoTo Errore

        ' Errors from this CREATE and the following ones are shown by Errore, and each later table
        ' is still attempted.
        EseguiSqlCommTmp((sql))


        sql = "CREATE TABLE TotaliIva "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Iva decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Tipo int NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE PiedeFattura "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " descrizione nvarchar(4000) NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        sql = "CREATE TABLE ScadenzeFattura "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " DataScadenza smalldatetime NULL,"
        sql = sql + vbCrLf & " Importo decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " idpagamento int NULL,"
        sql = sql + vbCrLf & " RataNr int NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        EseguiSqlCommTmp((sql))

        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets the tables a credit-note print writes: Fattura with the same layout as in
    ''' CreaStampaFattura, TotaliIva and ScadenzeFattura. Statements run directly through
    ''' cn_temp.Execute instead of EseguiSqlCommTmp. PiedeFattura is neither dropped nor created, so
    ''' a footer table left by an earlier invoice print stays as it is.
    ''' </summary>
    Public Sub CreaStampaNota()
        On Error Resume Next
        Apri_SCTemp()
        sql = " drop TABLE Fattura"
        ' The drops run under Resume Next, so a table that does not exist yet is passed over.
        cn_temp.Execute(sql)
        sql = " drop TABLE TotaliIva"
        cn_temp.Execute(sql)
        sql = " drop TABLE ScadenzeFattura"
        cn_temp.Execute(sql)
        On Error GoTo Errore
        sql = " CREATE TABLE Fattura"
        sql = sql & vbCrLf & "     ("
        sql = sql & vbCrLf & " idAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " IdContatto int NULL,"
        sql = sql & vbCrLf & " NomeSocietà nvarchar (50) NULL,"
        sql = sql & vbCrLf & " Indirizzo nvarchar (255) NULL,"
        sql = sql & vbCrLf & " Città nvarchar (50) NULL,"
        sql = sql & vbCrLf & " StatoOProvincia nvarchar (20) NULL,"
        sql = sql & vbCrLf & " CAP nvarchar (20) NULL,"
        sql = sql & vbCrLf & " IdStato int NULL,"
        sql = sql & vbCrLf & " NumeroTransazione int NULL,"
        sql = sql & vbCrLf & " DataTransazione datetime NULL,"
        sql = sql & vbCrLf & " IDConto int NULL,"
        sql = sql & vbCrLf & " Importofattura decimal (19,2) NULL,"
        sql = sql & vbCrLf & " ImportoIva decimal (19,2) NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " idprogettorendiconto int NULL,"
        sql = sql & vbCrLf & " idgruppo int NULL,"
        sql = sql & vbCrLf & " SezIva int NULL,"
        sql = sql & vbCrLf & " TipoIva nvarchar (2) NULL,"
        sql = sql & vbCrLf & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & vbCrLf & " DataFattura datetime NULL,"
        sql = sql & vbCrLf & " TraIva int NULL,"
        sql = sql & vbCrLf & " TassoCambio float NULL,"
        sql = sql & vbCrLf & " IDPagamento float NULL,"
        sql = sql & vbCrLf & " IdSedeCompetenza int NULL,"
        sql = sql & vbCrLf & " IdAttivita int NULL,"
        sql = sql & vbCrLf & " IdBanca int NULL,"
        sql = sql & vbCrLf & " IdFattura decimal (18,0) NULL,"

        sql = sql & vbCrLf & " tipo int NULL,"
        sql = sql & vbCrLf & " Sigla nvarchar (20) NULL,"
        sql = sql & vbCrLf & " destraiva nvarchar (20) NULL,"
        sql = sql & vbCrLf & " descrizione nvarchar(3000) NULL,"
        sql = sql & vbCrLf & " PrezzoUnitario Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " AliquotaIvaDet decimal (19,2) NULL,"
        sql = sql & vbCrLf & " TraIvaDet int  NULL,"
        sql = sql & vbCrLf & " QuotaDeduzionedet float  NULL,"
        sql = sql & vbCrLf & " IdFatturaDettaglio  decimal(18, 0) null"
        sql = sql & vbCrLf & "     )"


        On Error GoTo Errore
        ' From here a failing CREATE is reported by Errore and the next table is still attempted.
        cn_temp.Execute(sql)

        sql = "CREATE TABLE TotaliIva "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " Aliquota decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Iva decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Imponibile decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " Tipo int NULL, "
        sql = sql + vbCrLf & " Sigla nvarchar(5) NULL, "
        sql = sql + vbCrLf & " DesTraiva nvarchar(25) NULL, "
        sql = sql + vbCrLf & " TipoTrattamento nvarchar(5) NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        cn_temp.Execute(sql)

        sql = "CREATE TABLE ScadenzeFattura "
        sql = sql + vbCrLf & " ("
        sql = sql + vbCrLf & " DataScadenza smalldatetime NULL,"
        sql = sql + vbCrLf & " Importo decimal(19, 4) NULL,"
        sql = sql + vbCrLf & " idpagamento int NULL,"
        sql = sql + vbCrLf & " RataNr int NULL,"
        sql = sql + vbCrLf & " id int NOT NULL IDENTITY (1, 1)"
        sql = sql + vbCrLf & " )"
        cn_temp.Execute(sql)

        Exit Sub
Errore:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the Fattura print table for credit note NumeroNota. It takes header data from
    ''' NotaIntestazione, the optional text from the first NotaDescrizone row, the caller's totals
    ''' ImportoNota and ImportoIva, and the printed number NumeroFatt. It then copies the
    ''' instalments of the matching ClientiCrediti entry into ScadenzeFattura and builds their text
    ''' in Stringa. CreaStampaNota must have recreated Fattura and ScadenzeFattura first, since rows
    ''' are only appended.
    ''' </summary>
    Public Sub CreaNotaDescrizione(ByRef NumeroNota As Double, ByRef DataNota As Date, ByRef ImportoNota As Decimal, ByRef ImportoIva As Decimal, ByRef NumeroFatt As String)


        Dim Quantita As Double
        Dim importo As Double
        On Error GoTo Err_Stm

        sql = "Select "
        sql = sql + vbCrLf & " * "
        sql = sql + vbCrLf & " from "
        sql = sql + vbCrLf & " NotaIntestazione"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " NotaIntestazione.IdNota = " & NumeroNota
        ' rrcd2 holds the note header for the whole copy loop, and each Fattura row repeats its
        ' fields.
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        sql = "Select "
        sql = sql + vbCrLf & " * "
        sql = sql + vbCrLf & " from "
        sql = sql + vbCrLf & " NotaDescrizone"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " IdNota = " & NumeroNota
        ' rrcd3 supplies the description. Only its current first row is read, and when there is
        ' none the description stays null.
        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The amount query has a SUM and no GROUP BY, so it always returns exactly one row, with a
        ' null Importo when no line is above zero. The loop therefore adds one Fattura row. Only
        ' lines with Prezzounitario > 0 count: lines of 100.00, 50.00 and −20.00 give 150.00.
        sql = "Select "
        sql = sql + vbCrLf & " sum(NotaDettaglio.Prezzounitario) as Importo"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " NotaIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " NotaDettaglio "
        sql = sql + vbCrLf & " ON NotaIntestazione.IdNota = NotaDettaglio.IdNota "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " NotaIntestazione.IdNota = " & NumeroNota
        sql = sql + vbCrLf & " and "
        sql = sql + vbCrLf & " NotaDettaglio.Prezzounitario>0 "
        Apri_SCTemp()
        ' The note data is read from the main database through cn and written to the temporary
        ' Fattura table through cn_temp.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("Fattura", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then Exit Sub
        Dim IdNota As Double = rrcd2.Fields("idnota").Value
        Const Riga As Double = 1
        Do Until rrcd0.EOF
            ' Stringa briefly holds the row count; it is reset before the instalment text is
            ' built.
            Stringa = rrcd0.RecordCount
            With rrcd1
                .AddNew()
                .Fields("SezIva").Value = rrcd2.Fields("SezIva").Value
                .Fields("idContatto").Value =
                    rrcd2.Fields("idContatto").Value
                .Fields("nomesocietà").Value =
                    F_RagioneSociale(.Fields("idContatto").Value)
                .Fields("Indirizzo").Value =
                    rrcd2.Fields("Indirizzo").Value
                .Fields("città").Value =
                    rrcd2.Fields("città").Value
                .Fields("statooprovincia").Value =
                    rrcd2.Fields("statooprovincia").Value
                .Fields("cap").Value =
                    rrcd2.Fields("cap").Value
                .Fields("IdStato").Value =
                    rrcd2.Fields("IdStato").Value
                If Not (rrcd3.EOF) Then
                    .Fields("descrizione").Value = rrcd3.Fields("descrizione").Value
                End If

                .Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                .Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
                .Fields("tipoiva").Value = rrcd2.Fields("tipoiva").Value
                .Fields("NumeroFattura").Value = NumeroFatt
                ' DataFattura in the print table takes the note's own date, DataNota.
                .Fields("DataFattura").Value =
                    rrcd2.Fields("DataNota").Value
                .Fields("TraIva").Value = rrcd2.Fields("TraIva").Value
                .Fields("TassoCambio").Value = 1
                .Fields("IDPagamento").Value = rrcd2.Fields("IDPagamento").Value
                .Fields("IdBanca").Value = rrcd2.Fields("IdBanca").Value


                .Fields("ImportoFattura").Value = ImportoNota
                .Fields("ImportoIva").Value = ImportoIva
                ' From here errors are skipped. tipo, Sigla and destraiva are not among the amount
                ' query's columns, so those reads are passed over and the columns stay null. The
                ' mode stays in force through the instalment step until the On Error GoTo near the
                ' end.
                On Error Resume Next
                .Fields("PrezzoUnitario").Value = rrcd0.Fields("importo").Value
                .Fields("tipo").Value = rrcd0.Fields("tipo").Value
                .Fields("Sigla").Value = rrcd0.Fields("Sigla").Value
                .Fields("destraiva").Value = rrcd0.Fields("destraiva").Value


                .Update()
            End With
            rrcd0.MoveNext()

        Loop

        ' rrcd0, rrcd1 and rrcd3 are closed before reuse; rrcd2 stays open until the instalment
        ' query is built.
        rrcd0.Close()
        rrcd1.Close()
        rrcd3.Close()
        Dim RataNr As Double = 0
        Stringa = ""
        Dim importo1 As Decimal
        ' This is a left join from the receivable to its payments. A receivable with no
        ' ClientiIncassi rows still yields one row with null payment fields, which the loop skips,
        ' leaving ScadenzeFattura and Stringa empty.
        sql = "Select "
        sql = sql + vbCrLf & " ClientiIncassi.DataPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.ImportoPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.RataNr, "
        sql = sql + vbCrLf & " ClientiIncassi.IDPagamento "
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " ClientiCrediti"
        sql = sql + vbCrLf & " Left JOIN"
        sql = sql + vbCrLf & " ClientiIncassi "
        sql = sql + vbCrLf & " ON ClientiIncassi.IdDebito = ClientiCrediti.IdDebito "
        Dim IdFattura As Double = Int(Microsoft.VisualBasic.Right(NumeroNota, 6) / 10)
        sql = sql + vbCrLf & " where "
        ' The receivable is found by its printed number and issue date. Quotes in NumeroFatt are
        ' doubled so the literal stays valid, and since no wildcards are added, LIKE matches the
        ' number exactly unless the number itself contains % or _.
        sql = sql + vbCrLf & " ClientiCrediti.NumeroFattura like '" & Replace(NumeroFatt, "'", "''") & "'"
        sql = sql & vbCrLf & " and "
        sql = sql + vbCrLf & " ClientiCrediti.DataEmissione= " & StringaData(DataNota)
        sql = sql + vbCrLf & " order  by"
        sql = sql + vbCrLf & " ClientiIncassi.DataPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.ImportoPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.RataNr, "
        sql = sql + vbCrLf & " ClientiIncassi.IDPagamento "
        ' rrcd2 is closed and reused for the ScadenzeFattura table, so the note header is no
        ' longer available after this point.
        rrcd2.Close()
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Instalments are appended, so ScadenzeFattura must have been emptied by a create routine
        ' beforehand.
        rrcd2.Open("ScadenzeFattura", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Stringa = ""
        Do Until rrcd0.EOF

            If IsNt(rrcd0.Fields("ImportoPagamento").Value) Then
            Else
                With rrcd2

                    .AddNew()
                    .Fields("DataScadenza").Value = rrcd0.Fields("DataPagamento").Value
                    .Fields("importo").Value = rrcd0.Fields("ImportoPagamento").Value
                    .Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                    .Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                    ' Each instalment appends ' Al ', its date, ' € ' and its amount with two
                    ' decimals. Two instalments of 500 give ' Al <date1> € 500.00 Al <date2> €
                    ' 500.00', with the date and number separators of the current locale.
                    Stringa = Stringa & " Al " & rrcd0.Fields("DataPagamento").Value & " € " & FormatNumber(rrcd0.Fields("ImportoPagamento").Value, 2)

                    .Update()

                End With
            End If
            ' This runs for every row, including the ones skipped above, so C_Pagamento ends with
            ' the last row's payment id. A null id makes the assignment fail, and Resume Next
            ' passes over it.
            C_Pagamento = rrcd0.Fields("IDPagamento").Value
            rrcd0.MoveNext()
        Loop
        sql = "update fattura set Scadenze = '" & Stringa & "'"

        On Error GoTo Err_Stm
        Close_rrcd()


        Exit Sub

Err_Stm:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Fills the Fattura print table for invoice NumeroFattura with one row per VAT group of its
    ''' positive detail lines. Each row repeats the header fields from FatturaIntestazione, the
    ''' first FatturaDescrizone text, and the caller's ImportoFattura, ImportoIva and NumeroFatt.
    ''' Then, like the credit-note version, it copies the matching receivable's instalments into
    ''' ScadenzeFattura and builds their text in Stringa. CreaStampaFattura must run first so both
    ''' tables exist and start empty.
    ''' </summary>
    Public Sub CreaFatturaDescrizione(ByRef NumeroFattura As Double, ByRef DataFattura As Date, ByRef ImportoFattura As Decimal, ByRef ImportoIva As Decimal, ByRef NumeroFatt As String)
        Dim Quantita As Double
        Dim importo As Double
        On Error GoTo Err_Stm

        sql = "Select "
        sql = sql + vbCrLf & " * "
        sql = sql + vbCrLf & " from "
        sql = sql + vbCrLf & " FatturaIntestazione"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " FatturaIntestazione.IdFattura = " & NumeroFattura
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        sql = "Select "
        sql = sql + vbCrLf & " * "
        sql = sql + vbCrLf & " from "
        sql = sql + vbCrLf & " FatturaDescrizone"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " IdFattura = " & NumeroFattura
        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Groups by rate, treatment and the treatment's labels. Lines of 100.00 and 50.00 at 22
        ' under one treatment give one row of 150.00, while a line at 10 under the same treatment
        ' gives a second row.
        sql = "Select "
        sql = sql + vbCrLf & " sum(FatturaDettaglio.Prezzounitario) as Importo,"
        sql = sql + vbCrLf & " FatturaDettaglio.AliquotaIva,"
        sql = sql + vbCrLf & " FatturaDettaglio.TraIva AS TrattamentoIva, "
        sql = sql + vbCrLf & " IvaTrattamento.Tipo, "
        sql = sql + vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql + vbCrLf & " IvaTrattamento.Descrizione as DesTraiva, "
        sql = sql + vbCrLf & " IvaTipoTrattamento.Sigla AS TipoTrattamento"
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " IvaTipoTrattamento"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " IvaTrattamento "
        sql = sql + vbCrLf & " ON IvaTipoTrattamento.Tipo = IvaTrattamento.Tipo "
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " FatturaIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " FatturaDettaglio "
        sql = sql + vbCrLf & " ON FatturaIntestazione.IdFattura = FatturaDettaglio.IdFattura "
        ' The joins are inner joins, so positive lines whose TraIva has no treatment record are
        ' missing from every group.
        sql = sql + vbCrLf & " ON IvaTrattamento.IdAutoNumber = FatturaDettaglio.TraIva"
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " FatturaIntestazione.IdFattura = " & NumeroFattura
        sql = sql + vbCrLf & " and "
        sql = sql + vbCrLf & " FatturaDettaglio.Prezzounitario>0 "
        sql = sql + vbCrLf & " group by "
        sql = sql + vbCrLf & " FatturaDettaglio.AliquotaIva,"
        sql = sql + vbCrLf & " FatturaDettaglio.TraIva, "
        sql = sql + vbCrLf & " IvaTrattamento.Tipo, "
        sql = sql + vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql + vbCrLf & " IvaTrattamento.Descrizione, "
        sql = sql + vbCrLf & " IvaTipoTrattamento.Sigla "
        On Error GoTo Err_Stm
        Apri_SCTemp()
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("Fattura", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no positive lines the routine closes the recordsets and returns before the
        ' instalment step, so ScadenzeFattura stays empty too.
        If rrcd0.EOF Then
            Close_rrcd()
            Exit Sub
        End If
        Dim IdFattura As Double = rrcd2.Fields("IdFattura").Value
        Const Riga As Double = 1
        Do Until rrcd0.EOF
            Stringa = rrcd0.RecordCount
            With rrcd1
                .AddNew()
                .Fields("SezIva").Value = rrcd2.Fields("SezIva").Value
                .Fields("idContatto").Value =
                    rrcd2.Fields("idContatto").Value
                .Fields("nomesocietà").Value =
                    F_RagioneSociale(.Fields("idContatto").Value)
                .Fields("Indirizzo").Value =
                    rrcd2.Fields("Indirizzo").Value
                .Fields("città").Value =
                    rrcd2.Fields("città").Value
                .Fields("statooprovincia").Value =
                    rrcd2.Fields("statooprovincia").Value
                .Fields("cap").Value =
                    rrcd2.Fields("cap").Value
                .Fields("IdStato").Value =
                    rrcd2.Fields("IdStato").Value
                If Not (rrcd3.EOF) Then
                    .Fields("descrizione").Value = rrcd3.Fields("descrizione").Value
                End If

                .Fields("numerotransazione").Value = rrcd2.Fields("numerotransazione").Value
                .Fields("dataTransazione").Value = rrcd2.Fields("dataTransazione").Value
                .Fields("tipoiva").Value = rrcd2.Fields("tipoiva").Value
                .Fields("NumeroFattura").Value = NumeroFatt
                .Fields("DataFattura").Value =
                    rrcd2.Fields("DataFattura").Value
                .Fields("TraIva").Value = rrcd2.Fields("TraIva").Value
                .Fields("TassoCambio").Value = 1
                .Fields("IDPagamento").Value = rrcd2.Fields("IDPagamento").Value
                .Fields("IdBanca").Value = rrcd2.Fields("IdBanca").Value


                ' The invoice totals come from the caller, not from the grouped amounts, and are
                ' repeated unchanged on every group row.
                .Fields("ImportoFattura").Value = ImportoFattura
                .Fields("ImportoIva").Value = ImportoIva
                ' Resume Next applies from here through the instalment loop until the On Error
                ' GoTo before Close_rrcd. Failed field reads and closes in that stretch pass
                ' silently.
                On Error Resume Next
                .Fields("PrezzoUnitario").Value = rrcd0.Fields("importo").Value
                .Fields("tipo").Value = rrcd0.Fields("tipo").Value
                .Fields("Sigla").Value = rrcd0.Fields("Sigla").Value
                .Fields("destraiva").Value = rrcd0.Fields("destraiva").Value


                .Update()
            End With
            rrcd0.MoveNext()

        Loop

        ' rrcd3 is released here as the descriptions are no longer needed; rrcd2 still holds the
        ' invoice header until the instalment query is built.
        rrcd0.Close()
        rrcd1.Close()
        rrcd3.Close()
        Dim RataNr As Double = 0
        Stringa = ""
        Dim importo1 As Decimal
        sql = "Select "
        sql = sql + vbCrLf & " ClientiIncassi.DataPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.ImportoPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.RataNr, "
        sql = sql + vbCrLf & " ClientiIncassi.IDPagamento "
        sql = sql + vbCrLf & " FROM "
        sql = sql + vbCrLf & " ClientiCrediti"
        sql = sql + vbCrLf & " Left JOIN"
        sql = sql + vbCrLf & " ClientiIncassi "
        sql = sql + vbCrLf & " ON ClientiIncassi.IdDebito = ClientiCrediti.IdDebito "
        Dim Riferimento As Double = Int(Microsoft.VisualBasic.Right(NumeroFattura, 6) / 10)
        sql = sql + vbCrLf & " where "
        ' The receivable is matched on printed number and issue date, as in the credit-note
        ' version, with quotes doubled in the literal.
        sql = sql + vbCrLf & " ClientiCrediti.NumeroFattura like '" & Replace(NumeroFatt, "'", "''") & "'"
        sql = sql & vbCrLf & " and "
        sql = sql + vbCrLf & " ClientiCrediti.DataEmissione= " & StringaData(DataFattura)
        sql = sql + vbCrLf & " order  by"
        sql = sql + vbCrLf & " ClientiIncassi.DataPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.ImportoPagamento, "
        sql = sql + vbCrLf & " ClientiIncassi.RataNr, "
        sql = sql + vbCrLf & " ClientiIncassi.IDPagamento "
        rrcd2.Close()
        rrcd0.Close()
        ' rrcd0 reads the instalments from the main database while rrcd2 is reopened on the
        ' temporary ScadenzeFattura table.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd2.Open("ScadenzeFattura", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Stringa = ""
        Do Until rrcd0.EOF

            If IsNt(rrcd0.Fields("ImportoPagamento").Value) Then
            Else
                With rrcd2

                    .AddNew()
                    .Fields("DataScadenza").Value = rrcd0.Fields("DataPagamento").Value
                    .Fields("importo").Value = rrcd0.Fields("ImportoPagamento").Value
                    .Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                    .Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                    ' Builds the same ' Al ' date ' € ' amount text as the credit-note version,
                    ' one segment per paid instalment in date order.
                    Stringa = Stringa & " Al " & rrcd0.Fields("DataPagamento").Value & " € " & FormatNumber(rrcd0.Fields("ImportoPagamento").Value, 2)

                    .Update()

                End With
            End If
            ' Each row overwrites C_Pagamento, so after the loop it holds the last row's payment
            ' id.
            C_Pagamento = rrcd0.Fields("IDPagamento").Value
            rrcd0.MoveNext()
        Loop
        sql = "update fattura set Scadenze = '" & Stringa & "'"

        On Error GoTo Err_Stm
        Close_rrcd()


        Exit Sub

Err_Stm:
        ' Don't change this Msgbox. Utile per segnalare gli errori x creazione del database e Table
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns True when delivery notes dated between Datainizio and DataFine contain lines from
    ''' more than one of the idlistino values 1, 2 and 3. Grouping by idlistino makes each value one
    ''' row, so the row count is the number of distinct lists used. Lines only from list 2 give one
    ''' row and False; lines from lists 1 and 3 give two rows and True. No lines give False.
    ''' </summary>
    Public Function Misto(ByRef Datainizio As Date, ByRef DataFine As Date) As Boolean

        Misto = False
        Dim rsBolllist As New ADODB.Recordset
        sql = "select  BolleDettaglio.idlistino from "
        sql = sql + vbCrLf & " BolleIntestazione"
        sql = sql + vbCrLf & " INNER JOIN"
        sql = sql + vbCrLf & " BolleDettaglio "
        sql = sql + vbCrLf & " ON BolleIntestazione.IdBolla = BolleDettaglio.IdBolla "
        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " BolleIntestazione.DataBolla between " & StringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql + StringaData(DataFine)
        ' The contact filter comes from the shared Id_Cliente. It is skipped when IsNt is true for
        ' it or when it holds 999999999, which means all contacts.
        If Not IsNt(Id_Cliente) And Not Id_Cliente = 999999999 Then
            sql = sql & vbCrLf & " and "
            sql = sql + vbCrLf & " BolleIntestazione.idcontatto = " & Id_Cliente
        End If
        sql = sql & vbCrLf & " and "
        ' Only lists 1, 2 and 3 are considered; lines from any other idlistino never count toward
        ' the result.
        sql = sql + vbCrLf & " (BolleDettaglio.idlistino = 1 or BolleDettaglio.idlistino = 2 or BolleDettaglio.idlistino = 3)"
        sql = sql & vbCrLf & " group By BolleDettaglio.idlistino"
        With rsBolllist

            ' No error handler is set in this function, so a failing query raises to the caller
            ' instead of returning False.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' MoveLast takes the cursor to the end before RecordCount is read, so the count
                ' covers every group.
                .MoveLast()
                If .RecordCount > 1 Then Misto = True
            End If

            .Close()
        End With
    End Function
End Module
