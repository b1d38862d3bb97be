' Builds and formats report data. CaricaFornitoriParzialeDonor drops and recreates the database
' view MastriFornitoriAcces over the ledger table named by NomeContabilità, and FormattaRigaMep
' colours and borders one row of an Excel sheet. Because the view is rebuilt on each call, its
' filters come from the arguments of the latest call, and anything that reads it must run
' afterwards. Both subs work through shared module-level state (sql, cn, xlSheet, MyXl, Stringa)
' rather than return values. FormattaRigaMep changes formatting through the Excel selection, so
' each step selects its range first.
Imports Microsoft.Office.Interop

Partial Module StampaRicevuta

    ''' <summary>
    ''' All arguments are ByRef, but only DataInizio is written back. The text of the view is built
    ''' in the shared sql variable and run on cn.
    ''' </summary>
    Public Sub CaricaFornitoriParzialeDonor(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer, ByRef C_Importo As Decimal)
        ' NomeContabilità is used as the table name throughout the SQL, so it is given a value
        ' before any text is built.
        If IsNt(NomeContabilità) Then
            'tu qui ci devi inserire il metodo singolo o partitadoppia che sarà il nome della tabella
            'vedi nella maschera LibroMastro
            NomeContabilità = "Partitadoppia"
        End If

        ' Errors are ignored from here, so a DROP VIEW on a view that does not exist does not stop
        ' the sub. The setting stays in force while the SQL text is being built.
        On Error Resume Next
        sql = "drop view MastriFornitoriAcces"
        cn.Execute(sql)

        sql = " CREATE VIEW [MastriFornitoriAcces] AS "

        ' The listing window is widened back to DataBilancio. Because DataInizio is ByRef, the
        ' caller's variable is moved as well.
        If DataBilancio < DataInizio Then
            DataInizio = DataBilancio
        End If

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgetto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDContatto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeamm,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
        sql = sql & vbCrLf & " DataReport as DataTransazione,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto as EuroDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto as EuroPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsede,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdTransazione"

        ' Totale is the net sum of AvereRendiconto minus DareRendiconto for the row's contact and
        ' project, taken from DataBilancio to DataFine. For example, rows with Avere 100, Dare 30
        ' and Avere 50 give a Totale of 120. Every row of the same contact and project carries the
        ' same Totale.
        sql = sql & vbCrLf & ", (select sum (C.AvereRendiconto-C.DareRendiconto)"
        sql = sql & vbCrLf & "   from " & NomeContabilità & " as C "
        sql = sql & vbCrLf & "   where c.idcontatto = " & NomeContabilità & ".idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto= " & NomeContabilità & ".idprogettorendiconto"
        sql = sql & vbCrLf & "   AND C.DataReport Between " & StringaData(DataBilancio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        ' Rows whose transaction has any line on the opening or closing accounts are left out of
        ' the sum. A transaction is matched by the pair numerotransazione and idsede.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & " AS Totale "

        sql = sql & vbCrLf & " From " & NomeContabilità & " inner join contatti on contatti.idcontatto = " & NomeContabilità & ".idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "

        ' Optional filters are added only when IsNt is false for the argument. When S_Unione is
        ' True, Stringa_Unione is appended inside the same parentheses, so it combines with the
        ' project condition.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
            If S_Unione = True Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & " )"
        End If


        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeAmm=" & C_SedeAmm

        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If

        ' The name range applies only when both bounds are given. Single quotes are doubled so
        ' that a name such as a'b becomes the SQL literal 'a''b'.
        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        ' Only contacts with IdTipoAnagrafica 2, 3 or 8 are kept.
        sql = sql & vbCrLf & " and (contatti.IdTipoAnagrafica=2 or contatti.IdTipoAnagrafica=3 or contatti.IdTipoAnagrafica=8)"

        ' This applies the same opening and closing exclusion to the listed row itself, as well as
        ' to the sums.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = " & NomeContabilità & ".numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        ' The threshold tests only the sum of AvereRendiconto, not the net Totale. In the example
        ' above, the contact passes with C_Importo at 120, because 150 > 120, even though Totale
        ' is exactly 120.
        sql = sql & vbCrLf & " and   (select sum (C.AvereRendiconto)"
        sql = sql & vbCrLf & "   from " & NomeContabilità & " as C "
        sql = sql & vbCrLf & "   where c.idcontatto = " & NomeContabilità & ".idcontatto"
        sql = sql & vbCrLf & "   AND C.idprogettorendiconto= " & NomeContabilità & ".idprogettorendiconto"
        sql = sql & vbCrLf & "   AND C.DataReport Between " & StringaData(DataBilancio)
        sql = sql & vbCrLf & "   And " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = C.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = C.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        ' InvariantCulture keeps a dot as the decimal separator, so 1234.5 is written as 1234.5
        ' and not 1234,5 under a comma locale.
        sql = sql & vbCrLf & "   )>" & C_Importo.ToString(System.Globalization.CultureInfo.InvariantCulture)

        ' From here any error jumps to lbErr, which raises it again to the caller. A failing
        ' CREATE VIEW leaves no view and the error is passed on.
        On Error GoTo lbErr

        cn.Execute(sql)
        Exit Sub
lbErr:
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

    ''' <summary>
    ''' Shades row r of xlSheet and draws thin borders on it from column A up to column Colonne,
    ''' with Lettera turning column numbers into letters. Range.Select only works on the active
    ''' sheet, so xlSheet must be active when this is called.
    ''' </summary>
    Public Sub FormattaRigaMep(ByRef r As Double, ByRef Colonne As Integer)
        'Per cambiare il colore d'interno della cella


        'se è variazione di membro di progetto allora sfuma la riga

        If F_Pari(r) = True Then
            ' When F_Pari(r) is true, the whole row gets ColorIndex 15. Otherwise, only the chosen
            ' columns in the loop below are coloured.
            xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select()

            With MyXl.Application.Selection.Interior '.Select

                .ColorIndex = 15

                .Pattern = Excel.Constants.xlBoth

            End With


        Else

            ' Columns are numbered from 7 up to Colonne, and each column where F_Pari(c) is false
            ' gets ColorIndex 24. If Colonne is below 7, no cell is coloured.
            For c As Double = 7 To Colonne
                If F_Pari(c) = True Then
                Else
                    Stringa = Lettera(c) & r & ":" & Lettera(c) & r
                    MyXl.Application.Range(Stringa).Select()
                    With MyXl.Application.Selection.Interior

                        .ColorIndex = 24

                        .Pattern = Excel.Constants.xlBoth


                    End With
                End If

            Next
        End If


        ' Row 2 gets the m/d/yyyy format on every call, whatever r is.
        xlSheet.Range("A2:" & Lettera(Colonne) & "2").Select()
        MyXl.Application.Selection.NumberFormat = "m/d/yyyy"


        ' Row r is selected again because the steps above left a different range selected, and the
        ' border settings below act on the selection.
        xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select

        ' Diagonal lines are cleared first. Then the outer edges and the lines between the cells
        ' of row r are set to thin continuous lines.
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown)
            .LineStyle = Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp)
            .LineStyle = Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With


    End Sub

End Module
