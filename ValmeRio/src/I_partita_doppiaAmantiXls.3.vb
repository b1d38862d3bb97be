' Computes account balances for a project and currency by summing deposit-minus-withdrawal columns
' of the partitadoppia table, and shows them in the form's controls. The C_ region works from
' C_Progetto and C_valuta and returns formatted balances as strings. The F_ region works from
' C_ProgettoF and C_valutaF and writes four group-filtered sums and two budget figures straight
' into text boxes. Every query is built in the shared sql string and run on the shared recordset
' rrcd30 over the connection cn. The recordset is closed after each read so the next Open can
' reuse it.
Imports VB = Microsoft.VisualBasic
Partial Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saldo_Banca copies DataCombo4's text here before it queries.
    ''' </summary>
    Public WithEvents TextValuta As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Receives the Speso_budget_1 figure for C_ContoF and C_ProgettoF, with two decimals.
    ''' </summary>
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its text is read only for the date range that can overwrite Saldo2, and it is cleared when
    ''' it does not parse as a date.
    ''' </summary>
    Public WithEvents EndDate As System.Windows.Forms.TextBox
    ''' <summary>
    ''' When its text parses as a date, every F_ query counts only rows with datareport before this
    ''' date.
    ''' </summary>
    Public WithEvents StartDate As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Receives the F_ sum for group code C.IV.1.2.
    ''' </summary>
    Public WithEvents Saldo_Banca2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Receives the F_ sum for group codes C.IV.2.2 or C.IV.3.2.
    ''' </summary>
    Public WithEvents Saldo_Cassa2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Saldo_BancaF copies DataCombo3's text here.
    ''' </summary>
    Public WithEvents TextValuta2 As System.Windows.Forms.TextBox
    Public WithEvents Saldo2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Receives the F_ sum for group code C.IV.1.1.
    ''' </summary>
    Public WithEvents Saldo_Banca4 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Receives the F_ sum for group codes C.IV.2.1 or C.IV.3.1.
    ''' </summary>
    Public WithEvents Saldo_Cassa4 As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox

#Region "C_"

    ''' <summary>
    ''' Returns the balance of the single account C_Cassa, or 0 when IsNothing.IsNt reports the
    ''' project or currency id as missing. There is no join and no null filter, so every matching
    ''' row counts. For example, rows (500, 0) and (0, 120.50) give 500 + (-120.50) = 379.5,
    ''' returned as "379.50".
    ''' </summary>
    Private Function Saldo_Cassa() As String
        If IsNothing.IsNt(C_Progetto) = True Then
            Saldo_Cassa = 0
            Exit Function
        End If
        If IsNothing.IsNt(C_valuta) = True Then
            Saldo_Cassa = 0
            Exit Function
        End If
        sql = "select"
        ' Currency ids above 1001 sum the Importodepositi/importoprelievi columns, and ids up to
        ' 1001 sum the euro columns. The same choice repeats in every query here.
        If C_valuta > 1001 Then
            sql = sql & vbCrLf & " sum (Importodepositi-importoprelievi) as saldo"
        Else
            sql = sql & vbCrLf & " sum (eurodepositi-europrelievi) as saldo"
        End If
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idvaluta =" & C_valuta
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto =" & C_Progetto
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idconto = " & C_Cassa
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A sum over no matching rows comes back as a null saldo. That case and an empty result
        ' both become FormatNumber(0, 2).
        If rrcd30.EOF = False Then
            If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                Saldo_Cassa = FormatNumber(rrcd30.Fields("saldo").Value, 2)
            Else
                Saldo_Cassa = FormatNumber(0, 2)
            End If
        Else
            Saldo_Cassa = FormatNumber(0, 2)
        End If
        ' The recordset is shared, so it has to be closed before any later Open on rrcd30 can run.
        rrcd30.Close()
    End Function


    ''' <summary>
    ''' The return value is preset to 0, so a missing currency or project returns 0 without running
    ''' a query. When both are present, it also copies DataCombo4's text into TextValuta as a side
    ''' effect.
    ''' </summary>
    Private Function Saldo_Banca() As String
        Saldo_Banca = 0
        If IsNothing.IsNt(C_valuta) = True Then
            Exit Function
        End If
        If IsNothing.IsNt(C_Progetto) = True Then
        Else
            TextValuta.Text = DataCombo4.Text
            sql = "select "
            If C_valuta > 1001 Then
                sql = sql & vbCrLf & "sum (Importodepositi-importoprelievi) as saldo"
            Else
                sql = sql & vbCrLf & "sum (eurodepositi-europrelievi) as saldo"
            End If
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia"
            ' The join to conti lets the query select accounts by their group code instead of by
            ' one idconto.
            sql = sql & vbCrLf & " inner join conti on conti.idconto= partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idvaluta =" & C_valuta
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " conti.idgruppi like " & "'C.IV.1.2'"
            ' A row needs both euro columns filled to count, even when the Importo columns are the
            ' ones being summed.
            sql = sql & vbCrLf & " and (not eurodepositi is null)"
            sql = sql & vbCrLf & " and (not europrelievi is null)"
            rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd30.EOF = False Then
                If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                    Saldo_Banca = FormatNumber(rrcd30.Fields("saldo").Value, 2)
                Else
                    Saldo_Banca = FormatNumber(0, 2)
                End If
            Else
                Saldo_Banca = FormatNumber(0, 2)
            End If
            rrcd30.Close()
        End If
    End Function
