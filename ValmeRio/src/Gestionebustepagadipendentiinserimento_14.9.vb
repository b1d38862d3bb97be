' Posts payroll-slip ledger rows into the shared recordset rrcd4 through cn, filling each row from
' form controls and global settings. A rounding difference becomes one row on a configured
' account. The tax postings are first built into a temporary table whose name ends in NomePc, then
' copied row by row into rrcd4. Both routines need rrcd4 already open and positioned for AddNew,
' and they split each amount between the deposit and withdrawal columns by its sign.
Imports ADODB

Partial Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form

    Private Sub Registra_arrotondamento(ByRef V_Arrotondamento As Decimal, ByRef iii As Double)

        ' Nothing is posted when IsNothing.IsNt reports the rounding amount as missing.
        If IsNothing.IsNt(V_Arrotondamento) = True Then Exit Sub


        Dim ConOut As Integer

        ' The rounding account comes from row 17 of tabellacontiutili. If that row is missing or
        ' its idconto is null, the user is warned and nothing is written. rrcd22 is closed on both
        ' paths so that it can be reopened later.
        rrcd22.Open("select * from tabellacontiutili where id = 17", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd22.EOF AndAlso Not IsDBNull(rrcd22.Fields("idconto").Value) Then

            ConOut = rrcd22.Fields("idconto").Value
            rrcd22.Close()
        Else
            rrcd22.Close()
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        End If

        If IsNothing.IsNt(ConOut) = True Then
            MsgBox(S_WarnMancaArr(), MsgBoxStyle.Critical)
            Exit Sub
        End If

        With rrcd4

            .AddNew()
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("idsedecompetenza").Value = C_SedeCompetenza
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = Databusta.Text
            .Fields("dataFattura").Value = Databusta.Text
            .Fields("Description").Value = "Arrotondamento " & DataReport.Text
            .Fields("Ref_Nr").Value = ""
            If Not IsDBNull(NrPr.Text) Then .Fields("NrPr").Value = NrPr.Text
            .Fields("idconto").Value = ConOut
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0
            .Fields("DataReport").Value = DataReport.Text
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            ' The sign decides the column. A positive amount goes to eurodepositi, and any other
            ' amount goes to europrelievi as its absolute value. For example, -0.03 gives
            ' europrelievi 0.03 and eurodepositi 0, and zero gives 0 in both columns.
            If V_Arrotondamento > 0 Then

                .Fields("eurodepositi").Value = V_Arrotondamento
                .Fields("europrelievi").Value = 0
            Else

                .Fields("europrelievi").Value = V_Arrotondamento * -1
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("IdValuta").Value = C_Valuta
            .Fields("idsede").Value = Id_SedeGlobale
            ' The transaction number is the iii argument, so the rounding row can share the number
            ' of the slip's other postings.
            .Fields("numerotransazione").Value = iii

            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = F_Badge(C_Contatto)

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0


            ' Only for currency 1001 are the importo columns copied from the euro columns. For any
            ' other currency they keep the 0 set above.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Update()
        End With

    End Sub
    Private Sub ContabilizzaIrpef()


        Dim rss2 As New ADODB.Recordset
        Dim Codconto As Double
        Dim il As Short

        ' Fills the temporary tax table by calling SalvataggioIrpefTemp for each index from 0
        ' through 7. This must happen before the table is read below.
        For i = 0 To 7

            il = CShort(i)
            SalvataggioIrpefTemp(il)
        Next

        With rss2


            ' Skips rows with no account and rows whose debit plus credit sum to zero. The order
            ' by idautonumber posts entries in the order the temporary rows were created.
            sql = "Select * from BustePagaIrpef" & NomePc & "  where idconto > 0 and NOT (importodare+importoavere) = 0 order by idautonumber"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                rrcd4.AddNew()
                rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
                rrcd4.Fields("idsedeamm").Value = C_SedeAmm
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("dataTransazione").Value = Databusta.Text
                rrcd4.Fields("dataFattura").Value = Databusta.Text
                Descrizione_Busta = "On.Fisc. " & collaboratore & "  " & Databusta.Text

                ' Descriptions are cut to their first 60 characters.
                If Len(Descrizione_Busta) < 61 Then
                    rrcd4.Fields("Description").Value = Descrizione_Busta
                Else
                    rrcd4.Fields("Description").Value = Mid(Descrizione_Busta, 1, 60)
                End If

                rrcd4.Fields("Ref_Nr").Value = ""
                If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
                rrcd4.Fields("idconto").Value = .Fields("idconto").Value
                Codconto = rrcd4.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Codconto)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Codconto)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("DataReport").Value = DataReport.Text
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0

                ' When Combo1 reads "Debito", credit minus debit goes into withdrawals, otherwise
                ' into deposits. The two checks below then move a negative result into the other
                ' column as a positive value. For example, Debito with ImportoAvere 100 and
                ' ImportoDare 150 gives europrelievi -50, which becomes eurodepositi 50 and
                ' europrelievi 0.
                If Combo1.Text = "Debito" Then
                    rrcd4.Fields("europrelievi").Value = .Fields("ImportoAvere").Value - .Fields("ImportoDare").Value

                Else
                    rrcd4.Fields("eurodepositi").Value = .Fields("ImportoAvere").Value - .Fields("ImportoDare").Value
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
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                ' Here iii is not a parameter, so every tax row takes whatever transaction number
                ' the class holds when this runs.
                rrcd4.Fields("numerotransazione").Value = iii

                rrcd4.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

                rrcd4.Fields("idprogettoadmin").Value = 0

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then rrcd4.Fields("Badge").Value = F_Badge(C_Contatto)

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0


                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                ' Each ledger row is saved on its own before the cursor moves to the next
                ' temporary row.
                rrcd4.Update()

                .MoveNext()
            Loop
            .Update()
            .Close()
        End With
    End Sub

End Class
