' Writes an anticipations report into the shared Excel object MyXl: the company header from
' datiazienda goes in rows 1 to 5, then one row per project with its summed amount on the
' anticipations account from TmpBilancioRiassunto, then a bold total row. The connection cn, the
' recordsets rrcd0 and rrcd1 and the row counter Riga are shared state that this routine resets
' and advances.
Imports System.DateTime
Imports ADODB
Imports System.Data.SqlClient

Partial Module Per_excel_BilancioBi
    Public Sub Crea_Excel_Anticipazioni(ByRef DataInizio As Date, ByRef DataFine As Date)
        Dim ContoVecchio, SottocontoVecchio, DescrizioneSottoConto As String
        ContoVecchio = ""
        SottocontoVecchio = ""
        DescrizioneSottoConto = ""
        Riga = 0
        MyXl.Application.Visible = True

        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value


            ' Rows 4 and 5 stay empty when IsNt returns True for the fiscal code or VAT field.
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If

        End If

        rrcd0.Close()
        sql = " SELECT"
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " LEFT JOIN TmpBilancioRiassunto "
        sql = sql & vbCrLf & " ON TmpBilancioRiassunto.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where "
        ' Because this filter is on the joined table, only projects that have rows for this
        ' account id appear in the result.
        sql = sql & vbCrLf & "  TmpBilancioRiassunto.idconto=" & Id_ContoAnticipazioni()
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.Id, "
        sql = sql & vbCrLf & " TmpBilancioRiassunto.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        ' Projects sort by short title, and within one title the larger amounts come first.
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Riga is incremented before each write, so data rows begin at row 7.
        Riga = 6
        If rrcd1.EOF Then
        Else
            ContoVecchio = " "
            SottocontoVecchio = " "
            DescrizioneSottoConto = " "
            While Not rrcd1.EOF

                With rrcd1

                    Riga = Riga + 1
                    For N = 1 To 2
                        ' Fields 1 and 2 (title and account name) go to columns B and C; the Id in
                        ' field 0 is not written.
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    Next
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value
                    .MoveNext()
                End With
            End While



            ' With three records, Riga ends at 9 and becomes 11, so the formula is =sum(D6:D10).
            Riga = Riga + 2

            stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "

            For Colonna As Integer = 1 To 9
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            Next
            rrcd1.Close()

        End If
        Close_rrcd()

        MyXl.Application.Visible = False
    End Sub

End Module
