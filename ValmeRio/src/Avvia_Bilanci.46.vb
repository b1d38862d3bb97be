' Turns the bilancio form's filters into an Excel detail sheet and into a SQL string of balances.
' ExportDetOneriEuro writes filter description lines at the top of the "List" sheet and a fixed
' header row at row 5. It then fills rows from A6 with the recordset of a detail query and adds
' Excel subtotals. StringaQueryC_PartiteEuro builds a grouped query, adding WHERE clauses from
' checkboxes and class fields such as C_Sede, C_Coord, C_Stato, C_Progetto, Id_Area and C_Donor.
' Both methods read the DataInizio and DataFine text boxes as dates and assign the class-level sql
' field.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Metadata lines fill rows 1 to 4 and the header is pinned to row 5, so the data always starts
    ''' at A6 whatever filters are set. Each set filter moves the next line down one row.
    ''' </summary>
    Private Sub ExportDetOneriEuro()
        Dim Riga As Double
        Dim Colonna As Double
        Dim DataI As Date
        Dim DataF As Date

        'carica campi foglio di lavoro
        GestisciExcel.FocusSheet("List")
        ' Selecting every cell makes both font blocks below apply to the whole sheet; the second
        ' one also sets size 8 on that same selection.
        GestisciExcel.MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        'carica comando Stile standard
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        'carica Stile Riga 1
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        Riga = 1

        ' Any error from here on is shown, then resumes at the next statement. A failed lookup or
        ' Excel call leaves its cell empty and the export carries on.
        On Error GoTo ErrAutoFit
        ' Bold covers rows 1 to 5, which are the metadata lines and the header row; data rows from
        ' 6 keep normal weight.
        xlSheet.Range("A1:Z5").Select()
        xlSheet.Range("A1:Z5").Font.Bold = True

        ' Each filter line is written only when IsNt returns False for its value. With no country
        ' set, row 1 stays empty.
        If IsNt(C_Stato) = False Then
            GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If IsNt(C_Progetto) = False Then
            Riga = Riga + 1
            FormattaRiga(Riga)

            GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        If IsNt(C_Sede) = False Then
            Riga = Riga + 1
            FormattaRiga(Riga)

            GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        ' The date line is always written on the next row. With country, project and branch all
        ' set, it lands in row 4, the last free metadata row.
        Riga = Riga + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = "Between " & Me.DataInizio.Text & " al " & Me.DataFine.Text
        If IsNt(Id_Valuta) = False Then
            ' The currency gets its own row only while rows remain before the header. Example:
            ' with country, project and branch set, Riga is 4 here, so the currency text is
            ' appended to the date line in row 4 instead.
            If Riga < 4 Then
            Riga = Riga + 1
            FormattaRiga(Riga)


            GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
            Else
                GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value = GestisciExcel.MyXl.Application.Cells.Item(Riga, 1).Value & " - Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
            End If
        End If
        Riga = 5
        FormattaRiga(Riga)

        ' Columns 11 to 14 (Debit/Credit in Curr, Debit, Credit) are the ones the subtotal sums
        ' later, and column 17 (Q) is the last. Adding or moving a heading means changing
        ' TotalList and the Q in the range string to match.
        Colonna = 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Field"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Project"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Date"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Doc. Date"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Rcd. Number"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Branch"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Budget Line"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Budget Line"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Description"

        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Curr"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Debit in Curr"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Credit in Curr"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Debit"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Credit"

        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Account"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Account"
        Colonna = Colonna + 1
        GestisciExcel.MyXl.Application.Cells.Item(Riga, Colonna).Value = "Branch"
        Colonna = 1
        On Error GoTo ErrAutoFit


        DataI = Me.DataInizio.Text
        DataF = Me.DataFine.Text

        ' The detail query gets the dates parsed from the text boxes plus the flags and filter
        ' fields, and its rows are written starting at A6, right under the header.
        sql = StringaQueryDettaglioOneriEuro(DataI, DataF, BCurr, ConField, DetField, DetProj, C_Sede, C_Coord, C_Progetto, C_Donor)
        ExportRsetInXls("A6", sql)

        ' The range runs from the header row to row N_RigheRset + 6. Example: with 10 records it
        ' is "A5 :Q16", header plus data plus one extra row.
        Stringa = "A5 :Q" & N_RigheRset + 6

        GestisciExcel.MyXl.Application.Visible = True

        GestisciExcel.MyXl.Application.Cells.Item(2, 1).select
        If IsNt(N_RigheRset) = False Then
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            Dim TotalList() As Integer = {11, 12, 13, 14} ' Array specifying which columns to subtotal.
            ' Subtotals are grouped on column 1 (Field) and sum columns 11 to 14. Replace drops
            ' any earlier subtotals, and each total row goes under its group without page breaks.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)


        End If
        ' Leaves before the handler so a normal run does not show an empty message box.
        Exit Sub



