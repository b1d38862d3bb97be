' Splits one existing double-entry transaction into shares and posts each share as new rows under
' new or reused transaction numbers. MemorizzaContabilità walks the already-open rrcd0 rows and
' turns each row's net amount into a percentage of the TotaleOriginale total. For each qualifying
' line of the source transaction it then writes two rows: a transit-account row with the scaled
' amount reversed, and a matching row on the target account. It depends on form-level state shared
' with other members: the recordsets rrcd0, rrcd1, rrcd3 and rrcd4, the connection cn, the source
' keys N_transizioneRipartita and Sede_PassaggioRipartita, and the range NregI to NRegF. After
' posting, it rounds the amounts and pushes the leftover between the first transaction's transit
' total and the others' into the last transaction. It then runs per-number updates over the whole
' range.
Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Expects rrcd0 to be open on its first row, and reads NregI without assigning it; NRegF is
    ''' set here to the last transaction number used.
    ''' </summary>
    Private Sub MemorizzaContabilità()
        Dim SommaCurr As Double = 0
        Dim SommaEuro As Double = 0
        NumArr = 0
        ReDim ArrReg(0)

        ' The filter on idtransazione 0 is there so rrcd4 is opened on partitadoppia for appending
        ' with AddNew; the ADO modes 1 and 2 are a keyset cursor with pessimistic locking.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, 1, 2)
        ' CntC0 holds the idprogettorendiconto of the last numbered row; its starting 0 makes the
        ' first row enter the numbering block.
        Dim CntC0 As Double
        Dim CnTote As Decimal
        While Not rrcd0.EOF
            ' RappRip is the row's net share of the total, in percent: eurodepositi 300,
            ' europrelievi 50 and TotaleOriginale 1000 give 25. Valuta 1001 uses the euro columns
            ' and higher codes use the currency columns; for any lower code RappRip keeps its
            ' previous value.
            If C_Valuta = 1001 Then
                RappRip = ((rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value) / TotaleOriginale.Text) * 100
            End If
            If C_Valuta > 1001 Then
                RappRip = ((rrcd0.Fields("importodepositi").Value - rrcd0.Fields("importoprelievi").Value) / TotaleOriginale.Text) * 100
            End If
