' Records an asset purchase in two places: a pair of double-entry lines in PartitaDoppia and the
' asset's own row in cespiti, both filled from the form's text boxes and the C_ selections.
' Registra_PN picks the posting number iii, either a fresh one or the number already shown in
' N_pn, and writes the two lines. Salvataggio writes iii into the asset's numerotransazione, so
' running Registra_PN first links the asset to the posting it just wrote. Both methods open their
' recordsets on the shared connection cn and close them before returning, so each save can open
' them again.
Partial Class CespitiInserimento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes two lines under number iii and site Id_SedeGlobale. The first uses the contact's
    ''' account from IdContoRiLeggi and puts Euro on the withdrawal side. The second uses C_Conto
    ''' with no contact and puts Euro on the deposit side, so the pair carry the same amount on
    ''' opposite sides. Errors are not caught here: they reach the caller after the Finally block
    ''' has run.
    ''' </summary>
    Private Sub Registra_PN()
        Dim InTransazione As Boolean = False
        ' An empty N_pn starts a new posting: AggiornaProgressivoPrimaNotaserie is called with
        ' iii, and the resulting iii is shown in N_pn so that a later save reuses that number.
        If IsNt(N_pn.Text) = True Then
            AggiornaProgressivoPrimaNotaserie(iii)
            Sede_Passaggio = Id_SedeGlobale
            N_pn.Text = iii
        Else
            ' CDbl raises an error for non-numeric text before any transaction or recordset is
            ' opened. A negative number is treated like an empty box, while zero or more is reused
            ' as is.
            If CDbl(N_pn.Text) < 0 Then
                AggiornaProgressivoPrimaNotaserie(iii)
                Sede_Passaggio = Id_SedeGlobale
                N_pn.Text = iii
            Else
                iii = CDbl(N_pn.Text)
                Sede_Passaggio = Id_SedeGlobale
                ' Deleting first means saving again rewrites the pair instead of leaving duplicate
                ' lines under the same number. The delete and the rewrite share one transaction, so
                ' a rewrite that fails leaves the old lines in place.
                cn.BeginTrans()
                InTransazione = True
                sql = "delete from PartitaDoppia where numerotransazione =" & iii & " and idsede = " & Sede_Passaggio
                EseguiSqlComm(sql)
            End If
        End If

        ' This query only opens an updatable keyset to call AddNew on; the rows it may return are
        ' never read.
        sql = "select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        rrcd4.AddNew()

        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        ' The competence site comes from the project only when C_Progetto is above 10000001. For
        ' example, 10000002 uses Sede_progetto, while 10000001 or lower falls back to C_SedeAmm.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("idContatto").Value = C_Contatto
        rrcd4.Fields("idconto").Value = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        rrcd4.Fields("DataFattura").Value = DataInstallazione.Text
        ' Titolo is cut to its first 40 characters for Ref_Nr and to 60 for Description; shorter
        ' titles are stored whole.
        rrcd4.Fields("Ref_Nr").Value = Strings.Left(Titolo.Text, 40)
        rrcd4.Fields("Description").Value = Strings.Left(Titolo.Text, 60)
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        ' The importo columns take Importo.Text only for a valuta above 1001. For valuta 1001 they
        ' are copied from the euro columns further down, and any lower valuta leaves them at 0.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = Importo.Text
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = Euro.Text

        ' A negative amount is moved to the opposite column and made positive. For example, Euro
        ' -50 gives eurodepositi 50 and europrelievi 0, and the next check then finds nothing
        ' negative.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For valuta 1001 the original-currency columns mirror the euro columns after the sign
        ' swap, so both land on the same side.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            ' Each side is multiplied by the reporting rate, and TassoCambio stores its inverse.
            ' With a rate of 2 and importodepositi 100, Darerendiconto is 200 and TassoCambio is
            ' 0.5.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With

        rrcd4.Update()

        ' The second line repeats the first line's header fields, but it uses the account C_Conto
        ' and swaps the sides of the amounts.
        rrcd4.AddNew()

        rrcd4.Fields("IdValuta").Value = C_Valuta
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DataReport").Value = DataTransazione.Text

        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii

        rrcd4.Fields("Ref_Nr").Value = Strings.Left(Titolo.Text, 40)
        rrcd4.Fields("Description").Value = Strings.Left(Titolo.Text, 60)

        rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
        rrcd4.Fields("DataFattura").Value = DataInstallazione.Text

        ' This line has no contact; C_Conto supplies the group and project through the same
        ' lookups the first line uses.
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = C_Conto

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm

        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("importodepositi").Value = 0

        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = Importo.Text
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        ' With Euro at -50, the swaps below make this line a withdrawal of 50 while the first line
        ' is a deposit of 50, so the pair still balance on opposite sides.
        rrcd4.Fields("eurodepositi").Value = Euro.Text
        rrcd4.Fields("europrelievi").Value = 0

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With
        rrcd4.Update()
        rrcd4.Close()
        ' A commit happens only when an existing number was reused, because new numbers are
        ' written without a transaction. Clearing the flag stops the Finally block from rolling
        ' back a committed save.
        If InTransazione Then cn.CommitTrans() : InTransazione = False
        Finally
            ' A failed line leaves rrcd4 free to be opened again on the next save.
            If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
                rrcd4.Close()
            End If
            ' A rollback after a failure restores the lines deleted before the rewrite.
            If InTransazione Then cn.RollbackTrans()
        End Try

    End Sub

    ''' <summary>
    ''' Inserts or updates the cespiti row keyed by Id_Cespite, allocating a new id when it is
    ''' empty. It stores the current iii as the asset's posting number.
    ''' </summary>
    Private Sub Salvataggio()
        Dim kiii As Double
        If IsNt(Id_Cespite) = True Then
            ' Ids are numbered per site. For site 3 with no assets, the null maximum gives 300001;
            ' if the highest id is 300007, the next id is 300008.
            rrcd2.Open("select max(idcespite) as Mas from cespiti where idsede = " & Id_SedeGlobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = True Then
                kiii = Id_SedeGlobale * 100000 + 1
            Else
                If (IsNt(rrcd2.Fields("mas").Value)) Then
                    kiii = Id_SedeGlobale * 100000 + 1
                Else
                    kiii = 1 + rrcd2.Fields("mas").Value
                End If
            End If

            rrcd2.Close()
            Id_Cespite = kiii
        End If
        With rrcd1
            .Open("select * from cespiti where idcespite = " & Id_Cespite, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When no row has this id, a new row is added; otherwise the existing row is
            ' overwritten in place, so the same method serves both first save and edit.
            If (.EOF) Then
                .AddNew()
            End If

            ' From here to the end of the method, if any assignment or the Update fails, the
            ' pending changes are discarded, the recordset is closed and the error is shown, so
            ' nothing is saved partially or silently. An empty date or accumulated depreciation box
            ' leaves its field as it is.
            Try
            .Fields("numerotransazione").Value = iii
            If DataTransazione.Text <> "" Then .Fields("dataTransazione").Value = DataTransazione.Text
            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("idorigine").Value = C_Stato

            .Fields("IdField").Value = C_SedeAmm

            If DataInProcedura.Text <> "" Then .Fields("DataInizioProcedura").Value = DataInProcedura.Text
            If DataAcquisto.Text <> "" Then .Fields("DataAcquisto").Value = DataAcquisto.Text
            If DataInstallazione.Text <> "" Then .Fields("DataInstallazione").Value = DataInstallazione.Text
            .Fields("NumeroFattura").Value = NumeroFattura.Text
            .Fields("idprogetto").Value = C_Progetto
            .Fields("idconto").Value = C_Conto
            .Fields("idContatto").Value = C_Contatto
            .Fields("Marca").Value = Marca.Text
            .Fields("descrizione").Value = Descrizione.Text

            .Fields("IdValuta").Value = C_Valuta
            ' Text boxes are assigned straight to fields, so text a field cannot take raises an
            ' error, which the Catch below handles.
            .Fields("PrezzoUnitario").Value = Prezzo.Text
            .Fields("quantità").Value = Quantita.Text

            .Fields("QuotaAmm").Value = QuotaAmm.Text
            If QuotaAmmAcc.Text <> "" Then .Fields("QuotaAmmAcc").Value = QuotaAmmAcc.Text
            .Fields("importo").Value = Importo.Text
            .Fields("Euro").Value = Euro.Text
            .Fields("idfondo").Value = C_ContoFondo
            .Fields("idcquota").Value = C_ContoQuota
            .Fields("idcondizioni").Value = C_Conservazione
            .Fields("Titolo").Value = Titolo.Text
            ' Writes the id chosen above, which on an insert is the newly allocated value.
            .Fields("idcespite").Value = Id_Cespite

            .Update()
            Catch ex As Exception
                If .EditMode <> ADODB.EditModeEnum.adEditNone Then .CancelUpdate()
                .Close()
                MsgBox(ex.Message)
                Exit Sub
            End Try
            ' The Catch closes rrcd1 on failure and this line closes it on success, so rrcd1 is
            ' closed on both paths.
            .Close()
        End With
    End Sub

End Class
