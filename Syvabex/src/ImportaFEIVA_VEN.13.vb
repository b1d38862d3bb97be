' Handles the import of an XML electronic invoice into this form and the database, using the
' shared connection cn, the shared recordset rrcd0, the shared sql string and the per-machine
' suffix NomePc. Button2_Click resets the form and recreates the FatturaEl_ and RIFatturaEl_
' staging tables for this NomePc. It then loads the chosen file, removes blank text rows and hands
' the rest to the reading, saving and resizing routines. SalvaFattura copies the rows staged in
' FE_Temp plus NomePc into FattureElettroniche, and MemorizzaData moves the section's last
' purchase or sales date forward. Each method opens rrcd0 itself, so it has to be closed before
' another method opens it again.
Imports ADODB

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Updates the ivasezionale row for Sezionale_Iva so that its last-date column never moves
    ''' backward when a document dated Data.Text is entered.
    ''' </summary>
    Private Sub MemorizzaData()
        ' Every error is skipped silently, including a CDate failure on an empty or invalid
        ' Data.Text or a null stored date, so a bad date leaves the caller unaware.
        On Error Resume Next
        ' The id is concatenated straight into the query text, so Sezionale_Iva must hold a
        ' numeric value.
        TblInput = " select * from ivasezionale where id = " & Sezionale_Iva
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If no section row matches, nothing is written, but the recordset is still closed further
        ' down.
        If rrcd0.EOF = False Then
        rrcd0.MoveFirst()

            ' Purchase types A and AR update UltimaDataAcquisti only when Data.Text is strictly
            ' later: for a stored day 10 and an entered day 15 of the same month, the value
            ' becomes day 15. Entering day 10 or day 5 leaves it unchanged.
            If Tipoiva = "A" Or Tipoiva = "AR" Then
                    If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDataAcquisti").Value) Then
                    rrcd0.Fields("UltimaDataAcquisti").Value = Data.Text
                    rrcd0.Update()
                    End If
            Else
                ' Sales types V, VR and VD follow the same later-date rule on UltimaDatavendite,
                ' and any other Tipoiva value leaves both columns untouched.
                If Tipoiva = "V" Or Tipoiva = "VR" Or Tipoiva = "VD" Then
                    If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDatavendite").Value) Then
                    rrcd0.Fields("UltimaDatavendite").Value = Data.Text
                    rrcd0.Update()
                    End If
                End If
            End If
        End If
        ' rrcd0 is shared with other methods, so it is closed here before focus goes back to the
        ' date box for the next entry.
        rrcd0.Close()
        Data.Focus()
    End Sub
    ''' <summary>
    ''' Copies every staged invoice row from this machine's FE_Temp table into FattureElettroniche
    ''' with one INSERT ... SELECT statement.
    ''' </summary>
    Private Sub SalvaFattura()
        'inizio salvataggio fattura
        On Error GoTo errori
        ' Columns are matched by position, not by name, so any column added or removed here must
        ' be added or removed at the same place in the SELECT list below.
        sql = " INSERT INTO FattureElettroniche ("
        sql &= vbCrLf & "            Id"
        sql &= vbCrLf & "            ,IdPaese"
        sql &= vbCrLf & "            ,IdCodice"
        sql &= vbCrLf & "            ,FormatoTrasmissione"
        sql &= vbCrLf & "            ,CodiceDestinatario"
        sql &= vbCrLf & "            ,PartitaIva"
        sql &= vbCrLf & "            ,CodiceFiscale"
        sql &= vbCrLf & "            ,NomeSocietà"
        sql &= vbCrLf & "            ,Indirizzo"
        sql &= vbCrLf & "            ,CAP"
        sql &= vbCrLf & "            ,Città"
        sql &= vbCrLf & "            ,StatoOProvincia"
        sql &= vbCrLf & "            ,Nazione"
        sql &= vbCrLf & "            ,IdPaesePIVA"
        sql &= vbCrLf & "            ,IdParIvaC"
        sql &= vbCrLf & "            ,TipoDocumento"
        sql &= vbCrLf & "            ,ISOVal"
        sql &= vbCrLf & "            ,Data"
        sql &= vbCrLf & "            ,Numero"
        sql &= vbCrLf & "            ,ImportoTotaleDocumento"
        sql &= vbCrLf & "            ,Causale"
        sql &= vbCrLf & "            ,NumeroLinea"
        sql &= vbCrLf & "            ,Descrizione"
        sql &= vbCrLf & "            ,Quantita"
        sql &= vbCrLf & "            ,PrezzoUnitario"
        sql &= vbCrLf & "            ,PrezzoTotale"
        sql &= vbCrLf & "            ,AliquotaIVA"
        sql &= vbCrLf & "            ,QuotaIVA"
        sql &= vbCrLf & "            ,AliquotaIVAT"
        sql &= vbCrLf & "            ,ImponibileImporto"
        sql &= vbCrLf & "            ,Imposta"
        sql &= vbCrLf & "            ,EsigibilitaIVA"
        sql &= vbCrLf & "            ,RiferimentoNormativo"
        sql &= vbCrLf & "            ,CondizioniPagamento"
        sql &= vbCrLf & "            ,ModalitaPagamento"
        sql &= vbCrLf & "            ,DataScadenzaPagamento"
        sql &= vbCrLf & "            ,ImportoPagamento"
        sql &= vbCrLf & "            ,IBAN"
        sql &= vbCrLf & "            ,DataTransazione"
        sql &= vbCrLf & "            ,DataReport"
        sql &= vbCrLf & "            ,NumeroFatturaIva"
        sql &= vbCrLf & "            ,SezIva"
        sql &= vbCrLf & "            ,NumeroTransazione"
        sql &= vbCrLf & "            ,IdSede"
        sql &= vbCrLf & "            ,IdContatto"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdProgettoRendiconto"
        sql &= vbCrLf & "            ,IdProgetto"
        sql &= vbCrLf & "            ,IdConto"
        sql &= vbCrLf & "            ,IdGruppo"
        sql &= vbCrLf & "            ,IdContoIva"
        sql &= vbCrLf & "            ,IdTraiva"
        sql &= vbCrLf & "            ,IdSedeComp"
        sql &= vbCrLf & "            ,IdSedeAmm"
        sql &= vbCrLf & "            ,IdPagamento"
        sql &= vbCrLf & "            ,TipoIva"
        sql &= vbCrLf & "            ,QuotaDeduzione"
        sql &= vbCrLf & "            ,Deducibile"
        sql &= vbCrLf & "            ,QuotaIvaDed  "
        sql &= vbCrLf & "            ,ImpRF"
        sql &= vbCrLf & "            ,RitFisc"
        sql &= vbCrLf & "            ,AlRitFisc"
        sql &= vbCrLf & "            ,CausaleRF"
        sql &= vbCrLf & "            ,TipoCassa"
        sql &= vbCrLf & "            ,AlCassa"
        sql &= vbCrLf & "            ,ImportoCassa"
        sql &= vbCrLf & "            ,ImponibileCassa"
        sql &= vbCrLf & "            ,AliquotaIVACassa"
        sql &= vbCrLf & "            ,RitCassa"
        sql &= vbCrLf & "            ,IdContoCassa"
        sql &= vbCrLf & "            ,IdContoRF "
        sql &= vbCrLf & "            , IdContattoBadge "
        sql &= vbCrLf & "            , Badge) "

        sql &= vbCrLf & "  SELECT"
        sql &= vbCrLf & "            Id"
        sql &= vbCrLf & "            ,IdPaese"
        sql &= vbCrLf & "            ,IdCodice"
        sql &= vbCrLf & "            ,FormatoTrasmissione"
        sql &= vbCrLf & "            ,CodiceDestinatario"
        sql &= vbCrLf & "            ,PartitaIva"
        sql &= vbCrLf & "            ,CodiceFiscale"
        sql &= vbCrLf & "            ,NomeSocietà"
        sql &= vbCrLf & "            ,Indirizzo"
        sql &= vbCrLf & "            ,CAP"
        sql &= vbCrLf & "            ,Città"
        sql &= vbCrLf & "            ,StatoOProvincia"
        sql &= vbCrLf & "            ,Nazione"
        sql &= vbCrLf & "            ,IdPaesePIVA"
        sql &= vbCrLf & "            ,IdParIvaC"
        sql &= vbCrLf & "            ,TipoDocumento"
        sql &= vbCrLf & "            ,ISOVal"
        sql &= vbCrLf & "            ,Data"
        sql &= vbCrLf & "            ,Numero"
        sql &= vbCrLf & "            ,ImportoTotaleDocumento"
        sql &= vbCrLf & "            ,Causale"
        sql &= vbCrLf & "            ,NumeroLinea"
        sql &= vbCrLf & "            ,Descrizione"
        sql &= vbCrLf & "            ,Quantita"
        sql &= vbCrLf & "            ,PrezzoUnitario"
        sql &= vbCrLf & "            ,PrezzoTotale"
        sql &= vbCrLf & "            ,AliquotaIVA"
        sql &= vbCrLf & "            ,QuotaIVA"
        sql &= vbCrLf & "            ,AliquotaIVAT"
        sql &= vbCrLf & "            ,ImponibileImporto"
        sql &= vbCrLf & "            ,Imposta"
        sql &= vbCrLf & "            ,EsigibilitaIVA"
        sql &= vbCrLf & "            ,RiferimentoNormativo"
        sql &= vbCrLf & "            ,CondizioniPagamento"
        sql &= vbCrLf & "            ,ModalitaPagamento"
        sql &= vbCrLf & "            ,DataScadenzaPagamento"
        sql &= vbCrLf & "            ,ImportoPagamento"
        sql &= vbCrLf & "            ,IBAN"
        sql &= vbCrLf & "            ,DataTransazione"
        sql &= vbCrLf & "            ,DataReport"
        sql &= vbCrLf & "            ,NumeroFatturaIva"
        sql &= vbCrLf & "            ,SezIva"
        sql &= vbCrLf & "            ,NumeroTransazione"
        sql &= vbCrLf & "            ,IdSede"
        sql &= vbCrLf & "            ,IdContatto"
        sql &= vbCrLf & "            ,IdValuta"
        sql &= vbCrLf & "            ,IdProgettoRendiconto"
        sql &= vbCrLf & "            ,IdProgetto"
        sql &= vbCrLf & "            ,IdConto"
        sql &= vbCrLf & "            ,IdGruppo"
        sql &= vbCrLf & "            ,IdContoIva"
        sql &= vbCrLf & "            ,IdTraiva"
        sql &= vbCrLf & "            ,IdSedeComp"
        sql &= vbCrLf & "            ,IdSedeAmm"
        sql &= vbCrLf & "            ,IdPagamento"
        sql &= vbCrLf & "            ,TipoIva"
        sql &= vbCrLf & "            ,QuotaDeduzione"
        sql &= vbCrLf & "            ,Deducibile"
        sql &= vbCrLf & "            ,QuotaIvaDed "
        sql &= vbCrLf & "            ,ImpRF"
        sql &= vbCrLf & "            ,RitFisc"
        sql &= vbCrLf & "            ,AlRitFisc"
        sql &= vbCrLf & "            ,CausaleRF"
        sql &= vbCrLf & "            ,TipoCassa"
        sql &= vbCrLf & "            ,AlCassa"
        sql &= vbCrLf & "            ,ImportoCassa"
        sql &= vbCrLf & "            ,ImponibileCassa"
        sql &= vbCrLf & "            ,AliquotaIVACassa"
        sql &= vbCrLf & "            ,RitCassa"
        sql &= vbCrLf & "            ,IdContoCassa"
        sql &= vbCrLf & "            ,IdContoRF "
        sql &= vbCrLf & "            ,IdContattoBadge "
        sql &= vbCrLf & "            ,Badge "
        ' The source table name carries the NomePc suffix, so each machine copies only its own
        ' staged rows, inserted in ascending ID order.
        sql &= vbCrLf & " FROM FE_Temp" & NomePc
        sql &= vbCrLf & " ORDER BY ID"
        cn.Execute(sql)
        Exit Sub
