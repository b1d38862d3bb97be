' Writes two double-entry transactions into rrcd4 and a record linking them in
' partitadoppiaCollegate. ChiudiSaldiEuro reads the source row from the current record of rrcd0
' and the shared values importo, Euro and DValuta. The first transaction puts the amount on the
' deposit columns of the source account and on the withdrawal columns of a transit account, in the
' row's own currency. The second puts the Euro amount on the deposit side of the same transit
' account and on the withdrawal side of the account given by IdContoRiLeggi, with currency 1001
' and with project and sites taken from the caller's arguments. Each row is built with AddNew and
' passed to Cn_rcd1Update before the next one starts, while Inizio, Fine, N_TransL1, N_TransL2 and
' Nr_Record follow the transaction numbers taken.
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Needs rrcd0 positioned on the source row and rrcd4 open for adding. C_Progetto, C_Sede and
    ''' C_SedeAmm are only read, and only for the rows of the second transaction.
    ''' </summary>
    Private Sub ChiudiSaldiEuro(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
        ' Nothing is written only when IsNt holds for both Euro and importo; if just one of them
        ' holds, all four rows and the link record are still written.
        If IsNt(Euro) And IsNt(importo) Then
            Exit Sub
        End If



        ' Any error shows its message, drops the row being written and goes back to the caller. A
        ' failing row or update therefore stops the later rows and the link record from being
        ' written.
        On Error GoTo ChiudiSaldiEuro_Error

        ' Rows 1 and 2 share the value iii holds after this call, kept as N_TransL1 for the link
        ' record. Inizio is filled only while IsNt(Inizio) holds, so it keeps the first number
        ' across calls, while Fine always moves to the latest.
        AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        N_TransL1 = iii
        Fine = iii
        ' Row 1: account, group, sites, project report and currency are copied from rrcd0, and the
        ' whole amount goes on the deposit columns.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = DataReg.Text

            .Fields("DataReport").Value = DataReg.Text

            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

            .Fields("idContatto").Value = 0

            ' And does not short-circuit, so F_Anagrafica is called even when rrcd0 has no
            ' contact. The contact is copied only when both tests pass; otherwise the 0 set above
            ' remains.
            If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            End If

            ' Badge is copied only for accounts where F_UsaBadge is True; otherwise the field is
            ' left unset on the new row.
            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            ' idprogetto comes from Progetto_Collegato on the account, not from rrcd0.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            ' Every amount column is reset first, so the side not filled below is stored as 0.
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0


            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            '
            'Suppongo di avere Dati Solo in dare
            '

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            ' A negative value is moved to the opposite column as a positive one: DValuta = -30
            ' ends as DValuta 0 and AValuta 30. AValuta is tested first while it is still 0, so at
            ' most one column of each pair is moved.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0

            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If


            ' The same flip is applied to the euro pair and then to the importo pair: Euro = -120
            ' leaves eurodepositi 0 and europrelievi 120.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0

            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0

            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            ' With IdValuta 1001 the importo columns are overwritten by the already flipped euro
            ' columns, so importo is ignored for that currency and Euro is stored in both places.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0

            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta comes from the report currency of the row's project report, not from
            ' IdValuta, and TassoCambio is always stored as 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


        End With

        ' Row 1 is handed over before row 2 is started, so a failure while building row 2 leaves
        ' row 1 written.
        Cn_rcd1Update(rrcd4)
        '*************************************
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = DataReg.Text

            .Fields("DataReport").Value = DataReg.Text

            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            ' Row 2 uses the transit account: F_IdContoTransitorioE when Check2 is checked
            ' (CheckState 1), otherwise F_IdContoTransitorio. Its group comes from Conto_Collegato
            ' on that account, and its contact is always 0.
            If Check2.CheckState = 1 Then
                .Fields("idconto").Value = F_IdContoTransitorioE()


            Else
                .Fields("idconto").Value = F_IdContoTransitorio()


            End If
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            '
            'suppango di avere Solo avere
            '
            .Fields("importodepositi").Value = 0
            ' Row 2 carries row 1's amounts on the opposite side, so the first transaction
            ' balances: importo 100, Euro 90 and DValuta 100 give row 1 deposits 100/90 with
            ' DValuta 100, and row 2 withdrawals 100/90 with AValuta 100.
            .Fields("importoprelievi").Value = importo

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro


            ' DValuta is placed in AValuta; the DValuta column itself keeps the 0 set above unless
            ' the flip below moves a negative value back.
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0

            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0

            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0

            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            ' As in row 1, currency 1001 makes the importo columns a copy of the euro columns.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


        End With
        Cn_rcd1Update(rrcd4)


        ' The number iii holds after this call is used for rows 3 and 4 and saved as N_TransL2;
        ' Fine ends on this value.
        AggiornaProgressivoPrimaNota(iii)
        Nr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        If IsNt(Inizio) Then Inizio = iii
        Fine = iii
        N_TransL2 = iii


        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = DataReg.Text

            .Fields("DataReport").Value = DataReg.Text

            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            ' Row 3 chooses the transit account by the same Check2 test as row 2, so it places the
            ' amount on the deposit side of the account row 2 used for withdrawals.
            If Check2.CheckState = 1 Then
                .Fields("idconto").Value = F_IdContoTransitorioE()
            Else
                .Fields("idconto").Value = F_IdContoTransitorio()
            End If
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) = True Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = C_Progetto
            ' Project report, site and admin site come from the arguments. A C_Progetto above
            ' 10000001 takes its site from Sede_progetto, so 10000005 uses
            ' Sede_progetto(10000005), while 10000001 or less uses C_Sede.
            If C_Progetto > 10000001 Then
                .Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)

            Else
                .Fields("IdSedeCompetenza").Value = C_Sede

            End If
            .Fields("idsedeamm").Value = C_SedeAmm

            .Fields("IdValuta").Value = 1001  ''deve essere Camvio in Euro
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            '
            'suppongo di avere solo in Dare
            '
            .Fields("importodepositi").Value = Euro
            .Fields("importoprelievi").Value = 0

            ' Both the importo and the euro deposit columns take Euro, so importo plays no part in
            ' the second transaction.
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0


            ' DValuta is carried unchanged even though the amount columns of this row hold Euro.
            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0

            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0

            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0

            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If


            ' Unlike rows 1 and 2, importo is copied from the euro columns without testing
            ' IdValuta, since the row's currency was fixed to 1001 above.
            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
            .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' The report currency is looked up through C_Progetto, the project report set on this
            ' row.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


        End With
        Cn_rcd1Update(rrcd4)
        '
        'ho chiuse in euro rigirando al conto origine e al transitorio
        '


        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("dataTransazione").Value = DataReg.Text

            .Fields("DataReport").Value = DataReg.Text

            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            ' Row 4 uses the account IdContoRiLeggi returns for rrcd0's contact, and its project
            ' also comes from that account.
            .Fields("idconto").Value = IdContoRiLeggi(rrcd0.Fields("idContatto").Value)

            ' The group comes from the account set on this row.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0


            ' The contact is copied on the same terms as in row 1, but F_Anagrafica is tested
            ' against this row's account.
            If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) Then
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            End If
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = C_Progetto
            If C_Progetto > 10000001 Then
                .Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)

            Else
                .Fields("IdSedeCompetenza").Value = C_Sede

            End If

            .Fields("idsedeamm").Value = C_SedeAmm

            .Fields("IdValuta").Value = 1001
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = 0
            ' Only the withdrawal side is filled, and eurodepositi keeps its reset 0. Row 4
            ' therefore mirrors row 3, and the second transaction balances on Euro.
            .Fields("importoprelievi").Value = Euro

            .Fields("europrelievi").Value = Euro
            .Fields("AValuta").Value = DValuta

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0

            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0

            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0

            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If


            .Fields("importodepositi").Value = .Fields("eurodepositi").Value
            .Fields("importoprelievi").Value = .Fields("europrelievi").Value

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1


        End With

        ' The fourth row is handed over before the link record is touched. A failure from here on
        ' cannot undo any of the four rows.
        Cn_rcd1Update(rrcd4)
        ' The link record is looked up by the first transaction number and the site, with the
        ' numbers placed straight into the SQL text.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
        sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When no record is found, a new one is added with the site and at most 100 characters
            ' of the form's Name. An existing record is reused, and its numbers are rewritten.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("Form").Value = Strings.Left(Name, 100)

            End If
            ' All four number fields are cleared first, so only the two set below remain.
            ' NumeroTransazione2 and NumeroTransazione3 are always stored as 0, and a field whose
            ' number fails the IsNt test also stays 0.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If IsNt(N_TransL1) = False Then
                .Fields("numerotransazione").Value = N_TransL1
            End If
            If IsNt(N_TransL2) = False Then
                .Fields("NumeroTransazione1").Value = N_TransL2
            End If

            ' The record is written and rrcd1 is closed, so it can be opened again on the next
            ' call.
            .Update()
            .Close()
        End With
        ' Ends the normal path before the error block below.
        Exit Sub


ChiudiSaldiEuro_Error:


        ' Shows the message, cancels the pending AddNew on rrcd4 and raises the same number,
        ' source and description again, so the caller gets the original error. Rows already passed
        ' to Cn_rcd1Update are left as they are.
        MsgBox(Err.Description)
        rrcd4.CancelUpdate()
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
End Class
