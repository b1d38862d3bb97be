' Fills an Excel sheet with monthly forecast and actual spending figures for one project and site,
' and builds the SQL text for yearly forecast reports. ExpSpesePrev and ExpSpesePrevE walk the
' twelve months of a year. For each month they sum a PrevisionaleAnno column into row Rig, write
' F_SpesoMensileProgettoField's figure into row Rig + 1, and place a running-balance R1C1 formula
' in the next column. Both rely on variables declared outside these methods (Rig, Col, Mese,
' DataI, sql, rrcd2, cn, MyXl), so Rig and the workbook must be set up before a call. The two
' Stringa functions return query text only, filtered by AnnoPrev and Id_Progetto plus a site
' value. Running that text is left to the caller.
Imports ADODB

Partial Module PerExcel_Previsionali

#Region "Previsioni"

    ''' <summary>
    ''' Writes one block per month: column Mese*5+5 holds the summed forecast for resource 1, and
    ''' the column after it holds the formula. Row Rig carries the forecast and row Rig + 1 carries
    ''' the spent amount.
    ''' </summary>
    Public Sub ExpSpesePrev(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        Dim mese1 As Double

        On Error GoTo Err_gg
        ' Mese is a shared variable, so this loop resets and advances it. Anything else reading
        ' Mese during the call sees the current month.
        Mese = 1
        Do Until Mese > 12

            ' First day of the month being filled. It is only used as the period passed to
            ' F_SpesoMensileProgettoField.
            DataI = DateSerial(AnnoPrev, Mese, 1)

            sql = "SELECT     "
            ' The summed column name is built from the month number: Mese = 3 selects mese3. A SUM
            ' over no matching rows returns a single NULL row, which is why both EOF and IsNt are
            ' checked below.
            sql = sql & vbCrLf & " Sum(mese" & Mese & ") as Importo "
            sql = sql & vbCrLf & "From"
            sql = sql & vbCrLf & "PrevisionaleAnno"
            sql = sql & vbCrLf & "WHERE     "
            sql = sql & vbCrLf & "(IDproposta = " & C_Progetto & ")"
            sql = sql & vbCrLf & "AND (IdRisorsa=1)"
            sql = sql & vbCrLf & "and ( Anno = " & AnnoPrev & ")"
            sql = sql & vbCrLf & "and  (idsedecompetenza = " & C_Sede & ")"
            ' The last argument 1 is ADO's adCmdText, telling the provider that sql is literal
            ' query text.
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, 1)

            ' Month 1 lands in column 10, month 2 in column 15, and month 12 in column 65, so
            ' months sit five columns apart.
            Col = (Mese * 5) - 3 + 8
            MyXl.Application.Cells(Rig, Col).Select()
            ' Both cells are zeroed before the query result is read. A month with no rows or a
            ' NULL sum therefore shows 0 rather than whatever the sheet held before.
            MyXl.Application.Cells(Rig, Col).Value = 0
            MyXl.Application.Cells(Rig + 1, Col).Value = 0

            If rrcd2.EOF = False Then
                If IsNt(rrcd2.Fields("importo").Value) = False Then
                    MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("importo").Value
                End If
            End If
            ' The recordset is reused on the next pass, so it has to be closed here before the
            ' next Open.
            rrcd2.Close()


            ' The spent figure for the same project, month and site goes directly under the
            ' forecast, in the same column.
            mese1 = F_SpesoMensileProgettoField(C_Progetto, DataI, False, False, True, C_Sede)
            MyXl.Application.Cells(Rig + 1, Col).Value = mese1

            Col = Col + 1
            ' The formula's relative references make each month chain from the one before. For
            ' month 2 it sits in column 16 and reads columns 11 to 15. Column 11 is month 1's
            ' formula cell and column 15 is this month's value, so the result is the previous
            ' balance plus columns 12 and 13, minus columns 14 and 15.
            Stringa = "=RC[-5]+RC[-4]+RC[-3]-RC[-2]-RC[-1]"
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            ' The same relative formula goes into row Rig + 1, so the spent row keeps its own
            ' running balance next to the forecast row.
            MyXl.Application.Cells(Rig + 1, Col).Value = Stringa
            Mese = Mese + 1

        Loop
        Exit Sub
' Any error shows its message and then resumes at the statement after the one that failed. The
' loop keeps going through the remaining months instead of stopping.
Err_gg:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Identical to ExpSpesePrev in layout and formulas, except that the forecast is converted by
    ''' each row's Tasso before summing. The spent figure in row Rig + 1 comes from the same
    ''' unconverted call.
    ''' </summary>
    Public Sub ExpSpesePrevE(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer)
        Dim mese1 As Double

        On Error GoTo Err_gg
        Mese = 1
        Do Until Mese > 12

            DataI = DateSerial(AnnoPrev, Mese, 1)

            sql = "SELECT     "
            ' The division is per row, before the sum: a row with mese3 = 1000 and Tasso = 2 adds
            ' 500 to month 3.
            sql = sql & vbCrLf & " Sum(mese" & Mese & "/Tasso) as Importo "
            sql = sql & vbCrLf & "From"
            sql = sql & vbCrLf & "PrevisionaleAnno"
            sql = sql & vbCrLf & "WHERE     "
            sql = sql & vbCrLf & "(IDproposta = " & C_Progetto & ")"
            sql = sql & vbCrLf & "AND (IdRisorsa=1)"
            sql = sql & vbCrLf & "and ( Anno = " & AnnoPrev & ")"
            sql = sql & vbCrLf & "and  (idsedecompetenza = " & C_Sede & ")"
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, 1)

            Col = (Mese * 5) - 3 + 8
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = 0
            MyXl.Application.Cells(Rig + 1, Col).Value = 0

            If rrcd2.EOF = False Then
                If IsNt(rrcd2.Fields("importo").Value) = False Then
                    MyXl.Application.Cells(Rig, Col).Value = rrcd2.Fields("importo").Value
                End If
            End If
            rrcd2.Close()


            mese1 = F_SpesoMensileProgettoField(C_Progetto, DataI, False, False, True, C_Sede)
            MyXl.Application.Cells(Rig + 1, Col).Value = mese1

            Col = Col + 1
            Stringa = "=RC[-5]+RC[-4]+RC[-3]-RC[-2]-RC[-1]"
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig + 1, Col).Value = Stringa
            Mese = Mese + 1

        Loop
        Exit Sub