' Shows the error and resumes at the statement after the one that failed, so one failing lookup or
' Excel call does not stop the export.
ErrAutoFit:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        Resume Next

    End Sub
    ''' <summary>
    ''' Returns one row per account group and currency. SaldoValuta is the currency deposits minus
    ''' withdrawals, and SaldoEuro is the same in euro. Example: deposits 100 and withdrawals 30
    ''' give 70.
    ''' </summary>
    Private Function StringaQueryC_PartiteEuro() As String

        sql = " SELECT     "
        sql = sql & vbCrLf & " G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        sql = sql & vbCrLf & ", V.Descrizione "
        sql = sql & vbCrLf & ", SUM(P.Importodepositi-P.Importoprelievi) AS SaldoValuta "
        sql = sql & vbCrLf & ", SUM(P.Eurodepositi-P.Europrelievi) AS SaldoEuro "
        sql = sql & vbCrLf & ", P.idvaluta "
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " gruppicoge AS G "
        ' The ledger table name comes from NomeContabilità and is placed into the text as is, so
        ' the same query works on whichever ledger table is selected.
        sql = sql & vbCrLf & " INNER JOIN  " & NomeContabilità & "  P ON G.IDGruppo = P.idgruppo"

        sql = sql & vbCrLf & " INNER JOIN  valute V  ON V.ID = P.idvaluta"
        ' The area join is needed by the coordination filter below. It is added whenever C_Coord
        ' is set, even when C_Sede takes precedence, and then it still drops ledger rows that have
        ' no matching area.
        If IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        sql = sql & vbCrLf & "  " & StringaData(CDate(Me.DataInizio.Text))
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " " & StringaData(CDate(Me.DataFine.Text))
        sql = sql & vbCrLf & " )"
        ' Whole transactions are kept or dropped, matched by transaction number and branch. When
        ' checked, only transactions with a line on the opening account are kept. Otherwise,
        ' transactions with a line on either closing account are excluded.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' Only one place filter applies, in the order branch, then coordination, then country.
        ' ConField widens a branch filter to rows where the branch is also the administrative one.
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
            If ConField Then
                sql = sql & vbCrLf & " OR P.idsedeamm= " & C_Sede
            End If
            sql = sql & vbCrLf & "   )"
        ElseIf IsNt(C_Coord) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sql = sql & vbCrLf & "  Or "
            sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
            sql = sql & vbCrLf & "   )"
        ElseIf IsNt(C_Stato) = False Then

            ' When Check7 is unchecked and Escluso is False, SediBilAmm builds the country clause;
            ' in every other case SediBilSoloAmm does.
            If Check7.CheckState = CheckState.Unchecked And Escluso = False Then
                If IsNt(C_Stato) = False Then
                    StringaUtile = SediBilAmm("P", C_Stato)

                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile

                End If

            Else
                StringaUtile = SediBilSoloAmm("P", C_Stato)

                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & StringaUtile
            End If

        End If
        ' The Escluso clause is appended after whichever place filter was chosen, using C_Sede
        ' even when only a country or coordination filter is set.
        If Escluso Then sql = sql & StampaRicevuta.ESoloLocoRifatta(C_Sede)
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto

            sql = sql & vbCrLf & "   )"
        End If
        ' Keeps only rows whose reporting project is linked to the chosen budget area in
        ' AreaBilProgetti.
        If IsNt(Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "

        End If

        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            ' Single quotes are doubled so a donor name with an apostrophe keeps the string
            ' literal intact. Because LIKE is used, any wildcard characters in C_Donor still match
            ' patterns.
            sql = sql & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql & vbCrLf & "   )))  "
        End If


        ' Grouping on idvaluta and its description gives each currency a separate balance row
        ' inside a group. Rows are ordered by budget item, then currency name.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " G.IDGruppo "
        sql = sql & vbCrLf & ", G.BudgetItem "
        sql = sql & vbCrLf & ", G.Dettagli "
        sql = sql & vbCrLf & ", V.Descrizione "
        sql = sql & vbCrLf & ", P.idvaluta "
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " G.BudgetItem "
        sql = sql & vbCrLf & ", V.Descrizione "
        Return sql

    End Function

#Enable Warning BC42105 ' Funzione senza valore per tutti i percorsi del codice.
#Enable Warning BC42105 ' Funzione senza valore per tutti i percorsi del codice.
#Enable Warning BC42105 ' Funzione senza valore per tutti i percorsi del codice.
End Class
