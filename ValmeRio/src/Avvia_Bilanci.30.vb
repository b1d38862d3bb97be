' Exports balance data to an Excel workbook through Office interop, working on form-level state:
' the connection cn, the shared sql string, the workbook objects MyXl and xlSheet, and the C_
' filter fields with Escluso. ContaRigheExp counts the rows a query returns and reports the last
' row's budget item. ExportFlowDonor finds the donors that match the form's filters and, for each
' one, copies the "Flows" sheet, gives the copy a name passed through NomeFoglioValido and fills
' it via CreaFlussiBilancio and ExportaFlussi. ExportCash writes the header block and column
' titles of a cash report on "Foglio1".
Imports Microsoft.Office.Interop

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the row count of the query in Str and, through MastroEnd, the Budgetitem of its last
    ''' row, using the recordset rrcd3 on cn; an empty result leaves 0 and "".
    ''' </summary>
    Private Function ContaRigheExp(ByVal Str As String, ByRef MastroEnd As String) As Integer
        ' Any error is shown in a message box, and execution resumes at the statement after the
        ' one that failed.
        On Error GoTo Errore
        ContaRigheExp = 0
        MastroEnd = ""

        Dim Rs As ADODB.Recordset
        Rs = rrcd3
        Rs.Open(Str, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = False Then
            ' Moving to the last row makes that row the current one, so MastroEnd reads the final
            ' Budgetitem.
            Rs.MoveLast()
            ContaRigheExp = Rs.RecordCount
            MastroEnd = Rs.Fields("Budgetitem").Value
        End If
        Rs.Close()
        Rs = Nothing
        Exit Function

Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Replaces each of : \ / ? * [ ] with an underscore, cuts the text to 31 characters and then
    ''' trims trailing apostrophes; for example "Flows A/B: X" becomes "Flows A_B_ X".
    ''' </summary>
    Private Function NomeFoglioValido(ByVal Nome As String) As String
        Dim c As Char
        For Each c In New Char() {":"c, "\"c, "/"c, "?"c, "*"c, "["c, "]"c}
            Nome = Nome.Replace(c, "_"c)
        Next
        If Nome.Length > 31 Then Nome = Nome.Substring(0, 31)
        Return Nome.TrimEnd("'"c)
    End Function

    ''' <summary>
    ''' Builds a grouped query of donor names for the accounting rows in the form's date range and
    ''' under its active filters, then creates and fills one copy of the Flows sheet per donor.
    ''' </summary>
    Private Sub ExportFlowDonor(ByVal XDataInizio As Date, ByVal XDataFine As Date, ByVal xCurr As Boolean, ByVal XField As Boolean, ByVal XBitSede As Boolean, ByVal XBitProject As Boolean, ByVal X_sede As Double, ByVal X_Coord As Double, ByVal X_Progetto As Double, ByVal X_Donor As String)
        Dim riga As Double
        Dim rs As ADODB.Recordset

        Dim NomeSheet As String
        NomeSheet = "Flows"
        FocusSheet(NomeSheet)
        ' Selecting every cell makes the font blocks below apply to the whole sheet; the second
        ' block also sets the size to 8.
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()


        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone


        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        sql = "select  F.finanziatore "
        sql += vbCrLf & " from " & NomeContabilità & " AS P"
        sql += vbCrLf & " inner join progetti PR on p.idprogettorendiconto = Pr.ID "
        sql += vbCrLf & " inner join finanziatore F on pr.idfinanziatore=F.idfinanziatore "
        ' AreeGeografiche is joined only when a coordination id is set, because the coordination
        ' filter reads AreeGeografiche.IdSedePrincipale.
        If Not IsNt(C_Coord) Then sql += vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql += vbCrLf & " WHERE     "
        sql += vbCrLf & " (P.DataTransazione BETWEEN "

        ' The bounds come from the form's text boxes through CDate and StringaData, and BETWEEN
        ' includes both dates.
        sql += vbCrLf & "  " & StringaData(CDate(DataInizio.Text))
        sql += vbCrLf & " AND "
        sql += vbCrLf & " " & StringaData(CDate(DataFine.Text))
        sql += vbCrLf & " )"
        'Sede
        If IsNt(C_Sede) = False Then

            ' With Escluso set, a row counts for the branch if the branch is its competence branch
            ' and branch 1 does not administer it, or if the branch administers it; otherwise
            ' either field matching is enough.
            If IsNt(C_Sede) = False And Escluso = True Then
                sql += vbCrLf & " and ("
                sql += vbCrLf & " (P.idsedecompetenza= " & CStr(C_Sede) & " and not p.idsedeamm = 1)"
                sql += vbCrLf & "  Or  ( P.idsedeamm= " & CStr(C_Sede) & ")"
                sql += vbCrLf & "   )"
            Else

                If IsNt(C_Sede) = False Then
                    sql += vbCrLf & " AND"
                    sql += vbCrLf & " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
            'Coordination
        Else
            ' The coordination filter applies only when no branch is set, and matches the
            ' competence branch, the administering branch, or an area whose main branch is the
            ' coordination.
            If IsNt(C_Coord) = False Then
                sql += vbCrLf & " and ("
                sql += vbCrLf & "P.idsedecompetenza= " & CStr(C_Coord)
                sql += vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql += vbCrLf & "  Or "
                sql += vbCrLf & "P.idsedeamm= " & CStr(C_Coord)
                sql += vbCrLf & "   )"
            End If
        End If


        ' Escluso also keeps only rows with Loco = 1, whichever branch filter was used.
        If Escluso = True Then
            sql += vbCrLf & " AND (P.Loco = 1)"
        End If
        'Progetto
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf & " and ("
            sql += vbCrLf & "P.idprogettorendiconto= " & CStr(C_Progetto)
            sql += vbCrLf & "   )"
        End If

        'Area
        If IsNt(Id_Area) = False Then
            ' Keeps only rows whose reporting project is linked to Id_Area in AreaBilProgetti.
            sql += vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql += vbCrLf & " where IdAreaBil =" & Id_Area
            sql += vbCrLf & " and  "
            sql += vbCrLf & "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql += vbCrLf & "  ) "
        End If
        'Donor



        If IsNt(C_Donor) = False Then
            sql += vbCrLf & "  and ("
            ' Single quotes are doubled so the name stays one literal; because the match uses
            ' LIKE, any % or _ in C_Donor still acts as a pattern.
            sql += vbCrLf & "        F.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql += vbCrLf & "   )  "
        End If
        ' Grouping gives one row per donor name, returned in alphabetical order.
        sql += vbCrLf & " GROUP BY  F.finanziatore"
        sql += vbCrLf & " ORDER BY  F.finanziatore "

        rs = New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False

            MyXl.Application.Sheets("Flows").Select()
            ' Each copy is inserted right after the first sheet, so index 2 is always the new
            ' copy; earlier donors are pushed right, which leaves the donor sheets in reverse
            ' alphabetical order.
            MyXl.Application.Sheets("Flows").Copy(After:=MyXl.Application.Sheets(1))
            MyXl.Application.Sheets(2).Select()

            Stringa = NomeFoglioValido("Flows " & rs.Fields("finanziatore").Value)
            ' Excel rejects sheet names longer than 31 characters or holding certain characters,
            ' so the name is cleaned and cut to 31 characters first.
            MyXl.Application.Sheets(2).Name = Stringa
            FocusSheet(Stringa)

            riga = 1
            ' C_Donor is overwritten with the current donor, so once the loop ends it holds the
            ' last donor's name.
            C_Donor = rs.Fields("Finanziatore").Value
            ' Builds the flows for this donor with the form's current settings; ExportaFlussi then
            ' writes them to the sheet just focused.
            CreaFlussiBilancio(CDate(DataInizio.Text), CDate(DataFine.Text), BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)

            ExportaFlussi()



            rs.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        Close_rrcd()
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Formats Foglio1 and writes the header lines and column titles of the cash report; the data
    ''' rows are written elsewhere.
    ''' </summary>
    Private Sub ExportCash()

        Dim riga As Double
        Dim Colonna As Double

        Dim NomeSheet As String
        NomeSheet = "Foglio1"
        FocusSheet(NomeSheet)
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()


        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone


        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        riga = 1

        riga = 1

        ' Only rows 1 to 5 are made bold here; with every optional line present the titles land on
        ' row 6 and rely on FormattaRiga.
        xlSheet.Range("A1:Z5").Select()
        xlSheet.Range("A1:Z5").Font.Bold = True

        If IsNt(C_Stato) = False Then
            ' Country goes on row 1 only when a state is set, and every later line first advances
            ' riga. With only a project set, row 1 stays empty, row 2 holds the project, row 3 the
            ' dates and row 4 the titles.
            MyXl.Application.Cells(riga, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If IsNt(C_Progetto) = False Then
            riga = riga + 1
            FormattaRiga(riga)
            MyXl.Application.Cells(riga, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If

        If IsNt(C_Sede) = False Then
            riga = riga + 1
            FormattaRiga(riga)
            MyXl.Application.Cells(riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        riga = riga + 1
        MyXl.Application.Cells(riga, 1).Value = "Between " & CStr(DataInizio.Text) & " al " & CStr(DataFine.Text)

        If IsNt(Id_Valuta) = False Then
            riga = riga + 1
            FormattaRiga(riga)
            MyXl.Application.Cells(riga, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If
        riga = riga + 1
        FormattaRiga(riga)
        ' The title row fills 19 columns, A through S, and Colonna is reset to 1 at the end.
        Colonna = 1
        MyXl.Application.Cells(riga, 1).Value = "Branch"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Project"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Date"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Doc. Date"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Rcd. Number"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Budget Line"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Budget Line"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Description"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Curr"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Debit in Curr"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Credit in Curr"

        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Debit"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Credit"

        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Debit Loc Curr"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Credit Loc Curr"


        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Account"
        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Account"

        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Branch"

        Colonna = Colonna + 1
        MyXl.Application.Cells(riga, Colonna).Value = "Field"

        Colonna = 1

    End Sub

End Class
