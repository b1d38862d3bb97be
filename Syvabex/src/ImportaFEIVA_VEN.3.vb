' Form logic for importing electronic sales invoices. On load it fills the project, site, contact,
' account, payment-terms and VAT-register combos from the database through the shared `sql` string
' and `cn` connection, then calls InitFE to rebuild a per-machine scratch table named FE_Temp plus
' `NomePc`. ImportazioneXML copies every kept line of a text file into the `Testo` field of the
' per-machine table FatturaEl_ plus `NomePc` and, only if every row was written, hands over to
' LeggiFE. Azzera and AzzeraAnagrafica reset the shared `C_` invoice fields and the contact-entry
' controls between records.
Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Translation runs before anything else, then the combos are filled in a fixed order; InitFE
    ''' is the last real step, so the scratch table is rebuilt on every form load.
    ''' </summary>
    Private Sub ImportaFEIVA_VEN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormImportaFEIVA_VEN()
        Dim MascheraProgetto As String
        ' Only the admin-site combo and its label are hidden; ComboSedeAmm is still filled below,
        ' so its data stays available when it is not shown.
        If Funzioni.UsaSedeAmm = False Then
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If

        MascheraProgetto = ".0"

        ' A project counts as open when Chiuso is 0 or NULL. The plain `Chiuso = 0` test would
        ' drop NULL rows, because a comparison with NULL is never true.
        sql = "Select   ID" _
         & vbCrLf & ", titolobreve " _
         & vbCrLf & " FROM  Progetti " _
         & vbCrLf & " where  " _
         & vbCrLf & " (Chiuso =0 Or Chiuso Is NULL)"
        sql = sql & " ORDER BY "
        sql = sql & " TitoloBreve"

        CaricaCB(DCProgetti, sql, "TitoloBreve", "Id")

        CaricaCB(ComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")


        ' A contact is listed when its anagraphic type points to an account with IdMastro 3. The
        ' correlated EXISTS keeps each contact once, even when several joins match, and the
        ' display text is company name, a space and Badge.
        sql = "Select  " _
& vbCrLf & " IdContatto, " _
& vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà " _
& vbCrLf & " FROM contatti " _
& vbCrLf & " Where " _
& vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C " _
& vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica " _
& vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto" _
& vbCrLf & "       WHERE (CO.IdMastro = 3)" _
& vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))" _
& vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")

        ' VB `Like` with `*ipsia*` matches the company name anywhere. In that case payment
        ' contacts are only those of type 42; otherwise a fixed set of types is used, plus any
        ' type above 24.
        If ApriDbSede.Nome_Azienda Like "*ipsia*" Then
            sql = "Select  " _
      & vbCrLf & " IdContatto, " _
              & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà " _
              & vbCrLf & " FROM contatti " _
              & vbCrLf & " Where " _
              & vbCrLf & " idTipoanagrafica = 42 " _
              & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
        Else
            sql = "Select  " _
           & vbCrLf & " IdContatto, " _
                   & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà " _
                   & vbCrLf & " FROM contatti " _
                   & vbCrLf & " Where " _
                   & vbCrLf & " idTipoanagrafica = 1 " _
                   & vbCrLf & " OR idTipoanagrafica = 3 " _
                   & vbCrLf & " OR idTipoanagrafica = 5 " _
                   & vbCrLf & " OR idTipoanagrafica = 9 " _
                   & vbCrLf & " OR idTipoanagrafica = 10 " _
                   & vbCrLf & " OR idTipoanagrafica = 19 " _
                   & vbCrLf & " OR idTipoanagrafica = 21 " _
                   & vbCrLf & " OR idTipoanagrafica > 24 " _
                   & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
        End If

        'Conto
        sql = "SELECT " _
 & vbCrLf & " IDConto"
        ' Option10 sets the label order, code first or name first. The same expression is repeated
        ' in the ORDER BY, so the list is sorted by the text the user sees.
        If Option10.Checked = True Then
            sql = sql & vbCrLf & "  , ContoReport  + ' ' + NomeConto "
        Else
            sql = sql & vbCrLf & "  , NomeConto + ' ' + ContoReport "
        End If

        ' Accounts are limited to project 10000001 and mastro 3, with groups matching 'C.IV.%.1',
        ' where % is the SQL wildcard. For example, 'C.IV.2.1' matches and 'C.IV.2.2' does not.
        sql = sql & vbCrLf & " as NomeConto " _
