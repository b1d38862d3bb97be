' Posts a currency-exchange transfer as two balancing double-entry rows in partitadoppia, written
' through rrcd4 inside one transaction on cn. The transaction date is checked first, then the rate
' fields must be numeric, and then a transaction number is obtained that both rows share. The
' first row books a deposit on C_ContoTransfers and the second books a withdrawal on C_contobanca.
' Both rows take their amounts from shared state outside the method (C_ValutaSC, Importo_cambiato,
' Parziale_Euro_Cambiato, C_ProgettoRendiconto, C_SedeC, C_SedeAmm). After the commit the
' displayed number is refreshed and P_AggiornaLoco runs; on any error the pending row is cancelled
' and the transaction is rolled back.
Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    Private Sub AggLgg_CambioScarica()
      
        Dim Numerotransazione As Double
        ' The handler checks this flag so that it rolls back only when BeginTrans has already run.
        Dim InTransazione As Boolean = False

        Dim R_PrimaNota As adodb.Recordset

        R_PrimaNota = New adodb.Recordset

        C_bank = 0
        ' The competence site is looked up only for project ids above 10000001; otherwise C_SedeC
        ' keeps whatever value it already had.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
        End If
        ' From here a failing statement jumps to the handler at the end of the method.
        On Error GoTo ERR_AggLgg_CambioScarica

        Id_Progetto = C_ProgettoRendiconto
        ' If DataDefinitivaLeggi rejects the date, the method returns with focus on the date field
        ' and shows no message of its own.
        If Not (Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(Iddate.Text))) Then Iddate.Focus() : Exit Sub
        If Not (Funzioni_datadefinitiva.DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = True) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
        Else


            If Not Funzioni_datadefinitiva.DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Iddate.Focus()
            Else
                ' If either rate field is not numeric, the method leaves silently before a number
                ' is obtained or anything is written; neither rate is read again in this method.
                If IsNumeric(ExchangeRate.Text) = False Then Exit Sub
                If IsNumeric(ExchangeRate_C.Text) = False Then Exit Sub
                ' Numerotransazione is passed in so the call can set it; that value then goes into
                ' both rows and the message box.
                Call AggiornaProgressivoPrimaNota(Numerotransazione)

                Me.Numerotransazione_S.Text = Numerotransazione

                MsgBox(S_InfoRcdNr() & Numerotransazione)


                ' No row is expected to match idtransazione = 0; the keyset, pessimistically
                ' locked recordset is opened only so that rows can be added.
                TblOutput = "select * from partitadoppia where idtransazione =0"
                cn.BeginTrans()
                InTransazione = True
                rrcd4.Open(TblOutput, cn, adodb.CursorTypeEnum.adOpenKeyset, adodb.LockTypeEnum.adLockPessimistic)

                rrcd4.AddNew()


                ' idprogetto is fixed at 10000001, while the project chosen by the user goes into
                ' idprogettorendiconto.
                rrcd4("idprogetto").Value = 10000001
                rrcd4("dataTransazione").Value = Iddate.Text

                rrcd4("dataFattura").Value = Iddate.Text


                rrcd4("Description").Value = Descrizione.Text
                rrcd4("Ref_Nr").Value = ""
                rrcd4("idconto").Value = C_ContoTransfers
                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
                rrcd4("DataReport").Value = Iddate.Text

                rrcd4("DataFattura").Value = Iddate.Text
                rrcd4("idContatto").Value = 0
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = 0
                ' Only currency ids above 1001 carry Importo_cambiato in the local columns; for id
                ' 1001 those columns are filled from the euro columns at the step below.
                If C_ValutaSC > 1001 Then
                    rrcd4("importodepositi").Value = Importo_cambiato
                    rrcd4("importoprelievi").Value = 0
                Else
                    rrcd4("importodepositi").Value = 0
                    rrcd4("importoprelievi").Value = 0
                End If

                rrcd4("eurodepositi").Value = Parziale_Euro_Cambiato
                rrcd4("europrelievi").Value = 0


                ' A negative amount moves to the opposite column as a positive value, e.g.
                ' importodepositi -50 becomes importoprelievi 50 and importodepositi 0; after the
                ' swap the next test sees a positive value, so nothing is swapped back.
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If
                rrcd4("IdValuta").Value = C_ValutaSC
                rrcd4("Definito").Value = True
                rrcd4("idsede").Value = Identificasede.Id_SedeGlobale


                rrcd4("numerotransazione").Value = Numerotransazione
                rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
                If rrcd4("idprogettorendiconto").Value > 10000001 Then
                    rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
                Else
                    rrcd4("IdSedeCompetenza").Value = C_SedeC
                End If

                ' A missing C_SedeAmm is replaced by C_SedeC, and this change stays in the shared
                ' variable after the method ends.
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
                rrcd4("IdSedeAmm").Value = C_SedeAmm
                On Error GoTo ERR_AggLgg_CambioScarica


                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0

                ' For currency 1001 the local amount equals the euro amount, so the deposit and
                ' withdrawal columns are copied from the euro columns.
                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If
                ' Multiplying by zero means DValuta and AValuta are always stored as zero.
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                ' Report amounts are the local amounts times the report rate for this currency,
                ' report date and project, e.g. importodepositi 200 with a rate of 0.5 gives
                ' Darerendiconto 100.
                rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
                rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

                rrcd4("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4("idprogettorendiconto").Value))
                ' TassoCambio stores the inverse of that rate, so the 0.5 example gives 2.
                rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

                rrcd4.Update()

                ' The second row mirrors the first on the bank account: what the transfers row
                ' books as a deposit, this row books as a withdrawal.
                rrcd4.AddNew()
                rrcd4("idprogetto").Value = 10000001
                rrcd4("dataTransazione").Value = Iddate.Text

                rrcd4("dataFattura").Value = Iddate.Text


                rrcd4("Description").Value = Descrizione.Text
                rrcd4("Ref_Nr").Value = ""
                rrcd4("idconto").Value = C_contobanca
                rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
                rrcd4("DataReport").Value = Iddate.Text

                rrcd4("DataFattura").Value = Iddate.Text
                rrcd4("idContatto").Value = 0

                rrcd4("IdValuta").Value = C_ValutaSC
                rrcd4("Definito").Value = True
                rrcd4("importodepositi").Value = 0
                rrcd4("importoprelievi").Value = 0
                rrcd4("eurodepositi").Value = 0
                rrcd4("europrelievi").Value = 0

                ' For currencies above 1001, Importo_cambiato goes on the withdrawal side, against
                ' the deposit side of the first row.
                If C_ValutaSC > 1001 Then
                    rrcd4("importodepositi").Value = 0
                    rrcd4("importoprelievi").Value = Importo_cambiato
                Else
                    rrcd4("importodepositi").Value = 0
                    rrcd4("importoprelievi").Value = 0
                End If
                rrcd4("importodepositi").Value = 0
                rrcd4("eurodepositi").Value = 0
                ' The euro withdrawal equals the first row's euro deposit, e.g.
                ' Parziale_Euro_Cambiato 300 gives eurodepositi 300 there and europrelievi 300
                ' here, so the pair balances.
                rrcd4("europrelievi").Value = Parziale_Euro_Cambiato
                If rrcd4("importodepositi").Value < 0 Then
                    rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
                    rrcd4("importodepositi").Value = 0
                End If
                If rrcd4("importoprelievi").Value < 0 Then
                    rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
                    rrcd4("importoprelievi").Value = 0
                End If
                If rrcd4("eurodepositi").Value < 0 Then
                    rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
                    rrcd4("eurodepositi").Value = 0
                End If
                If rrcd4("europrelievi").Value < 0 Then
                    rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
                    rrcd4("europrelievi").Value = 0
                End If


                rrcd4("idsede").Value = Identificasede.Id_SedeGlobale


                rrcd4("numerotransazione").Value = Numerotransazione
                rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto
                If rrcd4("idprogettorendiconto").Value > 10000001 Then
                    rrcd4("IdSedeCompetenza").Value = ValutaIdeale.F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
                Else
                    rrcd4("IdSedeCompetenza").Value = C_SedeC
                End If
                If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
                rrcd4("IdSedeAmm").Value = C_SedeAmm
                On Error GoTo ERR_AggLgg_CambioScarica


                rrcd4("DValuta").Value = 0
                rrcd4("AValuta").Value = 0

                If rrcd4("IdValuta").Value = 1001 Then
                    rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
                    rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
                End If
                rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
                rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

                rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
                rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
                rrcd4("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4("idprogettorendiconto").Value))
                rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

                rrcd4.Update()


                ' The recordset is closed before the commit, so both rows are committed together
                ' or neither is.
                rrcd4.Close()
                cn.CommitTrans()
                InTransazione = False
                Me.Numerotransazione_S.Text = Numerotransazione
                ' P_AggiornaLoco runs only after a successful commit and gets the shared
                ' transaction number and the global site id.
                P_AggiornaLoco(Numerotransazione, Identificasede.Id_SedeGlobale)
EXIT_AggLgg_CambioScarica:
                Exit Sub
' Errors from any step after the handler was armed end here: the error text is shown, a pending
' AddNew is cancelled, and the rollback runs only if the transaction was begun.
ERR_AggLgg_CambioScarica:
                MsgBox(Err.Description)
                If rrcd4.State = adodb.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> adodb.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
                If InTransazione Then
                    InTransazione = False
                    cn.RollbackTrans()
                End If
                ' Resume clears the error state and leaves the method through the exit label.
                Resume EXIT_AggLgg_CambioScarica
            End If
        End If

    End Sub


End Class
