' Writes one cash-forecast row for a project and site into the active Excel sheet. It advances the
' shared row counter Rig and walks the shared column counter Col across fixed column positions.
' Header cells and twelve monthly income figures come from helper functions. A ProventiPartners
' query for contribution type 1 then writes planned monthly amounts into the even columns and
' overwrites the type, currency and rate header cells. Formula columns then total both series and
' their difference. The caller must position rrcd1 on a record with an Anno field and leave rrcd0
' closed.
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO

Partial Module PerExcel_Previsionali

    Public Sub ExpRigaPrevCash(ByRef C_Sede As Double, ByRef C_Progetto As Double)
        ' Any error shows its description, and Resume Next carries on at the following statement,
        ' so the rest of the row is still attempted instead of the sub ending.
        On Error GoTo errore_sub
        Dim valuta As Double

        Dim anno As Integer
        Dim nMese As Double
        Dim indice As Integer


        valuta = F_ValutaReport(C_Progetto)


        '-------------------------------------
        anno = rrcd1!Anno
        '-------------------------------------

        i = 0
        ' Rig is advanced before writing, so on entry it must hold the last used row; on exit it
        ' is left on this row for the caller.
        Rig = Rig + 1 'Riga dove carico i mesi
        Col = 0
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value = rrcd1!titolobreve
        Col = Col + 1
        ' Month argument 0 is passed here, while the loop below passes 1 to 12 for the monthly
        ' cells.
        MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_IntroitiMese(C_Sede, C_Progetto, 0, 0, anno)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = F_ApportiMese(C_Progetto, C_Sede, valuta, 0, anno)

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = anno
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("Elencosedi", "città", "idsede", C_Sede)
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Cash"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = F_ValutaIso(valuta)
        ' Column 8 is skipped; it is filled with the rate only when the query below finds a row.
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        ' Each month takes a pair of columns: month m marks column 8+2m bold with colour index 37
        ' and writes its income into column 9+2m. For example, month 3 uses columns 14 and 15. Col
        ' ends at 33.
        For Mese = 1 To 12
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            DataI = DateSerial(AnnoPrev, Mese, 1)
            DataF = DateSerial(AnnoPrev, Mese + 1, 0)

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            nMese = Mese
            MyXl.Application.Cells(Rig, Col).Value = StampaRicevuta.F_IntroitiMese(C_Sede, C_Progetto, 0, nMese, anno)
        Next Mese
        '------------------------------------------------

        '--- richiamo costi dal database del progetto
        sql = "SELECT  "
        sql = sql & ControlChars.NewLine & " progetti.TitoloBreve, "
        sql = sql & ControlChars.NewLine & " elencosedi.Città, "
        sql = sql & ControlChars.NewLine & " valute.Descrizione as curr, "
        sql = sql & ControlChars.NewLine & " ProventiPartners.*,  "
        sql = sql & ControlChars.NewLine & " tipocontributo.TipoContributo"
        sql = sql & ControlChars.NewLine & " FROM         progetti "
        sql = sql & ControlChars.NewLine & " LEFT JOIN"
        sql = sql & ControlChars.NewLine & "                       ProventiPartners ON progetti.ID = ProventiPartners.IdProgetto "
        sql = sql & ControlChars.NewLine & " LEFT JOIN"
        sql = sql & ControlChars.NewLine & "                       elencosedi ON ProventiPartners.idSede = elencosedi.IdSede "
        sql = sql & ControlChars.NewLine & " LEFT JOIN"
        sql = sql & ControlChars.NewLine & "                       valute ON ProventiPartners.idValuta = valute.Id "
        sql = sql & ControlChars.NewLine & " LEFT JOIN"
        sql = sql & ControlChars.NewLine & "                       tipocontributo ON ProventiPartners.IdTipoContributo = tipocontributo.IdTipoContributo"
        sql = sql & ControlChars.NewLine & " Where "
        sql = sql & ControlChars.NewLine & " (progetti.id = " & C_Progetto & ") "
        sql = sql & ControlChars.NewLine & " and "
        sql = sql & ControlChars.NewLine & " (ProventiPartners.anno = " & anno & ") "
        sql = sql & ControlChars.NewLine & " and ProventiPartners.IdTipoContributo = 1"
        sql = sql & ControlChars.NewLine & " and proventipartners.idsede = " & C_Sede
        sql = sql & ControlChars.NewLine & " ORDER BY"
        sql = sql & ControlChars.NewLine & " progetti.TitoloBreve, "
        sql = sql & ControlChars.NewLine & " elencosedi.Città, "
        sql = sql & ControlChars.NewLine & " valute.Descrizione, "
        sql = sql & ControlChars.NewLine & " ProventiPartners.IdTipoContributo"
        On Error GoTo errore_sub
        ' Opening an ADO recordset that is already open fails, so rrcd0 is closed right after use.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' Col restarts at 4, so the next writes land on column 6 (replacing "Cash" with the
            ' contribution type), 7 (currency) and 8 (rate). mese1 to Mese12 then fill the even
            ' columns 10 to 32, each double step skipping the odd income column. Only the first
            ' matching row is read.
            Col = 4
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!tipocontributo
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Curr
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Tasso
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese1
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese2
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese3
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!mese4
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese5
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese6
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese7
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese8
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese9
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese10
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese11
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd0!Mese12
            Col = Col + 1
        End If
        rrcd0.Close()
        '-----------------------------------------
        Stringa = "=J" & Rig
        ' The explicit increment plus the step of Next make indice take 12, 14, ..., 32. The
        ' formula is therefore J (column 10) plus Lettera of those eleven numbers.
        For indice = 11 To 31
            indice = indice + 1
            Stringa = Stringa & "+" & Lettera(indice) & Rig
        Next
        ' Col becomes 34 (AH), the even-column total, highlighted with colour index 36.
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 36
        Stringa = "=K" & Rig
        ' The same stepping yields 13, 15, ..., 33, so column 35 (AI) adds K (column 11) and the
        ' remaining odd columns.
        For indice = 12 To 32
            indice = indice + 1
            Stringa = Stringa & "+" & Lettera(indice) & Rig
        Next
        '---------------------------
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        Col = Col + 1
        ' Column 36 holds AH minus AI, the even-column total less the odd-column total.
        Stringa = "=" & "AH" & Rig & "-" & "AI" & Rig & ""
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        ' Each even column from 10 to 32 for which IsNt holds receives the value of the odd column
        ' to its right. The AH and AI formulas then include it when Excel recalculates.
        For indice = 10 To 32 Step 2
            If IsNt(MyXl.Application.Cells(Rig, indice).Value) Then
                MyXl.Application.Cells(Rig, indice).Value = MyXl.Application.Cells(Rig, indice + 1).Value
            End If
        Next

        ' Exit Sub keeps normal completion from falling into the handler.
        Exit Sub
errore_sub:

        MsgBox(Err.Description)


        Resume Next
    End Sub

End Module
