' Saves a local collection and its onward transfer as double-entry rows in the partitadoppia
' table, then links the two entries. Aggiorna_Lgg checks the date, gets or reuses a progressive
' number for the collection, and deletes any rows already saved under either number. It then
' appends the collection pair, an optional income pair and the transfer pair through the shared
' recordset rrcd4. Every row takes its amounts, date, description and accounts from the form.
' Last, it writes one row to partitadoppiaCollegate joining both numbers, sets null amounts to
' zero and calls P_AggiornaLoco for each number.
Imports ADODB

Partial Friend Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form
    Private Sub Aggiorna_Lgg()

        ' Holds the progressive number being posted. It first holds the collection number and is
        ' later reused for the transfer number, so every row written between the two label blocks
        ' carries the value current at that point.
        Dim C_prima As Double
        ' Account id of the row being built, passed to F_UsaContatto and F_UsaBadge to decide
        ' whether the contact or the badge is stored.
        Dim X As Double
        ' Set once Errore has resumed at label 28.
        Dim B_Ripreso As Boolean
        ' Errors jump to Errore only until the On Error Resume Next further down. After that
        ' statement, a failing statement in the normal flow is skipped and the next one runs.
        On Error GoTo Errore

        ' Only a project above 10000001 sets the competence site through Sede_progetto. For
        ' example, project 10000002 takes its own site, while 10000001 or an empty project keeps
        ' the current C_SedeCompetenza. If that value is empty, Sede_Passaggio is used, read
        ' before it may be changed below.
        If IsNothing.IsNt(Me.C_ProgettoRendiconto) = False And Me.C_ProgettoRendiconto > 10000001 Then
            Me.C_SedeCompetenza = Funzioni.Sede_progetto(Me.C_ProgettoRendiconto)
        Else
            If IsNothing.IsNt(Me.C_SedeCompetenza) Then
                Me.C_SedeCompetenza = Sede_Passaggio
            End If
        End If

        ' The same date is passed as both bounds, so only that one day is checked for the project
        ' and site. Text that is not a date makes CDate raise an error, which is handled by
        ' Errore.
        If Funzioni_datadefinitiva.ControllaDate(CDate(Me.Iddate.Text), CDate(Me.Iddate.Text), Me.C_ProgettoRendiconto, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, vbCritical)
            Me.Iddate.Focus()
            Exit Sub
        End If

        ' Shared field holding the project. It is set again beside each row, so other code that
        ' reads Id_Progetto sees the project of this form.
        Id_Progetto = Me.C_ProgettoRendiconto
