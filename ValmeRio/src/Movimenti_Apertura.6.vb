' Builds a per-machine table of opening balances and counts the opening entries for the
' fiscal-year date, showing the counts on the form. CaricaTabellaTotali rebuilds a table named
' with NomePc from the matching TempAperture table. It copies each row's net amount, then fills
' six subtotals, each grouped by a longer run of keys: account, contact, project, competence site,
' administrative site, currency and badge. It then hands over to Calcola_totali. ContaInizio
' zeroes fourteen text boxes and fills the first two with counts. Both methods share the
' form-level sql string and the ADODB connection cn, and on error they show the message and pass
' the failing statement to SalvaInTxtComando.
Imports System.Management
Imports System.Data.SqlClient
Imports ADODB
Partial Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    Public WithEvents Europrelievi As System.Windows.Forms.TextBox

      Private Sub CaricaTabellaTotali()
        ' Errors are ignored only for the drop, so a table that does not exist yet (for example on
        ' the first run on this machine) does not stop the rebuild.
        On Error Resume Next
        sql = "DROP TABLE  TempSaldiAperture" & NomePc
        cn.Execute(sql)


        ' From here on, any error jumps to the handler, so the create, insert and updates run only
        ' while each earlier step succeeds.
        On Error GoTo Gest_Errori
        sql = "CREATE TABLE  TempSaldiAperture" & NomePc & " ("
        sql = sql & vbCrLf & "ID int   NULL  "
        sql = sql & vbCrLf & ", IDConto int NULL"
        sql = sql & vbCrLf & ", IDContatto int NULL"
        sql = sql & vbCrLf & ", idprogettorendiconto int NULL"
        sql = sql & vbCrLf & ", IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & ", IdSedeAmm int NULL"
        sql = sql & vbCrLf & ", IdValuta int NULL"
        sql = sql & vbCrLf & ", Badge nvarchar(20) NULL"
        ' The insert below never sets Seleziona, so every new row starts with the default 0.
        sql = sql & vbCrLf & ", Seleziona bit NOT NULL Default '0'"

        sql = sql & vbCrLf & ", Saldo Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoTot Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoProg Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoSedeC Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoSedeAmm Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoVal Decimal (18,2) NULL"
        sql = sql & vbCrLf & ", SaldoBadge Decimal (18,2) NULL"
        sql = sql & vbCrLf & ") "

        cn.Execute(sql)
        ' riempio la tabella dei saldi
        sql = "INSERT INTO TempSaldiAperture" & NomePc & ""
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "     ID   "
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,saldo"
        sql = sql & vbCrLf & "     ,Badge)"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "     IDTransazione"
        sql = sql & vbCrLf & "     ,IDConto"
        sql = sql & vbCrLf & "     ,IDContatto"
        sql = sql & vbCrLf & "     ,idprogettorendiconto"
        sql = sql & vbCrLf & "     ,IdSedeCompetenza"
        sql = sql & vbCrLf & "     ,IdSedeAmm"
        sql = sql & vbCrLf & "     ,IdValuta"
        sql = sql & vbCrLf & "     ,EuroDepositi-Europrelievi"
        sql = sql & vbCrLf & "     ,Badge"

        sql = sql & vbCrLf & "FROM TempAperture" & NomePc
        cn.Execute(sql)
        ' SaldoTot sums the net of all rows with the same account and contact. Two such rows with
        ' nets 70 and -20 both get 50. A row whose IDConto or IDContatto is NULL matches no row,
        ' not even itself, so SUM over nothing leaves it NULL.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoTot= (SELECT SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' SaldoProg adds the project to the matching keys, so it is a subtotal within SaldoTot.
        ' Each later update adds one more key in the same way.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoProg= (Select SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = TempSaldiAperture" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' SaldoSedeC narrows SaldoProg further to rows with the same competence site.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoSedeC= (SELECT SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = TempSaldiAperture" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = TempSaldiAperture" & NomePc & ".IdSedeCompetenza"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' SaldoSedeAmm narrows SaldoSedeC further to rows with the same administrative site.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoSedeAmm= (Select SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = TempSaldiAperture" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = TempSaldiAperture" & NomePc & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdSedeAmm = TempSaldiAperture" & NomePc & ".IdSedeAmm"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' SaldoVal narrows SaldoSedeAmm further to rows with the same currency.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoVal= (SELECT SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = TempSaldiAperture" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = TempSaldiAperture" & NomePc & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdSedeAmm = TempSaldiAperture" & NomePc & ".IdSedeAmm"
        sql = sql & vbCrLf & " AND IdValuta = TempSaldiAperture" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' SaldoBadge is the narrowest grouping, matching all seven keys including the badge.
        sql = "UPDATE  TempSaldiAperture" & NomePc & " SET"
        sql = sql & vbCrLf & "  SaldoBadge= (Select SUM (EuroDepositi-EuroPrelievi) FROM TempAperture" & NomePc & " P WHERE"
        sql = sql & vbCrLf & " IDConto = TempSaldiAperture" & NomePc & ".IdConto"
        sql = sql & vbCrLf & " AND IDContatto= TempSaldiAperture" & NomePc & ".IDContatto"
        sql = sql & vbCrLf & " AND idprogettorendiconto = TempSaldiAperture" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & " AND IdSedeCompetenza = TempSaldiAperture" & NomePc & ".IdSedeCompetenza"
        sql = sql & vbCrLf & " AND IdSedeAmm = TempSaldiAperture" & NomePc & ".IdSedeAmm"
        sql = sql & vbCrLf & " AND IdValuta = TempSaldiAperture" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND Badge = TempSaldiAperture" & NomePc & ".Badge"
        sql = sql & vbCrLf & ")"
        ' Only rows that have a badge get SaldoBadge. Rows without one keep NULL.
        sql = sql & vbCrLf & " WHERE NOT  Badge IS NULL"
        cn.Execute(sql)
        ' modifico i saldi
        Calcola_totali()
        ' This exit keeps the success path from falling into the error handler.
        Exit Sub
Gest_Errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' A failed step stops the routine, so later steps and the totals never work on a
        ' partly filled table.
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows two counts of entries dated on the fiscal-year date, excluding rows on the opening
    ''' account Id_contoApertura.
    ''' </summary>
    Private Sub ContaInizio()
        On Error GoTo Gest_Errori
        Dim Cont As Integer
        Cont = 0
        ' All fourteen boxes are zeroed first. If a query fails, the handler leaves zero in the
        ' boxes it has not yet reached.
        TBox1.Text = FormatNumber(Cont, 0)
        TBox2.Text = FormatNumber(Cont, 0)
        TBox3.Text = FormatNumber(Cont, 0)
        TBox4.Text = FormatNumber(Cont, 0)
        TBox5.Text = FormatNumber(Cont, 0)
        TBox6.Text = FormatNumber(Cont, 0)
        TBox7.Text = FormatNumber(Cont, 0)
        TBox8.Text = FormatNumber(Cont, 0)
        TBox9.Text = FormatNumber(Cont, 0)
        TBox10.Text = FormatNumber(Cont, 0)
        TBox11.Text = FormatNumber(Cont, 0)
        TBox12.Text = FormatNumber(Cont, 0)
        TBox13.Text = FormatNumber(Cont, 0)
        TBox14.Text = FormatNumber(Cont, 0)

        ' Id_DataEsercizio is form-level state, set here before both queries use it as the date
        ' filter.
        Id_DataEsercizio = F_DataEsercizio()

        ' This counts PartitaDoppia rows on that date whose transaction, at the same IdSede, also
        ' has a row on the opening account. The opening-account rows themselves are excluded. A
        ' three-row transaction with one opening-account row adds 2.
        sql = "Select Count(numeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM PartitaDoppia P"

        sql = sql & vbCrLf & _
            "WHere DataTransazione = " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & "AND Exists(Select NumeroTransazione From Partitadoppia B"
        sql = sql & vbCrLf & "              WHere NumeroTransazione= p.NumeroTransazione"
        sql = sql & vbCrLf & "              AND IdSede=P.IdSede      "
        sql = sql & vbCrLf & "              AND IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & "            )"
        sql = sql & vbCrLf & " AND NOT IdConto =" & Id_contoApertura
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A Count query returns one row. The EOF check only keeps Cont at 0 if no row comes
            ' back.
            If Not .EOF Then
                Cont = .Fields(0).Value
            End If
            .Close()
        End With

        TBox1.Text = FormatNumber(Cont, 0)
        ' Cont is reset so a failed or empty second query cannot show the first count in TBox2.
        Cont = 0
        ' The second count reads PartitadoppiaAperture without the same-transaction Exists test,
        ' so it counts every non-opening-account row on the date.
        sql = "Select Count(numeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM PartitadoppiaAperture P"
        sql = sql & vbCrLf & _
            "WHere DataTransazione = " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " AND NOT IdConto =" & Id_contoApertura
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Cont = .Fields(0).Value
            End If
            .Close()
        End With

        TBox2.Text = FormatNumber(Cont, 0)


        Exit Sub
Gest_Errori:
        MsgBox(Err.Description)
        ' The statement that failed is handed to SalvaInTxtComando after the message is shown.
        SalvaInTxtComando(sql)
        Exit Sub
    End Sub


End Class
