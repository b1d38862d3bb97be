' Builds an Excel balance report for the chosen date range and filters. The button handler checks
' the dates, opens a temporary workbook, writes one header line per active filter, and then picks
' a balance routine from the project, area and branch filters. Each routine exports its rows under
' the header and column titles. The workbook is then saved under a name built from the filter
' controls. For the project case, EsportaBilProgettoInXls writes the column titles, exports the
' query result and layers Excel subtotals over it.
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        ' Both dates must be filled in before any work starts; the message and the focus send the
        ' user back to the start date.
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        ' Text that is not a date ends the click with no message, leaving focus on the field that
        ' failed.
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If


        Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.WaitCursor

        ' The workbook must be opened and its sheet focused before any write below, since every
        ' later write goes through xlSheet, MyXl and xlBook.
        GetExcel(NomeFolderTemp & "\BilancioMastriDettagliato.xlsx")

        FocusSheet("BilancioMastriDettagliato")


        xlSheet.Range("A1:Z4").Select()
        xlSheet.Range("A1:Z4").Font.Bold = True

        Dim Rig As Integer
        Dim AR As String

        AR = "A2"
        ' Rig tracks the last header row written. The country goes on row 1, and each later line
        ' moves down first. With no filters set, row 1 stays blank and the date line lands on row
        ' 2.
        Rig = 1
        If Not IsNt(C_Stato) Then
            MyXl.Application.Cells(Rig, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If Not IsNt(C_Progetto) Then
            Rig = Rig + 1
            MyXl.Application.Cells(Rig, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        If Not IsNt(C_Sede) Then
            Rig = Rig + 1
            ' A branch filter takes precedence over C_Coord; both are resolved to a city through
            ' elencosedi.
            MyXl.Application.Cells(Rig, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        Else
            If Not IsNt(C_Coord) Then
                Rig = Rig + 1
                MyXl.Application.Cells(Rig, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
            End If
        End If
        Rig = Rig + 1
        MyXl.Application.Cells(Rig, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        If Not IsNt(Id_Valuta) Then
            Rig = Rig + 1
            MyXl.Application.Cells(Rig, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        End If

        ' Rig still holds the last header row. The column titles go on the row below it, and AR,
        ' where the recordset export starts, is the row after the titles.
        AR = "A" & CStr(Rig + 2)

        If Not IsNt(C_Progetto) Then
            If Not IsNt(Id_Area) Then
                ' If the chosen area is not the project's area, the workbook is closed unsaved and
                ' the cursor restored, so no report is produced.
                If Id_Area <> CaricaValore("AreaBilProgetti", "IdAreaBil", "idprogetto", C_Progetto) Then
                    xlBook.Close(False)
                    Cursor = Cursors.Default
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If

            StampaBilancioProgettoValuta(DataInizio.Text, DataFine.Text, C_Progetto, "Euro", True, False)
            Label12.Visible = False
            ' The extra bis-currency pass runs only when CheckBox1 is checked.
            If CheckBox1.CheckState = CheckState.Checked Then
                StampaBilancioBisValutaProgetto(DataInizio.Text, DataFine.Text, C_Progetto, C_Sede, "Euro", True, False)
            Else
            End If
            EsportaBilProgettoInXls("A" & CStr(Rig + 2), Rig + 1)
        Else
            ' Without a project, an area filter or a branch filter both use the branch-level
            ' routine. Only when neither is set is the full table rebuilt with every filter.
            If Not IsNt(Id_Area) Then
                StampaBilancioBisValuta(DataInizio.Text, DataFine.Text, C_Sede, "Euro", False, False)
                EsportaBilAdOInXls(AR, Rig + 1)
            Else
                If Not IsNt(C_Sede) Then
                    StampaBilancioBisValuta(DataInizio.Text, DataFine.Text, C_Sede, "Euro", False, False)
                    EsportaBilAdOInXls(AR, Rig + 1)
                Else
                    CreaTabellaBilanci()
                    CaricaValoriBilanci("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, True)
                    EsportaBilAdOComplInXls(AR, Rig + 1)
                End If
            End If
        End If

        xlBook.Application.Visible = False

        ' The file name is a fixed prefix followed by the non-empty texts of the country, branch,
        ' project and area controls, in that order and with no separator.
        NomeFile = "TBalance_AdO"
        If Not IsNt(DCStato.Text) Then
            NomeFile &= DCStato.Text
        End If
        If Not IsNt(DataSede.Text) Then
            NomeFile &= DataSede.Text
        End If
        If Not IsNt(DataProgetto.Text) Then
            NomeFile &= DataProgetto.Text
        End If
        If Not IsNt(DcAreaBil.Text) Then
            NomeFile &= DcAreaBil.Text
        End If

        SalvaXls(NomeFile)

        ' These flags are cleared after every completed export.
        DetField = False
        ConField = False
        DetProj = False

        Cursor = Cursors.Default
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Writes the twelve column titles on row Rig, then exports the query from AR, which is one row
    ''' below. The query also returns twelve columns, so each title sits over its matching field.
    ''' </summary>
    Private Sub EsportaBilProgettoInXls(ByVal AR As String, ByVal Rig As Integer)

        Dim CL As Integer
        CL = 0

        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Area Att"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Area Att"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Class Cee"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Natura"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Conto Cee"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Mastro"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Conto"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Sotto Conto"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Sotto Conto"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Curr"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Valuta"
        CL = CL + 1
        MyXl.Application.Cells(Rig, CL).Value = "Euro"


        sql = " SELECT"
        ' Thanks to the LEFT JOIN, rows with no balance area are still returned; they are grouped
        ' under id 7 with a fixed label and sorted with that id.
        sql += vbCrLf & " Case WHEN EB.IdAreaBil IS NULL THEN 7 ELSE EB.IdAreaBil END As IdArea"
        sql += vbCrLf & " , Case WHEN EB.IdAreaBil IS NULL THEN 'Conti d`ordine' ELSE AB.Descrizione END As  AreaBil"
        sql += vbCrLf & " ,  EB.IdGruppi"
        sql += vbCrLf & " ,  EB.Natura"
        sql += vbCrLf & " ,  EB.conto"
        sql += vbCrLf & " ,  EB.Gruppi"
        sql += vbCrLf & " ,  EB.Sottogruppi"
        sql += vbCrLf & " ,  EB.ContoReport"
        sql += vbCrLf & " ,  EB.Dettagli"
        sql += vbCrLf & " ,  valute.Descrizione AS Curr"
        sql += vbCrLf & " ,  EB.Valuta"
        sql += vbCrLf & " ,  EB.Saldo"
        sql += vbCrLf & " FROM  "
        sql += vbCrLf & " EstrazioneBilancioProgetto EB"
        ' The INNER JOIN leaves out any row whose currency id has no match in Valute.
        sql += vbCrLf & " INNER JOIN Valute ON  EB.idValuta =  valute.Id"
        sql += vbCrLf & " LEFT JOIN AreeBilanci AB ON EB.IdAreaBil = AB.IdAreaBil"
        sql += vbCrLf & " ORDER BY  "
        sql += vbCrLf & " IdArea, EB.Ordine"
        sql += vbCrLf & " ,  EB.IDMacro"
        sql += vbCrLf & " ,  EB.IdGruppi"
        sql += vbCrLf & " ,  EB.ContoReport"

        ExportRsetInXls(AR, sql)


        ' Example: with Rig 5 and N_RigheRset 30, Stringa is "A5 :M40", which covers the titles
        ' and the exported rows.
        Stringa = "A" & Rig & " :M" & N_RigheRset + 10

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()

        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            Dim Ca(1) As Integer

            ' Columns 11 and 12, the currency and euro amounts, are the ones summed at every
            ' subtotal level.
            Ca(0) = 11
            Ca(1) = 12
            ' The first call uses Replace:=True to clear any existing subtotals and groups on
            ' column 4. The next three calls use Replace:=False, adding levels on columns 2, 3 and
            ' 6 without removing the earlier ones.
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Ca, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Ca, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Ca, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=Ca, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)


        End If


    End Sub


End Class