1954:
        If IsNothing.IsNt(Me.NumerotransazioneIncasso.Text) Then
            ' An empty collection number means this is the first save, so a new progressive number
            ' is drawn. The site used to post and to delete then becomes Id_SedeGlobale.
            Call AggiornaProgressivoPrimaNota(C_prima)
            Me.NumerotransazioneIncasso.Text = CStr(C_prima)
            Sede_Passaggio = Id_SedeGlobale
        Else
            ' On a re-save the number already shown is reused, so the rows deleted below are
            ' replaced rather than duplicated.
            C_prima = CDbl(Me.NumerotransazioneIncasso.Text)
        End If
        ' Goes back to the label and tries again until C_prima holds a number, so no row is
        ' written with an empty transaction number.
        If IsNothing.IsNt(C_prima) Then GoTo 1954

        ' Deleting before inserting lets the same form be saved more than once. Every row under
        ' this number and site is removed, then rebuilt from the current form values. The number
        ' goes through CDbl, so text that is not numeric raises an error here.
        tblOutput = "delete from partitadoppia where numerotransazione  =" & CDbl(Me.NumerotransazioneIncasso.Text) & " and idsede = " & Sede_Passaggio
        Call EseguiSqlComm(tblOutput)

        ' The transfer number is empty on a first save, so rows are deleted under it only once the
        ' form has posted the transfer before.
        If IsNothing.IsNt(Me.Numerotransazione.Text) = False Then
            tblOutput = "delete from partitadoppia where numerotransazione  =" & CDbl(Me.Numerotransazione.Text) & " and idsede = " & Sede_Passaggio
            Call EseguiSqlComm(tblOutput)
        End If

        ' Opened only to append rows. The keyset cursor with pessimistic locking lets AddNew and
        ' Update be used, and the same open recordset receives every row up to the Close below.
        tblOutput = "select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(tblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        ' The fixed value 10000001 goes into idprogetto on every row, and the project chosen on
        ' the form goes into idprogettorendiconto.
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' First row of the collection pair: the income account takes the amounts on the prelievi
        ' side.
        rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_AvereIntroitiLocoDonor

        ' IdGruppo is derived from the account through Conto_Collegato, so it must be set after
        ' idconto.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        X = rrcd4.Fields("idconto").Value
        ' A contact is stored only when there is one and the account uses contacts. The badge
        ' check runs after it, so an account using badges ends with idContatto 0 and the badge
        ' number, even if a contact was set.
        If IsNothing.IsNt(Me.C_Contatto) = False Then
            If F_UsaContatto(X) Then
                rrcd4.Fields("idContatto").Value = Me.C_Contatto
            End If
        End If
        If F_UsaBadge(X) Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        ' All four amount fields start at zero, so only the side set below holds a value.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' For any currency other than 1001 the gross amount goes into importoprelievi and the net
        ' amount into europrelievi. With 1001 the importo field is filled from the euro field
        ' further down.
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text


        rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = C_prima
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        Id_Progetto = Me.C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        ' From here the Errore handler no longer applies to the normal flow. A failing assignment,
        ' such as a conversion of bad text, is skipped and the row is still saved without that
        ' value.
        On Error Resume Next
        ' A negative amount is moved to the other side with its sign reversed. For example,
        ' importoprelievi = -50 becomes importodepositi = 50 with importoprelievi = 0. Deposits
        ' are checked before withdrawals, so a value just moved over is already positive and is
        ' not moved back.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' With currency 1001 the importo fields copy the euro fields. For example, NetTransferred
        ' 200 gives importoprelievi 200 here, although it was set to 0 above.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        ' The report amounts are the importo amounts times the rate returned by F_TassoRendiconto
        ' for the row currency, the report date and the project. For example, a rate of 0.5 and
        ' importodepositi 1000 give Darerendiconto 500.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        ' The ISO code comes from the project's report currency, not from the row's own IdValuta.
        rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        ' The stored rate is the inverse of the one used above, so a rate of 0.5 is stored as 2.
        rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

        ' Update writes the row, and the same recordset is reused by the next AddNew.
        rrcd4.Update()

        ' Second row of the collection pair, using the bank account. It puts the same gross and
        ' net amounts on the depositi side. For example, gross 1000 and net 40 give row one
        ' importoprelievi 1000 and europrelievi 40, and this row importodepositi 1000 and
        ' eurodepositi 40, both under C_prima.
        rrcd4.AddNew()
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = Me.C_contobanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        ' idContatto starts at 0, so the row has a value even when neither the contact check nor
        ' the badge check sets it.
        rrcd4.Fields("idContatto").Value = 0
        X = rrcd4.Fields("idconto").Value
        If IsNothing.IsNt(Me.C_Contatto) = False Then
            If F_UsaContatto(X) Then
                rrcd4.Fields("idContatto").Value = Me.C_Contatto
            End If
        End If
        If F_UsaBadge(X) Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = C_prima
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        Id_Progetto = Me.C_ProgettoRendiconto
        ' Same sign rule as the first row. The Resume Next set earlier still applies here.
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()

        ' An extra pair is posted only when the income account is set and differs from the account
        ' used on the first row. The pair moves the same amounts from Id_ContoIntroiti (prelievi
        ' side) to F_DareIntroitiDonor (depositi side) under the same collection number.
        If Funzioni_leggi_conto_fornitori.F_AvereIntroitiLocoDonor <> Funzioni_leggi_conto_fornitori.Id_ContoIntroiti And IsNothing.IsNt(Funzioni_leggi_conto_fornitori.Id_ContoIntroiti) = False Then
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.Id_ContoIntroiti
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0
            X = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(Me.C_Contatto) = False Then
                If F_UsaContatto(X) Then
                    rrcd4.Fields("idContatto").Value = Me.C_Contatto
                End If
            End If
            If F_UsaBadge(X) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            If C_Valuta_2 <> 1001 Then
                ' Same amount layout as the first row: the gross amount on the withdrawal side
                ' unless the currency is 1001.
                rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = NetTransferred.Text
            rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
            rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = C_prima
            rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            Id_Progetto = Me.C_ProgettoRendiconto
            rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Update()

            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("Description").Value = Description.Text
            rrcd4.Fields("Ref_Nr").Value = ""
            ' Counterpart of the previous row, with the amounts placed on the depositi side.
            rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_DareIntroitiDonor
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            X = rrcd4.Fields("idconto").Value
            If IsNothing.IsNt(Me.C_Contatto) = False Then
                If F_UsaContatto(X) Then
                    rrcd4.Fields("idContatto").Value = Me.C_Contatto
                End If
            End If
            If F_UsaBadge(X) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            If C_Valuta_2 <> 1001 Then
                rrcd4.Fields("importodepositi").Value = Grossbirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If

            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = NetTransferred.Text

            ' The sign check here runs before IdValuta and the other fields are set. It only reads
            ' the four amount fields, so the order does not change the result.
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
            rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Sede_Passaggio
            rrcd4.Fields("numerotransazione").Value = C_prima
            rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
            Id_Progetto = Me.C_ProgettoRendiconto

            rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = N_Badge
            End If
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

            rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()
        End If