& vbCrLf & " FROM  Conti  " _
& vbCrLf & " where " _
& vbCrLf & " (IdProgetto = 10000001 and Idmastro = 3 and idGruppi like 'C.IV.%.1')"
        If ApriDbSede.Nome_Azienda Like "*ipsia*" Then
            ' This OR clause has its own parentheses, so it adds mastro-2 accounts rather than
            ' narrowing the first set. With no wildcard, its LIKE behaves as equality.
            sql = sql & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 2 and idGruppi like 'D.VI.I.1')"

        End If
        sql = sql & vbCrLf & " ORDER by "
        If Option10.Checked = True Then
            sql = sql & vbCrLf & " ContoReport  + ' ' + NomeConto "
        Else
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport "
        End If

        CaricaCB(DCBItem, sql, "NomeConto", "IDConto")


        CaricaCondiPagamento()


        ' `NOT intra = 1` also drops registers whose intra is NULL, because NOT of an unknown
        ' result is still unknown. Each label is the first two characters of the id, a space and
        ' the description.
        CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale where NOT intra =1 ORDER BY ivasezionale.id", "descrizione", "id")

        ' The default register is 1. The combo text is loaded with the same label expression used
        ' to fill the list, so it matches one of the entries.
        Sezionale_Iva = 1

        DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)

        ' Combo4 gets two fixed entries, added on each load.
        With Combo4
            .Items.Add("V")
            .Items.Add("AR")
        End With


        C_DataDef = LaDataDef()

        InitFE()


        Exit Sub
        Resume Next
    End Sub

    Private Sub ImportaFEIVA_VEN_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next

    End Sub


    ''' <summary>
    ''' Before Back_Form runs, the cursor is reset so a wait cursor left by an import does not stay
    ''' on screen.
    ''' </summary>
    Private Sub ImportaFEIVA_VEN_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Call Back_Form()
    End Sub

    'Allinserimento nuova riga anagrafica
    Private Sub Azzera()
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        ' With the ids just set to 0, CaricaValore looks up id 0, so the two combos show whatever
        ' that lookup returns instead of the previous record.
        DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        Data.Text = ""
        DataDoc.Text = ""
        L_BadgeCol = False
        C_Stato = 0
        C_ProgettoR = 0
        C_SedeComp = 0
        C_SedeAmm = 0
        C_Contatto = 0
        C_Conto = 0
        C_Valuta = 0
        C_Description = ""
        C_Codice = ""
        DcContatti.Text = ""
        C_CodiceFor = ""
        C_IdPaese = ""
        C_IdParIvaC = ""
        C_FormatoTrasmissione = ""
        C_CodiceDestinatario = ""
        C_CodiceFiscale = ""
        C_NomeSocietà = ""
        C_Nome = ""
        C_cognome = ""
        C_NomeCognome = ""
        C_Indirizzo = ""
        C_CAP = ""
        C_Città = ""
        C_StatoOProvincia = ""
        C_Nazione = ""
        C_IdPaese1 = ""
        C_IdCodice = ""
        C_TipoDocumento = ""
        C_ISOVal = ""
        C_Numero = ""
        C_ImportoTotaleDocumento = 0
        C_Causale = ""

        C_CondizioniPagamento = ""
        C_ModalitaPagamento = ""
        C_ImportoPagamento = 0
        C_IBAN = ""


        C_RitFisc = 0
        C_AliqRF = 0
        C_CausRF = ""
        C_TipoCassa = ""
        C_AlCassa = 0
        C_ImportoCassa = 0
        C_ImponibileCassa = 0
        C_AliquotaIVACassa = 0
        C_RitCassa = ""

        ' `ReDim` without `Preserve` drops every earlier invoice line and leaves each array with
        ' one slot at index 0. All twelve line arrays are resized together, so they stay the same
        ' length.
        ReDim C_NumeroLinea(0)
        ReDim C_Descrizione(0)
        ReDim C_Quantita(0)
        ReDim C_PrezzoUnitario(0)
        ReDim C_PrezzoTotale(0)
        ReDim C_AliquotaIVA(0)
        ReDim C_AliquotaIVAP(0)
        ReDim C_Imposta(0)
        ReDim C_EsigibilitaIVA(0)
        ReDim C_RiferimentoNormativo(0)
        ReDim C_ImponibileImporto(0)
        ReDim C_ImpRF(0)
    End Sub

    Private Sub AzzeraAnagrafica()
        ' On Error Resume Next lets each later reset run even if one control or lookup raises an
        ' error.
        On Error Resume Next
        ' DataTipoAnagr gets the back colour of DataPagamto and is enabled again, which undoes any
        ' locked look it was given earlier.
        DataTipoAnagr.BackColor = DataPagamto.BackColor
        DataTipoAnagr.Enabled = True
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        C_Contatto = 0
        DcContatti.Text = ""
        C_Pagamento = 0
        Nomesocietà.Text = ""
        Indirizzo.Text = ""
        DataCombo1.Text = ""
        statooprovincia.Text = ""
        Cap.Text = ""
        DataCombo2.Text = ""
        C_Tipo_Contatto = 0
        DataTipoAnagr.Text = ""
        Indirizzopostaelettronica.Text = ""
        Fax.Text = ""
        TelefonoUfficio.Text = ""
        Codice_fiscale.Text = ""
        p_iva.Text = ""
        Badge.Text = ""
        Abi.Text = ""
        Cab.Text = ""
        C_Corrente.Text = ""
        Cin.Text = ""
        IBAN.Text = ""
        Intestatario.Text = ""

        IBAN.Text = ""
        Cin.Text = ""
        Abi.Text = ""

        Cab.Text = ""
        C_Corrente.Text = ""
        C_ContoIrpef = 0
        C_ContoCassa = 0
    End Sub


    Private Sub InitFE()
        On Error Resume Next
        ' Cerco se la tabella di appoggio esiste, se esiste
        ' la svuoto
        sql = "DROP table FE_Temp" & NomePc
        cn.Execute(sql)
        ' From here on, a failure in CREATE shows the error, saves the statement with
        ' SalvaInTxtComando, then resumes at Exit Sub.
        On Error GoTo pigrecuo
        sql = "CREATE table FE_Temp" & NomePc

        sql = sql & vbCrLf & " (Id Int NULL"

        sql = sql & vbCrLf & " , IdPaese nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdCodice NVarchar(20) NULL"
        sql = sql & vbCrLf & " , FormatoTrasmissione nvarchar(10) NULL"
        sql = sql & vbCrLf & " , CodiceDestinatario nvarchar(50) NULL"
        sql = sql & vbCrLf & " , PartitaIva nvarchar(13) NULL"

        sql = sql & vbCrLf & " , CodiceFiscale nvarchar(16) NULL"
        sql = sql & vbCrLf & " , NomeSocietà nvarchar(50) NULL"
        sql = sql & vbCrLf & " , Indirizzo nvarchar(255) NULL"
        sql = sql & vbCrLf & " , CAP nvarchar(20) NULL"
        sql = sql & vbCrLf & " , Città nvarchar(50) NULL"
        sql = sql & vbCrLf & " , StatoOProvincia nvarchar(20) NULL"
        sql = sql & vbCrLf & " , Nazione nvarchar(2) NULL"

        sql = sql & vbCrLf & " , IdPaesePIVA nvarchar(2) NULL"
        sql = sql & vbCrLf & " , IdParIvaC nvarchar(20) NULL"

        sql = sql & vbCrLf & " , TipoDocumento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , ISOVal nvarchar(4) NULL"
        sql = sql & vbCrLf & " , Data smalldatetime NULL"
        sql = sql & vbCrLf & " , Numero nvarchar(50) NULL"
        sql = sql & vbCrLf & " , ImportoTotaleDocumento Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Causale nvarchar(250) NULL"

        sql = sql & vbCrLf & " , NumeroLinea Int NULL"
        sql = sql & vbCrLf & " , Descrizione nvarchar(MAX) NULL"
        sql = sql & vbCrLf & " , Quantita Decimal(18,2) NULL"

        sql = sql & vbCrLf & " , PrezzoUnitario Decimal(18,2) NULL"

        sql = sql & vbCrLf & " , PrezzoTotale Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AliquotaIVA Decimal(4,2) NULL"
        sql = sql & vbCrLf & " , QuotaIVA Decimal(18,2) NULL"

        sql = sql & vbCrLf & " , ImpRF nvarchar(10) NULL"
        sql = sql & vbCrLf & " , RitFisc Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AlRitFisc Decimal(6,2) NULL"
        sql = sql & vbCrLf & " , CausaleRF nvarchar(10) NULL"


        sql = sql & vbCrLf & " , TipoCassa nvarchar(10) NULL"
        sql = sql & vbCrLf & " , AlCassa Decimal(6,2) NULL"
        sql = sql & vbCrLf & " , ImportoCassa Decimal(18,2) NULL"

        sql = sql & vbCrLf & " , ImponibileCassa Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AliquotaIVACassa Decimal(6,2) NULL"

        sql = sql & vbCrLf & " , RitCassa nvarchar(10) NULL"

        sql = sql & vbCrLf & " , IdContoCassa int NULL"

        sql = sql & vbCrLf & " , IdContoRF  int NULL"

        sql = sql & vbCrLf & " , AliquotaIVAT Decimal(4,2) NULL"
        sql = sql & vbCrLf & " , ImponibileImporto Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Imposta Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , EsigibilitaIVA nvarchar(5) NULL"
        sql = sql & vbCrLf & " , RiferimentoNormativo nvarchar(100) NULL"

        '<DatiPagamento>
        sql = sql & vbCrLf & " , CondizioniPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , ModalitaPagamento nvarchar(4) NULL"
        sql = sql & vbCrLf & " , DataScadenzaPagamento smalldatetime NULL"
        sql = sql & vbCrLf & " , ImportoPagamento Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , IBAN nvarchar(50) NULL"

        sql = sql & vbCrLf & " , DataTransazione smalldatetime NULL"
        sql = sql & vbCrLf & " , DataReport smalldatetime NULL"

        sql = sql & vbCrLf & " , NumeroFatturaIva INT NULL"
        sql = sql & vbCrLf & " , SezIva INT NULL"

        sql = sql & vbCrLf & " , NumeroTransazione INT NULL"
        sql = sql & vbCrLf & " , IdSede INT NULL"
        sql = sql & vbCrLf & " , IdContatto INT NULL"
        sql = sql & vbCrLf & " , IdValuta INT NULL"
        sql = sql & vbCrLf & " , IdProgettoRendiconto INT NULL"
        sql = sql & vbCrLf & " , IdProgetto INT NULL"
        sql = sql & vbCrLf & " , IdConto INT NULL"
        sql = sql & vbCrLf & " , IdGruppo INT NULL"
        sql = sql & vbCrLf & " , IdContoIva INT NULL"
        sql = sql & vbCrLf & " , IdSedeComp INT NULL"
        sql = sql & vbCrLf & " , IdSedeAmm INT NULL"

        sql = sql & vbCrLf & " , IdPagamento INT NULL"

        sql = sql & vbCrLf & " , TipoIva nvarchar(2) NULL"

        sql = sql & vbCrLf & " , IdTraiva INT NULL"

        sql = sql & vbCrLf & " , QuotaDeduzione  float NULL"
        ' Deducibile is the one NOT NULL column. Its default of 1 fills it for any row inserted
        ' without a value.
        sql = sql & vbCrLf & " , Deducibile  Bit Not Null Default 1"
        sql = sql & vbCrLf & " , QuotaIvaDed  Decimal(18,2) NULL"

        '</DatiPagamento>
        sql = sql & vbCrLf & " , IdContattoBadge  int NULL"
        sql = sql & vbCrLf & " , Badge  NVarchar(20) NULL"


        sql = sql & vbCrLf & ")"

        On Error GoTo pigrecuo
        cn.Execute(sql)

        Exit Sub