Err_gg:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only when DateReport holds at least N_revisione 'Revision' rows for
    ''' Id_Progetto. If Id_Progetto is empty it exits at once and returns False, the Boolean
    ''' default.
    ''' </summary>
    Private Function Seleziona_rev() As Boolean
        Dim R As Boolean

        R = False

        If IsNt(Id_Progetto) = True Then Exit Function
        TblOutput = "SELECT *"
        TblOutput = TblOutput & "  FROM DateReport where DateReport.id = "
        TblOutput = TblOutput & Id_Progetto
        TblOutput = TblOutput & " and DateReport.KindOfReport = "
        TblOutput = TblOutput & "'Revision'"
        TblOutput = TblOutput & "  ORDER BY DateReport.ID, DateReport.KindOfReport, DateReport.IdData"


        ' Unlike the monthly queries, this one passes -1 (adCmdUnspecified), which leaves the
        ' provider to work out the command type.
        rrcd2.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If rrcd2.EOF = True Then
            rrcd2.Close()
        Else
            ' MoveLast makes the keyset cursor fetch every row before RecordCount is compared. For
            ' example, with N_revisione = 3 and only two revision rows, the count is 2 and the
            ' wrong-date message appears.
            rrcd2.MoveLast()
            If rrcd2.RecordCount < N_revisione Then
                MsgBox(S_WrongDate)
                rrcd2.Close()
            Else
                ' Steps forward N_revisione - 1 rows from the first, so values 2 to 5 reach the
                ' second to fifth revision by IdData order. Any other value stays on the first
                ' row.
                rrcd2.MoveFirst()
                If N_revisione = 2 Then
                    rrcd2.MoveNext()
                ElseIf N_revisione = 3 Then
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                ElseIf N_revisione = 4 Then
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                ElseIf N_revisione = 5 Then
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                    rrcd2.MoveNext()
                End If
                rrcd2.Close()
                R = True

                ' The recordset is closed just above and Close_rrcd is called on top of that. R is
                ' only set True on this branch.
                Close_rrcd()

            End If
        End If

        Seleziona_rev = R

    End Function

    ''' <summary>
    ''' Groups PrevisionaleAnno rows by project, year, account, currency, rate, site and resource,
    ''' and returns the query text. Besides the twelve monthly sums, it adds the total of all twelve
    ''' months across earlier and later years for the same key.
    ''' </summary>
    Public Function StringaPrevAnnuoConto(Optional ByRef SiNo As Double = 0) As String
        Dim Filtro As String

        ssq = "SELECT     "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & " TITOLOBREVE AS PROGETTO, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza, "
        ssq = ssq & "  A.IdRisorsa,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"
        ' Each CASE repeats its subquery twice: once to test for NULL and once for the value. When
        ' no earlier-year row exists for the key, MesiPrec is therefore 0 rather than NULL.
        ' Example: 300 in the prior year plus 200 two years back gives MesiPrec = 500.
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ' ANNO < A.ANNO correlates with the outer row, so every outer year gets its own total of
        ' the years before it. The MesiFuturi block below mirrors this with ANNO > A.ANNO.
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO < A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " END AS MesiPrec, "
        ssq = ssq & " CASE WHEN"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " IS NULL THEN 0 ELSE"
        ssq = ssq & "   (SELECT     "
        ssq = ssq & " Sum (P.mese1 )"
        ssq = ssq & " +SUM(P.Mese2  )"
        ssq = ssq & " +SUM(P.Mese3  )"
        ssq = ssq & " +SUM(P.Mese4  )"
        ssq = ssq & " +SUM(P.Mese5  )"
        ssq = ssq & " +SUM(P.Mese6  )"
        ssq = ssq & " +SUM(P.Mese7  )"
        ssq = ssq & " +SUM(P.Mese8  )"
        ssq = ssq & " +SUM(P.Mese9  )"
        ssq = ssq & " +SUM(P.Mese10  )"
        ssq = ssq & " +SUM(P.Mese11  )"
        ssq = ssq & " +SUM(P.Mese12  )"
        ssq = ssq & " aS Expr1"
        ssq = ssq & "           FROM          "
        ssq = ssq & "           PrevisionaleAnno AS P"
        ssq = ssq & "           WHERE      "
        ssq = ssq & "               (IdProposta = A.IdProposta) "
        ssq = ssq & "               AND (ANNO > A.ANNO) "
        ssq = ssq & "               AND (IdConto = A.IdConto) "
        ssq = ssq & "               AND (IdValuta = A.IdValuta) "
        ssq = ssq & "               AND (idsedecompetenza = A.idsedecompetenza)"
        ssq = ssq & "               AND (IdRisorsa = A.IdRisorsa)"
        ssq = ssq & " GROUP BY "
        ssq = ssq & "           IdProposta, "
        ssq = ssq & "           IdConto, "
        ssq = ssq & "           IdValuta, "
        ssq = ssq & "           IdRisorsa,"
        ssq = ssq & "           idsedecompetenza) "
        ssq = ssq & " END AS MesiFuturi, "
        ssq = ssq & " SUM(A.Mese1) AS Mese1, "
        ssq = ssq & " SUM(A.Mese2) AS Mese2, "
        ssq = ssq & " SUM(A.Mese3) AS Mese3, "
        ssq = ssq & " SUM(A.Mese4) AS Mese4, "
        ssq = ssq & " SUM(A.Mese5) AS Mese5, "
        ssq = ssq & " SUM(A.Mese6) AS Mese6, "
        ssq = ssq & " SUM(A.Mese7) AS Mese7, "
        ssq = ssq & " SUM(A.Mese8) AS Mese8, "
        ssq = ssq & " SUM(A.Mese9) AS Mese9, "
        ssq = ssq & " SUM(A.Mese10) AS Mese10, "
        ssq = ssq & " SUM(A.Mese11) AS Mese11, "
        ssq = ssq & " SUM(A.Mese12) AS Mese12"
        ssq = ssq & " FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ' The INNER JOINs drop forecast rows whose project, resource type or account has no match.
        ' StringaPrevisionaleAnno uses a LEFT JOIN on tipocontributo instead.
        ssq = ssq & "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ssq = ssq & "  INNER JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        ssq = ssq & "  INNER JOIN  conti ON A.IdConto = conti.IdConto"

        ' The first condition added opens a WHERE and each later one is joined with "and". For
        ' example, year Y and project 7 give " where a.anno = Y and a.idproposta = 7". Because the
        ' filter comes before GROUP BY, it limits rows before they are summed.
        Filtro = ""
        If IsNt(AnnoPrev) = False Then
            If InStr(1, Filtro, "where") = 0 Then
                Filtro = Filtro & " where"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.anno = " & AnnoPrev
        End If
        If IsNt(Id_Progetto) = False Then
            If InStr(1, Filtro, "where") = 0 Then
                Filtro = Filtro & " where"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.idproposta = " & Id_Progetto
        End If
        ' This reads F_sede, a shared value rather than a parameter, while StringaPrevisionaleAnno
        ' takes the site as C_Sede.
        If IsNt(F_sede) = False Then
            If InStr(1, Filtro, "where") = 0 Then
                Filtro = Filtro & " where"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.idsedecompetenza = " & F_sede
        End If
        ' SiNo is ByRef, so when IsNt flags it, the caller's variable is also set to 0. Any
        ' nonzero value restricts the rows to resources 1 and 4.
        If IsNt(SiNo) Then SiNo = 0
        If SiNo <> 0 Then
            If InStr(1, Filtro, "where") = 0 Then
                Filtro = Filtro & " where"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If
        ssq = ssq & Filtro

        ssq = ssq & "  GROUP BY "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"
        ssq = ssq & "  A.IdRisorsa"
        ssq = ssq & "  ORDER BY "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  conti.ContoReport"

        StringaPrevAnnuoConto = ssq
    End Function

    ''' <summary>
    ''' Returns report text like StringaPrevAnnuoConto, but reads MesiPrec and MesiFuturi from the
    ''' stored Precedente and Successivo columns instead of computing them. It also groups by
    ''' DescrizioneAttività, giving one row per activity description.
    ''' </summary>
    Public Function StringaPrevisionaleAnno(Optional ByRef SiNo As Double = 0, Optional ByRef C_Sede As Double = 0) As String
        Dim Filtro As String

        ssq = "SELECT     "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & " TITOLOBREVE AS PROGETTO, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza, "
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  A.IdRisorsa,"
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"
        ssq = ssq & " SUM(A.Precedente)  AS MesiPrec, "
        ssq = ssq & " SUM(A.Successivo) AS MesiFuturi, "
        ssq = ssq & " SUM(A.Mese1) AS Mese1, "
        ssq = ssq & " SUM(A.Mese2) AS Mese2, "
        ssq = ssq & " SUM(A.Mese3) AS Mese3, "
        ssq = ssq & " SUM(A.Mese4) AS Mese4, "
        ssq = ssq & " SUM(A.Mese5) AS Mese5, "
        ssq = ssq & " SUM(A.Mese6) AS Mese6, "
        ssq = ssq & " SUM(A.Mese7) AS Mese7, "
        ssq = ssq & " SUM(A.Mese8) AS Mese8, "
        ssq = ssq & " SUM(A.Mese9) AS Mese9, "
        ssq = ssq & " SUM(A.Mese10) AS Mese10, "
        ssq = ssq & " SUM(A.Mese11) AS Mese11, "
        ssq = ssq & " SUM(A.Mese12) AS Mese12"
        ssq = ssq & " FROM         "
        ssq = ssq & "  PrevisionaleAnno AS A"
        ssq = ssq & "  INNER JOIN progetti ON A.IdProposta = progetti.ID"
        ' The LEFT JOIN keeps forecast rows whose IdRisorsa has no tipocontributo entry. Their
        ' TipoContributo comes back NULL.
        ssq = ssq & "  left JOIN  tipocontributo ON A.IdRisorsa = tipocontributo.IdTipoContributo"
        ssq = ssq & "  INNER JOIN  conti ON A.IdConto = conti.IdConto"
        ssq = ssq & "  GROUP BY "
        ssq = ssq & "  A.IdProposta, "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.IdConto, "
        ssq = ssq & "  A.IdValuta, "
        ssq = ssq & "  A.Tasso, "
        ssq = ssq & "  A.idsedecompetenza,"
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  tipocontributo.TipoContributo,"
        ssq = ssq & "  conti.Category, "
        ssq = ssq & "  conti.ContoReport, "
        ssq = ssq & "  conti.NomeConto,"
        ssq = ssq & "  A.IdRisorsa"

        ' Here the filter is appended after GROUP BY, so it is built as HAVING rather than WHERE.
        ' That only works because anno, idproposta, idsedecompetenza and IdRisorsa are all grouped
        ' columns, so any condition added here must also use a grouped column.
        Filtro = ""
        If IsNt(AnnoPrev) = False Then
            If InStr(1, Filtro, "Having") = 0 Then
                Filtro = Filtro & " Having"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.anno = " & AnnoPrev
        End If
        If IsNt(Id_Progetto) = False Then
            If InStr(1, Filtro, "Having") = 0 Then
                Filtro = Filtro & " Having"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.idproposta = " & Id_Progetto
        End If
        If IsNt(C_Sede) = False Then
            If InStr(1, Filtro, "Having") = 0 Then
                Filtro = Filtro & " Having"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & " a.idsedecompetenza = " & C_Sede
        End If
        If IsNt(SiNo) Then SiNo = 0
        If SiNo <> 0 Then
            If InStr(1, Filtro, "Having") = 0 Then
                Filtro = Filtro & " Having"
            Else
                Filtro = Filtro & " and"
            End If
            Filtro = Filtro & "  (Idrisorsa = 1 or Idrisorsa =4 )"
        End If
        ' The filter has to go between GROUP BY and ORDER BY. Appending it after the ORDER BY
        ' lines would produce invalid SQL.
        ssq = ssq & Filtro

        ssq = ssq & "  ORDER BY "
        ssq = ssq & "  A.ANNO, "
        ssq = ssq & "  TITOLOBREVE, "
        ssq = ssq & "  A.DescrizioneAttività, "
        ssq = ssq & "  conti.ContoReport,"
        ' The extra sort keys place each activity's accounts together, then order them by resource
        ' within each account.
        ssq = ssq & "  Idrisorsa"

        StringaPrevisionaleAnno = ssq
    End Function

#End Region
End Module
