' Posts payroll ledger rows into the shared recordset rrcd4. One routine writes a single rounding
' row, and the other writes one row for each account line of the BustePagaIrpef staging table.
' Both take dates, report date and NrPr from the I_PD form and sede, currency and project from the
' PD_ globals. Both stamp every row with the transaction number passed in as iii. rrcd4 and the
' connection cn must already be open and updatable, because each row is added and saved with
' Update at once. Amounts are stored as non-negative values split between the deposit and
' withdrawal columns.
Imports ADODB

Partial Module I_PD_Contab
    ''' <summary>
    ''' Writes one rounding row against the account set in tabellacontiutili id 17, with iii as its
    ''' transaction number. Both parameters are ByRef but are only read here.
    ''' </summary>
    Private Sub BPRegistra_arrotondamento(ByRef V_Arrotondamento As Decimal, ByRef iii As Double)

        ' Returns before touching any recordset when IsNothing.IsNt is true for the amount.
        If IsNothing.IsNt(V_Arrotondamento) Then Exit Sub

        ' rrcd22 is shared, so both branches below close it before going on or returning; a
        ' recordset left open would make the next Open on it raise an error.
        rrcd22.Open("select * from tabellacontiutili where id = 17", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim IdCont As Integer
        If Not rrcd22.EOF AndAlso Not IsDBNull(rrcd22.Fields("idconto").Value) Then
            IdCont = CInt(rrcd22.Fields("idconto").Value)
            rrcd22.Close()
        Else
            rrcd22.Close()
            MsgBox(S_WarnMancaArr, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A second check on the account value read from the row, giving the same warning as a
        ' missing or null row.
        If IsNothing.IsNt(IdCont) Then
            MsgBox(S_WarnMancaArr, MsgBoxStyle.Critical)
            Exit Sub
        End If
        With rrcd4
            .AddNew()

            '~~~ Sede e progetto
            .Fields("idsedeamm").Value = PD_SedeAmm
            .Fields("idsedecompetenza").Value = PD_SedeCom
            ' This fixed project is replaced further down by Progetto_Collegato for the chosen
            ' account.
            .Fields("idprogetto").Value = 10000001
            '~~~~~~~~~~~~~~~~~~~~~~~~~~
            .Fields("dataTransazione").Value = My.Forms.I_PD.BPDatabusta.Text
            .Fields("dataFattura").Value = My.Forms.I_PD.BPDatabusta.Text
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            .Fields("Description").Value = "Arrotondamento " & My.Forms.I_PD.BPDataReport.Text
            .Fields("Ref_Nr").Value = ""
            If Not IsDBNull(My.Forms.I_PD.BPNrPr.Text) Then
                .Fields("NrPr").Value = My.Forms.I_PD.BPNrPr.Text
            End If
            '~~~~~~~~~~~~~~~~~~~~
            .Fields("idconto").Value = IdCont
            ' modifica
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            ' fine modifica
            .Fields("idContatto").Value = 0
            .Fields("DataReport").Value = My.Forms.I_PD.BPDataReport.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            .Fields("Eurodepositi").Value = 0

            .Fields("europrelievi").Value = 0
            .Fields("Eurodepositi").Value = 0
            ' Zero falls into the Else branch and leaves both columns at 0. For example, -0.03
            ' gives europrelievi 0.03 and Eurodepositi 0, while 0.02 gives Eurodepositi 0.02.
            If V_Arrotondamento > 0 Then
                ' ipotizzo che se non è negativo sia positivo
                .Fields("Eurodepositi").Value = V_Arrotondamento
                .Fields("europrelievi").Value = 0

            Else
                ' se negativo inverto i segni
                .Fields("europrelievi").Value = V_Arrotondamento * -1
                .Fields("Eurodepositi").Value = 0

            End If

            .Fields("IdValuta").Value = PD_Val
            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("numerotransazione").Value = iii
            .Fields("idprogettorendiconto").Value = PD_ProgR
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            If F_UsaBadge(.Fields("idconto").Value) Then

                .Fields("Badge").Value = F_Badge(PD_Contatto)

            End If
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Only for currency 1001 are the native importo columns filled with the euro figures;
            ' for any other currency they keep the 0 set above.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0

            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0

            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            .Update()
        End With
    End Sub

    ' ARCHIVISTICA SPLIT - 10 2013
    Private Sub BPContabilizzaIrpef(ByVal iii As Double)

        ' appoggio is a local recordset over the staging rows, kept apart from the shared rrcd4
        ' that receives the output.
        Dim appoggio As New ADODB.Recordset
        Dim iDC As Double

        'inizio
        With appoggio
            ' The table name is built by appending NomePc. Rows without an account, or whose
            ' dare+avere sum is zero, are skipped. A row with equal dare and avere, such as 50 and
            ' 50, still passes and is written with zero amounts.
            sql = "Select * from BustePagaIrpef" & NomePc & "  where idconto > 0 and NOT (importodare+importoavere) = 0 order by idautonumber"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF

                rrcd4.AddNew()
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii

                ''~~~ Sede e progetto
                rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
                rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("dataTransazione").Value = My.Forms.I_PD.BPDatabusta.Text  ' 25/01/2010
                rrcd4.Fields("dataFattura").Value = My.Forms.I_PD.BPDatabusta.Text

                PD_DescrizioneBusta = ""
                PD_DescrizioneBusta = "On.Fisc. " & PD_Collaboratore & "  " & My.Forms.I_PD.BPDatabusta.Text   ' 25/01/2010&

                ' Descriptions longer than 60 characters are cut to their first 60; shorter ones
                ' are stored unchanged.
                If Len(PD_DescrizioneBusta) < 61 Then

                    rrcd4.Fields("Description").Value = PD_DescrizioneBusta

                Else

                    rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

                End If

                rrcd4.Fields("Ref_Nr").Value = ""

                If Not IsDBNull(My.Forms.I_PD.BPNrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = My.Forms.I_PD.BPNrPr.Text
                End If

                rrcd4.Fields("idconto").Value = .Fields("idconto").Value
                iDC = rrcd4.Fields("idconto").Value

                ' modifica
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(iDC)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(iDC)
                ' fine modifica

                rrcd4.Fields("idContatto").Value = 0

                rrcd4.Fields("DataReport").Value = My.Forms.I_PD.BPDataReport.Text

                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0

                rrcd4.Fields("Eurodepositi").Value = 0

                rrcd4.Fields("europrelievi").Value = 0

                ' The net amount is avere minus dare. The combo text Debito puts it in
                ' withdrawals, and any other text puts it in deposits.
                If My.Forms.I_PD.BPCombo1.Text = "Debito" Then

                    rrcd4.Fields("europrelievi").Value = .Fields("ImportoAvere").Value - .Fields("ImportoDare").Value

                Else

                    rrcd4.Fields("Eurodepositi").Value = .Fields("ImportoAvere").Value - .Fields("ImportoDare").Value

                End If

                ' A negative net moves to the opposite column as a positive value. With Debito,
                ' avere 100 and dare 150 give europrelievi -50, which becomes Eurodepositi 50 and
                ' europrelievi 0.
                If rrcd4.Fields("europrelievi").Value < 0 Then

                    ' Inverto il segno
                    rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1

                    rrcd4.Fields("europrelievi").Value = 0

                ElseIf rrcd4.Fields("Eurodepositi").Value < 0 Then

                    ' Inverto il segno
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1

                    rrcd4.Fields("Eurodepositi").Value = 0

                End If

                rrcd4.Fields("IdValuta").Value = PD_Val
                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

                rrcd4.Fields("idprogettoadmin").Value = 0

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then

                    rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)

                End If

                '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("Definito").Value = 0
                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("ReportLocked").Value = 0
                rrcd4.Fields("EtsLocked").Value = 0
                rrcd4.Fields("Dividi").Value = 1
                ' Each staging row is saved as its own rrcd4 record before the loop advances.
                rrcd4.Update()

                .MoveNext()

            Loop

            'fine
            On Error GoTo PROBLEMA

            .Close()

        End With

        Exit Sub

PROBLEMA:

        MsgBox(Err.Description)

        ' Resume Next continues with the statement after the failing one, which leads to Exit Sub.
        Resume Next

    End Sub

End Module
