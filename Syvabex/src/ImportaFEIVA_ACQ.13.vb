' Imports an electronic invoice from an XML file into per-workstation work tables, copies the
' parsed rows into FattureElettroniche, and records the latest document date on the IVA register.
' Button2_Click drives the import: it clears the form, recreates the FatturaEl_ and RIFatturaEl_
' tables suffixed with NomePc, loads the chosen file, drops empty text rows, then calls LeggiFE
' and SalvaRighe and resizes the grids. SalvaFattura copies a fixed column list from FE_Temp plus
' NomePc into FattureElettroniche. MemorizzaData moves the register's last purchase or sales date
' forward. All of them share the connection cn, the recordset rrcd0, the sql string and the NomePc
' suffix.
Imports ADODB

Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the ivasezionale row whose id is Sezionale_Iva and only ever moves its stored date
    ''' forward. For example, if the stored date is 10/03 and Data holds 15/03, 15/03 is written; if
    ''' Data holds 05/03, nothing changes. Tipoiva A or AR updates the purchases date, V, VR or VD
    ''' updates the sales date, and any other value writes nothing.
    ''' </summary>
    Private Sub MemorizzaData()
        ' Errors do not stop the procedure, so the recordset is still closed and focus still
        ' returns to Data after a failed read or update.
        On Error Resume Next
        TblInput = " select * from ivasezionale where id = " & Sezionale_Iva
        ' A keyset cursor with pessimistic locking lets the same recordset write the new date back
        ' with Update.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()
            If Tipoiva = "A" Or Tipoiva = "AR" Then
                ' Both sides are converted with CDate, so the dates are compared as dates rather
                ' than as text, where "02/04" would sort before "30/03".
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDataAcquisti").Value) Then
                    rrcd0.Fields("UltimaDataAcquisti").Value = Data.Text
                    rrcd0.Update()
                End If
            Else
                If Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then
                    If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDatavendite").Value) Then
                        rrcd0.Fields("UltimaDatavendite").Value = Data.Text
                        rrcd0.Update()
                    End If
                End If
            End If
        End If
        ' rrcd0 is shared with Button2_Click, which opens it again, and ADO cannot open a
        ' recordset that is already open, so it must be closed here.
        rrcd0.Close()
        Data.Focus()
    End Sub

    ''' <summary>
    ''' One INSERT ... SELECT copies every row of the workstation's FE_Temp table into
    ''' FattureElettroniche. Columns are matched by position, so the two lists must keep the same
    ''' count and order. Id is copied from the staging table rather than generated here.
    ''' </summary>
    Private Sub SalvaFattura()
        On Error GoTo L0

        sql = " INSERT INTO FattureElettroniche ("
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"

        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"

        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"

        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            ,QuotaIvaDed  "

        sql = sql & vbCrLf & "            ,ImpRF"
        sql = sql & vbCrLf & "            ,RitFisc"
        sql = sql & vbCrLf & "            ,AlRitFisc"
        sql = sql & vbCrLf & "            ,CausaleRF"
        sql = sql & vbCrLf & "            ,TipoCassa"
        sql = sql & vbCrLf & "            ,AlCassa"
        sql = sql & vbCrLf & "            ,ImportoCassa"
        sql = sql & vbCrLf & "            ,ImponibileCassa"
        sql = sql & vbCrLf & "            ,AliquotaIVACassa"
        sql = sql & vbCrLf & "            ,RitCassa"
        sql = sql & vbCrLf & "            ,IdContoCassa"
        sql = sql & vbCrLf & "            ,IdContoRF "
        sql = sql & vbCrLf & "            , IdContattoBadge "
        sql = sql & vbCrLf & "            , Badge) "

        sql = sql & vbCrLf & "  SELECT"
        sql = sql & vbCrLf & "            Id"
        sql = sql & vbCrLf & "            ,IdPaese"
        sql = sql & vbCrLf & "            ,IdCodice"

        sql = sql & vbCrLf & "            ,FormatoTrasmissione"
        sql = sql & vbCrLf & "            ,CodiceDestinatario"
        sql = sql & vbCrLf & "            ,PartitaIva"
        sql = sql & vbCrLf & "            ,CodiceFiscale"
        sql = sql & vbCrLf & "            ,NomeSocietà"
        sql = sql & vbCrLf & "            ,Indirizzo"
        sql = sql & vbCrLf & "            ,CAP"
        sql = sql & vbCrLf & "            ,Città"
        sql = sql & vbCrLf & "            ,StatoOProvincia"
        sql = sql & vbCrLf & "            ,Nazione"
        sql = sql & vbCrLf & "            ,IdPaesePIVA"
        sql = sql & vbCrLf & "            ,IdParIvaC"
        sql = sql & vbCrLf & "            ,TipoDocumento"
        sql = sql & vbCrLf & "            ,ISOVal"
        sql = sql & vbCrLf & "            ,Data"
        sql = sql & vbCrLf & "            ,Numero"
        sql = sql & vbCrLf & "            ,ImportoTotaleDocumento"
        sql = sql & vbCrLf & "            ,Causale"
        sql = sql & vbCrLf & "            ,NumeroLinea"
        sql = sql & vbCrLf & "            ,Descrizione"
        sql = sql & vbCrLf & "            ,Quantita"
        sql = sql & vbCrLf & "            ,PrezzoUnitario"
        sql = sql & vbCrLf & "            ,PrezzoTotale"
        sql = sql & vbCrLf & "            ,AliquotaIVA"
        sql = sql & vbCrLf & "            ,QuotaIVA"
        sql = sql & vbCrLf & "            ,AliquotaIVAT"
        sql = sql & vbCrLf & "            ,ImponibileImporto"
        sql = sql & vbCrLf & "            ,Imposta"
        sql = sql & vbCrLf & "            ,EsigibilitaIVA"
        sql = sql & vbCrLf & "            ,RiferimentoNormativo"
        sql = sql & vbCrLf & "            ,CondizioniPagamento"
        sql = sql & vbCrLf & "            ,ModalitaPagamento"
        sql = sql & vbCrLf & "            ,DataScadenzaPagamento"
        sql = sql & vbCrLf & "            ,ImportoPagamento"
        sql = sql & vbCrLf & "            ,IBAN"
        sql = sql & vbCrLf & "            ,DataTransazione"
        sql = sql & vbCrLf & "            ,DataReport"
        sql = sql & vbCrLf & "            ,NumeroFatturaIva"
        sql = sql & vbCrLf & "            ,SezIva"
        sql = sql & vbCrLf & "            ,NumeroTransazione"
        sql = sql & vbCrLf & "            ,IdSede"
        sql = sql & vbCrLf & "            ,IdContatto"
        sql = sql & vbCrLf & "            ,IdValuta"
        sql = sql & vbCrLf & "            ,IdProgettoRendiconto"

        sql = sql & vbCrLf & "            ,IdProgetto"
        sql = sql & vbCrLf & "            ,IdConto"
        sql = sql & vbCrLf & "            ,IdGruppo"
        sql = sql & vbCrLf & "            ,IdContoIva"
        sql = sql & vbCrLf & "            ,IdTraiva"
        sql = sql & vbCrLf & "            ,IdSedeComp"
        sql = sql & vbCrLf & "            ,IdSedeAmm"

        sql = sql & vbCrLf & "            ,IdPagamento"
        sql = sql & vbCrLf & "            ,TipoIva"
        sql = sql & vbCrLf & "            ,QuotaDeduzione"
        sql = sql & vbCrLf & "            ,Deducibile"
        sql = sql & vbCrLf & "            ,QuotaIvaDed "

        sql = sql & vbCrLf & "            ,ImpRF"
        sql = sql & vbCrLf & "            ,RitFisc"
        sql = sql & vbCrLf & "            ,AlRitFisc"
        sql = sql & vbCrLf & "            ,CausaleRF"
        sql = sql & vbCrLf & "            ,TipoCassa"
        sql = sql & vbCrLf & "            ,AlCassa"
        sql = sql & vbCrLf & "            ,ImportoCassa"
        sql = sql & vbCrLf & "            ,ImponibileCassa"
        sql = sql & vbCrLf & "            ,AliquotaIVACassa"
        sql = sql & vbCrLf & "            ,RitCassa"
        sql = sql & vbCrLf & "            ,IdContoCassa"
        sql = sql & vbCrLf & "            ,IdContoRF "
        sql = sql & vbCrLf & "            ,IdContattoBadge "
        sql = sql & vbCrLf & "            ,Badge "

        ' The NomePc suffix gives each workstation its own staging table, so concurrent imports do
        ' not mix rows.
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc
        ' Rows are read in Id order, which is the order the staging table assigned.
        sql = sql & vbCrLf & " ORDER BY ID"

        cn.Execute(sql)
        Exit Sub
L0:
        ' On failure the error text is shown and the full SQL statement is saved through
        ' SalvaInTxtComando so it can be inspected afterwards.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        ' Resuming after the failed cn.Execute lands on Exit Sub, so the procedure ends without
        ' retrying.
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the whole import. Form state and work tables are reset first, then the user picks a
    ''' file, then the rows are parsed, saved and shown. Each step reads the tables the previous
    ''' step filled, so the order of the calls matters.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        AzzeraAnagrafica()
        Azzera()
        ' Resume Next lets the DROP fail harmlessly on the first run for a workstation, when the
        ' table does not exist yet, and the CREATE still runs.
        On Error Resume Next
        sql = "DROP TABLE FatturaEl_" & NomePc
        cn.Execute(sql)
        ' The identity id records the order in which text lines are inserted, and Testo holds one
        ' piece of XML text per row.
        sql = "CREATE TABLE FatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        sql = "DROP TABLE RIFatturaEl_" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        InitFE()

        ' The totals and date fields start empty or at zero, so values from a previous import
        ' cannot carry over if the new file lacks them.
        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"
        TFatt.Text = "0"
        TIvaPiede.Text = "0"
        C_ImportoTotaleDocumento = 0
        C_ImportoPagamento = 0
        C_Data = ""
        DataDoc.Text = C_Data
        Data.Text = C_Data
        Data_report.Text = C_Data

        NomeFileImp.Text = ""
        ' Answering No, or not choosing a file, leaves the procedure with the work tables
        ' recreated but empty.
        If MsgBox(S_AskImport, vbYesNo) = vbYes Then
            CommonDialog1Open.FileName = "*.xml"
            CommonDialog1Open.Filter = "Text files |  *.Xml"
            CommonDialog1Open.ShowDialog()

            If Not IsNt(CommonDialog1Open.FileName) Then
                ' From here on, any error jumps to L0, which shows the message and ends the
                ' procedure.
                On Error GoTo L0
                NomeFileImp.Text = CommonDialog1Open.FileName

                Call ImportazioneXML(CommonDialog1Open.FileName)
                Me.Refresh()

                ' Checks that ImportazioneXML wrote at least one row into FatturaEl_. An empty
                ' table ends the procedure with a message before any parsing starts.
                rrcd0.Open("select * from FatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF Then
                    rrcd0.Close()
                    MsgBox("No records")
                    Exit Sub
                Else
                    ' The recordset is closed on both branches so that other procedures can open
                    ' rrcd0 again.
                    rrcd0.Close()
                End If
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

        ' After PulisciTestoXML, rows with NULL text are removed, and so are rows whose text does
        ' not sort above the empty string. In SQL Server this includes strings made only of
        ' spaces, because trailing spaces are ignored in comparisons.
        PulisciTestoXML()
        sql = "DELETE FROM FatturaEl_" & NomePc & " WHERE Testo is NULL"
        cn.Execute(sql)
        sql = "DELETE FROM FatturaEl_" & NomePc & " WHERE NOT Testo > ''"
        cn.Execute(sql)

        ' LeggiFE must run before SalvaRighe, since SalvaRighe saves what LeggiFE has read from
        ' the cleaned rows.
        LeggiFE()

        SalvaRighe()

        ' The four grids are resized only after the data is loaded, so their layout fits the rows
        ' just imported.
        RidimensionaIntestazione()
        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        DCProgetti.Focus()
        FineImport()
        Exit Sub
' Every error after 274 lands here; it is shown and the procedure ends.
L0:
        ' On this path the grid resizing and FineImport are skipped, so the form shows whatever
        ' had loaded before the error.
        MsgBox(Err.Description)
        Exit Sub
    End Sub
End Class
