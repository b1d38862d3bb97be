' Closes out each account row ticked in the per-workstation table ChiusuraOng plus NomePc by
' writing double-entry rows into partitadoppia. EmptyEuro handles each ticked row with two
' numbered transactions. The first moves the row's balance from its account into a transit
' account, keeping the source's reporting project. The second repeats the move in euro only, with
' currency 1001, under reporting project 10000001. Each pair of numbers is recorded in
' partitadoppiaCollegate, and the full range is passed to P_AggiornaLocoSerie and shown to the
' user. The code uses module-level recordsets (rrcd0, rrcd1, rrcd4), the connection cn and the
' counter iii, so it needs these to be set up and not already open when it is called.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Diagnostics.Process
Imports System.Management
Imports System.Data.DataTableReader
Imports ADODB
Partial Module GestioneBilanci
    ''' <summary>
    ''' Processes the ticked closure rows one at a time, writing four partitadoppia rows and one
    ''' link row for each. DataReg and descrizione are copied onto every row it writes. nr_record is
    ''' ByRef and is left holding the last registration number handed out. Check2 selects which
    ''' transit account is used: False compares equal to 0 and picks F_IdContoTransitorio, True
    ''' picks F_IdContoTransitorioE.
    ''' </summary>
    Public Sub EmptyEuro(ByRef C_Progetto As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double, ByRef Check2 As Boolean)
        Errore = False
        Dim L_min As Integer = 0
        ' The source table name includes NomePc, so each workstation reads its own set of closure
        ' rows.
        NomeTabella = "ChiusuraOng" & NomePc

        ' Only rows whose spunta is non-zero are closed. With none, the sub returns early, before
        ' rrcd4 is opened and without the final message.
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        ' This recordset is opened as the target for AddNew with a pessimistic keyset lock. No
        ' rows it might return are read.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF = True
            ' AggiornaProgressivoPrimaNota is called with iii, and iii is then used as the
            ' registration number shared by the next two rows.
            AggiornaProgressivoPrimaNota(iii)
            nr_record = iii
            Sede_Passaggio = Id_SedeGlobale
            ' L_min starts at 0 and is set from iii only when IsNothing.IsNt reports it as unset.
            ' It ends up as the lower bound in the closing message and in P_AggiornaLocoSerie.
            If IsNothing.IsNt(L_min) Then L_min = iii
            ' N_Trans1 is reset to the first transaction number of the current source row on every
            ' pass. The link row at the end of the pass is keyed on it.
            N_Trans1 = iii
            N_Trans2 = iii
            With rrcd4

                ' First transaction, row one: the source account itself, with every amount put on
                ' the opposite side so that its balance is cancelled.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale

                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value


                ' Badge is copied only for accounts that F_UsaBadge accepts. For other accounts
                ' the field is left as AddNew created it.
                If F_UsaBadge(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idContatto").Value = 0
                ' A contact is carried over only when the source has one and F_Anagrafica accepts
                ' the account; otherwise idContatto stays 0.
                If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
                                F_Anagrafica(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                ' All amount fields are zeroed first so the branches below only need to fill the
                ' side they choose.
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' The side is chosen by testing prelievi > 0. Example: source depositi 150,
                ' prelievi 0 gives this row depositi 0 and prelievi 150. When prelievi is
                ' positive, any source depositi value is not carried.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If
                ' Euro amounts are swapped in the same way as the local amounts. Example: source
                ' eurodepositi 100 gives europrelievi 100 here.
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If
                ' DValuta and AValuta are swapped with the same rule, keyed on the source AValuta
                ' being positive.
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value

                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If
                ' For currency 1001 the local amount columns are overwritten with the euro
                ' columns, so any local figure chosen above is discarded.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                ' IsoValuta comes from the currency of the reporting project, not from IdValuta.
                ' The exchange rate is then fixed at 1.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
            End With
            ' The first row is handed to Cn_rcd1Update before the next AddNew starts a new row on
            ' the same recordset.
            Cn_rcd1Update(rrcd4)
            With rrcd4
                ' First transaction, row two: the transit account, carrying the source amounts on
                ' their original sides. Example: depositi 150 and eurodepositi 100 stay as
                ' deposits, which balances row one's prelievi 150 and europrelievi 100.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                If Check2 = 0 Then
                    .Fields("idconto").Value = F_IdContoTransitorio()
                Else
                    .Fields("idconto").Value = F_IdContoTransitorioE()
                End If

                ' The group comes from Conto_Collegato for the transit account, not from the
                ' source row.
                .Fields("IdGruppo").Value = CDbl(Conto_Collegato(.Fields("idconto").Value))
                .Fields("idContatto").Value = 0
                If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
                                    F_Anagrafica(.Fields("idconto").Value) = True Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                ' This row uses project 10000001 but keeps the source's reporting project, sites
                ' and currency, so transaction one stays in the source's reporting context.
                .Fields("idprogetto").Value = 10000001
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                ' The tests are the same as in row one but the sides are not swapped, which makes
                ' the two rows of transaction one mirror each other.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0

                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
            End With
            Cn_rcd1Update(rrcd4)
            ' A second number is fetched for the euro-only transaction. N_Trans2 therefore ends
            ' each pass one step after N_Trans1 when the counter advances by one.
            AggiornaProgressivoPrimaNota(iii)
            nr_record = iii
            Sede_Passaggio = Id_SedeGlobale
            If IsNothing.IsNt(L_min) Then L_min = iii
            ' N_Trans1 was already set at the top of the pass, so this assignment only runs when
            ' IsNothing.IsNt treats that value as unset.
            If IsNothing.IsNt(N_Trans1) Then N_Trans1 = iii
            N_Trans2 = iii
            With rrcd4

                ' Second transaction, row one: the transit account in euro only, reversing the
                ' balance that transaction one put there.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale

                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""

                .Fields("idContatto").Value = 0
                If Check2 = 0 Then
                    .Fields("idconto").Value = F_IdContoTransitorio()
                Else

                    .Fields("idconto").Value = F_IdContoTransitorioE()
                End If
                If F_UsaBadge(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                .Fields("IdGruppo").Value = CDbl(Conto_Collegato(.Fields("idconto").Value))
                ' The project comes from Progetto_Collegato for the transit account, while the
                ' reporting project is forced to 10000001 two lines below.
                .Fields("idprogetto").Value = CDbl(Progetto_Collegato(.Fields("idconto").Value))

                If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
                            F_Anagrafica(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                .Fields("idprogettorendiconto").Value = 10000001
                ' Both sites are derived from the site of reporting project 10000001, so the
                ' source row's sites are not used in transaction two.
                .Fields("IdSedeCompetenza").Value = CDbl(Sede_progetto(.Fields("idprogettorendiconto").Value))
                .Fields("IdSedeAmm").Value = CDbl(Sede_progetto(.Fields("idprogettorendiconto").Value))
                ' The currency is forced to 1001, so the IdValuta 1001 block below copies the euro
                ' amounts into the local columns. Example: source eurodepositi 100 gives
                ' eurodepositi 0 and europrelievi 100 here, and importoprelievi 100.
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
                ' Only euro and DValuta/AValuta are taken from the source in this transaction. The
                ' source's local-currency amounts are never read.
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
            End With
            Cn_rcd1Update(rrcd4)
            With rrcd4
                ' Second transaction, row two: the source account again, with euro amounts on
                ' their original sides. Together with the previous row it rebalances transit
                ' against the source account under reporting project 10000001.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""
                ' The account, badge, group and contact come from the source row, but the project
                ' comes from Progetto_Collegato for this account.
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                If F_UsaBadge(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idContatto").Value = 0
                If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And
                                F_Anagrafica(CDbl(.Fields("idconto").Value)) = True Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                .Fields("idprogetto").Value = CDbl(Progetto_Collegato(.Fields("idconto").Value))
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdSedeCompetenza").Value = CDbl(Sede_progetto(.Fields("idprogettorendiconto").Value))
                .Fields("IdSedeAmm").Value = CDbl(Sede_progetto(.Fields("idprogettorendiconto").Value))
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
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                ' The euro amounts are not swapped here. Example: source eurodepositi 100 gives
                ' eurodepositi 100 and, through currency 1001, importodepositi 100.
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
            End With

            Cn_rcd1Update(rrcd4)
            With rrcd1


                ' Looks up an existing link row for this site and the first transaction number. A
                ' new link row is created only when none is found.
                sql = "select * from partitadoppiaCollegate"
                sql += vbCrLf & " where numerotransazione = " & N_Trans1
                sql += vbCrLf & " and  idsede = " & Id_SedeGlobale
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' The Form column is set only on a new link row, cut to 100 characters of nome. An
                ' existing row keeps its Form value.
                If .EOF Then
                    .AddNew()
                    .Fields("idsede").Value = Id_SedeGlobale

                    .Fields("Form").Value = Left(nome, 100)

                End If
                ' All four number columns are cleared first, so a link row that is reused loses
                ' any earlier NumeroTransazione2 and NumeroTransazione3 values.
                .Fields("numerotransazione").Value = 0
                .Fields("NumeroTransazione1").Value = 0
                .Fields("NumeroTransazione2").Value = 0
                .Fields("NumeroTransazione3").Value = 0
                ' numerotransazione receives the first transaction and NumeroTransazione1 the
                ' second, each only when IsNothing.IsNt does not treat it as unset.
                If IsNothing.IsNt(N_Trans1) = False Then .Fields("numerotransazione").Value = N_Trans1
                If IsNothing.IsNt(N_Trans2) = False Then .Fields("NumeroTransazione1").Value = N_Trans2
                ' rrcd1 is closed after each pass because the next pass opens it again with a new
                ' query.
                .Update()
                .Close()
            End With
            ' Moves to the next ticked closure row. The loop ends at EOF, so every ticked row gets
            ' its own pair of transactions.
            rrcd0.MoveNext()
        Loop
        ' The shared recordsets are closed through Close_rrcd before the number range is reported.
        Close_rrcd()
        ' L_min and the last N_Trans2 span every registration number handed out across all
        ' processed rows. This range is passed on together with the site.
        P_AggiornaLocoSerie(L_min, N_Trans2, Id_SedeGlobale)

        ' Shows the user the range of registration numbers created, from the first to the last.
        MsgBox("Numeri di registrazione da " & L_min & " a " & N_Trans2)
    End Sub


End Module
