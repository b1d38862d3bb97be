' Copies rows into twenty tables of the database named by NomeArchivio, with one INSERT … SELECT
' statement per table, run in a fixed order. Each block builds its statement in the shared sql
' variable and lets S_Da supply the text after the column list. For most tables it then calls
' Accendi with the table name and passes the finished text to F_EseguiSpExportArc. A failed
' execution or any run-time error sets the shared ErrArchivia flag but does not stop the run, so
' every later table is still attempted. The caller learns of trouble only from that flag, or from
' the message boxes the error handler shows.
Partial Module EsportaInArchivio1
    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads NomeArchivio and writes sql and
    ''' ErrArchivia, none of which is declared in this procedure, so a caller must set NomeArchivio
    ''' before calling. Nothing here ever sets ErrArchivia back to False, so a caller that wants the
    ''' flag to reflect only this run has to clear it beforehand.
    ''' </summary>
    Public Sub EsportaArchivio3()
        On Error Resume Next
        ' From here on, any run-time error jumps to errori. That handler shows the error together
        ' with the current sql text, sets ErrArchivia, and resumes at the statement after the
        ' failing one. This is why an exception while building or running one table's statement
        ' does not keep the later tables from being exported.
        On Error GoTo errori
        ' Doubling every closing bracket keeps the database name a valid bracketed identifier even
        ' if it contains one: a name like Arc]X becomes [Arc]]X]. Without this, such a name would
        ' end the identifier early and break the statement. Every block repeats the same escaping,
        ' and the schema is always dbo.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[IvaAliquotaStandard]("
        ' Each column sits on its own line after vbCrLf, so the text shown by the error handler
        ' lists one column per line and can be matched against the table when an insert fails.
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [idtipo],"
        sql = sql & vbCrLf & "   [aliquota],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [detrazione]"
        ' INSERT … SELECT pairs columns by position, not by name. The select list below must
        ' therefore repeat the insert list in the same order and with the same count, five columns
        ' here. Adding, removing or reordering a column on one side only would shift values into
        ' the wrong columns or make the statement fail.
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [idtipo],"
        sql = sql & vbCrLf & "   [aliquota],"
        sql = sql & vbCrLf & "   [Sigla],"
        sql = sql & vbCrLf & "   [detrazione]"
        ' Whatever S_Da returns follows the last selected column directly, so it decides where the
        ' selected rows come from and which ones are taken. It receives the table name and one
        ' column from that table's list; the second argument differs per table. The leading vbCrLf
        ' keeps the last column name from running into the returned text.
        sql = sql & vbCrLf & S_Da("IvaAliquotaStandard", "IdAutonumber")
        ' Accendi receives the table's name just before the statement is run. Not every table in
        ' this procedure gets this call.
        Call Accendi("IvaAliquotaStandard")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ' A False result from F_EseguiSpExportArc only raises the flag. Execution then
            ' continues with the next table, so several tables may fail in one run while the flag
            ' records only that at least one did.
            ErrArchivia = True
        End If
        ' The same sql variable is overwritten here, so the previous table's statement is lost
        ' once this line runs. The leading space before Insert does not change the statement. Two
        ' columns are copied for IvaTraCorrispettivi.
        sql = " Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[IvaTraCorrispettivi] ("
        sql = sql & vbCrLf & "[IdAutoNumber] ,"
        sql = sql & vbCrLf & "[idtipo] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [idtipo]"
        ' IdAutonumber is passed even though the lists spell it IdAutoNumber.
        sql = sql & vbCrLf & S_Da("IvaTraCorrispettivi", "IdAutonumber")
        'TENTATIVO BUTTO SU ARCHIVIO
        Call Accendi("IvaTraCorrispettivi")
        ' The result is handled the same way as the first table's: a failure marks ErrArchivia and
        ' the run moves on.
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Twelve columns on each side for cashbalance, from Date through Idprogetto. Date and
        ' Description are written in brackets like every other name, which keeps them valid
        ' identifiers whatever the words mean to the database.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[cashbalance]("
        sql = sql & vbCrLf & "   [Date],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Bank],"
        sql = sql & vbCrLf & "   [Cash],"
        sql = sql & vbCrLf & "   [CashOnField],"
        sql = sql & vbCrLf & "   [Suspenses],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Idprogetto]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [Date],"
        sql = sql & vbCrLf & "   [Description] ,"
        sql = sql & vbCrLf & "   [Bank],"
        sql = sql & vbCrLf & "   [Cash],"
        sql = sql & vbCrLf & "   [CashOnField],"
        sql = sql & vbCrLf & "   [Suspenses],"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [Idprogetto]"
        ' This is the first table whose S_Da column is ComodoAutoNumberSede rather than an
        ' IdAutoNumber-style column, although both appear in the list.
        sql = sql & vbCrLf & S_Da("cashbalance", "ComodoAutoNumberSede")
        ' The call order here matches most blocks: statement built, Accendi, then execution.
        Call Accendi("cashbalance")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If

        ' NotaIntestazione is the widest table here, with forty-one columns on each side, so it is
        ' the block where the insert and select lists are most likely to drift apart during edits.
        ' Both lists must stay identical line for line.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[NotaIntestazione]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [IdContatto],"
        ' Names such as NomeSocietà and Città contain accented letters. The source file's encoding
        ' must preserve them exactly, or the column names sent to the database will not match.
        sql = sql & vbCrLf & "   [NomeSocietà] ,"
        sql = sql & vbCrLf & "   [Indirizzo],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [NomeSocietàSpedizione] ,"
        sql = sql & vbCrLf & "   [IndirizzoSpedizione],"
        sql = sql & vbCrLf & "   [CittàSpedizione] ,"
        sql = sql & vbCrLf & "   [StatoOProvinciaSpedizione],"
        sql = sql & vbCrLf & "   [CAPSpedizione],"
        sql = sql & vbCrLf & "   [IdStatoSpedizione],"
        sql = sql & vbCrLf & "   [NomeSocietàAmministrazione] ,"
        sql = sql & vbCrLf & "   [IndirizzoAmministrazione],"
        sql = sql & vbCrLf & "   [CittàAmministrazione] ,"
        sql = sql & vbCrLf & "   [StatoOProvinciaAmministrazione],"
        sql = sql & vbCrLf & "   [CAPAmministrazione],"
        sql = sql & vbCrLf & "   [IdStatoAmministrazione],"
        ' Ref_Nr and several later names carry a space before the comma; inside the generated text
        ' that whitespace has no effect.
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ImportoNota] ,"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [SezIva],"
        sql = sql & vbCrLf & "   [TipoIva],"
        sql = sql & vbCrLf & "   [NumeroNota],"
        sql = sql & vbCrLf & "   [DataNota],"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [TassoCambio],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IdSedeCompetenza],"
        sql = sql & vbCrLf & "   [IdBanca],"
        sql = sql & vbCrLf & "   [IdAttivita],"
        sql = sql & vbCrLf & "   [IdOrdine]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [IdNota]  ,"
        sql = sql & vbCrLf & "   [IdContatto],"
        sql = sql & vbCrLf & "   [NomeSocietà] ,"
        sql = sql & vbCrLf & "   [Indirizzo],"
        sql = sql & vbCrLf & "   [Città] ,"
        sql = sql & vbCrLf & "   [StatoOProvincia],"
        sql = sql & vbCrLf & "   [CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [NomeSocietàSpedizione] ,"
        sql = sql & vbCrLf & "   [IndirizzoSpedizione],"
        sql = sql & vbCrLf & "   [CittàSpedizione] ,"
        sql = sql & vbCrLf & "   [StatoOProvinciaSpedizione],"
        sql = sql & vbCrLf & "   [CAPSpedizione],"
        sql = sql & vbCrLf & "   [IdStatoSpedizione],"
        sql = sql & vbCrLf & "   [NomeSocietàAmministrazione] ,"
        sql = sql & vbCrLf & "   [IndirizzoAmministrazione],"
        sql = sql & vbCrLf & "   [CittàAmministrazione] ,"
        sql = sql & vbCrLf & "   [StatoOProvinciaAmministrazione],"
        sql = sql & vbCrLf & "   [CAPAmministrazione],"
        sql = sql & vbCrLf & "   [IdStatoAmministrazione],"
        sql = sql & vbCrLf & "   [Ref_Nr] ,"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IdValuta],"
        sql = sql & vbCrLf & "   [ImportoNota] ,"
        sql = sql & vbCrLf & "   [IdSede],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [SezIva],"
        sql = sql & vbCrLf & "   [TipoIva],"
        sql = sql & vbCrLf & "   [NumeroNota],"
        sql = sql & vbCrLf & "   [DataNota],"
        sql = sql & vbCrLf & "   [TraIva],"
        sql = sql & vbCrLf & "   [TassoCambio],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IdSedeCompetenza],"
        sql = sql & vbCrLf & "   [IdBanca],"
        sql = sql & vbCrLf & "   [IdAttivita],"
        sql = sql & vbCrLf & "   [IdOrdine]"
        ' IdAutonumber again selects the column S_Da receives, as for IvaAliquotaStandard.
        sql = sql & vbCrLf & S_Da("NotaIntestazione", "IdAutonumber")
        Call Accendi("NotaIntestazione")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' chiamate copies thirteen columns, including both ComodoAutoNumber and
        ' ComodoAutoNumberSede as separate columns.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[chiamate]("
        sql = sql & vbCrLf & "   [IDChiamata],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IDFunzione],"
        sql = sql & vbCrLf & "   [DataChiamata],"
        sql = sql & vbCrLf & "   [Oggetto],"
        sql = sql & vbCrLf & "   [Richiami],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IDRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDChiamata],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [IDFunzione],"
        sql = sql & vbCrLf & "   [DataChiamata],"
        sql = sql & vbCrLf & "   [Oggetto],"
        sql = sql & vbCrLf & "   [Richiami],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [Durata],"
        sql = sql & vbCrLf & "   [IDRisorsa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        ' IDChiamata, the first column of the list, is passed to S_Da for this table.
        sql = sql & vbCrLf & S_Da("chiamate", "IDChiamata")
        Call Accendi("chiamate")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' contattidaelenco also copies thirteen columns; its list has no IdAutoNumber-style
        ' column, and IDFunzione is the column handed to S_Da.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[contattidaelenco]("
        sql = sql & vbCrLf & "   [IDFunzione],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [TelefonoCellulare],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Nome] ,"
        sql = sql & vbCrLf & "   [Cognome] ,"
        sql = sql & vbCrLf & "   [Funzione] ,"
        sql = sql & vbCrLf & "   [ChiamatoDa],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDFunzione],"
        sql = sql & vbCrLf & "   [IDContatto],"
        sql = sql & vbCrLf & "   [TelefonoUfficio],"
        sql = sql & vbCrLf & "   [TelefonoCellulare],"
        sql = sql & vbCrLf & "   [NumeroFax],"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] ,"
        sql = sql & vbCrLf & "   [Nome] ,"
        sql = sql & vbCrLf & "   [Cognome] ,"
        sql = sql & vbCrLf & "   [Funzione] ,"
        sql = sql & vbCrLf & "   [ChiamatoDa],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("contattidaelenco", "IDFunzione")
        Call Accendi("contattidaelenco")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' ClientiRiba copies twenty columns, ending with Emetti.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClientiRiba]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura] ,"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [Presentata] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        sql = sql & vbCrLf & "   [Emetti] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura] ,"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [Presentata] ,"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        sql = sql & vbCrLf & "   [Emetti] "
        ' The S_Da column is written Id while the lists write ID.
        sql = sql & vbCrLf & S_Da("ClientiRiba", "Id")
        Call Accendi("ClientiRiba")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Spegni is called only once in this procedure, right after the ClientiRiba insert and
        ' before the next statement is built.
        Call Spegni("ClientiRiba")
        ' ClassificazioneBilanciStati has nineteen columns. The numbered pairs Posizione1–5 and
        ' descrizione1–5 must keep their order on both sides, because a swap between two
        ' same-typed columns would not fail and would silently store values under the wrong level.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClassificazioneBilanciStati]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [DescrizioneTipo],"
        sql = sql & vbCrLf & "   [IdMacro],"
        sql = sql & vbCrLf & "   [Quadro],"
        sql = sql & vbCrLf & "   [Posizione1],"
        sql = sql & vbCrLf & "   [descrizione1],"
        sql = sql & vbCrLf & "   [Posizione2],"
        sql = sql & vbCrLf & "   [descrizione2],"
        sql = sql & vbCrLf & "   [Posizione3],"
        sql = sql & vbCrLf & "   [descrizione3],"
        sql = sql & vbCrLf & "   [Posizione4],"
        sql = sql & vbCrLf & "   [descrizione4],"
        sql = sql & vbCrLf & "   [Posizione5],"
        sql = sql & vbCrLf & "   [descrizione5],"
        sql = sql & vbCrLf & "   [IdGruppi],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdGruppo]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdTipo],"
        sql = sql & vbCrLf & "   [DescrizioneTipo],"
        sql = sql & vbCrLf & "   [IdMacro],"
        sql = sql & vbCrLf & "   [Quadro],"
        sql = sql & vbCrLf & "   [Posizione1],"
        sql = sql & vbCrLf & "   [descrizione1],"
        sql = sql & vbCrLf & "   [Posizione2],"
        sql = sql & vbCrLf & "   [descrizione2],"
        sql = sql & vbCrLf & "   [Posizione3],"
        sql = sql & vbCrLf & "   [descrizione3],"
        sql = sql & vbCrLf & "   [Posizione4],"
        sql = sql & vbCrLf & "   [descrizione4],"
        sql = sql & vbCrLf & "   [Posizione5],"
        sql = sql & vbCrLf & "   [descrizione5],"
        sql = sql & vbCrLf & "   [IdGruppi],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [IdGruppo]"
        sql = sql & vbCrLf & S_Da("ClassificazioneBilanciStati", "IdAutonumber")
        Call Accendi("ClassificazioneBilanciStati")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' Only three columns are copied for ClassificazioneBilanciStatiConti.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClassificazioneBilanciStatiConti]("
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Idgruppo],"
        sql = sql & vbCrLf & "   [IdCollega]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdAutonumber],"
        sql = sql & vbCrLf & "   [Idgruppo],"
        sql = sql & vbCrLf & "   [IdCollega]"
        sql = sql & vbCrLf & S_Da("ClassificazioneBilanciStatiConti", "IdAutonumber")
        Call Accendi("ClassificazioneBilanciStatiConti")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' ClientiAnticipoFatture copies the same twenty columns, in the same order, as
        ' ClientiRiba. The two blocks are separate text, so a column change in one table must be
        ' made in both blocks by hand if both tables change.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClientiAnticipoFatture]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura] ,"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [Pagato],"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        sql = sql & vbCrLf & "   [Emetti]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdScadenziario],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NumeroFattura] ,"
        sql = sql & vbCrLf & "   [DataFattura],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [DataPresentazione],"
        sql = sql & vbCrLf & "   [DataScadenza],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Abi],"
        sql = sql & vbCrLf & "   [Cab],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [Pagato],"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [NumeroRiba],"
        sql = sql & vbCrLf & "   [Emetti]"
        ' Unlike the ClientiRiba block, no Spegni call follows this table.
        sql = sql & vbCrLf & S_Da("ClientiAnticipoFatture", "Id")
        Call Accendi("ClientiAnticipoFatture")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' ClientiCrediti copies fifteen columns, and IdDebito is the column given to S_Da.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClientiCrediti]("
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IDFornitore],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [ImportoDebito],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [idProgettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [DataRegistrazione],"
        sql = sql & vbCrLf & "   [numerofattura] ,"
        sql = sql & vbCrLf & "   [riba],"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Bloccata]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IDFornitore],"
        sql = sql & vbCrLf & "   [DataEmissione],"
        sql = sql & vbCrLf & "   [ImportoDebito],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [IdPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [idProgettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [DataRegistrazione],"
        sql = sql & vbCrLf & "   [numerofattura] ,"
        sql = sql & vbCrLf & "   [riba],"
        sql = sql & vbCrLf & "   [Presentata],"
        sql = sql & vbCrLf & "   [Bloccata]"
        sql = sql & vbCrLf & S_Da("ClientiCrediti", "IdDebito")
        Call Accendi("ClientiCrediti")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' ClientiIncassi copies twenty-one columns. It shares several names with ClientiCrediti
        ' (IdDebito, Riba, Bloccata, Presentata, numerofattura), but each table's list stands on
        ' its own.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[ClientiIncassi]("
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [Riba] ,"
        sql = sql & vbCrLf & "   [Bloccata] ,"
        sql = sql & vbCrLf & "   [Presentata] ,"
        sql = sql & vbCrLf & "   [numerofattura] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [ID],"
        sql = sql & vbCrLf & "   [IdDebito],"
        sql = sql & vbCrLf & "   [IdFornitore],"
        sql = sql & vbCrLf & "   [NRrate],"
        sql = sql & vbCrLf & "   [RataNr],"
        sql = sql & vbCrLf & "   [IdData],"
        sql = sql & vbCrLf & "   [DataPagamento],"
        sql = sql & vbCrLf & "   [ImportoPagamento],"
        sql = sql & vbCrLf & "   [Note],"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [IDBanca],"
        sql = sql & vbCrLf & "   [Pagato] ,"
        sql = sql & vbCrLf & "   [DataPagato],"
        sql = sql & vbCrLf & "   [ImportoPagato],"
        sql = sql & vbCrLf & "   [idprogettoRendiconto],"
        sql = sql & vbCrLf & "   [idTransazione],"
        sql = sql & vbCrLf & "   [idsede],"
        sql = sql & vbCrLf & "   [Riba] ,"
        sql = sql & vbCrLf & "   [Bloccata] ,"
        sql = sql & vbCrLf & "   [Presentata] ,"
        sql = sql & vbCrLf & "   [numerofattura] "
        sql = sql & vbCrLf & S_Da("ClientiIncassi", "Id")
        Call Accendi("ClientiIncassi")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' TipoAnagraficaCPartite copies thirteen columns, from id through IdIrapP.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[TipoAnagraficaCPartite]("
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IdIrpef],"
        sql = sql & vbCrLf & "   [IdIrpefReg],"
        sql = sql & vbCrLf & "   [IdIrpefCom],"
        sql = sql & vbCrLf & "   [IdInpsP],"
        sql = sql & vbCrLf & "   [IdInailP],"
        sql = sql & vbCrLf & "   [IdCInpsE],"
        sql = sql & vbCrLf & "   [IdCInailE],"
        sql = sql & vbCrLf & "   [IdGInpsE],"
        sql = sql & vbCrLf & "   [IdGInailE],"
        sql = sql & vbCrLf & "   [IdCIrapE],"
        sql = sql & vbCrLf & "   [IdGIrapE],"
        sql = sql & vbCrLf & "   [IdIrapP]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [id],"
        sql = sql & vbCrLf & "   [IdIrpef],"
        sql = sql & vbCrLf & "   [IdIrpefReg],"
        sql = sql & vbCrLf & "   [IdIrpefCom],"
        sql = sql & vbCrLf & "   [IdInpsP],"
        sql = sql & vbCrLf & "   [IdInailP],"
        sql = sql & vbCrLf & "   [IdCInpsE],"
        sql = sql & vbCrLf & "   [IdCInailE],"
        sql = sql & vbCrLf & "   [IdGInpsE],"
        sql = sql & vbCrLf & "   [IdGInailE],"
        sql = sql & vbCrLf & "   [IdCIrapE],"
        sql = sql & vbCrLf & "   [IdGIrapE],"
        sql = sql & vbCrLf & "   [IdIrapP]"
        sql = sql & vbCrLf & S_Da("TipoAnagraficaCPartite", "Id")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' tipocontributo copies four columns. Like the previous table, it is executed without an
        ' Accendi call.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[tipocontributo]("
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTipoContributo],"
        sql = sql & vbCrLf & "   [TipoContributo] ,"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("tipocontributo", "IdTipoContributo")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' CodiceRegione copies two columns, and IdRegione goes to S_Da.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CodiceRegione]("
        sql = sql & vbCrLf & "   [IdRegione]  ,"
        sql = sql & vbCrLf & "   [Regione] "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdRegione]  ,"
        sql = sql & vbCrLf & "   [Regione] "
        sql = sql & vbCrLf & S_Da("CodiceRegione", "IdRegione")
        'TENTATIVO BUTTO SU ARCHIVIO
        Call Accendi("CodiceRegione")
        ' Here Accendi is called only after the whole statement text is complete, as with
        ' IvaTraCorrispettivi.
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' NaturaServizi copies two columns, with the same build-then-Accendi order as
        ' CodiceRegione.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[NaturaServizi]("
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [idAutonumber],"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & S_Da("NaturaServizi", "IdAutonumber")
        'TENTATIVO BUTTO SU ARCHIVIO
        Call Accendi("NaturaServizi")
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' CodiciTributo copies two columns, and IdTributo goes to S_Da. No Accendi call precedes
        ' its execution.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CodiciTributo]("
        sql = sql & vbCrLf & "   [IdTributo]  ,"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IdTributo]  ,"
        sql = sql & vbCrLf & "   [Descrizione]"
        sql = sql & vbCrLf & S_Da("CodiciTributo", "IdTributo")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' NoteDiDebito copies twenty-four columns, including the paired idgruppo/idgruppoCp and
        ' idProgetto/idProgettoCp. Each pair must stay in the same relative position on both
        ' sides, or values would land in each other's column without any error.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[NoteDiDebito]("
        sql = sql & vbCrLf & "   [IDNota],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContoCp],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IDSede],"
        sql = sql & vbCrLf & "   [DataNotaDebito],"
        sql = sql & vbCrLf & "   [QuotaForfait],"
        sql = sql & vbCrLf & "   [EuroImponibile],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Seleziona] ,"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdNumeroTransazioneRegistrato],"
        sql = sql & vbCrLf & "   [IdSedeRegistrato],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [idgruppoCp],"
        sql = sql & vbCrLf & "   [idProgetto] ,"
        sql = sql & vbCrLf & "   [idProgettoCp]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDNota],"
        sql = sql & vbCrLf & "   [IDConto],"
        sql = sql & vbCrLf & "   [IDContoCp],"
        sql = sql & vbCrLf & "   [DataTransazione],"
        sql = sql & vbCrLf & "   [NumeroTransazione],"
        sql = sql & vbCrLf & "   [IDSede],"
        sql = sql & vbCrLf & "   [DataNotaDebito],"
        sql = sql & vbCrLf & "   [QuotaForfait],"
        sql = sql & vbCrLf & "   [EuroImponibile],"
        sql = sql & vbCrLf & "   [EuroDepositi],"
        sql = sql & vbCrLf & "   [Descrizione],"
        sql = sql & vbCrLf & "   [Seleziona] ,"
        sql = sql & vbCrLf & "   [idAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale],"
        sql = sql & vbCrLf & "   [IdNumeroTransazioneRegistrato],"
        sql = sql & vbCrLf & "   [IdSedeRegistrato],"
        sql = sql & vbCrLf & "   [idValuta],"
        sql = sql & vbCrLf & "   [IdSedeAmm],"
        sql = sql & vbCrLf & "   [idgruppo],"
        sql = sql & vbCrLf & "   [IdProgettoAdmin],"
        sql = sql & vbCrLf & "   [idgruppoCp],"
        sql = sql & vbCrLf & "   [idProgetto] ,"
        sql = sql & vbCrLf & "   [idProgettoCp]"
        sql = sql & vbCrLf & S_Da("NoteDiDebito", "IdAutonumber")
        Call Accendi("NoteDiDebito")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' comuni copies seven columns; its S_Da column is IdAutonumber, which sits fifth in the
        ' list rather than first.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[comuni]("
        sql = sql & vbCrLf & "   [DES_COMUNE] ,"
        sql = sql & vbCrLf & "   [DES_PROVIN],"
        sql = sql & vbCrLf & "   [COD_CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [DES_COMUNE] ,"
        sql = sql & vbCrLf & "   [DES_PROVIN],"
        sql = sql & vbCrLf & "   [COD_CAP],"
        sql = sql & vbCrLf & "   [IdStato],"
        sql = sql & vbCrLf & "   [IdAutoNumber],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idSedeLocale]"
        sql = sql & vbCrLf & S_Da("comuni", "IdAutonumber")
        Call Accendi("comuni")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ErrArchivia = True
        End If
        ' CondizioniPagamento copies twenty-one columns. Scadenza1 through Scadenza12 and Oltre12
        ' must stay in the same sequence on both sides for the values to stay aligned.
        sql = "Insert into [" & Replace(NomeArchivio, "]", "]]") & "].[dbo].[CondizioniPagamento]("
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [NRrate] ,"
        sql = sql & vbCrLf & "   [IDDecorrenza],"
        sql = sql & vbCrLf & "   [Scadenza1],"
        sql = sql & vbCrLf & "   [Scadenza2],"
        sql = sql & vbCrLf & "   [Scadenza3],"
        sql = sql & vbCrLf & "   [Scadenza4],"
        sql = sql & vbCrLf & "   [Scadenza5],"
        sql = sql & vbCrLf & "   [Scadenza6],"
        sql = sql & vbCrLf & "   [Scadenza7],"
        sql = sql & vbCrLf & "   [Scadenza8],"
        sql = sql & vbCrLf & "   [Scadenza9],"
        sql = sql & vbCrLf & "   [Scadenza10],"
        sql = sql & vbCrLf & "   [Scadenza11],"
        sql = sql & vbCrLf & "   [Scadenza12],"
        sql = sql & vbCrLf & "   [Oltre12],"
        sql = sql & vbCrLf & "   [IdTipoRimessa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [RataAnticipo]  "
        sql = sql & vbCrLf & ") select"
        sql = sql & vbCrLf & "   [IDPagamento],"
        sql = sql & vbCrLf & "   [Descrizione] ,"
        sql = sql & vbCrLf & "   [NRrate] ,"
        sql = sql & vbCrLf & "   [IDDecorrenza],"
        sql = sql & vbCrLf & "   [Scadenza1],"
        sql = sql & vbCrLf & "   [Scadenza2],"
        sql = sql & vbCrLf & "   [Scadenza3],"
        sql = sql & vbCrLf & "   [Scadenza4],"
        sql = sql & vbCrLf & "   [Scadenza5],"
        sql = sql & vbCrLf & "   [Scadenza6],"
        sql = sql & vbCrLf & "   [Scadenza7],"
        sql = sql & vbCrLf & "   [Scadenza8],"
        sql = sql & vbCrLf & "   [Scadenza9],"
        sql = sql & vbCrLf & "   [Scadenza10],"
        sql = sql & vbCrLf & "   [Scadenza11],"
        sql = sql & vbCrLf & "   [Scadenza12],"
        sql = sql & vbCrLf & "   [Oltre12],"
        sql = sql & vbCrLf & "   [IdTipoRimessa],"
        sql = sql & vbCrLf & "   [ComodoAutoNumberSede],"
        sql = sql & vbCrLf & "   [idsedelocale],"
        sql = sql & vbCrLf & "   [RataAnticipo]  "
        ' IDPagamento, the first column, is passed to S_Da.
        sql = sql & vbCrLf & S_Da("CondizioniPagamento", "IDPagamento")
        Call Accendi("CondizioniPagamento")
        'TENTATIVO BUTTO SU ARCHIVIO
        If Not F_EseguiSpExportArc(sql) Then
            ' This is the last table, so after this check ErrArchivia holds the combined outcome
            ' of all twenty exports.
            ErrArchivia = True
        End If

        ' Leaves before the handler label. Without this exit, a fully successful run would fall
        ' into errori, show an empty error message box and set ErrArchivia.
        Exit Sub
' Reached only through On Error GoTo. The sql it shows is whatever text the variable held at the
' moment of the error, which is normally the statement being built or run.
errori:
        ' MsgBox is modal, so each error halts the export until the user closes the box. Several
        ' failures in one run produce one box each.
        MsgBox(Err.Description & vbCrLf & sql)
        ' Setting the flag here covers errors that F_EseguiSpExportArc reports by exception rather
        ' than by returning False.
        ErrArchivia = True
        ' Continues with the statement after the one that raised the error. If that statement was
        ' one of the If checks, the flag has already been set here, so it is True whichever branch
        ' follows.
        Resume Next

    End Sub


End Module
