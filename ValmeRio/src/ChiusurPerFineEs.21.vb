' Drives a chain of currency inputs: the origin currency box DCOr, the destination box DcDest and
' the rate box TassoCambio, with the Enter key moving focus along that chain and on to Button1GV.
' Both currency lists are rebuilt by queries over valute and Partitadoppia filtered by C_ContoF,
' C_Sede and C_Progetto, and the destination list leaves out C_ValutaOr. The rate is computed as
' origin rate over destination rate from F_TassoInforEuroP or TassoUn, then written into
' TassoReport in the table named by NomeTabellaGv. AggiornaTCGV applies that rate to ticked rows
' and refreshes the total boxes, with all steps sharing the class fields sql, C_ValutaOr,
' C_ValutaDest and the rate fields.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is loaded unless IsNt is false for C_ContoF. A currency is listed only if
    ''' Partitadoppia has an entry in it on that account, optionally narrowed to entries whose
    ''' competence or administrative office equals C_Sede.
    ''' </summary>
    Private Sub CaricaDcValuteGV()
        If IsNt(C_ContoF) = True Then Exit Sub
        If IsDBNull(C_ValutaOr) = True Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) = True Then C_ValutaDest = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " V.id AS ID "
        sql = sql & vbCrLf & ", V.descrizione  AS descr"
        sql = sql & vbCrLf & " From valute V"
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " Where exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idConto =" & C_ContoF

            If IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " AND (P.idSedecompetenza =" & C_Sede
                sql = sql & vbCrLf & " OR P.idSedeAmm =" & C_Sede & ")"
            End If
            sql = sql & vbCrLf & ")"
        End If
        ' When a project is set, a second EXISTS is ANDed on, so a currency must also appear in
        ' entries of that rendiconto project.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & ")"
        End If

        sql = sql & vbCrLf & " ORDER BY V.descrizione"

        CaricaCB(DCOr, sql, "Descr", "id")
        ' From here on, errors are skipped, so a failed description lookup leaves DCOr.Text as it
        ' was instead of raising.
        On Error Resume Next

        ' A value in C_valuta takes precedence over any earlier origin currency and becomes the
        ' one shown.
        If IsNt(C_valuta) = False Then C_ValutaOr = C_valuta
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)

    End Sub

    Private Sub DCOr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCOr.Enter
        ' The list is rebuilt on entry only when a project is set; otherwise the items already
        ' loaded are kept.
        If IsNt(C_Progetto) = True Then Exit Sub
        CaricaDcValuteGV()
        With DCOr
            .Select(0, Len(DCOr.Text))
        End With
    End Sub

    Private Sub DcOr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCOr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Character 13 is the Enter key; marking it handled keeps it from reaching the combo and
        ' turns it into a move to the next field.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DcDest.Focus()
        End If
    End Sub

    Private Sub DcOr_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCOr.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' A currency qualifies if it has entries on the account (with the same office and project
    ''' filters as the origin list), or its id is 1001, which is always offered. The origin currency
    ''' is then excluded, so origin and destination cannot match. GROUP BY collapses the join, which
    ''' yields one row per matching entry, to one row per currency.
    ''' </summary>
    Private Sub DcDest_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDest.Enter
        If IsNt(C_ContoF) = True Then Exit Sub
        If IsDBNull(C_ValutaOr) = True Then C_ValutaOr = 0
        If IsDBNull(C_ValutaDest) = True Then C_ValutaDest = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " V.id "
        sql = sql & vbCrLf & ", V.descrizione "
        sql = sql & vbCrLf & " From valute V"
        sql = sql & vbCrLf & " INNER JOIN Partitadoppia P on P.idValuta = V.id"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " (( P.idconto = " & C_ContoF
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " AND (P.idSedecompetenza =" & C_Sede
            sql = sql & vbCrLf & " OR P.idSedeAmm =" & C_Sede & ")"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND exists (Select idValuta from Partitadoppia P"
            sql = sql & vbCrLf & " Where idValuta= V.id and  P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & ")"
        End If
        ' The project EXISTS sits inside the inner parentheses, so it narrows only the account
        ' branch and never removes id 1001.
        sql = sql & vbCrLf & ") OR  V.id = 1001) "
        sql = sql & vbCrLf & " And not V.id = " & C_ValutaOr
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " V.id "
        sql = sql & vbCrLf & ", V.descrizione "

        sql = sql & vbCrLf & " ORDER BY V.descrizione"

        CaricaCB(DcDest, sql, "descrizione", "id")
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)

        With DcDest
            .SelectionStart = 0
            .SelectionLength = Len(DcDest.Text)
        End With
    End Sub

    Private Sub DcDest_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcDest.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Without an origin currency, Enter is consumed but focus stays here, since no rate
            ' can be computed.
            If IsNt(C_ValutaOr) = True Then Exit Sub
            TassoCambio.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Proposes a rate only when IsNt is true for the current text, so a rate already in the box is
    ''' kept on re-entry and just selected.
    ''' </summary>
    Private Sub TassoCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TassoCambio.Enter
        If IsNt(C_ValutaOr) = True Then Exit Sub
        If IsNt(C_ValutaDest) = True Then Exit Sub

        C_ValutaReport = F_ValutaReport(C_Progetto)
        Dim V_Date As Date
        V_Date = DataFine.Text
        If IsNt(TassoCambio.Text) = True Then
            ' With report currency 1001, or when V_vellalor is False, the rates come from
            ' F_TassoInforEuroP by the month and year of DataFine. Otherwise they come from
            ' TassoUn for that exact date.
            If C_ValutaReport = 1001 Or V_vellalor = False Then
                C_tassoOrGV = 0
                C_tassoOrGV = F_TassoInforEuroP(DCOr.Text, Month(V_Date), Year(V_Date))
                C_tassoDes = F_TassoInforEuroP(DcDest.Text, Month(V_Date), Year(V_Date))

                If IsNt(C_tassoOrGV) = True Then C_tassoOrGV = 1
                If IsNt(C_tassoDes) = True Then C_tassoDes = 1
                ' A missing rate on either side counts as 1. Example: origin 1.2 and destination
                ' 0.8 give 1.2 / 0.8 = 1.500000.
                TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)

            Else

                C_tassoOrGV = 0
                C_tassoOrGV = TassoUn(DCOr.Text, V_Date)
                C_tassoDes = TassoUn(DcDest.Text, V_Date)
                If IsNt(C_tassoOrGV) = True Then C_tassoOrGV = 1
                If IsNt(C_tassoDes) = True Then C_tassoDes = 1
                TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)
            End If
            TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)
        End If
        With TassoCambio
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub


    ''' <summary>
    ''' On Enter, the text is normalised to six decimals (non-numeric input becomes 0). Next, every
    ''' row for the destination currency is reset to rate 1, and then the typed rate is stored only
    ''' for the origin/destination pair. Only TassoReport is written here; SaldoDare and SaldoAvere
    ''' keep their values until AggiornaTCGV runs.
    ''' </summary>
    Private Sub TassoCambio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TassoCambio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim V_Str As String
        On Error Resume Next
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(TassoCambio.Text) = True Then
                V_Str = TassoCambio.Text
                TassoCambio.Text = FormatNumber(V_Str, 6)
            Else
                TassoCambio.Text = FormatNumber(0, 6)
            End If
            V_Str = TassoCambio.Text
            ' Strips the "." grouping and turns the "," decimal into "." so the number can be
            ' placed in SQL as a literal: "1.234,500000" becomes "1234.500000".
            V_Str = Replace(V_Str, ".", "")
            V_Str = Replace(V_Str, ",", ".")

            sql = "UPDATE  " & NomeTabellaGv & "  SET"
            sql = sql & vbCrLf & " TassoReport =  " & 1
            sql = sql & vbCrLf & "WHERE"
            sql = sql & vbCrLf & " IdValutaDest = " & C_ValutaDest
            cn.Execute(sql)
            sql = "UPDATE  " & NomeTabellaGv & "  SET"
            sql = sql & vbCrLf & " TassoReport =  " & V_Str
            sql = sql & vbCrLf & "WHERE"
            sql = sql & vbCrLf & " IdValuta = " & C_ValutaOr
            sql = sql & vbCrLf & "AND IdValutaDest = " & C_ValutaDest
            cn.Execute(sql)

            RidimensionaGV()
            Button1GV.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the rate regardless of what the box holds, unlike the Enter handler. It stops
    ''' silently if either currency is unset or DataFine is not a date, then stores and applies the
    ''' rate through AggiornaTCGV.
    ''' </summary>
    Private Sub TassoCambio_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TassoCambio.DoubleClick

        On Error Resume Next
        If IsNt(C_ValutaOr) = True Then Exit Sub
        If IsNt(C_ValutaDest) = True Then Exit Sub

        C_ValutaReport = F_ValutaReport(C_Progetto)
        Dim V_Date As Date
        If IsDate(DataFine.Text) = False Then Exit Sub
        V_Date = DataFine.Text
        If C_ValutaReport = 1001 Or V_vellalor = False Then
            C_tassoOrGV = 0
            C_tassoOrGV = F_TassoInforEuroP(DCOr.Text, Month(V_Date), Year(V_Date))
            C_tassoDes = F_TassoInforEuroP(DcDest.Text, Month(V_Date), Year(V_Date))
            If IsNt(C_tassoOrGV) = True Then C_tassoOrGV = 1
            If IsNt(C_tassoDes) = True Then C_tassoDes = 1
            TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)
        Else
            C_tassoOrGV = 0
            C_tassoOrGV = TassoUn(DCOr.Text, V_Date)
            C_tassoDes = TassoUn(DcDest.Text, V_Date)
            If IsNt(C_tassoOrGV) = True Then C_tassoOrGV = 1
            If IsNt(C_tassoDes) = True Then C_tassoDes = 1
            TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)
        End If
        TassoCambio.Text = FormatNumber((C_tassoOrGV) / C_tassoDes, 6)
        AggiornaTCGV()
        RidimensionaGV()
        Button1GV.Focus()
    End Sub

    ''' <summary>
    ''' Writes the rate shown in TassoCambio, converts ticked rows and recomputes the totals.
    ''' Because of On Error Resume Next, a failing statement is skipped and the following ones still
    ''' run.
    ''' </summary>
    Private Sub AggiornaTCGV()

        Dim V_Str As String
        On Error Resume Next

        V_Str = TassoCambio.Text
        V_Str = Replace(V_Str, ".", "")
        V_Str = Replace(V_Str, ",", ".")

        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " TassoReport =  " & 1
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & " IdValutaDest = " & C_ValutaDest
        cn.Execute(sql)
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " TassoReport =  " & V_Str
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & " IdValuta = " & C_ValutaOr
        sql = sql & vbCrLf & "AND IdValutaDest = " & C_ValutaDest
        cn.Execute(sql)

        ' Rows in another currency are divided by their own TassoReport and rounded to 2 places;
        ' rows with a zero or null rate are left untouched. Example: deposits 150 at rate 1.5 give
        ' SaldoDare 100.00.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoDare = Round(ImportoDepositi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoAvere = Round(ImportoPrelievi /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE Spunta = 1 and NOT (TassoReport =0 or TassoReport IS NULL)"
        sql = sql & vbCrLf & "AND NOT IdValutaDest =IdValuta"
        cn.Execute(sql)

        ' Rows already in their destination currency copy their amounts unchanged.
        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoDare = ImportoDepositi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaGv & "  SET"
        sql = sql & vbCrLf & " SaldoAvere = ImportoPrelievi "
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & "AND  IdValutaDest =IdValuta"
        cn.Execute(sql)

        Dim V_Dare As Double
        Dim V_Avere As Double
        Dim V_Saldo As Double
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)
        ' Deposit and withdrawal totals cover only ticked rows whose currency differs from
        ' C_ValutaDest, and they are unconverted amounts.
        sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabellaGv
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        sql = sql & vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        V_Dare = 0
        V_Avere = 0
        V_Saldo = 0
        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("dare").Value) = False Then
                V_Dare = rrcd1.Fields("dare").Value
                V_Saldo = rrcd1.Fields("dare").Value
                TDareGV.Text = FormatNumber(V_Saldo, 2)
            End If

            If IsDBNull(rrcd1.Fields("avere").Value) = False Then
                V_Avere = rrcd1.Fields("avere").Value
                TAvereGV.Text = FormatNumber(V_Avere, 2)
            End If

        End If
        ' V_Saldo still holds the deposit total, so the balance is deposits minus withdrawals.
        ' Example: 500 and 320 give 180.00; with no rows, every box stays at 0.00.
        V_Dare = V_Saldo - V_Avere
        BalanceGV.Text = FormatNumber(V_Dare, 2)
        rrcd1.Close()

        ' The final balance uses the converted columns, summing SaldoAvere minus SaldoDare over
        ' all ticked rows, including those in the destination currency.
        sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaGv
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            If IsDBNull(rrcd1.Fields("Saldo").Value) = False Then SaldoGV.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
        End If
        rrcd1.Close()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
