' Rebuilds the final payment rows of one payment batch (Id_Distinta) for the form. First it reads
' the batch header from the first manual (Manuale = 2), not yet presented row of
' FornitoriEmettiPagamenti and fills the date boxes, the three flag check boxes and the bank
' combo. It then deletes the batch's not-presented rows from PagamentiDistintaDefinitiva and
' inserts one summed row per group of identical supplier, bank and address fields. Next it stamps
' invoice and date fields from the form, and copies the company bank coordinates from Banchesedi
' into both tables. The shared fields P_Sepa, P_euro, P_Estero and C_ContoBanca must be read
' before the delete and insert, because both statements filter on them.
Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs every statement on the shared connection cn and builds each one in the shared sql
    ''' variable. The error handler relies on sql still holding the statement that failed.
    ''' </summary>
    Private Sub CaricaValoriDistinta()
        ' Any failing statement jumps to errore. That handler shows the message, saves sql and
        ' then continues with the next statement, so one failure does not stop the later updates
        ' unless it was the DELETE.
        On Error GoTo errore
        Dim aggiornazionedate As Date

        Dim rs As ADODB.Recordset
        rs = rrcd0
        ' Only the first matching row is read, so the header values assume that all manual,
        ' not-presented rows of the batch share the same bank, flags and dates.
        sql = "SELECT * FROM FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND  Manuale=2 "
        sql = sql & vbCrLf & " AND  Presentata=0  "
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' With no matching row, C_ContoBanca, the three P_ flags and both text boxes keep whatever
        ' values they held before this call. Nothing here resets them.
        If rs.EOF = False Then
            C_ContoBanca = rs.Fields("IDBanca").Value
            P_Sepa = rs.Fields("Sepa").Value
            P_euro = rs.Fields("PagInEuro").Value
            P_Estero = rs.Fields("Estero").Value

            ' CDate on a null DataPresentazione raises an error. The handler then resumes at the
            ' next line and leaves TextBox1 unchanged.
            TextBox1.Text = CDate(rs.Fields("DataPresentazione").Value)

            ' DataValuta may be null. In that case TextBox3 keeps its previous text, and the later
            ' CDate(TextBox3.Text) depends on that text.
            If IsDBNull(rs.Fields("DataValuta").Value) = False Then

                TextBox3.Text = CDate(rs.Fields("DataValuta").Value)
            End If

        End If

        rs.Close()
        rs = Nothing
        ' The flags only ever tick the boxes (CheckState 1). A box ticked by an earlier load stays
        ' ticked when the flag is now False.
        If P_Sepa = True Then
            CheckSepa1.CheckState = 1
        End If
        If P_euro = True Then
            CheckBox2.CheckState = 1
        End If

        If P_Estero = True Then
            CheckBox1.CheckState = 1
        End If

        ' Passes the Conti table, the expression ContoReport + space + NomeConto, the key column
        ' idconto and C_ContoBanca to CaricaValore, and shows its result as the combo text.
        Combo1.Text = CaricaValore("Conti", "ContoReport+' '+ NomeConto", "idconto", C_ContoBanca)

        ' Clears the batch's earlier aggregated rows so that reloading does not duplicate them. In
        ' SQL, NOT Presentata = 1 is unknown when Presentata is null, so rows with a null
        ' Presentata are kept, like presented ones.
        sql = " DELETE FROM PagamentiDistintaDefinitiva "
        sql = sql & vbCrLf & "WHERE NOT Presentata = 1 "
        sql = sql & vbCrLf & "and numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND Manuale =2"
        ' The Sepa filter must match the one on the INSERT below, so that only the SEPA or
        ' non-SEPA half of the batch is rebuilt.
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa =1"
        Else
            sql = sql & vbCrLf & " AND Sepa =0"
        End If
        cn.Execute(sql)
        ' The SELECT list below is matched to this column list by position, not by name. A new
        ' column must go at the same place in both lists and, unless it is aggregated, also into
        ' GROUP BY.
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
        ' Each aggregated row gets NumeroPagamento 0. The highest original payment number of the
        ' group is kept in NumeroPagamentoOr instead.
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
        ' Amounts of the grouped rows are added. For example, two rows for the same supplier and
        ' bank with 100 and 250, and ritenuta 0 and 20, become one row with 350 and 20.
        sql = sql & vbCrLf & " , Sum(ImportoPagamento) as ImpPag"
        sql = sql & vbCrLf & " , Sum(ImportoRitenuta) as ImpRit"
        sql = sql & vbCrLf & " , Sum(ImportoPagamentoVal)"
        sql = sql & vbCrLf & " , Sum(ImportoRitenutaVal)"
        ' This is a plain average that ignores the amounts. Rates 1.10 and 1.20 give 1.15 even if
        ' one payment is far larger.
        sql = sql & vbCrLf & " ,  AVG(TassoC)   "
        sql = sql & vbCrLf & " , IDBanca   "
        sql = sql & vbCrLf & " , IdContoD"
        sql = sql & vbCrLf & " , IdContoF"
        sql = sql & vbCrLf & " , IdFornitore   "
        sql = sql & vbCrLf & " , IdContoRF "
        ' The correlated subquery takes the greatest Note of the same supplier, project and sede
        ' across the whole FornitoriEmettiPagamenti table. It is not limited to this batch or to
        ' the Sepa, currency and Estero filters.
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
        sql = sql & vbCrLf & " , Description"
        sql = sql & vbCrLf & " , Emetti "
        sql = sql & vbCrLf & " , Sepa "
        sql = sql & vbCrLf & " , Estero "
        ' NumeroTransazione starts at 0, and IDSede is the global sede value concatenated into the
        ' statement as a literal.
        sql = sql & vbCrLf & " ,  0"
        sql = sql & vbCrLf & " ,  " & Id_SedeGlobale
        ' NumeroDistintaOr repeats the batch number of the group.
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
        ' The customs fields are not part of the grouping. Max keeps the greatest non-null value
        ' of each field within the group.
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
        ' These fill MaxNumFatt and MaxDataFatt in that order. For rows with Emetti = 1,
        ' MaxNumFatt is overwritten further down, and MaxDataFatt is set there only when it is
        ' null.
        sql = sql & vbCrLf & " , Max(NumeroFattura) "
        sql = sql & vbCrLf & " , Max(DataFattura)"
        ' Supplies a SQL Server NEWID value for the UUIC column.
        sql = sql & vbCrLf & " , (SELECT NEWID() AS Result) AS UUID"

        sql = sql & vbCrLf & "FROM FornitoriEmettiPagamenti FEP "
        ' Same batch, Manuale and Presentata conditions as the DELETE. The currency and Estero
        ' filters added below do not exist on the DELETE, so with either flag set, deleted rows
        ' that fail them are not inserted again.
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa = 1"
        Else
            sql = sql & vbCrLf & " AND Sepa = 0"
        End If
        ' When PagInEuro was set, only rows with the currency id 1001 are aggregated.
        If P_euro = True Then
            sql = sql & vbCrLf & " AND IdValuta = 1001"
        End If
        If P_Estero = True Then
            sql = sql & vbCrLf & " AND Estero = 1"
        End If

        ' Rows are merged only when every column listed here is equal. Because Description is
        ' included, two payments to the same supplier with different descriptions stay as two rows
        ' with separate sums.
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
        sql = sql & vbCrLf & "  , Description  "

        cn.Execute(sql)
        ' CodiceSia is shared state. It is filled from F_CodSia when IsNothing.IsNt returns true
        ' for it.
        If IsNothing.IsNt(CodiceSia) Then
            CodiceSia = F_CodSia()
        End If
        aggiornazionedate = Today
        ' Rows to be issued (Emetti = 1) that got no invoice date from the aggregation receive
        ' today's date. Existing values are left alone because of the IS NULL condition.
        sql = "Update PagamentiDistintaDefinitiva set MaxDataFatt = " & StringaData(aggiornazionedate)

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        sql = sql & vbCrLf & " AND MaxDataFatt IS NULL"
        cn.Execute(sql)
        ' Overwrites the aggregated invoice number with the first 15 characters of Description. A
        ' 20-character description keeps its first 15 characters.
        sql = "Update PagamentiDistintaDefinitiva set MaxNumFatt =Left(Description,15)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        cn.Execute(sql)

        ' NumeroFattura is not in the INSERT list, so this is where it gets its value: up to 50
        ' characters of Description.
        sql = "Update PagamentiDistintaDefinitiva set NumeroFattura =Left(Description,50)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        cn.Execute(sql)

        ' The presentation date comes from whatever the user left in TextBox1, so the form wins
        ' over the value copied from FornitoriEmettiPagamenti.
        sql = "Update PagamentiDistintaDefinitiva set DataPresentazione = " & StringaData(TextBox1.Text)

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        cn.Execute(sql)

        ' If TextBox3 is empty or not a date, CDate raises an error. The handler resumes after
        ' this update, so DataValuta keeps its aggregated value.
        sql = "Update PagamentiDistintaDefinitiva set DataValuta = " & StringaData(CDate(TextBox3.Text))

        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND Presentata = 0"
        cn.Execute(sql)

        'قد لا نجد عندنا قيمة C_ContoBanca في الجدول Banchesedi
        If Not IsNothing.IsNt(C_ContoBanca) Then

            ' The FornitoriEmettiPagamenti updates cover every row of the batch, with no Manuale
            ' or Presentata filter. The NOT ... IS NULL guard skips the update when Banchesedi has
            ' no value for the account, so existing coordinates are never replaced by null.
            sql = "Update FornitoriEmettiPagamenti set"
            ' If Banchesedi held more than one row for this idconto, the scalar subquery would
            ' fail. The handler would then skip only this statement.
            sql = sql & vbCrLf & " MioIban = (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update FornitoriEmettiPagamenti set"
            sql = sql & vbCrLf & " MioSwift = (SELECT Swift from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT Swift from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update FornitoriEmettiPagamenti set"
            sql = sql & vbCrLf & " MioAbi = (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update FornitoriEmettiPagamenti set"
            sql = sql & vbCrLf & " MioCin = (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update FornitoriEmettiPagamenti set"
            sql = sql & vbCrLf & " MioCab = (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update FornitoriEmettiPagamenti set"
            sql = sql & vbCrLf & " MioCCorrente = (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND NOT (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            ' The same six coordinates are copied into the final rows. Here the update is limited
            ' to rows not yet presented, so presented batches keep the bank data they were sent
            ' with.
            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioIban = (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT Iban from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioSwift = (SELECT Swift from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT Swift from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioAbi = (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT ABi from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioCin = (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT Cin from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioCab = (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT CAB from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva set"
            sql = sql & vbCrLf & " MioCCorrente = (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ")"
            sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
            sql = sql & vbCrLf & " AND Presentata = 0"
            sql = sql & vbCrLf & " AND NOT (SELECT ccorrente from Banchesedi where idconto = " & C_ContoBanca & ") IS NULL"
            cn.Execute(sql)

        End If

        ' Keeps a normal run from falling into the error handler below.
        Exit Sub
errore:
        ' The message is shown once for each failing statement, because control comes back here
        ' for every later error as well.
        MsgBox(Err.Description)
        ' Saves the failing statement text through SalvaInTxtComando before moving on.
        SalvaInTxtComando(sql)
        ' Only a failed DELETE ends the method. Every other failure resumes with the next
        ' statement.
        If sql.StartsWith(" DELETE FROM PagamentiDistintaDefinitiva") Then Exit Sub
        Resume Next
    End Sub

End Class