' On failure the error text is shown and the statement is passed to SalvaInTxtComando. Resume Next
' then continues after the Execute, which is the Exit Sub, so the copy is abandoned and no error
' reaches the caller.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Resets the form, rebuilds this machine's staging tables, optionally loads an XML file into
    ''' them and then runs the parsing and display steps in a fixed order.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        AzzeraAnagrafica()
        Azzera()
        ' No handler is active before this line, so errors from the two reset calls still reach
        ' the caller, while errors after it are skipped.
        On Error Resume Next

        ' The DROP fails when the table does not exist yet, for example on the first run for this
        ' NomePc. Resume Next ignores that so the CREATE still runs on an empty table.
        sql = "DROP TABLE FatturaEl_" & NomePc
        cn.Execute(sql)
        ' Each row stores a Testo value of unlimited length, and the identity id numbers rows in
        ' insertion order starting at 1.
        sql = "CREATE TABLE FatturaEl_" & NomePc & "("
        sql &= vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql &= vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql &= vbCrLf & ") "
        cn.Execute(sql)
        sql = "DROP TABLE RIFatturaEl_" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
        sql &= vbCrLf & "  id int NOT NULL Identity(1,1)"
        sql &= vbCrLf & ",  Testo nvarchar (MAX)  NULL "
        sql &= vbCrLf & ") "
        cn.Execute(sql)
        InitFE()
        ' The total and counter boxes go back to "0" so that values from a previous import are not
        ' carried into the new one.
        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"
        TFatt.Text = "0"
        TIvaPiede.Text = "0"

        C_ImportoTotaleDocumento = 0
        C_ImportoPagamento = 0
        C_Data = Nothing
        DataDoc.Text = ""
        Data.Text = ""
        Data_report.Text = ""
        NomeFileImp.Text = ""
        If MsgBox(S_AskImport(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            ' The dialog is filtered to .xml files. A cancelled dialog leaves the "*.xml" pattern
            ' set here in FileName, and that value is passed to IsNt.
            CommonDialog1Open.FileName = "*.xml"
            CommonDialog1Open.Filter = "Text files |  *.Xml"
            CommonDialog1Open.ShowDialog()
            If IsNt(CommonDialog1Open.FileName) = False Then
                ' From here on errors jump to errLoad1, which only resumes at the next statement,
                ' so a failing import is skipped silently in the same way.
                On Error GoTo errLoad1

                NomeFileImp.Text = CommonDialog1Open.FileName
                ImportazioneXML(CommonDialog1Open.FileName)
                Refresh()

                ' If loading produced no staging rows, the user is told and the method ends before
                ' any of the later steps run.
                rrcd0.Open("select * from FatturaEl_" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF Then
                    rrcd0.Close()
                    MsgBox("No records")
                    Exit Sub
                End If

                rrcd0.Close()
            End If
        End If

        ' This cleanup and everything after it also runs when the user answers No or no file is
        ' loaded, and in that case it works on the freshly emptied tables.
        PulisciTestoXML()
        sql = "DELETE FROM FatturaEl_" & NomePc & " WHERE Testo is NULL"
        cn.Execute(sql)
        ' Rows with an empty Testo are removed here, and NULL rows need the separate delete above
        ' because NOT (NULL > '') is unknown rather than true and would not match.
        sql = "DELETE FROM FatturaEl_" & NomePc & " WHERE NOT Testo > ''"
        cn.Execute(sql)

        ' The calls run in this order after cleanup, so LeggiFE sees only rows with non-empty
        ' text, and the resize calls come after the data has been read and saved.
        LeggiFE()

        SalvaRighe()

        RidimensionaIntestazione()

        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        DCProgetti.Focus()
        FineImport()
        Exit Sub
errLoad1:
        Resume Next
    End Sub

End Class
