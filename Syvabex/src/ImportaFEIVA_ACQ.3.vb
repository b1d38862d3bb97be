' Fills the form's lookup lists from the database, clears the per-document state held in C_
' fields, arrays and form controls, and prepares a per-machine scratch table for imported
' purchase-invoice data. On Load it fills the project, site, contact, account, payment-condition
' and sezionale lists and selects sezionale 1. It then calls InitFE, which drops and recreates the
' table named FE_Temp followed by ApriDbSede.NomePc. Azzera clears the document header, line,
' payment, withholding and fund state, while AzzeraAnagrafica clears only the contact, address and
' bank controls. Every query is built in the shared VariabiliComuni.sql string, so each new query
' overwrites the previous text.
Partial Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Azzera and AzzeraAnagrafica empty DataPag and set DcConto and DCBItem to the text
    ''' CaricaValore returns for id 0.
    ''' </summary>
    Public WithEvents DataPag As System.Windows.Forms.TextBox
    Public WithEvents Label42 As System.Windows.Forms.Label
    Public WithEvents DcConto As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As ComboBox
    Public WithEvents Command2 As Button
    Public WithEvents DataGrid6 As DataGridView
    Public WithEvents Label43 As Label
    Public WithEvents RitCassa As TextBox
    Public WithEvents Label44 As Label
    Public WithEvents RitFisc As TextBox
    Public WithEvents Label33 As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label4 As Label

    ''' <summary>
    ''' Runs the list loads in order and calls InitFE last, so the scratch table is dropped and
    ''' rebuilt every time the form loads.
    ''' </summary>
    Private Sub ImportaFEIVA_ACQ_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormImportaFEIVA_ACQ()
        ' The administrative-site combo and its label are only hidden, so ComboSedeAmm is still
        ' filled below whatever UsaSedeAmm returns.
        If Not Funzioni.UsaSedeAmm() Then
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If
        ' Lists projects whose Chiuso is 0 or NULL, so a project with no Chiuso value counts as
        ' open.
        VariabiliComuni.sql = "Select   ID"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ", titolobreve "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  Progetti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (Chiuso =0 Or Chiuso Is NULL)"
        ' No vbCrLf is added here, so the leading space is what keeps ORDER BY apart from the
        ' closing parenthesis.
        VariabiliComuni.sql = VariabiliComuni.sql & " ORDER BY "
        VariabiliComuni.sql = VariabiliComuni.sql & " TitoloBreve"
        ' The last two arguments name the display column and the value column, matching the
        ' aliases in the SELECT.
        CaricaValoriControlli.CaricaCB(DCProgetti, VariabiliComuni.sql, "TitoloBreve", "Id")
        ' Both site combos use the same query ordered by città, so they offer identical entries.
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        VariabiliComuni.sql = "Select  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IdContatto, "
        ' In SQL Server, + with a NULL operand normally gives NULL, so a NULL Badge is read
        ' as an empty string here.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM contatti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Where "
        ' The correlated EXISTS keeps only contacts whose anagraphic type points to an account in
        ' mastro 2, matching on IdContatto against the outer contatti row.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Exists ( SELECT  C.IdContatto FROM    contatti C "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       WHERE (CO.IdMastro = 2)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaValoriControlli.CaricaCB2(DcContatti, VariabiliComuni.sql, "nomesocietà", "idcontatto")
        ' VB Like with * on both sides matches "ipsia" anywhere in the company name; under the
        ' default binary comparison the match is case-sensitive.
        If ApriDbSede.Nome_Azienda Like "*ipsia*" Then
            VariabiliComuni.sql = "Select  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IdContatto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM contatti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Where "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idTipoanagrafica = 42 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            ' For this branch DcConto offers only contacts whose idTipoanagrafica is exactly 42.
            CaricaValoriControlli.CaricaCB2(DcConto, VariabiliComuni.sql, "nomesocietà", "idcontatto")
        Else
            ' Otherwise DcConto offers contacts of types 1, 3, 5, 9, 10, 19 and 21 plus any type
            ' above 24. For example, type 22 is left out and type 25 is included.
            VariabiliComuni.sql = "Select  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IdContatto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM contatti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "Where "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idTipoanagrafica = 1 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 3 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 5 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 9 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 10 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 19 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica = 21 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR idTipoanagrafica > 24 "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaValoriControlli.CaricaCB2(DcConto, VariabiliComuni.sql, "nomesocietà", "idcontatto")
        End If
        ' Option10 decides the order of ContoReport and NomeConto both in the shown text and in
        ' the ORDER BY, so the two branches must stay in step. For example, NomeConto "Banca" and
        ' ContoReport "C01" give "C01 Banca" when it is checked and "Banca C01" when it is not.
        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " IDConto"
        If Option10.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , ContoReport  + ' ' + NomeConto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "  , NomeConto + ' ' + ContoReport "
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " as NomeConto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  Conti  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        ' In SQL LIKE, % matches any run of characters, so a group such as 'C.IV.2.1' matches,
        ' while 'C.IV.2.2' does not because the pattern must end in .1.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (IdProgetto = 10000001 and Idmastro = 3 and idGruppi like 'C.IV.%.1')"
        If ApriDbSede.Nome_Azienda Like "*ipsia*" Then
            ' This extra branch is added only for the same company-name match as above; its
            ' pattern has no wildcard, so idGruppi must equal 'D.VI.I.1' exactly.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " OR (IdProgetto = 10000001 and Idmastro = 2 and idGruppi like 'D.VI.I.1')"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER by "
        If Option10.Checked Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ContoReport  + ' ' + NomeConto "
        Else
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeConto + ' ' + ContoReport "
        End If
        CaricaValoriControlli.CaricaCB(DCBItem, VariabiliComuni.sql, "NomeConto", "IDConto")
        CaricaCondiPagamento()
        ' NOT intra = 1 also drops rows whose intra is NULL, because the comparison is unknown in
        ' SQL. LEFT(..., 2) shows at most two digits of the id: 1 gives "1 ", 12 gives "12 " and
        ' 123 also gives "12 ".
        CaricaValoriControlli.CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale where NOT intra =1 ORDER BY ivasezionale.id", "descrizione", "id")
        Sezionale_Iva = 1
        ' The displayed text is looked up with the same LEFT/CAST expression as the list, so the
        ' default sezionale 1 shows exactly as its entry in DCSezionale.
        DCSezionale.Text = CaricaValoriControlli.CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)
        ' Adds A and AR on every Load without clearing the list first.
        With Combo4
            .Items.Add("A")
            .Items.Add("AR")
        End With
        C_DataDef = Funzioni_datadefinitiva.LaDataDef()
        InitFE()
        Exit Sub
        Resume Next
    End Sub

    Private Sub ImportaFEIVA_ACQ_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Restores the default cursor before calling TreatForms.Back_Form, so a wait cursor set
    ''' earlier does not remain after the form closes.
    ''' </summary>
    Private Sub ImportaFEIVA_ACQ_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        System.Windows.Forms.Cursor.Current = Cursors.Default
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Resets all per-document state before the next invoice is read. It does not touch the address
    ''' and bank controls, which AzzeraAnagrafica clears.
    ''' </summary>
    Private Sub Azzera()
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        ' With both ids set to 0 just above, the combo text becomes whatever CaricaValore returns
        ' for id 0.
        DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        ' Clears the posting and document dates along with the header values that follow.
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
        ' Withholding and fund amounts go back to 0, and their cause and type codes go back to
        ' empty strings.
        C_RitFisc = 0
        C_AliqRF = 0
        C_CausRF = ""
        C_TipoCassa = ""
        C_AlCassa = 0
        C_ImportoCassa = 0
        C_ImponibileCassa = 0
        C_AliquotaIVACassa = 0
        C_RitCassa = ""
        ' ReDim without Preserve discards the old line values and leaves each array with one
        ' element at index 0. Every array below is resized the same way so the line arrays keep
        ' equal lengths.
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

    ''' <summary>
    ''' On Error Resume Next lets every later assignment run even if one control or lookup raises an
    ''' error.
    ''' </summary>
    Private Sub AzzeraAnagrafica()
        On Error Resume Next
        ' Copies the background colour of DataPagamto and re-enables DataTipoAnagr, returning it
        ' to the same look as an editable field.
        DataTipoAnagr.BackColor = DataPagamto.BackColor
        DataTipoAnagr.Enabled = True
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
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
        ' Also resets the IRPEF and fund account ids, which Azzera leaves unchanged.
        C_ContoIrpef = 0
        C_ContoCassa = 0
    End Sub

    ''' <summary>
    ''' Builds the scratch table with one column for each header, line, VAT, withholding, fund,
    ''' payment and posting value. The table name ends with the machine name, so each computer works
    ''' in its own table.
    ''' </summary>
    Private Sub InitFE()
        ' The DROP fails when the table does not exist yet, and Resume Next ignores that error so
        ' the CREATE still runs.
        On Error Resume Next
        VariabiliComuni.sql = "DROP table FE_Temp" & ApriDbSede.NomePc
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)
        ' From here on, any error jumps to Errore instead of being ignored silently.
        On Error GoTo Errore
        VariabiliComuni.sql = "CREATE table FE_Temp" & ApriDbSede.NomePc
        VariabiliComuni.sql &= vbCrLf & " (Id Int NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdPaese nvarchar(2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdCodice NVarchar(20) NULL"
        VariabiliComuni.sql &= vbCrLf & " , FormatoTrasmissione nvarchar(10) NULL"
        VariabiliComuni.sql &= vbCrLf & " , CodiceDestinatario nvarchar(50) NULL"
        VariabiliComuni.sql &= vbCrLf & " , PartitaIva nvarchar(13) NULL"
        VariabiliComuni.sql &= vbCrLf & " , CodiceFiscale nvarchar(16) NULL"
        VariabiliComuni.sql &= vbCrLf & " , NomeSocietà nvarchar(50) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Indirizzo nvarchar(255) NULL"
        VariabiliComuni.sql &= vbCrLf & " , CAP nvarchar(20) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Città nvarchar(50) NULL"
        VariabiliComuni.sql &= vbCrLf & " , StatoOProvincia nvarchar(20) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Nazione nvarchar(2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdPaesePIVA nvarchar(2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdParIvaC nvarchar(20) NULL"
        VariabiliComuni.sql &= vbCrLf & " , TipoDocumento nvarchar(4) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ISOVal nvarchar(4) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Data smalldatetime NULL"
        VariabiliComuni.sql &= vbCrLf & " , Numero nvarchar(50) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImportoTotaleDocumento Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Causale nvarchar(250) NULL"
        VariabiliComuni.sql &= vbCrLf & " , NumeroLinea Int NULL"
        VariabiliComuni.sql &= vbCrLf & " , Descrizione nvarchar(MAX) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Quantita Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , PrezzoUnitario Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , PrezzoTotale Decimal(18,2) NULL"
        ' Decimal(4,2) allows at most 99.99, so a rate such as 22.00 fits; the Decimal(6,2) rate
        ' columns allow up to 9999.99.
        VariabiliComuni.sql &= vbCrLf & " , AliquotaIVA Decimal(4,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , QuotaIVA Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImpRF nvarchar(10) NULL"
        VariabiliComuni.sql &= vbCrLf & " , RitFisc Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , AlRitFisc Decimal(6,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , CausaleRF nvarchar(10) NULL"
        VariabiliComuni.sql &= vbCrLf & " , TipoCassa nvarchar(10) NULL"
        VariabiliComuni.sql &= vbCrLf & " , AlCassa Decimal(6,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImportoCassa Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImponibileCassa Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , AliquotaIVACassa Decimal(6,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , RitCassa nvarchar(10) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdContoCassa int NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdContoRF  int NULL"
        VariabiliComuni.sql &= vbCrLf & " , AliquotaIVAT Decimal(4,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImponibileImporto Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , Imposta Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , EsigibilitaIVA nvarchar(5) NULL"
        VariabiliComuni.sql &= vbCrLf & " , RiferimentoNormativo nvarchar(100) NULL"
        VariabiliComuni.sql &= vbCrLf & " , CondizioniPagamento nvarchar(4) NULL"
        VariabiliComuni.sql &= vbCrLf & " , ModalitaPagamento nvarchar(4) NULL"
        VariabiliComuni.sql &= vbCrLf & " , DataScadenzaPagamento smalldatetime NULL"
        VariabiliComuni.sql &= vbCrLf & " , ImportoPagamento Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IBAN nvarchar(50) NULL"
        VariabiliComuni.sql &= vbCrLf & " , DataTransazione smalldatetime NULL"
        VariabiliComuni.sql &= vbCrLf & " , DataReport smalldatetime NULL"
        VariabiliComuni.sql &= vbCrLf & " , NumeroFatturaIva INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , SezIva INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , NumeroTransazione INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdSede INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdContatto INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdValuta INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdProgettoRendiconto INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdProgetto INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdConto INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdGruppo INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdContoIva INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdSedeComp INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdSedeAmm INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdPagamento INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , TipoIva nvarchar(2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdTraiva INT NULL"
        VariabiliComuni.sql &= vbCrLf & " , QuotaDeduzione  float NULL"
        ' Deducibile is the only NOT NULL column, so an insert that leaves it out gets 1.
        VariabiliComuni.sql &= vbCrLf & " , Deducibile  Bit Not Null Default 1"
        VariabiliComuni.sql &= vbCrLf & " , QuotaIvaDed  Decimal(18,2) NULL"
        VariabiliComuni.sql &= vbCrLf & " , IdContattoBadge  int NULL"
        VariabiliComuni.sql &= vbCrLf & " , Badge  NVarchar(20) NULL"
        VariabiliComuni.sql &= vbCrLf & ")"
        On Error GoTo Errore
        ModuliUniversali.cn.Execute(VariabiliComuni.sql)
        Exit Sub
' Shows the error text and passes the failing SQL to SalvaInTxtComando. Resume Next then continues
' after the failing Execute, which reaches Exit Sub.
Errore:
        MsgBox(Err.Description)
        ModuliUniversali.SalvaInTxtComando(VariabiliComuni.sql)
        Resume Next
    End Sub
End Class
