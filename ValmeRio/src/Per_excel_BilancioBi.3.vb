' Builds two Excel reports on the sheet driven through MyXl. Each report starts with the company
' header in rows 1 to 5, read from datiazienda. It then writes rows per project from the
' TmpBilancioRiassunto summary and ends with a bold grand-total row of SUM formulas. Both subs
' share module-level state: Riga as the row cursor, N, sql, Stringa, the recordsets rrcd0 to rrcd2
' and the connection cn, so one call must finish before another starts. Excel is shown while cells
' are written and hidden again on both the normal and the error path.
Partial Module Per_excel_BilancioBi
    Public Sub Crea_Excel_OneriNonRendicontabili(ByRef DataInizio As Date, ByRef DataFine As Date)
        ' From here on, any failing Excel or ADO call closes the recordsets, hides Excel and is
        ' passed on to the caller.
        On Error GoTo Gestione_Errore
        Dim Stringa1 As String = ""
        Dim Stringa2 As String
        Dim Stringa3 As String = ""
        Stringa2 = ""


        Riga = 0

        MyXl.Application.Visible = True


        ' Only the first datiazienda record fills the header; with no record, rows 1 to 5 stay as
        ' they are.
        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, 3, 3)
        If Not rrcd0.EOF Then

            MyXl.Application.Cells(1, 1).Value = (rrcd0.Fields("nome").Value)


            MyXl.Application.Cells(2, 1).Value = (rrcd0.Fields("Via").Value)
            MyXl.Application.Cells(3, 1).Value = (rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value)
            ' Fiscal code and VAT lines are written only when the IsNt check on the field returns
            ' False, otherwise rows 4 and 5 stay empty.
            If IsNothing.IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = ("Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value)
            End If
            If IsNothing.IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = ("Partita Iva " & rrcd0.Fields("PartitaIva").Value)
            End If
        End If
        rrcd0.Close()


        sql = " SELECT"
        sql = sql + vbNewLine + " progetti.Id, "
        sql = sql + vbNewLine + " progetti.titolobreve as Dettagli, "
        sql = sql + vbNewLine + " TmpBilancioRiassunto.Nomeconto, "
        sql = sql + vbNewLine + " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql + vbNewLine + " FROM "
        sql = sql + vbNewLine + " progetti  "
        sql = sql + vbNewLine + " INNER JOIN  TmpBilancioRiassunto"
        sql = sql + vbNewLine + " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql + vbNewLine + " where "
        ' Only rows of the Id_ContoOneriNonRendicontabili account count, and only for
        ' idprogettorendiconto above 10000001; amounts are summed per project and account name, so
        ' one project can yield several rows.
        sql = sql + vbNewLine + "  TmpBilancioRiassunto.idconto=" & Funzioni_leggi_conto_fornitori.Id_ContoOneriNonRendicontabili
        sql = sql + vbNewLine + " and "
        sql = sql + vbNewLine + "  TmpBilancioRiassunto.idprogettorendiconto >10000001"
        sql = sql + vbNewLine + " group BY "
        sql = sql + vbNewLine + " progetti.Id, "
        sql = sql + vbNewLine + " TmpBilancioRiassunto.nomeconto, "
        sql = sql + vbNewLine + " progetti.titolobreve "
        sql = sql + vbNewLine + " ORDER BY "
        sql = sql + vbNewLine + " progetti.titolobreve, "
        ' Rows of the same project stay together, largest amount first.
        sql = sql + vbNewLine + " ParzialeEuroConto desc "




        ' Options 3 and 3 are the ADO static cursor and optimistic lock, as for every recordset
        ' here.
        rrcd1.Open(sql, cn, 3, 3)
        ' Riga is the last row written; the two increments below leave row 7 blank and put the
        ' first project on row 8, and later projects one blank row after the previous block.
        Riga = 6
        If rrcd1.EOF Then
        Else
            Stringa1 = " "
            Stringa3 = " "
            Stringa2 = " "
            Dim Colonna As Integer

            Do While Not rrcd1.EOF
                Riga = Riga + 1
                Dim app = rrcd1
                Riga = Riga + 1
                ' riga1 remembers the project row so the total formulas below can point back to
                ' its amount in column D and its first detail in column G.
                Dim riga1 As Integer = CInt(Riga)
                N = 1
                ' Fields 1 and 2 (Dettagli and Nomeconto) go into columns B and C.
                Do
                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    N = N + 1
                Loop While N <= 2

                'campo importo
                MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value


                sql = " SELECT"
                sql = sql + vbNewLine + " TmpBilancioRiassunto.nomeconto as Nomeconto, "
                sql = sql + vbNewLine + " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
                sql = sql + vbNewLine + " FROM "
                sql = sql + vbNewLine + " TmpBilancioRiassunto "
                sql = sql + vbNewLine + " where "
                ' The parenthesis opened here is closed below, so both idchiave patterns apply
                ' only to this project's rows.
                sql = sql + vbNewLine + " (idprogettorendiconto = " & (rrcd1.Fields("id").Value)
                sql = sql + vbNewLine + " and "
                sql = sql + vbNewLine + " (idchiave like 'RGO.1%' or idchiave like 'RGO.2%')"
                sql = sql + vbNewLine + "  )"
                sql = sql + vbNewLine + " group BY "
                sql = sql + vbNewLine + " TmpBilancioRiassunto.nomeconto "
                sql = sql + vbNewLine + " ORDER BY "
                sql = sql + vbNewLine + " ParzialeEuroConto desc "
                rrcd2.Open(sql, cn, 3, 3)
                ' A project without matching detail rows gets no total row, and Riga stays on the
                ' project row.
                If Not rrcd2.EOF Then
                    ' Detail lines start on the project's own row, in columns F and G, one row
                    ' each, so Riga ends one past the last detail.
                    Do While Not rrcd2.EOF
                        MyXl.Application.Cells(Riga, 6).Value = "Oneri " & rrcd2.Fields(0).Value
                        MyXl.Application.Cells(Riga, 7).Value = (rrcd2.Fields(1).Value)
                        Riga = Riga + 1
                        rrcd2.MoveNext()
                    Loop
                    ' Example: project on row 8 with three details in rows 8 to 10 leaves Riga at
                    ' 11, giving H11 =sum(G8:G11) and I11 =D8/H11*100.
                    Stringa = "=sum(G" & (riga1) & ":G" & Riga & ") "
                    MyXl.Application.Cells(Riga, 8).Value = (Stringa)

                    ' The total label and bold formatting land on the row after the details, not
                    ' on the project row.
                    MyXl.Application.Cells(Riga, 2).Value = "Totale  " & rrcd1.Fields("dettagli").Value

                    Stringa = "=D" & (riga1) & "/H" & Riga & "*100 "
                    MyXl.Application.Cells(Riga, 9).Value = (Stringa)


                    Colonna = 1
                    Do
                        MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                        Colonna = Colonna + 1
                    Loop While Colonna <= 9

                End If
                riga1 = CInt(Riga)
                rrcd2.Close()
                rrcd1.MoveNext()
            Loop
            ' Grand totals go two rows below the cursor; with Riga at 11 they land on row 13 and
            ' every range runs from row 6 to 12.
            Riga = Riga + 2
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = (Stringa)

            MyXl.Application.Cells(Riga, 2).Value = "Totale  "
            Stringa = "=sum(G6:G" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 7).Value = (Stringa)
            Stringa = "=sum(H6:H" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 8).Value = (Stringa)
            Stringa = "=sum(I6:I" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 9).Value = (Stringa)

            Colonna = 1
            Do
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                Colonna = Colonna + 1
            Loop While Colonna <= 9
            rrcd1.Close()
        End If
        Close_rrcd()

        MyXl.Application.Visible = False
        Exit Sub
