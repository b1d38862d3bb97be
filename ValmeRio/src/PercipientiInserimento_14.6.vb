' Posts a compensation entry and its supporting records. It reads the contact's name and site,
' resolves the competence site, and calls AggiornaProgressivoPrimaNotaBP with iii before any row
' stores iii as numerotransazione. It then writes to partitadoppia: one row for the gross amount
' on C_Conto, then one counter row per valid grid line on the opposite side. Next it inserts or
' updates the PercipientiTesta header keyed by transaction number and local site, and obtains its
' IdPercipienti. It stamps that id on the rows of the temporary Tabella_Percipienti, copies those
' rows into PercipientiDettaglio and calls MemorizzaIrpef, then clears both temporary tables.
Partial Class PercipientiInserimento_14
    Inherits System.Windows.Forms.Form

    Private Sub RegistraStipendi()
        ' From here a failing statement is skipped and the next one runs. For example, empty
        ' TotaleImponibile text leaves irpefL at 0.
        On Error Resume Next
        Ridimensiona_dettaglio()
        ' vn is the posted gross amount; totBase is the same figure, kept as the base for each
        ' grid line's percentage share.
        Dim vn As Double
        Dim rit_inps_coll As Double
        Dim rit_inps_datore As Double
        Dim irpefL As Double
        Dim addRegionale As Double
        Dim inail As Double
        Dim inail_datore As Double
        Dim amb As Double
        'MODIFICA PER NON TOCCARE


        Dim totBase As Double
        Dim totAmb As Double
        Dim nonSoggetto As Double
        Dim enpdep As Double


        ' inail, inail_datore, rit_inps_coll, rit_inps_datore and nonSoggetto get no other value
        ' in this method, so the header stores zeros for them.
        enpdep = 0

        amb = 0
        totAmb = 0
        addRegionale = 0
        rit_inps_coll = 0
        inail = 0
        nonSoggetto = 0
        rit_inps_datore = 0

        inail_datore = 0


        ' Both vn and totBase come from Emolumentolordo, so the header amount and the grid
        ' percentages use the same gross figure.
        vn = CDbl(Me.Emolumentolordo.Text) + 0
        totBase = CDbl(Me.Emolumentolordo.Text) + 0
        irpefL = CDbl(TotaleImponibile.Text) + 0

        ' Reads the collaborator name and the contact's own site; MoveFirst has no EOF guard, so a
        ' missing contact leaves these values as they were.
        tblinput = "select * from contatti where idcontatto = "
        tblinput = tblinput & C_Contatto
        rrcd0.Open(tblinput, cn, 3, 2)
        rrcd0.MoveFirst()
        collaboratore = rrcd0.Fields("nomesocietà").Value
        c_sedecompetenza = rrcd0.Fields("idsede").Value
        rrcd0.Close()

        ' Projects numbered above 10000001 take their site from the project, replacing the
        ' contact's site.
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            c_sedecompetenza = Sede_progetto(C_ProgettoRendiconto)
        End If

        ' Fallback when neither the contact nor the condition above supplied a competence site.
        If IsNothing.IsNt(c_sedecompetenza) Then
            c_sedecompetenza = Sede_progetto(C_ProgettoRendiconto)
        End If


        tblinput = "Select " + "nomesocietà, idtipoanagrafica" + " from contatti where idcontatto=" + CStr(C_Contatto)


        rrcd10.Open(tblinput, cn, 3, 2)
        If rrcd10.EOF Then
        Else
            TipoAnagrafica = rrcd10.Fields(1).Value
        End If
        rrcd10.Close()


        ' Called with iii before any rows are written, because every partitadoppia row, the header
        ' and the closing updates all key on iii.
        AggiornaProgressivoPrimaNotaBP(iii)


        On Error Resume Next


        ' This recordset is the target for AddNew for the main row and for every grid row, and
        ' stays open until the loop ends.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, 3, 2)

        rrcd4.AddNew()

        rrcd4.Fields("idsedecompetenza").Value = c_sedecompetenza
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001

        ' The description is "Compensi " plus the DataCombo1 text, then the invoice date with no
        ' separator, then a space and the invoice number, each added only when present.
        rrcd4.Fields("dataTransazione").Value = DataPercipienti.Text
        rrcd4.Fields("Description").Value = "Compensi " & DataCombo1.Text

        If IsNothing.IsNt(DataFattura.Text) = False Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & DataFattura.Text
        End If

        If IsNothing.IsNt(NumeroFattura.Text) = False Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & " " & NumeroFattura.Text
        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
        rrcd4.Fields("idconto").Value = C_Conto
        'MODIFICA PER NON TOCCARE
        Dim nonModificarGruppo As Double
        ' The group is derived from the account through Conto_Collegato; grid rows do the same for
        ' their own account.
        nonModificarGruppo = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdGruppo").Value = nonModificarGruppo
        rrcd4.Fields("idContatto").Value = C_Contatto
        rrcd4.Fields("DataReport").Value = Me.DataReport.Text
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Debito puts the gross on the withdrawal side of the main row, and the grid rows take the
        ' deposit side, so the two sides balance.
        If Combo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = vn
        Else
            rrcd4.Fields("eurodepositi").Value = vn
        End If

        ' A negative amount is moved to the other column as a positive one. For example, Debito
        ' with vn = -200 first sets europrelievi to -200, then this block makes eurodepositi 200
        ' and europrelievi 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii

        rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idprogettoadmin").Value = 0

        rrcd4.Fields("DataFattura").Value = DataFattura.Text
        rrcd4.Fields("numerofatturaacuisto").Value = NumeroFattura.Text
        On Error Resume Next
        On Error Resume Next

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' Only currency 1001 copies the euro columns into the importo columns; any other currency
        ' leaves them at the zeros set above.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        rrcd4.Update()


        Dim wImponibilePercipiente As Double
        Dim c_tot As Decimal
        Dim c_Tot2 As Decimal

        On Error Resume Next
        wImponibilePercipiente = 0

        On Error Resume Next

        C_rig = 0




        ' Walks every grid row by index; with an empty grid, only the main row is posted.
        While C_rig <> DataGrid1.Rows.Count

