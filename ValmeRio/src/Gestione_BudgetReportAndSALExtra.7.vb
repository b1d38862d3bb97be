' Builds WHERE-clause filters for the movement list behind the budget and SAL summary fields, and
' fills the form's dates, interim period and combos. Each F6 handler assembles a clause from
' Id_Progetto, the DataRep switch and the date boxes. It stores the clause in the shared
' Id_StringaFiltro, opens the MovimentiSAL form and hides this one, so the filter must be set
' before that form reads it. Carica_combo fills DateArray and the interim and currency combos,
' ControllaInterim picks the period and revision, and CaricaData derives the start and end dates
' from the chosen period and DCInterim. Salva writes the Excel workbook to NomeFile.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ADODB

#End Region
Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plain F6 lists the project's movements filtered by StringaCassaLoco, from the date
    ''' F_DataEsercizio returns up to DataFine. If DataFine does not hold a valid date, the date
    ''' range is left out and every matching movement is listed.
    ''' </summary>
    Private Sub SafeBalance_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SafeBalance.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys sit in the high word of KeyData (Shift &H10000, Control &H20000, Alt
        ' &H40000), so integer division by &H10000 gives 0 with no modifier, 1 for Shift+F6 and 2
        ' for Ctrl+F6. Only the unmodified key opens the list.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then


            ' The clause starts with where so the receiving form can append it to its own SELECT.
            ' It is written to the shared SQL variable, not a local one.
            SQL = " where"
            SQL = SQL & vbCrLf & "  idprogettorendiconto = " & Id_Progetto

            SQL = SQL & vbCrLf & "  and "
            SQL = SQL & StringaCassaLoco()

            Dim DataA As Date
            DataA = F_DataEsercizio()

            If IsDate(DataFine.Text) Then
                SQL = SQL & vbCrLf & "  and "

                ' DataRep decides whether periods are measured by report date or by transaction
                ' date, and every handler here makes the same choice.
                If Not DataRep Then
                    SQL = SQL & vbCrLf & " datatransazione between "
                Else
                    SQL = SQL & vbCrLf & " DataReport between "
                End If
                SQL = SQL & StringaData(DataA)
                SQL = SQL & vbCrLf & "  and "
                SQL = SQL & StringaData(CDate(DataFine.Text))
            End If
            ' Id_StringaFiltro carries the clause to MovimentiSAL, so it has to be assigned before
            ' LoadForm runs.
            Id_StringaFiltro = SQL

            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub

    Private Sub SaldoCash_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SaldoCash.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

    End Sub

    Private Sub SaldoDisponibile_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SaldoDisponibile.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

    End Sub

    Private Sub SaldoRicevuti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SaldoRicevuti.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

    End Sub

    ''' <summary>
    ''' Lists movements on the account returned by F_ContoInvii that are dated strictly before
    ''' DataFine, with no lower date bound. Any transaction that touches an opening or closing
    ''' account is left out.
    ''' </summary>
    Private Sub Sent_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Sent.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            SQL = " where"
            SQL = SQL & vbCrLf & "  idprogettorendiconto = " & Id_Progetto

            SQL = SQL & vbCrLf & "  and "
            SQL = SQL & vbCrLf & "  CC.idconto = " & F_ContoInvii()

            If IsDate(DataFine.Text) Then
                SQL = SQL & vbCrLf & "  and "
                If Not DataRep Then
                    ' Uses a strict less-than built with MinoreStringaData, unlike the between
                    ' range used in SafeBalance.
                    SQL = SQL & vbCrLf & " datatransazione < "
                Else
                    SQL = SQL & vbCrLf & " DataReport < "
                End If

                SQL = SQL & MinoreStringaData(CDate(DataFine.Text))
            End If

            ' NOT EXISTS looks for any line of the same transaction (same numerotransazione and
            ' idsede) in the NomeContabilità table that is posted to the opening account or to
            ' either closing account. A single such line drops the whole transaction from the
            ' list.
            SQL = SQL & vbCrLf & "  and (NOT EXISTS"
            SQL = SQL & vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            SQL = SQL & vbCrLf & "   WHERE"
            SQL = SQL & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            SQL = SQL & vbCrLf & "  and B.idsede = P.idsede)"
            SQL = SQL & vbCrLf & "  and ("
            SQL = SQL & vbCrLf & "  b.Idconto=" & Id_contoApertura()
            SQL = SQL & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            SQL = SQL & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            SQL = SQL & vbCrLf & " ))) "

            Id_StringaFiltro = SQL

            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Reuses the query text from StringaPagatoLocoSal for the InizioBK to DataFine range and
    ''' passes on only its tail from the first where. CDate raises an error if either box does not
    ''' hold a date, because no IsDate check comes first.
    ''' </summary>
    Private Sub Speso_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Speso.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            SQL = " where idprogettorendiconto = " & Id_Progetto


            Dim StringaCompleta As String = StringaPagatoLocoSal(CDate(InizioBK.Text), CDate(DataFine.Text))

            Dim I As Integer = 1
            Dim I1 As Integer = InStr(I, StringaPagatoLocoSal(CDate(InizioBK.Text), CDate(DataFine.Text)), "where", CompareMethod.Binary)
            ' I2 is the length from the first where to the end. For a 100-character string with
            ' where at position 40, I2 = 100 - 40 + 1 = 61, so Mid(…, 40, 61) returns characters
            ' 40 through 100.
            Dim I2 As Integer = Len(StringaPagatoLocoSal(CDate(InizioBK.Text), CDate(DataFine.Text))) - InStr(I, StringaPagatoLocoSal(CDate(InizioBK.Text), CDate(DataFine.Text)), "where", CompareMethod.Binary) + 1


            ' The tail is kept in ApriDbSede.Stringa as well as in the filter.
            ApriDbSede.Stringa = Mid(StringaCompleta, I1, I2)

            Id_StringaFiltro = ApriDbSede.Stringa

            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Lists the project's movements with Loco = 0 between DataInizio and DataFine, leaving out
    ''' opening and closing transactions. SpesoLoco is identical except that it uses Loco = 1.
    ''' </summary>
    Private Sub SpesoItalia_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SpesoItalia.KeyUp

        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' This local SQL hides the shared SQL, so the shared variable keeps whatever it held
        ' before.
        Dim SQL As String
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
            SQL = " where "


            If DataRep Then
                ' Each line here puts vbCrLf in front of the whole string, so the clause begins
                ' with several line breaks. SQL treats these as whitespace.
                SQL = vbCrLf & SQL & " ( P.DataReport"
            Else
                SQL = vbCrLf & SQL & " ( P.datatransazione "
            End If

            SQL = vbCrLf & SQL & " Between "

            SQL = vbCrLf & SQL & StringaData(DataInizio.Text)
            SQL = vbCrLf & SQL & " And"
            SQL = vbCrLf & SQL & StringaData(DataFine.Text)
            SQL = vbCrLf & SQL & ") "
            SQL = vbCrLf & SQL & " AND "
            SQL = SQL & " (P.IdProgetto=" & Id_Progetto

            ' When S_Unione is set, Stringa_UnioneP is appended inside the parenthesis that holds
            ' the project test. Its table name partitadoppiaextra is first rewritten to the alias
            ' P so that it refers to the outer row.
            If S_Unione Then
                SQL = SQL & Replace(Stringa_UnioneP, "partitadoppiaextra", "P")
            End If

            SQL = SQL & " ) "

            SQL = vbCrLf & SQL & " and "


            SQL = SQL & " (P.Loco =0)"

            ' Applies the same opening and closing exclusion as Sent, but names the
            ' Partitadoppiaextra table directly instead of using NomeContabilità.
            SQL = SQL & vbCrLf & " and (NOT EXISTS"
            SQL = SQL & vbCrLf & " (SELECT idconto FROM  Partitadoppiaextra AS B  "
            SQL = SQL & vbCrLf & "  WHERE"
            SQL = SQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SQL = SQL & vbCrLf & " and B.idsede = P.idsede"
            SQL = SQL & vbCrLf & " and ("

            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SQL = SQL & vbCrLf & " )))  "



            Id_StringaFiltro = SQL

            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Builds the same filter as SpesoItalia, except that it selects rows with Loco = 1.
    ''' </summary>
    Private Sub SpesoLoco_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SpesoLoco.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim SQL As String

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            SQL = " where "


            If DataRep Then
                SQL = vbCrLf & SQL & " ( P.DataReport"
            Else
                SQL = vbCrLf & SQL & " ( P.datatransazione "
            End If

            SQL = vbCrLf & SQL & " Between "

            SQL = vbCrLf & SQL & StringaData(DataInizio.Text)
            SQL = vbCrLf & SQL & " And"
            SQL = vbCrLf & SQL & StringaData(DataFine.Text)
            SQL = vbCrLf & SQL & ") "
            SQL = vbCrLf & SQL & " AND "
            SQL = SQL & " (P.IdProgetto=" & Id_Progetto

            If S_Unione Then
                SQL = SQL & Replace(Stringa_UnioneP, "partitadoppiaextra", "P")
            End If

            SQL = SQL & " ) "

            SQL = vbCrLf & SQL & " and "

            SQL = SQL & " (P.Loco =1)"
            SQL = SQL & vbCrLf & " and (NOT EXISTS"
            SQL = SQL & vbCrLf & " (SELECT idconto FROM  Partitadoppiaextra AS B  "
            SQL = SQL & vbCrLf & "  WHERE"
            SQL = SQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            SQL = SQL & vbCrLf & " and B.idsede = P.idsede"
            SQL = SQL & vbCrLf & " and ("

            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoApertura()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SQL = SQL & vbCrLf & " or"
            SQL = SQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SQL = SQL & vbCrLf & " )))  "

            Id_StringaFiltro = SQL

            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Derives the start and end dates for the current project and period, and does nothing until
    ''' both Id_Progetto and Id_periodo are set. Errors are ignored from here on, so a failed query
    ''' leaves the boxes as they were.
    ''' </summary>
    Private Sub CaricaData()

        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(Id_periodo) Then Exit Sub
        Dim rr1 As New ADODB.Recordset
        On Error Resume Next


        SQL = "select * from BudgetsMae"
        SQL = SQL & vbCrLf & "  where "
        SQL = SQL & vbCrLf & "  idprogetto = " & Id_Progetto
        SQL = SQL & vbCrLf & "  and"
        SQL = SQL & vbCrLf & "  interim = " & Id_periodo

        With rr1
            .Open(SQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' From the budget row, the start keeps the earlier of the box's current date and the
            ' stored DataInizio. For example, a box on the 10th and a stored value on the 1st give
            ' the 1st.
            If Not .EOF Then
                If IsNt(DataInizio.Text) Then
                    DataInizio.Text = !DataInizio.Value
                Else
                    If CDate(DataInizio.Text) > CDate(!DataInizio.Value) Then
                        DataInizio.Text = !DataInizio.Value
                    End If
                End If
                ' This end date is replaced at the bottom of the method by the DCInterim
                ' selection.
                DataFine.Text = !DataFine.Value
            End If
            .Close()
        End With

        rr1 = Nothing

        ' Period 1 starts at the project's IdDateStart. Later periods start the day after the
        ' previous period's report date.
        If Id_periodo = 1 Then
            With rrcd0
                .Open("select * from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If Not .EOF Then


                    DataInizio.Text = !IdDateStart.Value
                    DataInizioR = CDate(DataInizio.Text)
                End If
                .Close()
            End With

        Else


            SQL = "select * from datereport"
            SQL = SQL & vbCrLf & "  where "
            SQL = SQL & vbCrLf & "  ID = " & Id_Progetto
            SQL = SQL & vbCrLf & "  and"
            SQL = SQL & vbCrLf & "  Periodo = " & Id_periodo - 1
            SQL = SQL & vbCrLf & "  and KindOfReport like  'Report'"
            With rrcd0
                .Open(SQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If Not .EOF Then


                    ' DateSerial carries day overflow into the next month, so a report on day 31
                    ' of month 1 gives day 1 of month 2 as the start.
                    DataInizio.Text = DateSerial(Year(!iddata.Value), Month(!iddata.Value), Day(!iddata.Value) + 1)
                    DataInizioR = CDate(DataInizio.Text)
                End If
                .Close()
            End With
            ' This is set again outside the If so that DataInizioR follows the box even when no
            ' earlier report row is found.
            DataInizioR = CDate(DataInizio.Text)
        End If
        ' DataFine and DataFineR come from the interim combo, whatever BudgetsMae supplied above.
        DataFine.Text = DCInterim.Text

        DataFineR = CDate(DCInterim.Text)

    End Sub

    ''' <summary>
    ''' Works out the current period and revision. It needs a project and valid dates in both
    ''' DataInizio and DataFine, and it queries the period only when none is set yet.
    ''' </summary>
    Private Sub ControllaInterim()

        If IsNt(Id_Progetto) Then Exit Sub

        If IsNt(DataInizio.Text) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio.Text) Then Exit Sub
        If Not IsDate(DataFine.Text) Then Exit Sub

        If IsNt(Id_periodo) Then

            ' Selects report periods dated strictly before DataClose, highest first. The first row
            ' gives the latest period, and an empty result gives period 1.
            SQL = "Select  periodo from datereport"
            SQL = SQL & vbCrLf & "  where "
            SQL = SQL & vbCrLf & "  id = " & Id_Progetto
            SQL = SQL & vbCrLf & "  And KindOfReport = 'Report'"

            SQL = SQL & vbCrLf & "  And IdData <" & MinoreStringaData(CDate(DataClose.Text))

            SQL = SQL & vbCrLf & "  group BY periodo"
            SQL = SQL & vbCrLf & "  order BY periodo desc"

            With rrcd1
                ' On an error, L0 resumes at the next statement, so a failed open falls through
                ' with Id_periodo unchanged. It then defaults to 1 if it is still unset.
                On Error GoTo L0

                .Open(SQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If .EOF Then
                    Id_periodo = 1
                    Colonne.Text = Id_periodo
                Else
                    Id_periodo = !periodo.Value
                End If
                .Close()
            End With
            ' N_Interim takes the period before the unset check, and Colonne shows this value.
            N_Interim = Id_periodo
            If IsNt(Id_periodo) Then Id_periodo = 1
        End If

        ' Periods above 12 wrap back to 1.
        If Id_periodo > 12 Then Id_periodo = 1
        Colonne.Text = N_Interim
        N_revisione = 0

        ' The revision number comes from F_NumeroRevisioneFine and is shown in Revisions.
        C_Revisione = F_NumeroRevisioneFine()
        N_revisione = C_Revisione
        Revisions.Text = N_revisione
        Exit Sub

L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills DateArray with period dates and loads the interim and currency combos for Id_Progetto.
    ''' Errors are ignored throughout, so a failed query leaves the related entries as they were.
    ''' </summary>
    Private Sub Carica_combo()

        If IsNt(Id_Progetto) Then Exit Sub
        On Error Resume Next


        Dim dataa As Date
        With rrcd0
            ' rrcd0 is shared with other routines. Closing it first allows the reopen, and On
            ' Error Resume Next skips the error raised when it was already closed.
            .Close()
            .Open("select * from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If Not IsNt(!IdDateStart.Value) Then

                ' Index 0 holds the project start date, with a fixed fallback when the project has
                ' none.
                DateArray(0) = CDate(!IdDateStart.Value)
            Else
                DateArray(0) = CDate("01/01/2000")
            End If
            ' dataa is the day after IdDateProroga. The interim query uses it as an exclusive
            ' bound, so reports dated on IdDateProroga itself are still offered.
            dataa = DateSerial(Year(!IdDateProroga.Value), Month(!IdDateProroga.Value), Day(!IdDateProroga.Value) + 1)
            .Close()
        End With

        SQL = "SELECT Periodo, IdData, ID, KindOfReport From DateReport "
        SQL = SQL & vbCrLf & "  Where id = " & Id_Progetto
        SQL = SQL & vbCrLf & "  And KindOfReport = 'Report'"
        SQL = SQL & vbCrLf & "   ORDER BY IdData,periodo"

        Dim s As Short
        With rrcd1
            .Open(SQL, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            s = 0

            While Not .EOF
                ' DateArray is indexed by the period number itself, so each report date lands in
                ' its period's slot whatever order the rows arrive in. A missing date gets a fixed
                ' fallback.
                s = !periodo.Value
                If Not IsNt(!iddata.Value) Then
                    DateArray(s) = CDate(!iddata.Value)
                Else
                    DateArray(s) = CDate("31-12-2025")

                End If
                .MoveNext()
            End While

            .Close()
        End With

        On Error Resume Next


        SQL = "SELECT IdAutoNumber, IdData From DateReport "
        SQL = SQL & vbCrLf & " Where id = " & Id_Progetto
        SQL = SQL & vbCrLf & " And KindOfReport = 'Report'"
        SQL = SQL & vbCrLf & " And IdData < " & StringaData(dataa)
        SQL = SQL & vbCrLf & " ORDER BY periodo,IdData"

        ' The interim combo shows the report dates and uses IdAutoNumber as each item's value.
        CaricaCB(DCInterim, SQL, "IdData", "IdAutoNumber")

        On Error Resume Next
        s = 0

        SQL = "select ID, descrizione from Valute order by descrizione"

        CaricaCB(DCValute, SQL, "descrizione", "ID")

        On Error Resume Next


        ' When no currency has been chosen, the currency id and the combo text get fixed defaults.
        If IsNt(Id_Valuta) Then
            Id_Valuta = 1001
            DCValute.Text = "Euro"
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Hides the Excel application before SalvaXls writes the workbook to NomeFile, then restores
    ''' the default cursor.
    ''' </summary>
    Private Sub Salva()

        MyXl.Application.Visible = False
        SalvaXls(NomeFile)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