Gestione_Errore:
        ' Error details are saved first so that anything Close_rrcd does to Err cannot change what
        ' is re-raised.
        Dim NumeroErrore As Integer = Err.Number
        Dim OrigineErrore As String = Err.Source
        Dim DescrizioneErrore As String = Err.Description
        Close_rrcd()
        MyXl.Application.Visible = False
        Err.Raise(NumeroErrore, OrigineErrore, DescrizioneErrore)
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' stampa le rimanenze
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Crea_Excel_Rimanenze(ByRef DataInizio As Date, ByRef DataFine As Date)
        On Error GoTo Gestione_Errore
        Dim Stringa1 As String = ""
        Dim Stringa2 As String
        Dim Stringa3 As String = ""
        Stringa2 = ""


        Riga = 0

        MyXl.Application.Visible = True


        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, 3, 3)
        If Not rrcd0.EOF Then

            MyXl.Application.Cells(1, 1).Value = (rrcd0.Fields("nome").Value)


            MyXl.Application.Cells(2, 1).Value = (rrcd0.Fields("Via").Value)
            MyXl.Application.Cells(3, 1).Value = (rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value)
            If IsNothing.IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = ("Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value)
            End If
            If IsNothing.IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = ("Partita Iva " & rrcd0.Fields("PartitaIva").Value)
            End If
        End If
        rrcd0.Close()



        ' Lists every project, not just those with entries, taking the account name and the summed
        ' amount for Id_ContoRimanenze through subqueries.
        sql = " SELECT"
        sql = sql + vbNewLine + " progetti.Id, "
        sql = sql + vbNewLine + " progetti.titolobreve as Dettagli, "
        ' This subquery does not depend on the project, so every row shows the same account name.
        sql = sql + vbNewLine + " (select Nomeconto "
        sql = sql + vbNewLine + " from TmpBilancioRiassunto "
        sql = sql + vbNewLine + " where "
        sql = sql + vbNewLine + " TmpBilancioRiassunto.idconto=" & Funzioni_leggi_conto_fornitori.Id_ContoRimanenze
        sql = sql + vbNewLine + " group by Nomeconto "
        sql = sql + vbNewLine + " ) as Nomeconto,"
        sql = sql + vbNewLine + " cast((select sum(ParzialeEuroConto) as expr1 "
        sql = sql + vbNewLine + " from TmpBilancioRiassunto "
        sql = sql + vbNewLine + " where "
        sql = sql + vbNewLine + " TmpBilancioRiassunto.idconto=" & Funzioni_leggi_conto_fornitori.Id_ContoRimanenze
        sql = sql + vbNewLine + " and TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        ' The sum is NULL for a project without rows on the account, which the amount check below
        ' writes as 0,00.
        sql = sql + vbNewLine + ")  AS decimal(18, 2)) "
        sql = sql + vbNewLine + " as ParzialeEuroConto "
        sql = sql + vbNewLine + " FROM "
        sql = sql + vbNewLine + " progetti "
        sql = sql + vbNewLine + " group BY "
        sql = sql + vbNewLine + " progetti.Id, "
        sql = sql + vbNewLine + " progetti.titolobreve "
        sql = sql + vbNewLine + " ORDER BY "
        sql = sql + vbNewLine + " progetti.titolobreve, "
        sql = sql + vbNewLine + " ParzialeEuroConto desc "
        rrcd1.Open(sql, cn, 3, 3)
        Riga = 6
        If rrcd1.EOF Then
        Else
            Stringa1 = " "
            Stringa3 = " "
            Stringa2 = " "
            Dim Colonna As Integer

            Do While Not rrcd1.EOF
                Dim app = rrcd1
                ' A single increment per project puts the first one on row 7, with no blank rows
                ' between projects.
                Riga = Riga + 1

                N = 1
                Do
                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    N = N + 1
                Loop While N <= 2

                'campo importo
                If IsNothing.IsNt(rrcd1.Fields(3).Value) = False Then
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value
                Else
                    MyXl.Application.Cells(Riga, 4).Value = ("0,00")
                End If
                app.MoveNext()
            Loop
            ' Example: last project on row 9 puts the totals on row 11 summing rows 6 to 10.
            Riga = Riga + 2
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = (Stringa)
            Stringa = "=sum(E6:E" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 5).Value = (Stringa)

            MyXl.Application.Cells(Riga, 2).Value = "Totale  "
            Colonna = 1
            Do
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                Colonna = Colonna + 1
            Loop While Colonna <= 9
            rrcd1.Close()
        End If
        Close_rrcd()


        MyXl.Application.Visible = False
        Exit Sub
' As in the report above, recordsets are closed and Excel hidden before the saved error is raised
' to the caller.
Gestione_Errore:
        Dim NumeroErrore As Integer = Err.Number
        Dim OrigineErrore As String = Err.Source
        Dim DescrizioneErrore As String = Err.Description
        Close_rrcd()
        MyXl.Application.Visible = False
        Err.Raise(NumeroErrore, OrigineErrore, DescrizioneErrore)
    End Sub
End Module