PrimaOK:
            ' A transaction number is taken only when idprogettorendiconto differs from the
            ' previous numbered row, so consecutive rows of the same project add their lines to
            ' one shared iii.
            If CntC0 = 0 Or CntC0 <> rrcd0.Fields("idprogettorendiconto").Value Then
                If IsNt(rrcd0.Fields("NumeroTransazione").Value) = False Then
                    iii = rrcd0.Fields("NumeroTransazione").Value
                Else

                    ' When the row has no NumeroTransazione, AggiornaProgressivoPrimaNota supplies
                    ' iii; while IsNt still reports it empty, control jumps back to PrimaOK and
                    ' the same branch runs again.
                    AggiornaProgressivoPrimaNota(iii)
                    If IsNothing.IsNt(iii) = True Then GoTo PrimaOK
                    MsgBox(S_InfoRcdNr & iii)
                End If
                CntC0 = rrcd0.Fields("idprogettorendiconto").Value
                If IsNothing.IsNt(iii) = True Then GoTo PrimaOK
            End If
            ' NRegF bounds the rounding, balancing and renumbering steps that run after the loop.
            NRegF = iii
            On Error GoTo L3
            ' Links the new transaction iii to the source transaction; the lookup first keeps this
            ' from being inserted twice when several rrcd0 rows share iii.
            sql = " Select * from  PartitaDoppiaRipartizioni"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " numerotransazione = " & iii
            sql = sql & vbCrLf & " and idsede =" & Id_SedeGlobale
            sql = sql & vbCrLf & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
            sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
            rrcd3.Open(sql, cn, 1, 2)
            If rrcd3.EOF = True Then
                rrcd3.AddNew()
                rrcd3.Fields("numerotransazione").Value = iii
                rrcd3.Fields("idsede").Value = Id_SedeGlobale
                rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                rrcd3.Update()

            End If
            rrcd3.Close()
            ' Unlike the link above, a partitadoppiaCollegate row is appended for every rrcd0 row,
            ' pairing N_Storno with iii; each stays 0 when IsNt reports it empty.
            sql = "select * from partitadoppiaCollegate"
            rrcd3.Open(sql, cn, 1, 2)
            rrcd3.AddNew()
            rrcd3.Fields("Form").Value = Strings.Left(Name, 100)
            rrcd3.Fields("numerotransazione").Value = 0
            rrcd3.Fields("numerotransazione1").Value = 0
            rrcd3.Fields("numerotransazione2").Value = 0
            rrcd3.Fields("numerotransazione3").Value = 0
            If IsNothing.IsNt(N_Storno) = False Then rrcd3.Fields("numerotransazione").Value = N_Storno
            If IsNothing.IsNt(iii) = False Then rrcd3.Fields("numerotransazione1").Value = iii
            rrcd3.Fields("idsede").Value = Id_SedeGlobale
            rrcd3.Update()
            rrcd3.Close()

            ' Source lines are those of the transaction being split whose idtransazione also has
            ' at least one line on an account of mastro 1 or 4; the EXISTS is correlated through
            ' partitadoppia.idtransazione.
            sql = "SELECT *"
            sql = sql & vbCrLf & " FROM PartitaDoppia    "
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & "  PartitaDoppia.numerotransazione = " & N_transizioneRipartita
            sql = sql & vbCrLf & " and PartitaDoppia.idsede = " & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " AND EXISTS (Select idtransazione from partitadoppia P  inner join conti on conti.idconto = P.idconto "
            sql = sql & vbCrLf & "           WHERE idtransazione = partitadoppia.idtransazione "
            sql = sql & vbCrLf & "           AND (conti.idmastro = 1 or conti.idmastro = 4) ) "
            rcd.Open(sql, cn, 1, 2)
            While Not rcd.EOF 'Ciclo di RcDd

                ' Each source line yields two rows under iii: first the transit-account row with
                ' the scaled amounts in swapped columns, then the row that carries the share on
                ' its real account.
                rrcd4.AddNew()
                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd4.Fields("Description").Value = Mid(rrcd0.Fields("Description").Value, 1, 60)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                ' Project ids above 10000001 take their competence site from F_SedeProgetto; lower
                ' ids copy the rrcd0 row's site.
                If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
                    rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                Else
                    rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                End If
                ' Deposits and withdrawals are swapped so that this row offsets the source:
                ' importodepositi 200 at RappRip 25 gives importoprelievi 50 and importodepositi
                ' 0. Math.Round uses the .NET default of rounding halves to even.
                CnTote = rcd.Fields("importoprelievi").Value
                rrcd4.Fields("importodepositi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("importodepositi").Value
                rrcd4.Fields("importoprelievi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("europrelievi").Value
                rrcd4.Fields("eurodepositi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("eurodepositi").Value
                rrcd4.Fields("europrelievi").Value = Math.Round(CnTote * RappRip / 100, 2)

                ' A negative share, which comes from a rrcd0 row with more withdrawals than
                ' deposits, is moved to the opposite column as a positive value: europrelievi -30
                ' becomes eurodepositi 30 and europrelievi 0. Each check runs after the previous
                ' swap, so no column of either pair is left negative.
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
                ' The offsetting row goes to C_contoTransitorio, with its group and project
                ' derived from that account through Conto_Collegato and Progetto_Collegato.
                rrcd4.Fields("idconto").Value = C_contoTransitorio
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd4.Fields("idsede").Value = Id_SedeGlobale

                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value

                ' From here until just before each Update, errors are skipped silently.
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' For euro rows (IdValuta 1001) the currency columns are overwritten with the euro
                ' amounts; DValuta and AValuta end at zero in every case.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                ' The handler is restored just for Update, so a failed insert is reported by L3
                ' and processing continues with the next statement.
                On Error GoTo L3
                rrcd4.Update()
                ' Errors while choosing the second row's account, group and contact are ignored
                ' until the handler is restored before its Update.
                On Error Resume Next






                rrcd4.AddNew()
                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                rrcd4.Fields("Description").Value = Mid(rrcd0.Fields("Description").Value, 1, 60)

                ' Lines on mastro 1 or 4 accounts are moved to the rrcd0 row's account. They keep
                ' the source group when Controlla_BustePagaRip holds for the source transaction;
                ' otherwise the group is derived from the new account. All other lines keep their
                ' own account, group and contact.
                If rcd.Fields("Idmastro").Value = 1 Or rcd.Fields("Idmastro").Value = 4 Then
                    rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    If Controlla_BustePagaRip(N_transizioneRipartita, Sede_PassaggioRipartita) = True Then
                        rrcd4.Fields("IdGruppo").Value = rcd.Fields("IdGruppo").Value
                    Else
                        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                    End If
                    rrcd4.Fields("idContatto").Value = 0
                Else
                    rrcd4.Fields("idconto").Value = rcd.Fields("idconto").Value
                    rrcd4.Fields("IdGruppo").Value = rcd.Fields("IdGruppo").Value
                    rrcd4.Fields("idContatto").Value = rcd.Fields("idContatto").Value

                End If
                ' Same scaling as above but without the swap, so this row keeps the source
                ' direction: importodepositi 200 at RappRip 25 becomes importodepositi 50, which
                ' balances the transit row's importoprelievi 50.
                CnTote = rcd.Fields("importodepositi").Value
                rrcd4.Fields("importodepositi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("importoprelievi").Value
                rrcd4.Fields("importoprelievi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("eurodepositi").Value
                rrcd4.Fields("eurodepositi").Value = Math.Round(CnTote * RappRip / 100, 2)
                CnTote = rcd.Fields("europrelievi").Value
                rrcd4.Fields("europrelievi").Value = Math.Round(CnTote * RappRip / 100, 2)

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

                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd4.Fields("idsede").Value = Id_SedeGlobale

                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                ' Only this second row copies idprogettoadmin from rrcd0.
                rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
                    rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                Else
                    rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                End If
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
                On Error Resume Next
                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                On Error GoTo L3
                rrcd4.Update()
                rcd.MoveNext()

                ' The bar advances by Passi for each source line and stops advancing once another
                ' step would reach Maximum.
                If Passi + Absolute_Positione < ProgressBar1.Maximum Then
                    Absolute_Positione = Passi + Absolute_Positione
                End If
                ProgressBar1.Value = Absolute_Positione

            End While

            rcd.Close()
            ' Runs once per rrcd0 row after its lines are posted, so an iii shared by several rows
            ' is checked again each time.
            GestionecambiProgetto.CheckDifferenceNTransazione(iii, Id_SedeGlobale)
LoopergiroTotale:
            rrcd0.[MoveNext]()
        End While
' Reached by falling out of the loop once rrcd0 is exhausted.
L0:     'chiudi tutto quando e' finito

        Close_rrcd()

        ' Every amount in the run NregI to NRegF is rounded to two decimals in the database, so
        ' the totals compared below are the stored values.
        sql = "Update partitadoppia set   Importodepositi= round(Importodepositi,2)"
        sql = sql & vbCrLf & " , ImportoPrelievi= round(ImportoPrelievi,2)"
        sql = sql & vbCrLf & " , Eurodepositi= round(Eurodepositi,2)"
        sql = sql & vbCrLf & " , EuroPrelievi= round(EuroPrelievi,2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione Between  " & NregI & " and " & NRegF
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' Net transit amount of the first transaction NregI. SUM yields NULL when no row matches,
        ' and the IsDBNull checks turn that into 0.
        sql = "Select sum(Importodepositi-importoprelievi) as Curr,sum(eurodepositi-Europrelievi) as Euro From partitadoppia"
        sql = sql & vbCrLf & " Where numerotransazione = " & NregI
        sql = sql & vbCrLf & " ANd IdSede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and idconto = " & C_contoTransitorio
        ' rrcd1 is reopened for each of the following queries, so each one is closed before the
        ' next Open; setting the local to Nothing leaves the rrcd1 variable itself untouched.
        Dim rs52 As ADODB.Recordset = rrcd1
        rs52.Open(sql, cn, 1, 2)


        SommaCurr = 0
        SommaEuro = 0
        If rs52.EOF = False Then
            If IsDBNull(rs52.Fields(0).Value) = False Then SommaCurr = rs52.Fields(0).Value
            If IsDBNull(rs52.Fields(1).Value) = False Then SommaEuro = rs52.Fields(1).Value
        End If
        rs52.Close()
        rs52 = Nothing

        ' The other transactions' transit net is taken with its sign reversed, so when they
        ' exactly offset NregI both differences below are zero.
        sql = "Select sum(importoprelievi-Importodepositi) as Curr,sum(Europrelievi-eurodepositi) as Euro From partitadoppia"
        sql = sql & vbCrLf & " Where numerotransazione Between " & NregI + 1 & " and " & NRegF
        sql = sql & vbCrLf & " ANd IdSede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " and idconto = " & C_contoTransitorio
        Dim rs33 As ADODB.Recordset = rrcd1
        rs33.Open(sql, cn, 1, 2)

        Dim CcA As Double = 0
        Dim CcB As Double = 0

        If rs33.EOF = False Then
            If IsDBNull(rs33.Fields(0).Value) = False Then CcA = rs33.Fields(0).Value
            If IsDBNull(rs33.Fields(1).Value) = False Then CcB = rs33.Fields(1).Value
        End If
        rs33.Close()
        rs33 = Nothing

        ' Difcurr and Difeuro are the leftover from per-line rounding: SommaEuro 100.00 and CcB
        ' 99.99 give Difeuro 0.01.
        Dim Difcurr As Double = SommaCurr - CcA
        Dim Difeuro As Double = SommaEuro - CcB

        If IsNothing.IsNt(Difeuro) = False Then

            ' The last transaction NRegF absorbs the leftover. Its transit row is chosen as the
            ' one with the largest Eurodepositi when Difeuro is negative, or the largest
            ' Europrelievi otherwise.
            sql = "Select * From partitadoppia"
            sql = sql & vbCrLf & " Where numerotransazione = " & NRegF
            sql = sql & vbCrLf & " ANd IdSede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " and idconto = " & C_contoTransitorio
            If Difeuro < 0 Then
                sql = sql & vbCrLf & " order by Eurodepositi DESC"
            Else
                sql = sql & vbCrLf & " order by Europrelievi DESC"
            End If


            Dim rs3 As ADODB.Recordset = rrcd1
            rs3.Open(sql, cn, 1, 2)

            If rs3.EOF = False Then
                ' The leftover is added to every column that is positive on the chosen row: with
                ' Difeuro 0.01 and EuroPrelievi 40.00, that column becomes 40.01. Difcurr goes
                ' into the currency columns the same way.
                If rs3.Fields("Eurodepositi").Value > 0 Then rs3.Fields("Eurodepositi").Value = rs3.Fields("Eurodepositi").Value + Difeuro
                If rs3.Fields("EuroPrelievi").Value > 0 Then rs3.Fields("EuroPrelievi").Value = rs3.Fields("EuroPrelievi").Value + Difeuro
                If rs3.Fields("Importodepositi").Value > 0 Then rs3.Fields("Importodepositi").Value = rs3.Fields("Importodepositi").Value + Difcurr
                If rs3.Fields("ImportoPrelievi").Value > 0 Then rs3.Fields("ImportoPrelievi").Value = rs3.Fields("ImportoPrelievi").Value + Difcurr
                rs3.Update()
            End If
            rs3.Close() : rs3 = Nothing

            ' The largest non-transit row of NRegF gets the same adjustment, ordered by the
            ' opposite euro column, so both sides of that transaction move together.
            sql = "Select * From partitadoppia"
            sql = sql & vbCrLf & " Where numerotransazione = " & NRegF
            sql = sql & vbCrLf & " ANd IdSede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " and NOT idconto = " & C_contoTransitorio
            If Difeuro < 0 Then
                sql = sql & vbCrLf & " order by Europrelievi DESC"
            Else
                sql = sql & vbCrLf & " order by Eurodepositi DESC"
            End If

            Dim rs4 As ADODB.Recordset = rrcd1
            rs4.Open(sql, cn, 1, 2)

            If rs4.EOF = False Then
                If rs4.Fields("Eurodepositi").Value > 0 Then rs4.Fields("Eurodepositi").Value = rs4.Fields("Eurodepositi").Value + Difeuro
                If rs4.Fields("EuroPrelievi").Value > 0 Then rs4.Fields("EuroPrelievi").Value = rs4.Fields("EuroPrelievi").Value + Difeuro
                If rs4.Fields("Importodepositi").Value > 0 Then rs4.Fields("Importodepositi").Value = rs4.Fields("Importodepositi").Value + Difcurr
                If rs4.Fields("ImportoPrelievi").Value > 0 Then rs4.Fields("ImportoPrelievi").Value = rs4.Fields("ImportoPrelievi").Value + Difcurr
                rs4.Update()
            End If
            rs4.Close() : rs4 = Nothing

        End If

        ' Post-processing covers every number from NregI to NRegF inclusive, and the Double
        ' counter steps by 1.
        If IsNothing.IsNt(NregI) = False And IsNothing.IsNt(NRegF) = False Then
            CreaViewes_14.P_AggiornaLocoSerie(NregI, NRegF, Id_SedeGlobale)
            Dim N_Transazione As Double
            For N_Transazione = NregI To NRegF
                P_AggiornaNrPr(N_Transazione, Id_SedeGlobale)
            Next
        End If

        ' Normal completion ends here, so control does not fall into the error handler below.
        Exit Sub
        Resume L0
        Command1_Click(Command1, New System.EventArgs())    'ESCI
' Runs for errors raised while On Error GoTo L3 is active. It shows Err.Description, and Resume
' Next continues after the failing statement, so posting carries on instead of stopping.
L3:     'l'errore viene gestito qui
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
