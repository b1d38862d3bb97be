' Writes one row of a forecast Excel sheet for a project and seat, putting the project's own
' monthly contributions beside the partner figures of type 5 ("other income") read from the
' database. ExpRigaPrevAltri depends on shared state set elsewhere: the recordset rrcd1 supplies
' the year, MyXl is the target workbook, cn is the connection, and Rig is advanced by one so that
' consecutive calls fill consecutive rows. Project months go in the odd columns 11 to 33 and
' partner months in the even columns 10 to 32. The row then gets a formula total for each set and
' a formula for their difference. Errors are shown in a message box, and execution resumes at the
' next statement.
Imports excel = Microsoft.Office.Interop.Excel

Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Both arguments are only read here. When IsNt(C_Sede) is true, the city cell stays empty, but
    ''' the query below still filters on C_Sede.
    ''' </summary>
    Public Sub ExpRigaPrevAltri(ByRef C_Sede As Double, ByRef C_Progetto As Double)
        On Error GoTo errore
        Dim q As Integer, o As Integer, Anno As Integer
        Dim TassoApp As Double
        ' TassoApp is computed once and passed to every F_ApportiMese call, and it also gives the
        ' currency code written in column 7.
        TassoApp = F_ValutaReport(C_Progetto)
        'finanziato progetto
        Anno = rrcd1!Anno

        ' Rig is incremented before writing, so each call writes one row below the previous one.
        ' Col is reset and counted up from column 1.
        Rig = Rig + 1
        Col = 0

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = rrcd1!titolobreve

        Col = Col + 1
        ' Columns 2 and 3 pass month 0. Months 1 to 12 are written later, one per column.
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_IntroitiMese(C_Sede, C_Progetto, 0, 0, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 0, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Anno

        Col = Col + 1
        If Not IsNt(C_Sede) Then
            MyXl.Application.Cells(Rig, Col).Value = CaricaValore("Elencosedi", "città", "idsede", C_Sede)
        End If
        Col = Col + 1
        ' "Forfait" and the currency in column 7 are defaults. A matching partner record
        ' overwrites both with its contribution type and currency.
        MyXl.Application.Cells(Rig, Col).Value = "Forfait"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = F_ValutaIso(TassoApp)
        ' Columns 8 and 9 are left blank here. Column 8 receives the partner rate when a partner
        ' record is found.
        Col = Col + 1 'valuta progetto
        Col = Col + 1 'Tasso progetto
        Col = Col + 1 'Quota Partners

        ' Column 10 is the first partner column. Each block below writes a project month in an odd
        ' column and then makes the next even column bold with colour 37.
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        ' Project month k goes in column 9 + 2k: for example, month 1 goes in column 11 and month
        ' 12 in column 33.
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 1, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1 'mese2
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 2, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 3, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 4, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 5, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 6, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 7, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 8, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 9, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 10, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 11, Anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        Col = Col + 1
        ' After month 12, Col is 33, which is the value the shading loop uses later.
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_ApportiMese(C_Progetto, C_Sede, TassoApp, 12, Anno)

        '--------------------------------------------------------------------------------------------------
        'finanziamento altri fondi ***************************************************************************
        '--------------------------------------------------------------------------------------------------

        sql = "SELECT  "
        ' The query picks the type 5 partner rows for the same project, year and seat. The ids are
        ' concatenated into the text as numbers.
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " valute.Descrizione as curr, "
        sql = sql & vbCrLf & " ProventiPartners.*,  "
        sql = sql & vbCrLf & "                       "
        sql = sql & vbCrLf & " tipocontributo.TipoContributo"
        sql = sql & vbCrLf & " FROM         progetti "
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & "                       ProventiPartners ON progetti.ID = ProventiPartners.IdProgetto "
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & "                       elencosedi ON ProventiPartners.idSede = elencosedi.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & "                       valute ON ProventiPartners.idValuta = valute.Id "
        sql = sql & vbCrLf & " LEFT JOIN"
        sql = sql & vbCrLf & "                       tipocontributo ON ProventiPartners.IdTipoContributo = tipocontributo.IdTipoContributo"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " (progetti.id = " & C_Progetto & ") "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (ProventiPartners.anno = " & Anno & ") "
        sql = sql & vbCrLf & " and ProventiPartners.IdTipoContributo = 5" 'ALTRI PROVENTI
        sql = sql & vbCrLf & " and ProventiPartners.idsede = " & C_Sede
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " ProventiPartners.IdTipoContributo"

        On Error GoTo errore

        ' Only the first returned record is read, so if several rows match, the rest are ignored.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then


            ' Col is reset to 4 and counted forward. The contribution type lands in column 6, the
            ' currency in column 7, the rate in column 8, and partner month k in column 8 + 2k, so
            ' mese1 goes in column 10 and mese12 in column 32.
            Col = 4
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!tipocontributo
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!curr
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Tasso
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese1
            Col = Col + 1
            Col = Col + 1 'mese2
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese2
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese3
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese4
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese5
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese6
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese7
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese8
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese9
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese10
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese11
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese12
            ' Col ends at 33 whether or not a record was found, so the code that follows always
            ' works on the same column range.
            Col = Col + 1

        End If

        rrcd0.Close()

        ' With q = q + 1 inside the loop plus Next, the step is two. The loop shades columns 10,
        ' 12, …, 32, which are the partner columns, with colour 24 and the xlBoth pattern.
        For q = 10 To Col
            Stringa = Lettera(q)
            MyXl.Application.Cells(Rig, q).Select()

            With MyXl.Application.Selection.Interior

                .ColorIndex = 24
                .Pattern = excel.Constants.xlBoth

            End With

            q = q + 1
        Next

        ' Because o is incremented inside the loop, the terms added are Lettera(o) for o = 12, 14,
        ' …, 32. Together with J, the formula sums the even partner columns and is written to
        ' column 34.
        Stringa = "=J" & Rig

        For o = 11 To 31
            o = o + 1
            Stringa = Stringa & "+" & Lettera(o) & Rig
        Next

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 36

        ' In the same way, this formula sums column K and Lettera(13, 15, …, 33), which are the
        ' project months, into column 35.
        Stringa = "=K" & Rig

        For o = 12 To 32
            o = o + 1
            Stringa = Stringa & "+" & Lettera(o) & Rig
        Next
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa


        ' Even columns 10 to 32 that are still empty take the value of the project month to their
        ' right. This runs after the formulas are written, so the total in column 34 includes the
        ' copied values once Excel recalculates.
        For q = 10 To 32
            ' As in the earlier loops, q = q + 1 plus Next visits only the even columns.
            If IsNt(MyXl.Application.Cells(Rig, q).Value) Then
                MyXl.Application.Cells(Rig, q).Value = MyXl.Application.Cells(Rig, q + 1).Value
            End If
            q = q + 1
        Next

        Col = Col + 1
        ' Column 36 is the partner total in AH (column 34) minus the project total in AI (column
        ' 35).
        Stringa = "=AH" & Rig & "-" & "AI" & Rig & ""
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        ' Exit Sub keeps normal execution from falling into the error handler.
        Exit Sub

' The handler shows the error text, and Resume Next continues with the statement after the failing
' one. A failing cell write or query therefore does not stop the row, but later steps may run on
' partial data.
errore:
        MsgBox(Err.Description)

        Resume Next

    End Sub


End Module