#Disable Warning
            DataGrid1.Rows.Item(C_rig).Selected = True
#Enable Warning

            ' Lines whose eurodepositi cell is not numeric or empty are skipped and produce no
            ' counter row.
            If Not IsNumeric(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value) Or (IsNothing.IsNt(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value) = True) Then


                GoTo ProssimaMensilita
            End If


            If (IsNothing.IsNt(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value) = True) Then
                GoTo ProssimaMensilita
            End If

            ' Share of the gross for this line, in percent. For example, a 250 cell with totBase
            ' 1000 gives c_tot = 25.
            c_tot = DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value * 100 / totBase
            rrcd4.AddNew()


            rrcd4.Fields("idsedecompetenza").Value = c_sedecompetenza
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm

            ' Counter rows take project, account, reference and admin project from the grid line,
            ' not from the form's main account.
            rrcd4.Fields("idprogetto").Value = DataGrid1.Rows.Item(C_rig).Cells("idprogetto").Value
            rrcd4.Fields("dataTransazione").Value = DataPercipienti.Text
            'MODIFICA PER NON TOCCARE

            If Not IsNothing.IsNt(DataGrid1.Rows.Item(C_rig).Cells("Description").Value) Then
                rrcd4.Fields("Description").Value = DataGrid1.Rows.Item(C_rig).Cells("Description").Value
            Else
                rrcd4.Fields("Description").Value = "Compensi " & DataCombo1.Text
            End If
            rrcd4.Fields("Ref_Nr").Value = DataGrid1.Rows.Item(C_rig).Cells("Ref_Nr").Value
            If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
            rrcd4.Fields("idconto").Value = DataGrid1.Rows.Item(C_rig).Cells("idconto").Value
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            ' Only the main row carries the contact; counter rows are posted with contact 0.
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = Me.DataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' Mirror of the main row: with Debito the line amount goes to deposits, otherwise to
            ' withdrawals.
            If Combo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value
            Else
                rrcd4.Fields("europrelievi").Value = DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            rrcd4.Fields("IdValuta").Value = C_Valuta


            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii

            rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd4.Fields("idprogettoadmin").Value = 0
            ' The grid value replaces the 0 written on the line above.
            rrcd4.Fields("idprogettoadmin").Value = DataGrid1.Rows.Item(C_rig).Cells("idprogettoadmin").Value

            rrcd4.Fields("DataFattura").Value = DataFattura.Text
            rrcd4.Fields("numerofatturaacuisto").Value = NumeroFattura.Text

            On Error Resume Next

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Update()
            ' Only posted lines add to the total. With lines of 250 and 750 on a 1000 gross, it
            ' reaches 100.
            wImponibilePercipiente = wImponibilePercipiente + c_tot
