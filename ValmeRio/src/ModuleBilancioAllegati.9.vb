' Builds an Excel report of non-reportable charges per project over a date range, driving a shared
' Excel instance and ADODB recordsets held at module level. It first writes the company header
' from the company data table into column A. It then runs one grouped query on the double-entry
' table and lists each project's net amount from row 7. A bold, coloured SUM formula follows two
' rows below the last project. Every exit, including errors, passes through the uscita label,
' which calls Close_rrcd and hides Excel again.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Module ModuleBilancioAllegati
    Public Sub Excel_OneriNonRendicontabili(ByRef Datainizio As Date, ByRef DataFine As Date)

        Dim LetteraSede As String = ""
        Dim SedeDescrizione As String
        Dim SecondaLetteraSede As String = ""

        SedeDescrizione = ""

        Riga = 0
        ' Excel stays visible while cells are filled and is hidden again at uscita.
        MyXl.Application.Visible = True

        ' FORMATTO EXCEL
        TblInput = "select * from datiazienda"

        ' Rows 1 to 3 always receive name, street and postcode with city; rows 4 and 5 are written
        ' only when IsNt rejects the tax code or VAT number.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If

        rrcd0.Close()

        ' Errors raised while reading the header are not routed to this handler, since it is
        ' installed only from here.
        On Error GoTo Errore1


        ' Nets deposits minus withdrawals per reporting project, so a project whose withdrawals
        ' exceed its deposits gets a negative total.
        sql = "Select "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " sum(partitadoppia.Eurodepositi-partitadoppia.europrelievi) As ParzialeEuroConto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " inner join progetti on partitadoppia.idprogettorendiconto=progetti.id"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "   ( "
        sql = sql & vbCrLf & "       ( "
        sql = sql & vbCrLf & "               partitadoppia.idconto=" & Id_ContoOneriNonRendicontabili()

        sql = sql & vbCrLf & "               and"
        sql = sql & vbCrLf & "               (partitadoppia.Datatransazione between"

        ' DateSerial rebuilds each bound from year, month and day, dropping any time of day before
        ' StringaData formats it.
        sql = sql & StringaData(DateSerial(Year(Datainizio), Month(Datainizio), Day(Datainizio)))
        sql = sql & vbCrLf & "                   and"
        sql = sql & StringaData(DateSerial(Year(DataFine), Month(DataFine), Day(DataFine)))
        sql = sql & vbCrLf & "        )"
        sql = sql & vbCrLf & "   )"
        ' Second branch: rows in the date range whose report date lies outside the project's start
        ' to extension dates, for projects that have at least one row linked through IdProgetto.
        sql = sql & vbCrLf & " or     ("
        sql = sql & vbCrLf & "           ( "
        sql = sql & vbCrLf & "           partitadoppia.Datareport not between "
        sql = sql & vbCrLf & "           progetti.iddatestart and progetti.iddateproroga"
        sql = sql & vbCrLf & "           )"
        sql = sql & vbCrLf & "            "
        sql = sql & vbCrLf & "           and EXISTS (SELECT IdProgetto FROM dbo.partitadoppia AS partitadoppia_1 WHERE (IdProgetto = dbo.progetti.ID))"
        sql = sql & vbCrLf & "           "
        sql = sql & vbCrLf & "           and"
        sql = sql & vbCrLf & "           (partitadoppia.Datatransazione between"
        sql = sql & StringaData(DateSerial(Year(Datainizio), Month(Datainizio), Day(Datainizio)))
        sql = sql & vbCrLf & "                   and"
        sql = sql & StringaData(DateSerial(Year(DataFine), Month(DataFine), Day(DataFine)))
        sql = sql & vbCrLf & "           )"
        sql = sql & vbCrLf & "        )"
        sql = sql & vbCrLf & "   ) "
        ' Both branches drop every row whose transaction, matched by number and site, also touches
        ' the opening or either closing account.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  idtransazione FROM  partitadoppia AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "

        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        ' Projects are ordered by short title, and within the same title by descending amount.
        sql = sql & vbCrLf & " ParzialeEuroConto desc "

        On Error GoTo ErroreOneriLettura

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

        ' Riga is incremented before each write, so the first project lands on row 7.
        Riga = 6
        If rrcd1.EOF Then
            ' With no projects the total row is skipped, and control goes straight to the cleanup
            ' at uscita.
            GoTo uscita
        Else
            LetteraSede = " "
            SecondaLetteraSede = " "
            SedeDescrizione = " "

            While Not rrcd1.EOF
                With rrcd1
                    Riga = Riga + 1
                    MyXl.Application.Cells(Riga, 2).Select()
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("titolobreve").Value
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("parzialeeuroConto").Value
                    MyXl.Application.Cells(Riga, 2).Font.Bold = True

                    .MoveNext()

                End With
            End While
        End If
        'Totale
        Riga = Riga + 2
        ' With three projects on rows 7 to 9, Riga becomes 11 and the formula is =sum(D6:D10),
        ' which includes the empty row 6 and the blank row 10.
        Stringa = "=sum(D6:D" & Riga - 1 & ") "

        MyXl.Application.Cells(Riga, 4).Value = Stringa
        MyXl.Application.Cells(Riga, 2).Value = "Totale  "
        For Index As Integer = 1 To 4
            MyXl.Application.Cells(Riga, Index).Font.Bold = True
        Next
        rrcd1.Close()

        For Index As Integer = 1 To 4
            MyXl.Application.Cells(Riga, Index).Font.Bold = True
        Next

        'colora celle
        For Index As Integer = 1 To 4
            ' ColorIndex 36 is applied through the selection, so each cell of the total row is
            ' selected first.
            MyXl.Application.Cells(Riga, Index).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 36
        Next


uscita:
        Close_rrcd()
        MyXl.Application.Visible = False
        Exit Sub

' Both error labels share one handler, which shows the error text and resumes at uscita so
' recordsets are closed and Excel is hidden.
Errore1:
ErroreOneriLettura:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Resume uscita

    End Sub


End Module
