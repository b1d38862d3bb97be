' Posts an asset depreciation entry to the PartitaDoppia ledger as two balancing rows: one on
' account C_ContoFondoAmm and one on C_ContoQuotaAmm, both dated DataAmm and sharing one
' transaction number. The form-level N_transizione, Sede_Passaggio and iii decide whether a fresh
' number is drawn or an earlier posting under the stored number is deleted and rewritten. Amounts
' come from the EuroAmm and ImportoAmm text boxes. They are normalised so each column holds a
' non-negative value, then converted to the report currency through F_TassoRendiconto.
Imports ADODB
Imports System.ComponentModel
Partial Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    Public WithEvents Button1 As Button

    ''' <summary>
    ''' Writes a prelievi row on C_ContoFondoAmm and a depositi row on C_ContoQuotaAmm under iii and
    ''' Sede_Passaggio. It leaves N_transizione and Sede_Passaggio set, so a later call replaces
    ''' this posting instead of adding another.
    ''' </summary>
    Private Sub Registra_PnAmm()
        Dim InTransazione As Boolean = False
        ' A negative or IsNt-flagged N_transizione means no posting exists yet. A number is drawn
        ' into iii, stamped with the current site and remembered in N_transizione; no database
        ' transaction is opened on this path.
        If N_transizione < 0 Then
            Call AggiornaProgressivoPrimaNotaserie(iii)
            Sede_Passaggio = Id_SedeGlobale
            N_transizione = iii
        Else
            If IsNt(N_transizione) Then
                Call AggiornaProgressivoPrimaNotaserie(iii)
                Sede_Passaggio = Id_SedeGlobale
                N_transizione = iii
            Else
                ' Reusing the stored number keeps the rewritten rows under the transaction number
                ' already issued.
                iii = N_transizione
                ' The delete uses Sede_Passaggio, so it must still hold the site the transaction
                ' was first recorded under. The delete and the rewrite share one transaction, so a
                ' rewrite that fails leaves the old lines in place.
                cn.BeginTrans()
                InTransazione = True
                sql = "delete from PartitaDoppia where numerotransazione =" & iii & " and idsede = " & Sede_Passaggio
                EseguiSqlComm(sql)
            End If
        End If

        ' The recordset serves only as a target for AddNew; rows this filter returns are never
        ' read.
        sql = "select * from PartitaDoppia where idtransazione =0"
        ' A keyset cursor with a pessimistic lock allows AddNew and Update to write straight
        ' through to the table.
        rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Try
        rrcd4.AddNew()
        rrcd4.Fields("idconto").Value = C_ContoFondoAmm
        rrcd4.Fields("idContatto").Value = 0

        ' Group and project are looked up from the account set just above, so idconto must be
        ' assigned first.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoAmm

        ' Report projects above 10000001 take their competence site from Sede_progetto; any other
        ' value falls back to the asset's site C_SedeAmm.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("DataReport").Value = DataAmm.Text
        rrcd4.Fields("dataTransazione").Value = DataAmm.Text
        rrcd4.Fields("dataFattura").Value = DataAmm.Text

        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii
        ' The asset title, cut to 40 characters, is reused in Description just below.
        rrcd4.Fields("Ref_Nr").Value = Strings.Left(CaricaValore("Cespiti", "Titolo", "idcespite", Id_Cespite), 40)
        rrcd4.Fields("Description").Value = "Amm. Esercizio  " & rrcd4.Fields("Ref_Nr").Value
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        ' Only currency ids above 1001 fill the currency columns from ImportoAmm; for id 1001 they
        ' are copied from the euro columns further down.
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = ImportoAmm.Text
        End If

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = EuroAmm.Text

        ' A negative amount moves to the opposite column as a positive value. For example, EuroAmm
        ' -150 turns europrelievi -150 into eurodepositi 150 with europrelievi 0, and the next
        ' check then sees 150 and leaves it. The importo pair is handled the same way.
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
        ' For currency 1001 the currency columns are copied after normalisation, so they land on
        ' the same side as the euro columns.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero leaves DValuta and AValuta at zero whatever the amount.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Report amounts are the currency amount times the rate F_TassoRendiconto gives for this
        ' currency, date and project, and TassoCambio stores the reciprocal. For example,
        ' importodepositi 200 at rate 0.5 gives Darerendiconto 100 and TassoCambio 2.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = (1 * 1) / (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
        ' The first row is saved before AddNew starts the second on the same open recordset.
        rrcd4.Update()


        ' This row mirrors the first but puts the amount in the depositi columns. A positive
        ' EuroAmm therefore sits in prelievi on C_ContoFondoAmm and in depositi on
        ' C_ContoQuotaAmm.
        rrcd4.AddNew()
        rrcd4.Fields("idconto").Value = C_ContoQuotaAmm
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoAmm

        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = C_SedeAmm
        End If

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("DataReport").Value = DataAmm.Text
        rrcd4.Fields("dataTransazione").Value = DataAmm.Text
        rrcd4.Fields("dataFattura").Value = DataAmm.Text
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = iii

        rrcd4.Fields("Ref_Nr").Value = Strings.Left(CaricaValore("Cespiti", "Titolo", "idcespite", Id_Cespite), 40)
        rrcd4.Fields("Description").Value = "Amm. Esercizio  " & rrcd4.Fields("Ref_Nr").Value
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        If C_Valuta > 1001 Then
            rrcd4.Fields("importodepositi").Value = ImportoAmm.Text
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        ' On this row a negative EuroAmm is caught by the eurodepositi check and moved to
        ' europrelievi as a positive value.
        rrcd4.Fields("eurodepositi").Value = EuroAmm.Text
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
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Fields("TassoCambio").Value = (1 * 1) / (F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value))
        rrcd4.Update()
        ' The commit comes only after both rows are saved, and clearing the flag keeps the Finally
        ' block from rolling back.
        If InTransazione Then cn.CommitTrans() : InTransazione = False
        Finally
            ' Closing here, whether or not both updates completed, leaves rrcd4 free to be opened again on the next call.
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
            ' The flag is still set only when the rewrite failed after the delete, and the
            ' rollback restores the deleted rows.
            If InTransazione Then cn.RollbackTrans()
        End Try

    End Sub

End Class
