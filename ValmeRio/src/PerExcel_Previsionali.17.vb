' Builds a cash forecast worksheet for one office, "AttivitàRiepForfait", from the activity detail
' rows whose resource id is 7 and that belong to the office in F_sede. It uses module-level state:
' F_sede, AnnoPrev, Id_Progetto, the recordset dAtt, the connection cn, the scratch string Stringa
' and the Excel objects MyXl and xlSheet. These must be set before the call. The query is
' assembled in ssq and opened on dAtt. The target sheet is then formatted, and each record becomes
' one row. Literal values are written alongside formulas, so amounts recompute in Excel when the
' quantity, price, rate or month count is edited.
Partial Module PerExcel_Previsionali
    'Riempo dAtt con  i progetti

#Region "Forfait_sede"
    Public Sub EsportaInExcelForfaitSede()
        ' With no office selected there is nothing to filter on, so the export stops before any
        ' query or sheet work.
        If IsNt(F_sede) Then
            Exit Sub
        End If

        ' When IsNt flags AnnoPrev, it defaults to the year after the current one; it is only used
        ' by the year filter below.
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
        ssq = ssq & " ( "
        ssq = ssq & " (A.QuantitaBudget+A.QuantitaAlavoro)* "
        ssq = ssq & " (A.PrezzoBudget+A.PrezzoAlavoro)* "
        ssq = ssq & " A.durata) as Totale, "
        ssq = ssq & " C.nomeconto, "
        ssq = ssq & " C.contoreport, "
        ssq = ssq & " D.tipoanagrafe, "
        ssq = ssq & " A.idrisorsa,"
        ssq = ssq & " a.idsedecompetenza,"
        ssq = ssq & " A.IdContatto,        "
        ssq = ssq & " A.IdDonor        "
        ssq = ssq & " FROM  "
        ssq = ssq & " progettidettaglioAttività as A "
        ssq = ssq & " left JOIN CondizioniPagamento "
        ssq = ssq & " ON A.IdPagamento = CondizioniPagamento.IDPagamento "
        ssq = ssq & " left JOIN valute ON A.IdValuta = valute.Id  "
        ssq = ssq & " left JOIN conti C ON A.Idconto = C.Idconto  "
        ssq = ssq & " left JOIN tipocontributo ON A.Idrisorsa = tipocontributo.IdTipoContributo  "
        ssq = ssq & " left JOIN tipoanagrafica D ON A.Idcontatto = d.Idtipoanagrafica  "
        ' The office id and year are concatenated straight into the SQL text, so they must be
        ' numeric values.
        ssq = ssq & " where A.Idsedecompetenza = " & F_sede
        ssq = ssq & " and (Idrisorsa = 7 )"
        ' The start-year restriction applies only when Id_Progetto is "10000001"; otherwise
        ' records from every year are exported.
        If Id_Progetto = "10000001" Then
            ssq = ssq & " and year(StartDate) = " & AnnoPrev
        End If

        ssq = ssq & " Order by "
        ssq = ssq & " a.idproposta,"
        ssq = ssq & " C.contoreport,"
        ssq = ssq & " A.StartDate, "
        ssq = ssq & " A.EndDate "

        ' dAtt and cn are shared module objects, so dAtt must be closed when this routine starts
        ' and is closed again on both exit paths.
        dAtt.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim x As Integer
        Dim y As Integer
        Dim W As Integer
        'formatto la pagina
        FocusSheet("AttivitàRiepForfait")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ' Both blocks act on the whole-sheet selection made just above; only the second one sets
        ' the 8-point size.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        Dim Xconto As Double
        ' An empty result closes the recordset and skips all row output, leaving the sheet
        ' formatted but otherwise unchanged.
        If dAtt.EOF Then
            dAtt.Close()
            GoTo ChiudiDb
        End If
        dAtt.MoveFirst()
        y = 1
        x = 1

        ' Row 1 holds the short title of the current project in column A and the "Previsionale
        ' cash" label in column H. Data rows start at row 7, because x is raised before each
        ' write.
        MyXl.Application.Cells(x, y).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)
        MyXl.Application.Cells(x, 8).Value = "Previsionale  cash"
        x = 6
        Do While Not dAtt.EOF
            'lo faccio solo una volta
            If IsNt(Xconto) Then
                Xconto = dAtt.Fields("idconto").Value
            End If
            ' Xconto è il conto precedente

            If Not Xconto = dAtt.Fields("idconto").Value Then
                If Id_Progetto = 10000001 Then
                    Xconto = dAtt.Fields("idconto").Value
                End If
            End If
            'inzio tutti i valori a zero
            W = 0
            y = 0
            ' Each record takes one row, and y and W are reset but not read afterwards.
            x = x + 1

            MyXl.Application.Cells(x, 1).Select()
            MyXl.Application.Cells(x, 1).Value = dAtt.Fields("ContoReport").Value
            MyXl.Application.Cells(x, 2).Value = dAtt.Fields("nomeconto").Value
            MyXl.Application.Cells(x, 3).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idproposta").Value)

            MyXl.Application.Cells(x, 4).Value = dAtt.Fields("DescrizioneAttività").Value
            MyXl.Application.Cells(x, 5).Value = CaricaValore("elencosedi", "Città", "idsede", dAtt.Fields("IdSedeCompetenza").Value)

            MyXl.Application.Cells(x, 6).Value = dAtt.Fields("StartDate").Value
            MyXl.Application.Cells(x, 7).Value = dAtt.Fields("EndDate").Value
            ' Counts calendar months inclusively: a start in January and an end in March give a
            ' DateDiff of 2, plus 1, so 3. Column H feeds the euro total formula.
            Stringa = DateDiff(DateInterval.Month, CDate(dAtt.Fields("StartDate").Value), CDate(dAtt.Fields("EndDate").Value)) + 1
            MyXl.Application.Cells(x, 8).Value = Stringa
            MyXl.Application.Cells(x, 8).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 34
            'descrizione
            MyXl.Application.Cells(x, 9).Value = dAtt.Fields("descrizione").Value

            'unita di misura
            MyXl.Application.Cells(x, 10).Value = dAtt.Fields("UMisura").Value

            ' Budget figures win whenever QuantitaBudget is present; otherwise the
            ' work-in-progress figures are used. Column M records which set was used, "M" or "W".
            If Not IsNt(dAtt.Fields("QuantitaBudget").Value) Then
                MyXl.Application.Cells(x, 11).Value = dAtt.Fields("QuantitaBudget").Value
                MyXl.Application.Cells(x, 12).Value = dAtt.Fields("PrezzoBudget").Value
                MyXl.Application.Cells(x, 13).Value = "M"
            Else
                MyXl.Application.Cells(x, 11).Value = dAtt.Fields("QuantitaALavoro").Value
                MyXl.Application.Cells(x, 12).Value = dAtt.Fields("PrezzoALavoro").Value
                MyXl.Application.Cells(x, 13).Value = "W"
            End If
            'tasso

            If Not IsNt(dAtt.Fields("Tasso").Value) AndAlso dAtt.Fields("Tasso").Value > 1 Then
                MyXl.Application.Cells(x, 14).Value = dAtt.Fields("Tasso").Value
            Else

                If Not F_CambioMaxDataInforEuro(0, Year(dAtt.Fields("StartDate").Value), dAtt.Fields("IdValuta").Value) = 1 Then

                    MyXl.Application.Cells(x, 14).Value = F_CambioMaxDataInforEuro(0, Year(dAtt.Fields("StartDate").Value), dAtt.Fields("IdValuta").Value)
                Else
                    MyXl.Application.Cells(x, 14).Value = TassoInforEuro(dAtt.Fields("IdValuta").Value, dAtt.Fields("StartDate").Value)
                End If


            End If
            'quantita
            Stringa = "=" & "K" & x & "*" & "L" & x & "/" & "N" & x
            MyXl.Application.Cells(x, 15).Value = Stringa
            'totale in euro
            Stringa = "=" & "K" & x & "*" & "L" & x & "*" & "H" & x & "/" & "N" & x
            MyXl.Application.Cells(x, 16).Value = Stringa

            MyXl.Application.Cells(x, 15).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 34

            MyXl.Application.Cells(x, 16).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 34


            MyXl.Application.Cells(x, 17).Value = dAtt.Fields("tipocontributo").Value

            MyXl.Application.Cells(x, 18).Value = dAtt.Fields("Inizio").Value
            MyXl.Application.Cells(x, 19).Value = dAtt.Fields("Durata").Value
            ' Columns T to AA repeat the raw record ids, so an edited row can be traced back to
            ' its source record.
            MyXl.Application.Cells(x, 20).Value = dAtt.Fields("IdAutonumber").Value

            MyXl.Application.Cells(x, 21).Value = dAtt.Fields("idproposta").Value
            MyXl.Application.Cells(x, 22).Value = dAtt.Fields("idconto").Value

            MyXl.Application.Cells(x, 23).Value = dAtt.Fields("IDPagamento").Value
            MyXl.Application.Cells(x, 24).Value = dAtt.Fields("IdValuta").Value

            MyXl.Application.Cells(x, 25).Value = dAtt.Fields("idRisorsa").Value
            MyXl.Application.Cells(x, 26).Value = dAtt.Fields("idContatto").Value
            MyXl.Application.Cells(x, 27).Value = dAtt.Fields("IdDonor").Value

            ' Moving on is the only way the loop advances, so every path through the body must
            ' reach this line.
            dAtt.MoveNext()
        Loop
        dAtt.Close()
ChiudiDb:
    End Sub

#End Region

End Module