1955:   If IsNothing.IsNt(Me.Numerotransazione.Text) Then
            ' Transfer number, drawn the same way as the collection number. When a new number is
            ' drawn here C_prima is replaced, so the rows below are saved under the transfer
            ' number, while Sede_Passaggio stays as already set.
            Call AggiornaProgressivoPrimaNota(C_prima)
            Me.Numerotransazione.Text = CStr(C_prima)
        Else
            C_prima = CDbl(Me.Numerotransazione.Text)
        End If
        ' Goes back until a number is obtained, as with the collection number.
        If IsNothing.IsNt(C_prima) Then GoTo 1955

        rrcd4.AddNew()
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        ' First row of the transfer pair: the transfers account takes the gross amount on the
        ' prelievi side and the net amount in europrelievi.
        rrcd4.Fields("idconto").Value = Me.C_ContoTransfers
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        X = rrcd4.Fields("idconto").Value
        If IsNothing.IsNt(Me.C_Contatto) = False Then
            If F_UsaContatto(X) Then
                rrcd4.Fields("idContatto").Value = Me.C_Contatto
            End If
        End If
        If F_UsaBadge(X) Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
        Else
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = NetTransferred.Text

        rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = C_prima
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        Id_Progetto = Me.C_ProgettoRendiconto
        On Error Resume Next
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()

        ' Second row of the transfer pair: the sending account takes the same amounts on the
        ' depositi side, so the pair balances under the transfer number.
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = Iddate.Text
        rrcd4.Fields("dataFattura").Value = Iddate.Text
        rrcd4.Fields("DataReport").Value = Iddate.Text
        rrcd4.Fields("IdValuta").Value = Me.C_Valuta_2
        rrcd4.Fields("Description").Value = Description.Text
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = Me.C_ContoInvio
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idContatto").Value = 0
        X = rrcd4.Fields("idconto").Value
        If IsNothing.IsNt(Me.C_Contatto) = False Then
            If F_UsaContatto(X) Then
                rrcd4.Fields("idContatto").Value = Me.C_Contatto
            End If
        End If
        If F_UsaBadge(X) Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("Spunta").Value = Me.Check2.CheckState
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importodepositi").Value = Grossbirr.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = NetTransferred.Text
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Sede_Passaggio
        rrcd4.Fields("numerotransazione").Value = C_prima
        rrcd4.Fields("idprogettorendiconto").Value = Me.C_ProgettoRendiconto
        Id_Progetto = Me.C_ProgettoRendiconto
        rrcd4.Fields("IdSedeCompetenza").Value = Me.C_SedeCompetenza
        rrcd4.Fields("IdSedeAmm").Value = Me.C_SedeAmm
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        rrcd4.Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        rrcd4.Update()
        ' The recordset is closed once all rows are appended, before the link row is opened on a
        ' different recordset.
        rrcd4.Close()

        ' Shows the number used for the transfer pair, whether it was drawn or reused.
        Me.Numerotransazione.Text = CStr(C_prima)
