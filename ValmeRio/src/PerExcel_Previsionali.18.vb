' Exports one year's forecast activity records whose resource id is 7 into the
' "AttivitàRiepForfait" worksheet, writing one row per record from row 7 down. The query joins
' accounts, currencies, contribution types and registry types, and orders rows by site, proposal,
' report account and dates. Each row holds raw fields, a project title and site city looked up by
' id, an inclusive month count, an exchange rate taken from the record or from rate functions, and
' Excel formulas that convert quantity times price by that rate. The routine works through shared
' state: the recordset dAtt, the connection cn, the Excel objects MyXl and xlSheet, and AnnoPrev.
Imports Microsoft.Office.Interop

Partial Module PerExcel_Previsionali

    Public Sub EsportaInExcelForfaitOng()
        ' When AnnoPrev is unset per IsNt, it defaults to next year, so a run during year Y
        ' exports Y+1.
        If IsNt(AnnoPrev) Then
            AnnoPrev = Year(Today) + 1
        End If
        ssq = "SELECT "
        ssq = ssq & " A.IdAutonumber, "
        ssq = ssq & " A.IdProposta, "
        ssq = ssq & " A.DescrizioneAttività, "
        ssq = ssq & " A.StartDate, "
        ssq = ssq & " A.EndDate, "
        ssq = ssq & " A.IdConto, "
        ssq = ssq & " A.IdPagamento, "
        ssq = ssq & " tipocontributo.tipocontributo  ,"

        ssq = ssq & " A.IdValuta, "
        ssq = ssq & " valute.Descrizione, "
        ssq = ssq & " A.Tasso, "
        ssq = ssq & " A.inizio, "
        ssq = ssq & " A.durata, "
        ssq = ssq & " A.UMisura, "
        ssq = ssq & " A.QuantitaBudget, "
        ssq = ssq & " A.PrezzoBudget, "
        ssq = ssq & " A.QuantitaAlavoro,"
        ssq = ssq & " A.PrezzoAlavoro, "
        ' Totale is (sum of quantities) × (sum of prices) × durata; budget quantity 2, work
        ' quantity 0, budget price 100, work price 0 and durata 12 give 2400.
        ssq = ssq & " ( "
        ssq = ssq & " (A.QuantitaBudget+A.QuantitaAlavoro)* "
        ssq = ssq & " (A.PrezzoBudget+A.PrezzoAlavoro)* "
        ssq = ssq & " A.durata) as Totale, "

        ssq = ssq & " C.contoreport, "
        ssq = ssq & " C.nomeconto, "

        ssq = ssq & " D.tipoanagrafe, "
        ssq = ssq & " A.idrisorsa,"
        ssq = ssq & " a.idsedecompetenza,"
        ssq = ssq & " A.IdContatto,        "
        ssq = ssq & " A.IdDonor        "
        ssq = ssq & " FROM  "
        ssq = ssq & " progettidettaglioAttività as A "
        ssq = ssq & " left JOIN CondizioniPagamento "
        ssq = ssq & " ON A.IdPagamento = CondizioniPagamento.IDPagamento "
        ssq = ssq & " left join conti as C "
        ssq = ssq & " on a.idconto = C.idconto "
        ssq = ssq & " left JOIN valute ON A.IdValuta = valute.Id  "
        ssq = ssq & " left JOIN tipocontributo ON A.Idrisorsa = tipocontributo.IdTipoContributo  "
        ssq = ssq & " left JOIN tipoanagrafica D ON A.Idcontatto = d.Idtipoanagrafica  "
        ssq = ssq & " where "
        ' AnnoPrev is concatenated straight into the SQL text, so it must be a plain numeric year.
        ssq = ssq & " (Idrisorsa = 7 )"
        ssq = ssq & " and year(StartDate) = " & AnnoPrev
        ssq = ssq & " Order by "
        ssq = ssq & " a.idsedecompetenza,"
        ssq = ssq & " a.idproposta,"
        ssq = ssq & " C.contoreport,"

        ssq = ssq & " A.StartDate, "
        ssq = ssq & " A.EndDate "
        ' ADO cursor type 1 and lock type 2 are keyset and pessimistic locking.
        dAtt.Open(ssq, cn, 1, 2)
        Dim Riga As Integer
        Dim Colonna As Integer
        Dim k As Integer
        Dim Inizio As Date
        Dim Fine As Date
        Dim contotsede As Double
        FocusSheet("AttivitàRiepForfait")
        ' Selecting every cell makes the two font blocks below apply to the whole sheet; the
        ' second block also sets size 8.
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

        ' On an empty result the sheet is already formatted but gets no title or rows.
        If dAtt.EOF Then
            dAtt.Close()
            Exit Sub
        End If
        dAtt.MoveFirst()

        Colonna = 1
        Riga = 1
        MyXl.Application.Cells(Riga, 8).Value = "Previsionale  Forfait " & AnnoPrev
        ' Riga is incremented before each write, so the first data row is 7.
        Riga = 6
        Do While dAtt.EOF = False
            Inizio = dAtt!StartDate
            Fine = dAtt!EndDate
            ' contotsede takes the first idconto and is replaced only when the account changes
            ' while Id_Progetto is 10000001.
            If IsNt(contotsede) Then contotsede = dAtt!idconto
            If Not contotsede = dAtt!idconto And Id_Progetto = 10000001 Then
                contotsede = dAtt!idconto
            End If

            k = 0
            Colonna = 0


            Riga = Riga + 1


            With MyXl.Application
                .Cells(Riga, 1).Select()
                .Cells(Riga, 1).Value = dAtt!ContoReport
                .Cells(Riga, 2).Value = dAtt!nomeconto
                .Cells(Riga, 3).Value = CaricaValore("progetti", "titolobreve", "id", dAtt!idproposta)
                .Cells(Riga, 4).Value = dAtt!DescrizioneAttività
                .Cells(Riga, 5).Value = CaricaValore("elencosedi", "Città", "idsede", dAtt!IdSedeCompetenza)
                .Cells(Riga, 6).Value = dAtt!StartDate
                .Cells(Riga, 7).Value = Fine
                ' Months are counted inclusively: from January to December DateDiff gives 11, plus
                ' 1 is 12.
                Stringa = DateDiff(DateInterval.Month, Inizio, Fine) + 1
                .Cells(Riga, 8).Value = Stringa
                .Cells(Riga, 8).Select()

                .Selection.Interior.ColorIndex = 34
                .Cells(Riga, 9).Value = dAtt!descrizione
                .Cells(Riga, 10).Value = dAtt!UMisura
                ' A non-null budget quantity selects the budget quantity and price, flagged "M";
                ' otherwise the work values are written, flagged "W".
                If Not IsNt(dAtt!QuantitaBudget) Then
                    .Cells(Riga, 11).Value = dAtt!QuantitaBudget
                    .Cells(Riga, 12).Value = dAtt!PrezzoBudget


                    .Cells(Riga, 13).Value = "M"

                Else
                    .Cells(Riga, 11).Value = dAtt!QuantitaALavoro
                    .Cells(Riga, 12).Value = dAtt!PrezzoALavoro
                    .Cells(Riga, 13).Value = "W"
                End If

                ' A stored rate above 1 wins; otherwise the start year's rate from
                ' F_CambioMaxDataInforEuro is used unless it returns 1, in which case
                ' TassoInforEuro looks up the rate by currency and start date.
                If Not IsNt(dAtt!Tasso) AndAlso dAtt!Tasso > 1 Then
                    .Cells(Riga, 14).Value = dAtt!Tasso
                Else

                    If Not F_CambioMaxDataInforEuro(0, Year(Inizio), dAtt!idvaluta) = 1 Then
                        .Cells(Riga, 14).Value = F_CambioMaxDataInforEuro(0, Year(Inizio), dAtt!idvaluta)
                    Else
                        .Cells(Riga, 14).Value = TassoInforEuro(dAtt!IdValuta, Inizio)

                    End If
                End If

                ' Column O is K*L/N, the converted amount; column P also multiplies by H, the
                ' months. With quantity 2, price 500, rate 2 and 12 months, O is 500 and P is
                ' 6000.
                Stringa = "=K" & Riga & "*L" & Riga & "/N" & Riga
                .Cells(Riga, 15).Value = Stringa
                Stringa = "=K" & Riga & "*L" & Riga & "*H" & Riga & "/N" & Riga

                .Cells(Riga, 16).Value = Stringa

                .Cells(Riga, 15).Select()
                .Selection.Interior.ColorIndex = 34
                .Cells(Riga, 16).Select()
                .Selection.Interior.ColorIndex = 34

                ' Columns Q onward copy the contribution type, timing fields and ids, so each
                ' sheet row can be traced back to its record.
                .Cells(Riga, 17).Value = dAtt!tipocontributo
                .Cells(Riga, 18).Value = dAtt!Inizio
                .Cells(Riga, 19).Value = dAtt!Durata
                .Cells(Riga, 20).Value = dAtt!IdAutonumber
                .Cells(Riga, 21).Value = dAtt!idproposta
                .Cells(Riga, 22).Value = dAtt!idconto
                .Cells(Riga, 23).Value = dAtt!IDPagamento
                .Cells(Riga, 24).Value = dAtt!IdValuta
                .Cells(Riga, 25).Value = dAtt!idRisorsa
                .Cells(Riga, 26).Value = dAtt!idContatto
                .Cells(Riga, 27).Value = dAtt!IdDonor
            End With
            dAtt.MoveNext()
        Loop
        dAtt.Close()
        Exit Sub

    End Sub


End Module