' Skipped lines jump here, so C_rig still advances and the loop ends.
ProssimaMensilita:

            DataGrid1.Rows.Item(C_rig).Selected = True
            C_rig = C_rig + 1

        End While


        ' Once all rows sharing iii are stored, the two follow-up procedures receive the
        ' transaction number and the global site.
        rrcd4.Close()
        CreaViewes_14.P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)

        Funzioni_leggi_conto_fornitori.P_AggiornaNrPr(iii, Identificasede.Id_SedeGlobale)
        NumeroTransazione.Text = iii
        ' If opening the header table fails, control goes to L2, which resumes at L1. That skips
        ' the header, the detail copy and MemorizzaIrpef, but the temporary tables are still
        ' cleared.
        On Error GoTo L2

        tblinput = "Select * from " & "PercipientiTesta where NumeroTransazione=" + CStr(iii) & " and idsedelocale = " & Identificasede.Id_SedeGlobale
        rrcd4.Open(tblinput, cn, 3, 2)



        On Error Resume Next

        ' Upsert: an existing header for this transaction and local site is overwritten in place;
        ' otherwise a new one is added.
        If rrcd4.EOF Then
            rrcd4.AddNew()
        End If

        rrcd4.Fields("Acconti").Value = 0
        rrcd4.Fields("AltreTrattenute").Value = 0
        rrcd4.Fields("ConguaglioIrpef").Value = 0
        rrcd4.Fields("DataPercipienti").Value = DataPercipienti.Text
        rrcd4.Fields("DataFattura").Value = DataFattura.Text
        rrcd4.Fields("NumeroFattura").Value = NumeroFattura.Text
        If IsDate(DataReport.Text) Then rrcd4.Fields("DataReport").Value = DataReport.Text
        rrcd4.Fields("Debito_Credito").Value = Combo1.Text
        rrcd4.Fields("Debito_CreditoConguaglio").Value = Combo1.Text

        rrcd4.Fields("DetrazioneIrpef").Value = 0


        rrcd4.Fields("idContatto").Value = C_Contatto

        rrcd4.Fields("Donazione").Value = nonSoggetto

        rrcd4.Fields("idprogetto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idsede").Value = c_sedecompetenza
        rrcd4.Fields("IdValuta").Value = C_Valuta

        rrcd4.Fields("InailDatore").Value = inail_datore
        rrcd4.Fields("InailDipendente").Value = inail
        rrcd4.Fields("InpsDatore").Value = rit_inps_datore
        rrcd4.Fields("InpsDipendente").Value = rit_inps_coll
        rrcd4.Fields("IrpefLorda").Value = 0
        rrcd4.Fields("NettoInPercipienti").Value = NettoInPercipienti.Text
        rrcd4.Fields("IrpefNetta").Value = ImpIrpef.Text
        rrcd4.Fields("AddRegionale").Value = 0
        rrcd4.Fields("AddComunale").Value = 0
        rrcd4.Fields("ArrPrecedente").Value = 0
        rrcd4.Fields("ArrAttuale").Value = 0
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm


        If IsNothing.IsNt(rrcd4.Fields("AccontiPagamenti").Value) Then rrcd4.Fields("AccontiPagamenti").Value = 0


        rrcd4.Fields("idsedelocale").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii

        ' After Cn_rcd1Update, IdPercipienti is read from the record, if it holds a value, to link
        ' the detail rows.
        Cn_rcd1Update(rrcd4)


        If Not IsDBNull(rrcd4.Fields("IdPercipienti").Value) Then
            memorizzaId = rrcd4.Fields("IdPercipienti").Value
        End If

        rrcd4.Update()
        rrcd4.Close()

        ' Applies to every header row with a null AccontiPagamenti, not only the one just written.
        sql = "update Percipientitesta set AccontiPagamenti=0 where AccontiPagamenti is null "
        EseguiSqlComm(sql)



        ' When the record did not yield an id, a new one comes from GiveIdPercipientiT and is
        ' written to the header found by transaction number and local site.
        If IsNothing.IsNt(memorizzaId) Then
            memorizzaId = GiveIdPercipientiT()
            sql = "update Percipientitesta set IdPercipienti= " & memorizzaId & " where NumeroTransazione = " & iii & " And idsedelocale = " & Identificasede.Id_SedeGlobale
            EseguiSqlComm(sql)
        End If


        tblinput = "Select * FROM " & Tabella_Percipienti

        rrcd10.Open(tblinput, cn, 3, 2)
        If rrcd10.EOF Then
        Else


            ' First pass: links each temporary line to the header through IdPercipientiPaga.
            While Not rrcd10.EOF
                rrcd10.Fields("IdPercipientiPaga").Value = memorizzaId
                Cn_rcd1Update(rrcd10)
                rrcd10.MoveNext()
            End While

            tblinput = "select * from PercipientiDettaglio"
            rrcd14.Open(tblinput, cn, 3, 2)
            ' Rewinds for the second pass, which copies each temporary line into
            ' PercipientiDettaglio under the same header id.
            rrcd10.MoveFirst()
            While Not rrcd10.EOF
                rrcd14.AddNew()
                rrcd14.Fields("DataReport").Value = DataReport.Text

                rrcd14.Fields("Description").Value = rrcd10.Fields("Description").Value
                rrcd14.Fields("eurodepositi").Value = rrcd10.Fields("eurodepositi").Value
                rrcd14.Fields("europrelievi").Value = rrcd10.Fields("europrelievi").Value
                rrcd14.Fields("AliquotaIrpef").Value = rrcd10.Fields("AliquotaIrpef").Value
                rrcd14.Fields("impiva").Value = rrcd10.Fields("impiva").Value


                rrcd14.Fields("IdPercipienti").Value = memorizzaId
                rrcd14.Fields("idconto").Value = rrcd10.Fields("idconto").Value
                rrcd14.Fields("idconto1").Value = rrcd10.Fields("idconto1").Value
                rrcd14.Fields("idprogetto").Value = rrcd10.Fields("idprogetto").Value
                rrcd14.Fields("importodepositi").Value = rrcd10.Fields("importodepositi").Value
                rrcd14.Fields("importoprelievi").Value = rrcd10.Fields("importoprelievi").Value
                'MODIFICA PER NON TOCCARE
                rrcd14.Fields("percentualeprogetto").Value = (rrcd10.Fields("eurodepositi").Value * 100) / totBase
                rrcd14.Fields("Ref_Nr").Value = rrcd10.Fields("Ref_Nr").Value
                rrcd14.Fields("idprogettoadmin").Value = rrcd10.Fields("idprogettoadmin").Value

                Cn_rcd1Update(rrcd14)
                rrcd10.MoveNext()
            End While
            ' Runs only when the temporary table had lines.
            MemorizzaIrpef()
        End If
' Both the normal path and the error path through L2 reach this cleanup.
L1:


        ' Empties this machine's header work table, named with NomePc, and the whole temporary
        ' line table, so the next entry starts empty.
        EseguiSqlComm("delete  from PercipientiTesta" & NomePc)
        EseguiSqlComm("delete  from " & Tabella_Percipienti)

        On Error Resume Next

        ' Closes the shared recordsets; the error handler above means a failure here does not stop
        ' the exit.
        Close_rrcd()
        Exit Sub
L2:
        Resume L1

    End Sub


End Class