28:     Dim Rs = rrcd3

        ' Looks for the link row keyed by the collection number and site. This line is also where
        ' Errore resumes, so it runs even when posting failed part way.
        sql = "select * from partitadoppiaCollegate where numerotransazione = " & CDbl(Me.NumerotransazioneIncasso.Text) & " and idsede = " & Sede_Passaggio
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no existing row a new one is added. Otherwise the first row found is overwritten,
        ' so saving again keeps one link row per collection number.
        If Rs.EOF Then
            Rs.AddNew()
        End If
        ' All four number fields are set to zero first, then only the two numbers present on the
        ' form are filled in. NumeroTransazione2 and NumeroTransazione3 stay at zero.
        Rs.Fields("numerotransazione").Value = 0
        Rs.Fields("NumeroTransazione1").Value = 0
        Rs.Fields("NumeroTransazione2").Value = 0
        Rs.Fields("NumeroTransazione3").Value = 0

        If IsNothing.IsNt(Me.NumerotransazioneIncasso.Text) = False Then
            Rs.Fields("numerotransazione").Value = Me.NumerotransazioneIncasso.Text
        End If
        If IsNothing.IsNt(Me.Numerotransazione.Text) = False Then
            Rs.Fields("NumeroTransazione1").Value = Me.Numerotransazione.Text
        End If
        ' The site is written on every save, including when an existing row is updated.
        Rs.Fields("idsede").Value = Sede_Passaggio

        Rs.Update()
        Rs.Close()
        Rs = Nothing

        Call Close_rrcd()

        ' These updates cover the whole partitadoppia table, not only the rows just written. Null
        ' amounts become zero.
        Call EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        Call EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        Call EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        Call EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")

        ' P_AggiornaLoco is called once for the collection number and once for the transfer
        ' number, both at Sede_Passaggio. Both text boxes must hold numeric text at this point for
        ' CDbl to succeed.
        Call P_AggiornaLoco(CDbl(NumerotransazioneIncasso.Text), Sede_Passaggio)
        Call P_AggiornaLoco(CDbl(Numerotransazione.Text), Sede_Passaggio)

        ' Leaving here keeps the normal path out of the Errore block below.
        Exit Sub
Errore:
        ' Shows the error and continues at label 28 once, so the link row and balances are still
        ' updated after a failure. A further error ends the procedure.
        MsgBox(Err.Description)
        ' A second error after resuming ends the procedure, which prevents a loop between Errore
        ' and label 28.
        If B_Ripreso Then Exit Sub
        B_Ripreso = True
        ' A row left half-built on rrcd4 is dropped, so that Close_rrcd can close it.
        If rrcd4.State <> 0 Then
            ' In ADO a State of 0 means closed and an EditMode of 0 means no pending edit.
            ' CancelUpdate is called only when an AddNew or edit is still open.
            If rrcd4.EditMode <> 0 Then rrcd4.CancelUpdate()
        End If

        ' Resume clears the error, and the GoTo Errore handler remains active from label 28 on, so
        ' a further failure there returns here with B_Ripreso already set.
        Resume 28
    End Sub
End Class