pigrecuo:
        MsgBox(Err.Description)

        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' Nometxt is passed ByRef but never assigned here. Each physical line becomes at most one row,
    ''' so a file whose content is all on one line ends up as a single row.
    ''' </summary>
    Sub ImportazioneXML(ByRef Nometxt As String)
        Dim Stringa1 As String


        NomeTabella = "FatturaEl_" & NomePc
        ' `rs` and `rrcd1` are the same object, so closing `rrcd1` closes what `rs` opened. The
        ' keyset cursor with pessimistic locking lets AddNew and Update write rows one at a time.
        Dim rs As ADODB.Recordset = rrcd1
        rs.Open(NomeTabella, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                     ADODB.LockTypeEnum.adLockPessimistic)


        ' While the file is being opened and its first line read, errors go to ERR_CSV; after
        ' that, a failed row goes to ERR_UPDATED.
        On Error GoTo ERR_CSV
        objStreamReader = New System.IO.StreamReader(Nometxt)


        Stringa1 = objStreamReader.ReadLine()
        On Error GoTo ERR_UPDATED
        Stringa = Stringa1

        ' Tabs are removed before trimming, so indentation made of tabs and spaces is stripped.
        ' Only lines for which IsNt is False are stored, so the row count can be lower than the
        ' line count.
        Stringa = Replace(Stringa, vbTab, "")
        Stringa = Trim(Stringa)
        If Not IsNt(Stringa) Then
            rs.AddNew()

            rs.Fields("Testo").Value = Trim(Stringa)
            rs.Update()
        End If

        ' The first line was handled before the loop, and the loop runs until EndOfStream. On an
        ' empty file, ReadLine returns Nothing and the loop body never runs.
        Do While objStreamReader.EndOfStream = False
            Stringa1 = objStreamReader.ReadLine()

            Stringa = Stringa1
            Stringa = Replace(Stringa, vbTab, "")
            Stringa = Trim(Stringa)
            If Not IsNt(Stringa) Then
                rs.AddNew()

                rs.Fields("Testo").Value = Trim(Stringa)
                rs.Update()

            End If

        Loop
        objStreamReader.Close()
        ' Each row is saved by its own Update, so all rows are in the table before the recordset
        ' is closed and LeggiFE is called.
        rs = Nothing
        rrcd1.Close()
        LeggiFE()
        Exit Sub

' This label is reached when adding a row fails. The message is shown, the file and the
' recordset are released, the rows written so far are deleted (so the caller finds no records)
' and LeggiFE is not run.
ERR_UPDATED:
        MsgBox(Err.Description)
        objStreamReader.Close()
        ' A pending AddNew is cancelled first so Close does not fail while an edit is open.
        If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        rs = Nothing


        rrcd1.Close()
        cn.Execute("DELETE FROM " & NomeTabella)

        Exit Sub
' If the file cannot be opened or read, the message is shown, the file and the recordset are
' released and LeggiFE is not run.
ERR_CSV:
        MsgBox(Err.Description)
        ' The check avoids calling Close on a field that was never given a reader.
        If objStreamReader IsNot Nothing Then objStreamReader.Close()
        rs = Nothing
        rrcd1.Close()
        Exit Sub

    End Sub

End Class
