' Turns the closing rows of the transitory account into double-entry postings. Each row of the
' per-computer ChiusuraOng table on the account from F_IdContoTransitorio yields two transactions
' in partitadoppia, each of two lines, plus one link record in partitadoppiaCollegate. The first
' transaction keeps the row's currency, projects and offices: the source account takes the
' opposite side and the account from F_IdContoTransitorioE takes the original side. The second
' transaction mirrors that pair in euro amounts with fixed project, office and currency values.
' Numbers come from AggiornaProgressivoPrimaNota through the shared iii, and the first and last
' numbers go to P_AggiornaLocoSerie and a message.
Imports System.Data.OleDb
Imports DataGridViewAutoFilter
Imports System.Data.SqlClient
Imports System.Math
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Module GestioneBilanci

    '''''''''''''''''''''''''''''REGISTRAZIONE DEL DARE E DELL'AVERE 
    Public Sub Aggiorna_CTransito(ByRef C_ProgettoA As Double, ByRef data As Date, ByRef DataReg As Date, ByRef descrizione As String, ByRef nome As String, ByRef nr_record As Double)

        ' Errore is shared module state; it is reset here and not set again anywhere in this
        ' routine.
        Errore = False
        ' Starts at 0 and becomes the first number obtained, opening the range reported at the
        ' end; it is replaced only when IsNt accepts its current value.
        Dim numero_prima_transazione As Integer = 0
        Dim IdContoRiga As Double
        ' The work table name ends with NomePc, so each computer reads its own set of closing
        ' rows.
        NomeTabella = "ChiusuraOng" & NomePc
        ' Only rows on the account returned by F_IdContoTransitorio are read; the id is
        ' concatenated straight into the SQL text.
        sql = "select * from " & NomeTabella & " where idconto =" & F_IdContoTransitorio()

        ' rrcd0 is a shared recordset opened with a keyset cursor and pessimistic locks; it must
        ' be closed when this routine is called.
        rrcd0.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' With no matching rows nothing is numbered or written, and P_AggiornaLocoSerie and the
        ' final message are skipped.
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        N_Trans1 = 0

        ' rrcd4 serves only as the insertion cursor for all four lines of every source row and
        ' stays open for the whole loop.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, adOpenKeyset, adLockPessimistic)


        '''''''''''''''''''''""""""""""""""""""""""""" dare """"""""""""""''''''''''''''''''''''''''''

        Do While Not rrcd0.EOF

            ' Leggo numero transazione

            AggiornaProgressivoPrimaNota(iii)

            Sede_Passaggio = Id_SedeGlobale

            ' nr_record is ByRef, so after the loop the caller holds the second transaction number
            ' of the last source row.
            nr_record = iii
            If IsNt(numero_prima_transazione) Then
                numero_prima_transazione = iii
            End If
            ' Both shared numbers hold the first transaction's number until the second number is
            ' taken further down.
            N_Trans1 = iii
            N_Trans2 = iii

            ' First line of the first transaction: the source account with each pair of columns
            ' swapped, so it carries the opposite side of the source amount.
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""

                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                ' IdContoRiga drives the Badge and contact checks for this line.
                IdContoRiga = .Fields("idconto").Value
                ' Badge is copied only when F_UsaBadge accepts the account; otherwise the new row
                ' keeps its default.
                If F_UsaBadge(IdContoRiga) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If
                ' Only this line copies IdGruppo from the source row; the other three take it from
                ' Conto_Collegato.
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

                .Fields("idContatto").Value = 0

                ' VB And evaluates both operands, so F_Anagrafica is called even when IsNt accepts
                ' the source contact; the contact is copied only when both tests allow it.
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(IdContoRiga) Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                End If

                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                ' Definito is -1, the Visual Basic value of True, on all four lines.
                .Fields("Definito").Value = -1

                ' Amounts are zeroed first so each branch below only has to fill one side.
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0

                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0


                ' A positive source withdrawal becomes a deposit, otherwise the source deposit
                ' becomes a withdrawal. Example: prelievi 250 gives depositi 250, prelievi 0;
                ' depositi 80, prelievi 0 gives prelievi 80. A row with both sides positive keeps
                ' only its withdrawal.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If

                ' The same swap for the euro columns.
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If

                ' The same swap for the currency columns, AValuta into DValuta and DValuta into
                ' AValuta.
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If

                ' When IdValuta is 1001 the import columns are overwritten with the euro columns,
                ' so the euro swap wins. Example: eurodepositi 250 forces importodepositi to 250
                ' whatever the import swap produced.
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If

                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                ' IsoValuta comes from the reporting currency of the report project, through
                ' F_ValutaReport and then F_ValutaIso.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

                .Fields("TassoCambio").Value = 1

            End With
            ' The pending row is passed to Cn_rcd1Update before the next AddNew starts another row
            ' on the same recordset.
            Cn_rcd1Update(rrcd4)

            ' Second line, same number iii: the account from F_IdContoTransitorioE with the source
            ' orientation, so it balances line one. Example: source prelievi 250 gives line one
            ' depositi 250 and this line prelievi 250.
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""

                .Fields("idconto").Value = F_IdContoTransitorioE()
                IdContoRiga = .Fields("idconto").Value

                If F_UsaBadge(IdContoRiga) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                ' IdGruppo is looked up from the new line's own account.
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0

                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(IdContoRiga) Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If

                ' The project is fixed to 10000001 while the report project, offices and currency
                ' still come from the source row.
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


                ' Currency columns are zeroed here because the branches below set both of them in
                ' every case.
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                ' No swap on this line: each source side is copied to the same side.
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

            End With
            Cn_rcd1Update(rrcd4)


            ' A new number opens the second, euro-only transaction for the same source row.
            AggiornaProgressivoPrimaNota(iii)

            nr_record = iii
            Sede_Passaggio = Id_SedeGlobale
            If IsNt(numero_prima_transazione) Then
                numero_prima_transazione = iii
            End If
            ' N_Trans1 keeps the first number unless IsNt accepts it; N_Trans2 takes the second
            ' number for the link record.
            If IsNt(N_Trans1) Then N_Trans1 = iii
            N_Trans2 = iii

            ' Third line: the F_IdContoTransitorioE account again, now with euro columns swapped,
            ' mirroring line two.
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""

                ' The contact stays 0 on this line; unlike the other three lines it is never
                ' copied from the source.
                .Fields("idContatto").Value = 0

                .Fields("idconto").Value = F_IdContoTransitorioE()
                IdContoRiga = .Fields("idconto").Value

                If F_UsaBadge(IdContoRiga) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                ' The project comes from Progetto_Collegato, while report project, offices and
                ' currency are forced to 10000001, 1, 1 and 1001.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdSedeCompetenza").Value = 1
                .Fields("IdSedeAmm").Value = 1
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


                ' Only euro and currency columns are read from the source; since IdValuta is 1001,
                ' the test below always copies the euro amounts into the import columns.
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

            End With
            Cn_rcd1Update(rrcd4)

            ' Fourth line: the source account with euro amounts in their original orientation,
            ' balancing line three and mirroring line one.
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg
                .Fields("dataFattura").Value = DataReg
                .Fields("DataReport").Value = DataReg
                .Fields("Description").Value = descrizione
                .Fields("Ref_Nr").Value = ""

                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                IdContoRiga = .Fields("idconto").Value

                If F_UsaBadge(IdContoRiga) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("idContatto").Value = 0

                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(IdContoRiga) Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                End If

                ' This line uses the same forced report project, offices and currency as line
                ' three.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = 10000001
                .Fields("IdSedeCompetenza").Value = 1
                .Fields("IdSedeAmm").Value = 1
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

            End With
            Cn_rcd1Update(rrcd4)

            ' One link record per source row, found by the first transaction number and office; an
            ' existing one is reused, otherwise a new one gets the office and the caller's nome
            ' cut to 100 characters.
            With rrcd1
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where numerotransazione = " & N_Trans1
                sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
                .Open(sql, cn, adOpenKeyset, adLockPessimistic)
                If .EOF Then
                    .AddNew()
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("Form").Value = Left(nome, 100)
                End If


                ' All four numbers are reset so a reused record loses its old values;
                ' NumeroTransazione2 and NumeroTransazione3 stay 0.
                .Fields("numerotransazione").Value = 0

                .Fields("NumeroTransazione1").Value = 0
                .Fields("NumeroTransazione2").Value = 0

                .Fields("NumeroTransazione3").Value = 0

                ' numerotransazione gets the first transaction's number and NumeroTransazione1 the
                ' second's, each written only when IsNt does not accept the value.
                If Not IsNt(N_Trans1) Then .Fields("numerotransazione").Value = N_Trans1
                If Not IsNt(N_Trans2) Then .Fields("NumeroTransazione1").Value = N_Trans2


                .Update()
                ' rrcd1 is closed on every pass so the next row can open it again.
                .Close()
            End With

            rrcd0.MoveNext()
        Loop

        rrcd4.Close()
        rrcd0.Close()
        ' The numbering range of this run and the office are passed on to P_AggiornaLocoSerie
        ' after both recordsets are closed.
        P_AggiornaLocoSerie(numero_prima_transazione, N_Trans2, Id_SedeGlobale)
        ' Reports the range from the first transaction number to the last one assigned in this
        ' run.
        MsgBox("Numeri di registrazione da " & numero_prima_transazione & " a " & N_Trans2)
    End Sub


End Module
