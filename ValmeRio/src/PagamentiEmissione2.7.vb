' Rebuilds the definitive payment rows of one batch, identified by Id_Distinta, from the supplier
' lines in FornitoriEmettiPagamenti. It runs as one straight sequence of statements over the
' shared connection cn, reusing the sql field for each statement. First it fills gaps in the
' source lines: TipoDocS, IdContoF, IdContoD and IdContoRF. Then it deletes the batch's
' unpresented definitive rows of the current Sepa kind and inserts one grouped row per supplier
' and bank combination. Later updates overwrite CodiceSia, the latest invoice date and number, the
' two dates typed on the form, and the company's own bank fields. If any step raises an error, the
' handler shows it, passes the current sql to SalvaInTxtComando and leaves the method.
Partial Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of steps matters. The source updates must run before the INSERT, because the
    ''' grouped SELECT copies TipoDocS, IdContoD, IdContoF and IdContoRF as they stand after those
    ''' updates.
    ''' </summary>
    Private Sub CaricaValoriDistinta()
        ' Any runtime error below jumps to Errore, including one from cn.Execute. Statements
        ' already executed stay applied, since this method opens no transaction.
        On Error GoTo Errore
        ' First pass for TipoDocS. It sets '380' only on lines that have no TipoDocS yet and whose
        ' NumeroFattura sorts above '0' as text. For example, '12' matches, while '0' and NULL do
        ' not.
        sql = "UPDATE   FornitoriEmettiPagamenti set  TipoDocS = '380' "

        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND  NumeroFattura  >'0' "
        sql = sql & vbCrLf & " AND  TipoDocS IS NULL "


        cn.Execute(sql)

        ' Fallback pass: every batch line still without TipoDocS gets '315'. It must run after the
        ' '380' pass, or it would claim all the NULL lines first.
        sql = "UPDATE   FornitoriEmettiPagamenti set  TipoDocS = '315' "

        sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND  TipoDocS IS NULL "


        cn.Execute(sql)


        ' IdContoF is taken from the Idconto of the tipoanagrafica linked to the supplier's
        ' contact. This applies only to Sepa lines whose IdContoF is NULL or 0. The NOT (...) IS
        ' NULL guard leaves a line untouched when the lookup finds nothing, so a 0 is not turned
        ' into NULL.
        sql = "UPDATE FornitoriEmettiPagamenti Set IdContoF = "
        sql = sql & vbCrLf & "(Select T.Idconto "
        sql = sql & vbCrLf & "  From contatti AS C INNER JOIN tipoanagrafica AS T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica"

        sql = sql & vbCrLf & "  where c.idContatto =FornitoriEmettiPagamenti.idFornitore)"
        sql = sql & vbCrLf & " WHERE NOT (Select T.Idconto "
        sql = sql & vbCrLf & "  From contatti AS C INNER JOIN tipoanagrafica AS T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & "  where c.idContatto =FornitoriEmettiPagamenti.idFornitore) IS Null"

        sql = sql & vbCrLf & " and numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " and (IdContoF IS NULL or IdContoF=0)"
        sql = sql & vbCrLf & " AND Sepa =1"
        cn.Execute(sql)

        ' IdContoD is overwritten from IdContoF on every non-manual Sepa line of the batch,
        ' whatever it held before. Running after the IdContoF fill means the copied value includes
        ' that fill; a line whose IdContoF is still NULL or 0 copies that value.
        sql = "UPDATE FornitoriEmettiPagamenti Set IdContoD = IdContoF"
        sql = sql & vbCrLf & " WHERE Manuale = 0 "
        sql = sql & vbCrLf & " and numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND Sepa =1"
        cn.Execute(sql)

        ' IdContoRF comes from the idIrpef of TipoAnagraficaCPartite, linked through the
        ' supplier's tipoanagrafica. Unlike the two updates above, this one is not limited to Sepa
        ' lines. The IS NULL guard keeps a missing lookup from writing NULL.
        sql = " UPDATE FornitoriEmettiPagamenti Set IdContoRF = "
        sql = sql & vbCrLf & " (Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore )"
        ' This update is limited to this batch's rows. Rows whose
        ' IdContoRF is NULL rather than 0 are not matched.
        sql = sql & vbCrLf & " WHERE IdContoRF  =0"
        sql = sql & vbCrLf & " and numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT(Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriEmettiPagamenti.IdFornitore ) IS NULL"
        cn.Execute(sql)

        ' Deletes only rows where Presentata is not 1 and only for the current Sepa kind, so
        ' rerunning replaces earlier unpresented rows instead of duplicating them. Rows whose
        ' Presentata is NULL are not deleted, because NOT NULL = 1 is unknown.
        sql = " DELETE FROM PagamentiDistintaDefinitiva WHERE NOT Presentata = 1 and numerodistinta = " & Id_Distinta
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa =1"
        Else
            sql = sql & vbCrLf & " AND Sepa =0"
        End If
        cn.Execute(sql)


        ' The column list and the SELECT list below pair by position. Adding a field means placing
        ' it at the same position in both, and putting it in the GROUP BY unless it is aggregated.
        sql = " INSERT INTO PagamentiDistintaDefinitiva"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  NumeroDistinta "
        sql = sql & vbCrLf & " , NumeroPagamento "
        sql = sql & vbCrLf & " , DataPresentazione"
        sql = sql & vbCrLf & " , DataValuta"
        sql = sql & vbCrLf & " , idprogettoRendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza   "
        sql = sql & vbCrLf & " , MioIban"

        sql = sql & vbCrLf & " , MIOSwift "
        sql = sql & vbCrLf & " , MioAbi"
        sql = sql & vbCrLf & " , MioCab"
        sql = sql & vbCrLf & " , MioCin "
        sql = sql & vbCrLf & " , MioCCorrente"

        sql = sql & vbCrLf & " , ContoAnticipi "
        sql = sql & vbCrLf & " , CodiceSia "
        sql = sql & vbCrLf & " , ImportoPagamento"
        sql = sql & vbCrLf & " , ImportoRitenuta"

        sql = sql & vbCrLf & " , ImportoPagamentoVal"
        sql = sql & vbCrLf & " , ImportoRitenutaVal"
        sql = sql & vbCrLf & " , TassoC  "
        sql = sql & vbCrLf & " , IDBanca"
        sql = sql & vbCrLf & " , IdContoD"
        sql = sql & vbCrLf & " , IdContoF"
        sql = sql & vbCrLf & " , IdFornitore"
        sql = sql & vbCrLf & " , IdContoRF"
        sql = sql & vbCrLf & " , Note"
        sql = sql & vbCrLf & " , Abi"
        sql = sql & vbCrLf & " , Cab"
        sql = sql & vbCrLf & " , CCorrente"
        sql = sql & vbCrLf & " , Cin"
        sql = sql & vbCrLf & " , Iban"
        sql = sql & vbCrLf & " , SWIFT"
        sql = sql & vbCrLf & " , Banca"
        sql = sql & vbCrLf & " , Sportello"
        sql = sql & vbCrLf & " , Intestatario "
        sql = sql & vbCrLf & " , Description"
        sql = sql & vbCrLf & " , Emetti "
        sql = sql & vbCrLf & " , Sepa "
        sql = sql & vbCrLf & " , Estero "
        sql = sql & vbCrLf & " , NumeroTransazione "
        sql = sql & vbCrLf & " , IDSede"
        sql = sql & vbCrLf & " , NumeroDistintaOr "
        sql = sql & vbCrLf & " , NumeroPagamentoOr "
        sql = sql & vbCrLf & " , IDValuta"
        sql = sql & vbCrLf & " , IDValutaOr"
        sql = sql & vbCrLf & " , NomeSocietà "
        sql = sql & vbCrLf & " , Indirizzo "
        sql = sql & vbCrLf & " , Città "
        sql = sql & vbCrLf & " , StatoOProvincia "
        sql = sql & vbCrLf & " , CAP "
        sql = sql & vbCrLf & " , IdStato "
        sql = sql & vbCrLf & " , Codicefiscale "

        sql = sql & vbCrLf & " , PartitaIva "


        sql = sql & vbCrLf & " , Manuale"
        sql = sql & vbCrLf & " , PagInEuro   "


        sql = sql & vbCrLf & " , BancaCVS  "
        sql = sql & vbCrLf & " , CausCVS  "
        sql = sql & vbCrLf & " , DataDocCVS  "
        sql = sql & vbCrLf & " , DataDogana  "
        sql = sql & vbCrLf & " , ImpScaricoCVS  "
        sql = sql & vbCrLf & " , IndDechiarazione  "
        sql = sql & vbCrLf & " , PaeseBen  "
        sql = sql & vbCrLf & " , SpeseCif  "
        sql = sql & vbCrLf & " , TariffaDog  "
        sql = sql & vbCrLf & " , TipoDocS  "
        sql = sql & vbCrLf & " , TipoResa  "
        sql = sql & vbCrLf & " , NumCVS  "
        sql = sql & vbCrLf & " , MaxNumFatt "
        sql = sql & vbCrLf & " , MaxDataFatt"
        sql = sql & vbCrLf & " , UUIC"
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " NumeroDistinta   "
        ' NumeroPagamento is inserted as 0 for every new row. The highest source NumeroPagamento
        ' of the group goes to NumeroPagamentoOr further down.
        sql = sql & vbCrLf & " , 0   "
        sql = sql & vbCrLf & " , DataPresentazione"
        sql = sql & vbCrLf & " , DataValuta"
        sql = sql & vbCrLf & "  ,idprogettoRendiconto   "
        sql = sql & vbCrLf & " , IdSedeCompetenza   "
        sql = sql & vbCrLf & " , MioIban"

        sql = sql & vbCrLf & " , MIOSwift "
        sql = sql & vbCrLf & " , MioAbi"
        sql = sql & vbCrLf & " , MioCab"
        sql = sql & vbCrLf & " , MioCin "
        sql = sql & vbCrLf & " , MioCCorrente"

        sql = sql & vbCrLf & " , ContoAnticipi "
        sql = sql & vbCrLf & " , CodiceSia"
        ' Amounts are summed per group. For example, three lines of 100, 250 and 50 with the same
        ' supplier and bank data become one row with ImportoPagamento 400. TassoC is averaged
        ' instead.
        sql = sql & vbCrLf & " , Sum(ImportoPagamento) as ImpPag"
        sql = sql & vbCrLf & " , Sum(ImportoRitenuta) as ImpRit"

        sql = sql & vbCrLf & " , Sum(ImportoPagamentoVal)"
        sql = sql & vbCrLf & " , Sum(ImportoRitenutaVal)"
        sql = sql & vbCrLf & " ,  AVG(TassoC)   "
        sql = sql & vbCrLf & " , IDBanca   "
        sql = sql & vbCrLf & " , IdContoD"
        sql = sql & vbCrLf & " , IdContoF"
        sql = sql & vbCrLf & " , IdFornitore   "
        sql = sql & vbCrLf & " , IdContoRF "
        ' Note is the highest Note among all FornitoriEmettiPagamenti lines with the same
        ' supplier, project and sede. The subquery has no filter on batch, Emetti, Sepa or
        ' Presentata.
        sql = sql & vbCrLf & " ,  (SELECT Max(Note ) FROM  FornitoriEmettiPagamenti F "
        sql = sql & vbCrLf & "                WHERE IdFornitore=FEP.Idfornitore "
        sql = sql & vbCrLf & "                AND idprogettoRendiconto=FEP.idprogettoRendiconto "
        sql = sql & vbCrLf & "                AND IdSedeCompetenza=FEP.IdSedeCompetenza "
        sql = sql & vbCrLf & "                ) "
        sql = sql & vbCrLf & " , Abi   "
        sql = sql & vbCrLf & " , Cab   "
        sql = sql & vbCrLf & " , CCorrente   "
        sql = sql & vbCrLf & " , Cin   "
        sql = sql & vbCrLf & " , Iban   "
        sql = sql & vbCrLf & " , SWIFT   "
        sql = sql & vbCrLf & " , Banca   "
        sql = sql & vbCrLf & " , Sportello"
        sql = sql & vbCrLf & " , Intestatario"
        ' Description is 'Pag.Fatt.' followed by NomeSocietà. Under SQL Server's default
        ' concatenation setting, a NULL NomeSocietà makes the whole text NULL.
        sql = sql & vbCrLf & " , 'Pag.Fatt.'+ Nomesocietà"

        sql = sql & vbCrLf & " , Emetti "
        sql = sql & vbCrLf & " , Sepa "
        sql = sql & vbCrLf & " , Estero "
        sql = sql & vbCrLf & " ,  0"
        ' IDSede is the same Id_SedeGlobale for every inserted row, not a value from the source
        ' line.
        sql = sql & vbCrLf & " ,  " & Id_SedeGlobale
        sql = sql & vbCrLf & " , NumeroDistinta   "
        sql = sql & vbCrLf & " , MAX(NumeroPagamento)   "
        sql = sql & vbCrLf & " , IDValuta"
        sql = sql & vbCrLf & " , IDValutaOr"

        sql = sql & vbCrLf & " , NomeSocietà "
        sql = sql & vbCrLf & " , Indirizzo "
        sql = sql & vbCrLf & " , Città "
        sql = sql & vbCrLf & " , StatoOProvincia "
        sql = sql & vbCrLf & " , CAP "
        sql = sql & vbCrLf & " , IdStato "
        sql = sql & vbCrLf & " , Codicefiscale "
        sql = sql & vbCrLf & " , PartitaIva "

        sql = sql & vbCrLf & " , Manuale"
        sql = sql & vbCrLf & " , PagInEuro   "

        sql = sql & vbCrLf & " , Max(BancaCVS)  "
        sql = sql & vbCrLf & " , Max(CausCVS) "
        sql = sql & vbCrLf & " , Max(DataDocCVS)  "
        sql = sql & vbCrLf & " , Max(DataDogana)  "
        sql = sql & vbCrLf & " , Max(ImpScaricoCVS)  "
        sql = sql & vbCrLf & " , Max(IndDechiarazione)  "
        sql = sql & vbCrLf & " , Max(PaeseBen)  "
        sql = sql & vbCrLf & " , Max(SpeseCif)  "
        sql = sql & vbCrLf & " , Max(TariffaDog)  "
        sql = sql & vbCrLf & " , Max(TipoDocS)  "
        sql = sql & vbCrLf & " , Max(TipoResa)  "
        sql = sql & vbCrLf & " , Max(NumCVS)  "

        sql = sql & vbCrLf & " , Max(NumeroFattura) "
        sql = sql & vbCrLf & " , Max(DataFattura)"
        ' NEWID runs once per inserted group, so each definitive row gets its own UUIC.
        sql = sql & vbCrLf & " , (SELECT NEWID() AS Result) AS UUID"

        sql = sql & vbCrLf & "FROM FornitoriEmettiPagamenti FEP "

        ' Only lines of this batch with Emetti = 1 and Presentata = 0 and of the chosen Sepa kind
        ' feed the INSERT.
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Presentata = 0"

        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa =1"
        Else
            sql = sql & vbCrLf & " AND Sepa =0"
        End If
        ' Every non-aggregated column is grouped. Two lines of the same supplier that differ in
        ' any of them, such as Iban or DataValuta, become separate payment rows.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroDistinta   "
        sql = sql & vbCrLf & " , DataPresentazione"
        sql = sql & vbCrLf & " , DataValuta"
        sql = sql & vbCrLf & "  ,idprogettoRendiconto   "


        sql = sql & vbCrLf & " , IdSedeCompetenza   "

        sql = sql & vbCrLf & " , MioIban"

        sql = sql & vbCrLf & " , MIOSwift "
        sql = sql & vbCrLf & " , MioAbi"
        sql = sql & vbCrLf & " , MioCab"
        sql = sql & vbCrLf & " , MioCin "
        sql = sql & vbCrLf & " , MioCCorrente"

        sql = sql & vbCrLf & " , ContoAnticipi "

        sql = sql & vbCrLf & " , CodiceSia"

        sql = sql & vbCrLf & " , IDBanca   "
        sql = sql & vbCrLf & " , IdContoD"

        sql = sql & vbCrLf & " , IdContoF"
        sql = sql & vbCrLf & " , IdFornitore   "
        sql = sql & vbCrLf & " , IdContoRF "
        sql = sql & vbCrLf & " , Abi   "
        sql = sql & vbCrLf & " , Cab   "
        sql = sql & vbCrLf & " , CCorrente   "
        sql = sql & vbCrLf & " , Cin   "
        sql = sql & vbCrLf & " , Iban   "
        sql = sql & vbCrLf & " , SWIFT   "
        sql = sql & vbCrLf & " , Banca   "
        sql = sql & vbCrLf & " , Sportello"
        sql = sql & vbCrLf & " , Intestatario"
        sql = sql & vbCrLf & " , Nomesocietà"

        sql = sql & vbCrLf & " , Emetti "
        sql = sql & vbCrLf & " , Sepa "
        sql = sql & vbCrLf & " , Estero "

        sql = sql & vbCrLf & " , NumeroDistinta   "
        sql = sql & vbCrLf & " , IDValuta"
        sql = sql & vbCrLf & " , IDValutaOr"

        sql = sql & vbCrLf & " , NomeSocietà "
        sql = sql & vbCrLf & " , Indirizzo "
        sql = sql & vbCrLf & " , Città "
        sql = sql & vbCrLf & " , StatoOProvincia "
        sql = sql & vbCrLf & " , CAP "
        sql = sql & vbCrLf & " , IdStato "
        sql = sql & vbCrLf & " , Codicefiscale "
        sql = sql & vbCrLf & " , PartitaIva "
        sql = sql & vbCrLf & " , Manuale"
        sql = sql & vbCrLf & " , PagInEuro   "
        cn.Execute(sql)

        ' F_CodSia is consulted only when IsNt(CodiceSia) is True. If it is still True afterwards,
        ' the CodiceSia values copied by the INSERT remain.
        If IsNt(CodiceSia) = True Then
            CodiceSia = F_CodSia()
        End If
        If IsNt(CodiceSia) = False Then
            ' Replace doubles each single quote, so AB'C is sent as 'AB''C'. Like the updates
            ' after it, this one covers every definitive row of the batch, including presented
            ' rows and rows of the other Sepa kind.
            sql = "Update PagamentiDistintaDefinitiva set CodiceSia = " & Chr(39) & Replace(CodiceSia, "'", "''") & Chr(39)
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            cn.Execute(sql)
        End If

        ' Replaces the MaxDataFatt written by the INSERT. The new value is the latest DataFattura
        ' over all source lines of the same supplier, project and batch, with no Emetti, Sepa or
        ' Presentata filter.
        sql = "Update PagamentiDistintaDefinitiva set MaxDataFatt = (SELECT Max(DataFattura) FROM FornitoriEmettiPagamenti "
        sql = sql & vbCrLf & "where IdFornitore =PagamentiDistintaDefinitiva.IdFornitore"
        sql = sql & vbCrLf & "AND IdProgettoRendiconto =PagamentiDistintaDefinitiva.idprogettorendiconto"
        sql = sql & vbCrLf & "AND NumeroDistinta  = PagamentiDistintaDefinitiva.NumeroDistinta)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        cn.Execute(sql)

        ' Same scope as MaxDataFatt, then trimmed to 15 characters by Left. For example,
        ' 'ABCDEFGHIJ0123456789' is stored as 'ABCDEFGHIJ01234'.
        sql = "Update PagamentiDistintaDefinitiva set MaxNumFatt = "
        sql = sql & vbCrLf & " Left((SELECT Max(NumeroFattura) FROM FornitoriEmettiPagamenti "
        sql = sql & vbCrLf & "                  where IdFornitore =PagamentiDistintaDefinitiva.IdFornitore"
        sql = sql & vbCrLf & "                  AND IdProgettoRendiconto =PagamentiDistintaDefinitiva.idprogettorendiconto"
        sql = sql & vbCrLf & "                  AND NumeroDistinta  = PagamentiDistintaDefinitiva.NumeroDistinta)"
        sql = sql & vbCrLf & "      ,15)"


        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        cn.Execute(sql)

        ' DataPresentazione gets the raw TextBox2 text through StringaData, while DataValuta below
        ' passes through CDate first.
        sql = "Update PagamentiDistintaDefinitiva set DataPresentazione = " & StringaData(TextBox2.Text)

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta

        cn.Execute(sql)


        ' CDate raises an error for text it cannot read. The handler then shows it and stops
        ' the remaining steps.
        sql = "Update PagamentiDistintaDefinitiva set DataValuta = " & StringaData(CDate(TextBox1.Text))

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta

        cn.Execute(sql)

        ' With IsNt(C_ContoBanca) True the method ends here, and the own-bank fields keep the
        ' values copied by the INSERT.
        If IsNt(C_ContoBanca) = True Then Exit Sub
        sql = "Update PagamentiDistintaDefinitiva set"
        ' Each of the following updates replaces one own-bank field only when Banchesedi gives a
        ' non-NULL value for that idconto. For example, a NULL Cin leaves MioCin as inserted.
        ' MIOSwift is not touched by any of them.
        sql = sql & vbCrLf & " MioIban = (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ")"

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
        cn.Execute(sql)
        sql = "Update PagamentiDistintaDefinitiva set"
        sql = sql & vbCrLf & " MioAbi = (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ")"


        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
        cn.Execute(sql)

        sql = "Update PagamentiDistintaDefinitiva set"
        sql = sql & vbCrLf & " MioCin = (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ")"

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
        cn.Execute(sql)
        sql = "Update PagamentiDistintaDefinitiva set"
        sql = sql & vbCrLf & " MioCab = (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ")"


        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
        cn.Execute(sql)

        sql = "Update PagamentiDistintaDefinitiva set"
        sql = sql & vbCrLf & " MioCCorrente = (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ")"

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
        cn.Execute(sql)
        ' Keeps the normal path from falling into the handler.
        Exit Sub
Errore:
        ' sql holds the statement being built or run when the error occurred. If CDate fails on
        ' TextBox1, the assignment has not run yet, so the DataPresentazione statement is the one
        ' shown and saved.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' After an error, the remaining steps are skipped so none of them runs on
        ' half-updated rows.
        Exit Sub
    End Sub
End Class