#End Region

#Region "F_"
    ''' <summary>
    ''' Runs the same query pattern four times for different conti group codes, writing each sum
    ''' into its own text box, and then fills Saldo1 and Saldo2 from the budget functions. It
    ''' returns without touching any control when the currency is missing, and it does nothing when
    ''' the project is missing.
    ''' </summary>
    Private Sub Saldo_BancaF()
        If IsNothing.IsNt(C_valutaF) = True Then
            Exit Sub
        End If
        If IsNothing.IsNt(C_ProgettoF) = True Then
        Else
            TextValuta2.Text = DataCombo3.Text
            sql = "select "
            If C_valutaF > 1001 Then
                sql = sql & vbCrLf & "sum (Importodepositi-importoprelievi) as saldo"
            Else
                sql = sql & vbCrLf & "sum (eurodepositi-europrelievi) as saldo"
            End If
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia"
            sql = sql & vbCrLf & " inner join conti on conti.idconto= partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idvaluta =" & C_valutaF
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto =" & C_ProgettoF
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " conti.idgruppi like " & "'C.IV.1.2'"
            sql = sql & vbCrLf & " and (not eurodepositi is null)"
            sql = sql & vbCrLf & " and (not europrelievi is null)"
            ' The date condition is added only when StartDate's text parses as a date. Only rows
            ' dated strictly before it are summed, giving the balance carried into that date.
            If IsNothing.IsNt(EndDate) = False And IsDate(StartDate.Text) Then
                ' Picks the word that joins the condition. This query already contains where, so "
                ' and " is appended.
                If InStr(1, sql, "where") = 0 Then
                    sql = sql & vbCrLf & " where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                ' CDate parses the text by the current culture, and MinoreStringaData renders the
                ' date for the SQL text.
                sql = sql & vbCrLf & " datareport < " & MinoreStringaData(CDate(StartDate.Text))
            End If
            rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd30.EOF = False Then
                If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                    Saldo_Banca2.Text = FormatNumber(rrcd30.Fields("saldo").Value, 2)
                Else
                    Saldo_Banca2.Text = FormatNumber(0, 2)
                End If
            Else
                Saldo_Banca2.Text = FormatNumber(0, 2)
            End If
            ' Closed here before the next query reopens rrcd30.
            rrcd30.Close()
            sql = "select "
            If C_valutaF > 1001 Then
                sql = sql & vbCrLf & "sum (Importodepositi-importoprelievi) as saldo"
            Else
                sql = sql & vbCrLf & "sum (eurodepositi-europrelievi) as saldo"
            End If
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia"
            sql = sql & vbCrLf & " inner join conti on conti.idconto= partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idvaluta =" & C_valutaF
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto =" & C_ProgettoF
            sql = sql & vbCrLf & " and "
            ' Same query as above with group code C.IV.1.1, and the result goes to Saldo_Banca4.
            sql = sql & vbCrLf & " conti.idgruppi like " & "'C.IV.1.1'"
            sql = sql & vbCrLf & " and (not eurodepositi is null)"
            sql = sql & vbCrLf & " and (not europrelievi is null)"
            If IsNothing.IsNt(EndDate) = False And IsDate(StartDate.Text) Then
                If InStr(1, sql, "where") = 0 Then
                    sql = sql & vbCrLf & " where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " datareport < " & MinoreStringaData(CDate(StartDate.Text))
            End If
            rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd30.EOF = False Then
                If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                    Saldo_Banca4.Text = FormatNumber(rrcd30.Fields("saldo").Value, 2)
                Else
                    Saldo_Banca4.Text = FormatNumber(0, 2)
                End If
            Else
                Saldo_Banca4.Text = FormatNumber(0, 2)
            End If
            rrcd30.Close()
            sql = "select "
            If C_valutaF > 1001 Then
                sql = sql & vbCrLf & "sum (Importodepositi-importoprelievi) as saldo"
            Else
                sql = sql & vbCrLf & "sum (eurodepositi-europrelievi) as saldo"
            End If
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia"
            sql = sql & vbCrLf & " inner join conti on conti.idconto= partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idvaluta =" & C_valutaF
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto =" & C_ProgettoF
            sql = sql & vbCrLf & " and "
            ' Two group codes are combined with or inside parentheses so the remaining and
            ' conditions still apply to both.
            sql = sql & vbCrLf & " (conti.idgruppi like " & "'C.IV.2.1' or conti.idgruppi like " & "'C.IV.3.1')"
            sql = sql & vbCrLf & " and (not eurodepositi is null)"
            sql = sql & vbCrLf & " and (not europrelievi is null)"
            If IsNothing.IsNt(EndDate) = False And IsDate(StartDate.Text) Then
                If InStr(1, sql, "where") = 0 Then
                    sql = sql & vbCrLf & " where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " datareport < " & MinoreStringaData(CDate(StartDate.Text))
            End If
            rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd30.EOF = False Then
                If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                    Saldo_Cassa4.Text = FormatNumber(rrcd30.Fields("saldo").Value, 2)
                Else
                    Saldo_Cassa4.Text = FormatNumber(0, 2)
                End If
            Else
                Saldo_Cassa4.Text = FormatNumber(0, 2)
            End If
            ' The result of the C.IV.2.1/C.IV.3.1 query went to Saldo_Cassa4, and the next query
            ' fills Saldo_Cassa2.
            rrcd30.Close()
            sql = "select "
            If C_valutaF > 1001 Then
                sql = sql & vbCrLf & "sum (Importodepositi-importoprelievi) as saldo"
            Else
                sql = sql & vbCrLf & "sum (eurodepositi-europrelievi) as saldo"
            End If
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia"
            sql = sql & vbCrLf & " inner join conti on conti.idconto= partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idvaluta =" & C_valutaF
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto =" & C_ProgettoF
            sql = sql & vbCrLf & " and "
            ' Group codes C.IV.2.2 or C.IV.3.2, using the same date filter as the three queries
            ' before it.
            sql = sql & vbCrLf & " (conti.idgruppi like " & "'C.IV.2.2' or conti.idgruppi like " & "'C.IV.3.2')"
            sql = sql & vbCrLf & " and (not eurodepositi is null)"
            sql = sql & vbCrLf & " and (not europrelievi is null)"
            If IsNothing.IsNt(EndDate) = False And IsDate(StartDate.Text) Then
                If InStr(1, sql, "where") = 0 Then
                    sql = sql & vbCrLf & " where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " datareport < " & MinoreStringaData(CDate(StartDate.Text))
            End If
            rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd30.EOF = False Then
                If IsNothing.IsNt(rrcd30.Fields("saldo").Value) = False Then
                    Saldo_Cassa2.Text = FormatNumber(rrcd30.Fields("saldo").Value, 2)
                Else
                    Saldo_Cassa2.Text = FormatNumber(0, 2)
                End If
            Else
                Saldo_Cassa2.Text = FormatNumber(0, 2)
            End If
            rrcd30.Close()
            ' CHIUSURA
            Saldo1.Text = FormatNumber(Speso_budget_1(0, C_ContoF, C_ProgettoF), 2)
            ' Saldo2 first gets the same undated figure as Saldo1, so it still has a value when
            ' the date-range step below is skipped.
            Saldo2.Text = FormatNumber(Speso_budget_1(0, C_ContoF, C_ProgettoF), 2)
            ' Text that does not parse as a date is cleared, so the date fields show either a
            ' valid date or nothing.
            If IsDate(StartDate.Text) = False Then StartDate.Text = ""
            If IsDate(EndDate.Text) = False Then EndDate.Text = ""
            ' When the check passes, Saldo2 is overwritten with Speso_budget_Date for the range
            ' StartDate to EndDate, while Saldo1 keeps the undated figure.
            If IsNothing.IsNt(StartDate) = False And IsNothing.IsNt(EndDate) = False Then
                Saldo2.Text = FormatNumber(Speso_budget_Date(0, C_ContoF, C_ProgettoF, CDate(StartDate.Text), CDate(EndDate.Text)), 2)
            End If
        End If
    End Sub
#End Region

End Class
