''' <summary>
''' Keeps the data of one bank movement in public module fields, builds scratch tables for each
''' workstation, and appends the current field values as a table row. CreaEsitoPG and CreaRH drop
''' and recreate the tables PG_ and RH_, each followed by NomePc. They use the shared connection cn
''' and the shared sql variable. SalvaRecordRH and SalvaRecordRP copy the RH fields into the new row
''' of whatever recordset rrcd1 is open on, so callers must fill the fields and open rrcd1 on an
''' RH-shaped table first. The fields are not reset after saving, so a value not reassigned carries
''' over into the next row.
''' </summary>
Module Tr_Saldi_Movimenti

    Public TipoLista As String

    Public RecuperoRH As Boolean

    'Dati RH MASTER
    Public RHAbiMittente As String
    Public RHSiaRicevente As String
    ''' <summary>
    ''' Every Date field left at Date.MinValue, which is its default, counts as absent: the save
    ''' routines skip it and the column stays NULL.
    ''' </summary>
    Public RHDataDoc As Date
    Public RHNomeDoc As String
    Public RHNrRendzioniEF As Integer
    Public RHNrRcdEF As Integer
    Public RHNumeroProgr As String
    Public RHDescrizioneTipoConto As String
    Public RHIBANMio As String
    Public RHIsoValuta As String
    Public RHDataContab61 As Date
    Public RHSegno61 As String
    ''' <summary>
    ''' SaldoInit61 is Decimal(14,2), so a balance fits only with at most 12 digits before the
    ''' decimal point, for example 999999999999.99.
    ''' </summary>
    Public RHSaldoInit61 As Decimal
    Public RHPaese As String
    Public RHCheckIban As String
    Public RHProgrMovimento As String
    Public RHDataValuta As Date
    Public RHDataContab As Date
    ''' <summary>
    ''' SegnoMov and Segno61 map to VarChar(1) columns, so each holds a single character.
    ''' </summary>
    Public RHSegnoMov As String
    Public RHImporto As Decimal
    Public RHCausaleCBI62 As String
    Public RHCausaleBanca62 As String
    Public RHNumAssegno As String
    Public RHCroCriBanca62 As String
    Public RHRifCliente62 As String
    Public RHDescrMovCliente62 As String
    Public RHIbanCParte As String
    Public RHDataOrdine As Date
    Public RHCFiscOrdinante As String
    Public RHDatiOrdinante As String
    Public RHLocalitaOrdinante As String
    Public RHIndirizzoOrdinante As String
    Public RHIBANOrdinante As String
    Public RHImportoTot As Decimal
    Public RHCodiceValOR As String
    Public RHImportoRegolato As Decimal
    Public RHCodiceValPrec As String
    Public RHImportoNegoziato As Decimal
    Public RHCodiceValNegoziata As String
    ''' <summary>
    ''' TassoCambio maps to Decimal(11,5), which allows 6 integer digits and 5 decimals, for example
    ''' 123456.12345.
    ''' </summary>
    Public RHTassoCambio As Decimal
    Public RHCommissioni As Decimal
    Public RHSpese As Decimal
    Public RHCodPaeseProvenienza As String
    Public RHOrdinantePag63_E2 As String
    Public RHBeneficiaro As String
    Public RHWhyPag As String
    ''' <summary>
    ''' Testo63 maps to VarChar(MAX), the only RH column with no length limit.
    ''' </summary>
    Public RHTesto63 As String
    Public RHIdMessaggio_63 As String
    Public RHIdEtoE_63 As String
    Public RHInfo63 As String
    Public RHInfo163 As String

    ''' <summary>
    ''' Recreates the per-workstation table PG_&lt;NomePc&gt; empty, discarding any rows left from
    ''' earlier runs.
    ''' </summary>
    Sub CreaEsitoPG()
        ' Errors are ignored while dropping, so the first run on a machine, when no table exists
        ' yet, goes straight on to the create.
        On Error Resume Next
        sql = "DROP TABLE PG_" & NomePc
        cn.Execute(sql)
        ' From here on, a failure jumps to errore, which reports it.
        On Error GoTo errore
        sql = ""
        ' NomePc is concatenated into the identifier, giving each workstation its own table, so
        ' its value must form a valid table name.
        sql = " CREATE TABLE PG_" & NomePc & "("
        sql = sql & vbCrLf & " AbiMittente VarChar(5) NULL"
        sql = sql & vbCrLf & "  ,  DataDoc smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  NomeDoc VarChar(20) NULL"
        sql = sql & vbCrLf & "  ,  NumDisp Int  NULL"
        sql = sql & vbCrLf & "  ,  ImportoPag Decimal(18,2) NULL"
        ' Anomalia, Reg, RegComm and RegSpese are NOT NULL with default 0, so an insert that omits
        ' them stores 0 rather than NULL.
        sql = sql & vbCrLf & "  ,  Anomalia Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  Commissioni Decimal(18,2) NULL"
        sql = sql & vbCrLf & "  ,  Spese Decimal(18,2) NULL"
        sql = sql & vbCrLf & "  ,  Penali Decimal(18,2) NULL"
        sql = sql & vbCrLf & "  ,  NumeroTransazione int null"
        sql = sql & vbCrLf & "  ,  IdSede int null"
        sql = sql & vbCrLf & "  ,  Reg Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  RegComm Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  RegSpese Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  IdConto int null"
        sql = sql & vbCrLf & "  ,  IdContoCp int null"
        sql = sql & vbCrLf & "  ,  IdProgetto Int NULL"
        sql = sql & vbCrLf & "  ,  IdContatto Int Null"
        sql = sql & vbCrLf & "  ,  IdSedeAmm Int Null"
        sql = sql & vbCrLf & " )"
        ' If this create fails, the handler's Resume Next continues at Exit Sub, so the routine
        ' ends with no table.
        cn.Execute(sql)
        Exit Sub
errore:
        ' The handler shows the error and passes the failing statement text in sql to
        ' SalvaInTxtComando.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Recreates RH_&lt;NomePc&gt; with one column per RH field, plus status and link columns that
    ''' the save routines never write.
    ''' </summary>
    Sub CreaRH()
        ' This follows the same drop-then-create pattern as CreaEsitoPG: a missing table on the
        ' first run is not treated as an error.
        On Error Resume Next
        sql = "DROP TABLE RH_" & NomePc
        cn.Execute(sql)
        On Error GoTo errore
        sql = ""
        ' The column names must match the Fields names used in SalvaRecordRH and SalvaRecordRP,
        ' because those routines look columns up by name.
        sql = " CREATE TABLE RH_" & NomePc & "("
        sql = sql & vbCrLf & " AbiMittente VarChar(5) NULL"
        sql = sql & vbCrLf & "  ,  SiaRicevente VarChar(5) NULL"
        sql = sql & vbCrLf & "  ,  DataDoc smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  NomeDoc VarChar(20) NULL"
        sql = sql & vbCrLf & "  ,  NrRendzioniEF Int  NULL"
        sql = sql & vbCrLf & "  ,  NrRcdEF Int NULL"
        sql = sql & vbCrLf & "  ,  NumeroProgr VarChar(7) NULL"
        sql = sql & vbCrLf & "  ,  DescrizioneTipoConto VarChar(16) NULL"
        sql = sql & vbCrLf & "  ,  CheckIban VarChar(2) NULL"
        sql = sql & vbCrLf & "  ,  IBANMio VarChar(25) NULL"
        sql = sql & vbCrLf & "  ,  IsoValuta VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  DataContab61 smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  Segno61 VarChar(1) NULL"
        sql = sql & vbCrLf & "  ,  SaldoInit61 Decimal(14,2) NULL"
        sql = sql & vbCrLf & "  ,  Paese VarChar(2) NULL"
        sql = sql & vbCrLf & "  ,  ProgrMovimento VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  DataValuta smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  DataContab smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  SegnoMov VarChar(1) NULL"
        sql = sql & vbCrLf & "  ,  Importo Decimal(14,2) NULL"
        sql = sql & vbCrLf & "  ,  CausaleCBI62 VarChar(2) NULL"
        sql = sql & vbCrLf & "  ,  CausaleBanca62 VarChar(2) NULL"
        sql = sql & vbCrLf & "  ,  NumAssegno VarChar(16) NULL"
        sql = sql & vbCrLf & "  ,  CroCriBanca62 VarChar(16) NULL"
        sql = sql & vbCrLf & "  ,  RifCliente62 VarChar(9) NULL"
        sql = sql & vbCrLf & "  ,  DescrMovCliente62 VarChar(34) NULL"
        sql = sql & vbCrLf & "  ,  IbanCParte VarChar(25) NULL"
        sql = sql & vbCrLf & "  ,  DataOrdine smalldatetime NULL"
        sql = sql & vbCrLf & "  ,  CFiscOrdinante VarChar(25) NULL"
        sql = sql & vbCrLf & "  ,  DatiOrdinante VarChar(40) NULL"
        sql = sql & vbCrLf & "  ,  LocalitaOrdinante VarChar(40) NULL"
        sql = sql & vbCrLf & "  ,  IndirizzoOrdinante VarChar(50) NULL"
        sql = sql & vbCrLf & "  ,  IBANOrdinante VarChar(34) NULL"
        sql = sql & vbCrLf & "  ,  ImportoTot Decimal(17,2) NULL"
        sql = sql & vbCrLf & "  ,  CodiceValOR VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  ImportoRegolato Decimal(17,2) NULL"
        sql = sql & vbCrLf & "  ,  CodiceValPrec VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  ImportoNegoziato Decimal(17,2) NULL"
        sql = sql & vbCrLf & "  ,  CodiceValNegoziata VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  TassoCambio Decimal(11,5) NULL"
        sql = sql & vbCrLf & "  ,  Commissioni Decimal(12,2) NULL"
        sql = sql & vbCrLf & "  ,  Spese Decimal(12,2) NULL"
        sql = sql & vbCrLf & "  ,  CodPaeseProvenienza VarChar(3) NULL"
        sql = sql & vbCrLf & "  ,  OrdinantePag63_E2 VarChar(104) NULL"
        sql = sql & vbCrLf & "  ,  Beneficiaro VarChar(50) NULL"
        sql = sql & vbCrLf & "  ,  WhyPag VarChar(104) NULL"
        sql = sql & vbCrLf & "  ,  Testo63 VarChar(MAX) NULL"
        sql = sql & vbCrLf & "  ,  IdMessaggio_63 VarChar(35) NULL"
        sql = sql & vbCrLf & "  ,  IdEtoE_63 VarChar(35) NULL"
        sql = sql & vbCrLf & "  ,  Info63 VarChar(140) NULL"
        ' Reg, RegComm and RegSpese default to 0, and IdConto through IdSede stay NULL, for every
        ' row the save routines insert.
        sql = sql & vbCrLf & "  ,  Reg Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  RegComm Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  RegSpese Bit Not NULL Default 0"
        sql = sql & vbCrLf & "  ,  IdConto int null"
        sql = sql & vbCrLf & "  ,  IdContoCp int null"
        sql = sql & vbCrLf & "  ,  IdProgetto Int NULL"
        sql = sql & vbCrLf & "  ,  IdContatto Int Null"
        sql = sql & vbCrLf & "  ,  IdSedeAmm Int Null"
        sql = sql & vbCrLf & "  ,  NumeroTransazione Int Null"
        sql = sql & vbCrLf & "  ,  IdSede Int Null"
        sql = sql & vbCrLf & " )"
        ' A create failure here resumes at Exit Sub, the same as in CreaEsitoPG.
        cn.Execute(sql)
        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next continues after the failed statement instead of leaving the routine at the
        ' error.
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends one row to rrcd1 from the current RH fields; rrcd1 must already be open and
    ''' updatable on a table with the RH_ column layout.
    ''' </summary>
    Sub SalvaRecordRH()
        On Error GoTo errore
        With rrcd1
            ' AddNew starts a pending row, and nothing reaches the table until the Update at the
            ' end.
            .AddNew()
            .Fields("AbiMittente").Value = RHAbiMittente
            .Fields("SiaRicevente").Value = RHSiaRicevente
            ' Each date is written only if it was set, and goes in as text that the provider
            ' converts back. For example, a never-assigned RHDataOrdine equals Date.MinValue, so
            ' DataOrdine stays NULL.
            If RHDataDoc <> Date.MinValue Then
                .Fields("DataDoc").Value = CStr(RHDataDoc)
            End If
            If RHDataContab61 <> Date.MinValue Then
                .Fields("DataContab61").Value = CStr(RHDataContab61)
            End If
            If RHDataValuta <> Date.MinValue Then
                .Fields("DataValuta").Value = CStr(RHDataValuta)
            End If
            If RHDataContab <> Date.MinValue Then
                .Fields("DataContab").Value = CStr(RHDataContab)
            End If
            If RHDataOrdine <> Date.MinValue Then
                .Fields("DataOrdine").Value = CStr(RHDataOrdine)
            End If
            ' The remaining fields are copied unconditionally, so unset numbers are saved as 0 and
            ' unset strings as whatever the field currently holds.
            .Fields("NomeDoc").Value = RHNomeDoc
            .Fields("NrRendzioniEF").Value = RHNrRendzioniEF
            .Fields("NrRcdEF").Value = RHNrRcdEF
            .Fields("NumeroProgr").Value = RHNumeroProgr
            .Fields("DescrizioneTipoConto").Value = RHDescrizioneTipoConto
            .Fields("IBANMio").Value = RHIBANMio
            .Fields("IsoValuta").Value = RHIsoValuta
            .Fields("Segno61").Value = RHSegno61
            ' Values that exceed a column's precision fail here; the handler then resumes with the
            ' next assignment.
            .Fields("SaldoInit61").Value = RHSaldoInit61
            .Fields("Paese").Value = RHPaese
            .Fields("CheckIban").Value = RHCheckIban
            .Fields("ProgrMovimento").Value = RHProgrMovimento
            .Fields("SegnoMov").Value = RHSegnoMov
            .Fields("Importo").Value = RHImporto
            .Fields("CausaleCBI62").Value = RHCausaleCBI62
            .Fields("CausaleBanca62").Value = RHCausaleBanca62
            .Fields("NumAssegno").Value = RHNumAssegno
            .Fields("CroCriBanca62").Value = RHCroCriBanca62
            .Fields("RifCliente62").Value = RHRifCliente62
            .Fields("DescrMovCliente62").Value = RHDescrMovCliente62
            .Fields("IbanCParte").Value = RHIbanCParte
            .Fields("CFiscOrdinante").Value = RHCFiscOrdinante
            .Fields("DatiOrdinante").Value = RHDatiOrdinante
            .Fields("LocalitaOrdinante").Value = RHLocalitaOrdinante
            .Fields("IndirizzoOrdinante").Value = RHIndirizzoOrdinante
            .Fields("IBANOrdinante").Value = RHIBANOrdinante
            .Fields("ImportoTot").Value = RHImportoTot
            .Fields("CodiceValOR").Value = RHCodiceValOR
            .Fields("ImportoRegolato").Value = RHImportoRegolato
            .Fields("CodiceValPrec").Value = RHCodiceValPrec
            .Fields("ImportoNegoziato").Value = RHImportoNegoziato
            .Fields("CodiceValNegoziata").Value = RHCodiceValNegoziata
            .Fields("TassoCambio").Value = RHTassoCambio
            .Fields("Commissioni").Value = RHCommissioni
            .Fields("Spese").Value = RHSpese
            .Fields("CodPaeseProvenienza").Value = RHCodPaeseProvenienza
            .Fields("OrdinantePag63_E2").Value = RHOrdinantePag63_E2
            .Fields("Beneficiaro").Value = RHBeneficiaro
            .Fields("WhyPag").Value = RHWhyPag
            .Fields("Testo63").Value = RHTesto63
            .Fields("IdMessaggio_63").Value = RHIdMessaggio_63
            .Fields("IdEtoE_63").Value = RHIdEtoE_63
            .Fields("Info63").Value = RHInfo63
            ' Update commits the row. Because the handler resumes at the next statement, a failed
            ' field assignment still lets Update run, saving the row with that column missing.
            .Update()
        End With
        Exit Sub
errore:
        ' Unlike the Crea routines, this handler only shows the message and does not pass sql to
        ' SalvaInTxtComando.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs the same field-to-column mapping as SalvaRecordRH against the same rrcd1, so which
    ''' table receives the row depends only on where the caller opened rrcd1.
    ''' </summary>
    Sub SalvaRecordRP()
        On Error GoTo errore
        With rrcd1
            ' The PG table built by CreaEsitoPG lacks most of these columns, so rrcd1 must be on
            ' an RH-shaped table before this call.
            .AddNew()
            .Fields("AbiMittente").Value = RHAbiMittente
            .Fields("SiaRicevente").Value = RHSiaRicevente
            ' Date handling matches SalvaRecordRH: Date.MinValue leaves the column NULL, and any
            ' other date is written as text.
            If RHDataDoc <> Date.MinValue Then
                .Fields("DataDoc").Value = CStr(RHDataDoc)
            End If
            If RHDataContab61 <> Date.MinValue Then
                .Fields("DataContab61").Value = CStr(RHDataContab61)
            End If
            If RHDataValuta <> Date.MinValue Then
                .Fields("DataValuta").Value = CStr(RHDataValuta)
            End If
            If RHDataContab <> Date.MinValue Then
                .Fields("DataContab").Value = CStr(RHDataContab)
            End If
            If RHDataOrdine <> Date.MinValue Then
                .Fields("DataOrdine").Value = CStr(RHDataOrdine)
            End If
            .Fields("NomeDoc").Value = RHNomeDoc
            .Fields("NrRendzioniEF").Value = RHNrRendzioniEF
            .Fields("NrRcdEF").Value = RHNrRcdEF
            .Fields("NumeroProgr").Value = RHNumeroProgr
            .Fields("DescrizioneTipoConto").Value = RHDescrizioneTipoConto
            .Fields("IBANMio").Value = RHIBANMio
            .Fields("IsoValuta").Value = RHIsoValuta
            .Fields("Segno61").Value = RHSegno61
            .Fields("SaldoInit61").Value = RHSaldoInit61
            .Fields("Paese").Value = RHPaese
            .Fields("CheckIban").Value = RHCheckIban
            .Fields("ProgrMovimento").Value = RHProgrMovimento
            .Fields("SegnoMov").Value = RHSegnoMov
            .Fields("Importo").Value = RHImporto
            .Fields("CausaleCBI62").Value = RHCausaleCBI62
            .Fields("CausaleBanca62").Value = RHCausaleBanca62
            .Fields("NumAssegno").Value = RHNumAssegno
            .Fields("CroCriBanca62").Value = RHCroCriBanca62
            .Fields("RifCliente62").Value = RHRifCliente62
            .Fields("DescrMovCliente62").Value = RHDescrMovCliente62
            .Fields("IbanCParte").Value = RHIbanCParte
            .Fields("CFiscOrdinante").Value = RHCFiscOrdinante
            .Fields("DatiOrdinante").Value = RHDatiOrdinante
            .Fields("LocalitaOrdinante").Value = RHLocalitaOrdinante
            .Fields("IndirizzoOrdinante").Value = RHIndirizzoOrdinante
            .Fields("IBANOrdinante").Value = RHIBANOrdinante
            .Fields("ImportoTot").Value = RHImportoTot
            .Fields("CodiceValOR").Value = RHCodiceValOR
            .Fields("ImportoRegolato").Value = RHImportoRegolato
            .Fields("CodiceValPrec").Value = RHCodiceValPrec
            .Fields("ImportoNegoziato").Value = RHImportoNegoziato
            .Fields("CodiceValNegoziata").Value = RHCodiceValNegoziata
            .Fields("TassoCambio").Value = RHTassoCambio
            .Fields("Commissioni").Value = RHCommissioni
            .Fields("Spese").Value = RHSpese
            .Fields("CodPaeseProvenienza").Value = RHCodPaeseProvenienza
            .Fields("OrdinantePag63_E2").Value = RHOrdinantePag63_E2
            .Fields("Beneficiaro").Value = RHBeneficiaro
            .Fields("WhyPag").Value = RHWhyPag
            .Fields("Testo63").Value = RHTesto63
            .Fields("IdMessaggio_63").Value = RHIdMessaggio_63
            .Fields("IdEtoE_63").Value = RHIdEtoE_63
            .Fields("Info63").Value = RHInfo63
            ' If any assignment failed, Update still runs after Resume Next, so the row can be
            ' committed with that column missing.
            .Update()
        End With
        Exit Sub
errore:
        ' Errors are only shown in a message, and execution resumes after the failing statement.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
